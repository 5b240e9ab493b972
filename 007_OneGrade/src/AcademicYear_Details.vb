' Shows one AcademicYear row, selected in the grid of the AcademicYear form, for editing, and lets
' the user save its Visible flag, step to the previous or next grid record, or close. Loading
' reads the row by ID into fields that also serve as the baseline for change detection. Save, Back
' and Next all go through DataAction_Update, which validates, compares the checkbox with the
' loaded value, and writes through UpdateData only when it differs. The parent form's grid
' supplies the selected record, is refreshed after each write, and drives navigation. The parent
' form is re-enabled on every close path except when the user cancels the close.
Imports System.Data.SqlClient

Public Class AcademicYear_Details
    Private m_ExtendedDataGridSelectedValue As Integer = 0
    Private SelectedRowIndex As Integer

    ''' <summary>
    ''' ID of the record currently on screen; the grid is queried with it for row positions, and it
    ''' keys both the SELECT and the UPDATE.
    ''' </summary>
    Private ID As Integer
    ''' <summary>
    ''' Loaded values kept as the baseline: the controls are filled from them, and blnVisible is
    ''' what HasDataChanged compares the checkbox against.
    ''' </summary>
    Private strAcademicYearID As String = ""
    Private blnVisible As Boolean
    Private intID As Integer = 0
    ''' <summary>
    ''' Set by btnSave_Click just before Me.Close, so that Details_Closing skips the unsaved-changes
    ''' prompt after a successful save.
    ''' </summary>
    Private m_DataSaved As Boolean = False

    Private Sub AcademicYear_Details_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' Takes the starting record from the parent form's grid selection, so that form must
            ' have a record selected before this one opens.
            SelectedRowIndex = AcademicYear.ExtendedDataGridView1.SelectedRowIndex
            ID = AcademicYear.ExtendedDataGridView1.SelectedRecordID
            LoadData(ID)
            ' The form is shown before Focus is called, because a control can only take focus once
            ' its form is visible.
            Me.Show()
            chkVisible.Focus()
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Reads the row with the given ID into the baseline fields and then copies them into the
    ''' controls. The fields are not cleared first, so when no row comes back they keep the previous
    ''' record's values.
    ''' </summary>
    Private Sub LoadData(ID As Integer)
        Dim GradingDB As DBConnectionString = New DBConnectionString
        Dim DBConnection As String = GradingDB.DatabaseConnectionString
        If GradingDB.ConnectionOK Then
            Try
                Using myConnection As SqlClient.SqlConnection _
                = New SqlConnection(DBConnection)
                    Using myCommand As SqlClient.SqlCommand _
                    = New SqlClient.SqlCommand("SELECT * FROM AcademicYear WHERE ID = @ID", myConnection)
                        myCommand.Parameters.Add("@ID", SqlDbType.Int)
                        myCommand.Parameters("@ID").Value = ID
                        myCommand.CommandType = CommandType.Text
                        myConnection.Open()
                        Dim myReader As SqlClient.SqlDataReader
                        myReader = myCommand.ExecuteReader()
                        ' ID is the table key, so at most one row is expected; if several came
                        ' back, the last one read would win.
                        Do While myReader.Read
                            strAcademicYearID = myReader("AcademicYearID").ToString()
                            blnVisible = CBool(myReader("Visible"))
                            intID = CInt(myReader("ID"))
                        Loop
                        myConnection.Close()
                    End Using
                End Using
            Catch ex As Exception
                ErrMsgbox.Show("The record could not be read from the database." _
                               & vbCrLf & ex.Message, ex.StackTrace)
            Finally
            End Try
        End If

        ' The controls are updated only when an AcademicYearID was read, so a failed read does not
        ' blank the screen.
        If Len(strAcademicYearID) > 0 Then
            chkVisible.Checked = blnVisible
            txtAcademicYearID.Text = strAcademicYearID
        End If
    End Sub

    ''' <summary>
    ''' An empty string means the input passed; any other text is shown to the user by
    ''' DataAction_Update, which then stops the save or navigation.
    ''' </summary>
    Private Function ValidateData() As String
        ValidateData = ""
        If chkVisible.Checked = False And chkVisible.Checked Then
            ValidateData = "The Checkbox must be ticked or unticked."
        End If
    End Function

    ''' <summary>
    ''' The Visible flag is the only editable value, so a change means the checkbox differs from the
    ''' loaded blnVisible.
    ''' </summary>
    Private Function HasDataChanged() As Boolean
        HasDataChanged = False
        If Not blnVisible = chkVisible.Checked Then
            HasDataChanged = True
        End If
    End Function

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Try
            Me.Close()
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Three outcomes: a completed save closes silently; unchanged data closes silently; changed
    ''' data asks first, and answering No sets e.Cancel so the form stays open. The parent form is
    ''' re-enabled whenever the close goes ahead.
    ''' </summary>
    Private Sub Details_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Try
            If m_DataSaved = False Then
                If HasDataChanged() Then
                    If MsgBox("Are you sure you wish to close?", MsgBoxStyle.YesNo + MsgBoxStyle.Question) = MsgBoxResult.Yes Then
                        AcademicYear.Enabled = True
                    Else
                        e.Cancel = True
                    End If
                Else
                    AcademicYear.Enabled = True
                End If
            Else
                AcademicYear.Enabled = True
            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub AcademicYear_Details_Move(sender As Object, e As EventArgs) Handles Me.Move
        Try
            ' Clamping applies only when the main form's tab control is on the primary screen, so
            ' a form on a secondary monitor can move freely.
            If System.Windows.Forms.Screen.FromControl(Main.TabControl1).Primary = True Then
                Dim myX As Integer = Me.Location.X
                Dim myY As Integer = Me.Location.Y
                ' Keeps the top-left corner at least at (30,45). For example, a drag to (10,100)
                ' becomes (30,100). Setting Location raises Move again, but the values are already
                ' in range, so it settles after one pass.
                If myX < 30 Then
                    myX = 30
                End If
                If myY < 45 Then
                    myY = 45
                End If
                Me.Location = New Point(myX, myY)
            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub btnBack_Click(sender As Object, e As EventArgs) Handles btnBack.Click
        Try
            ' The row index is captured before saving, because the grid refresh inside
            ' DataAction_Update can move the edited record to another row.
            Dim iRow As Integer = AcademicYear.ExtendedDataGridView1.GetRowIndex(ID)
            Dim IntDataAction As Integer = DataAction_Update()
            If IntDataAction = Enums.DataAction_Update.NoUpdate_NoContinue Then
                Exit Sub
            ElseIf IntDataAction = Enums.DataAction_Update.Update_Continue Then
                TimerDisplay.Interval = 4000
                lblSaveInfo.Text = "The record was saved successfully"
                lblSaveInfo.Visible = True
                TimerDisplay.Enabled = True
                AcademicYear.ExtendedDataGridView1.RefreshRow(iRow)
                ' The argument to MoveBackRecord depends on where the saved record sits now. If it
                ' was at row 5 and is at row 3 after the refresh, it moved up past the step
                ' direction, so False is passed; otherwise True is passed.
                If AcademicYear.ExtendedDataGridView1.GetRowIndex(ID) < iRow Then
                    AcademicYear.ExtendedDataGridView1.MoveBackRecord(False)
                Else
                    AcademicYear.ExtendedDataGridView1.MoveBackRecord(True)
                End If
                SelectedRowIndex = AcademicYear.ExtendedDataGridView1.SelectedRowIndex
            ElseIf IntDataAction = Enums.DataAction_Update.NoUpdate_Continue Then
                AcademicYear.ExtendedDataGridView1.MoveBackRecord(True)
            End If

            ' For every continuing outcome, the next record comes from the grid's new selection,
            ' and reloading it also resets the change baseline.
            ID = AcademicYear.ExtendedDataGridView1.SelectedRecordID
            LoadData(ID)
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub btnNext_Click(sender As Object, e As EventArgs) Handles btnNext.Click
        Try
            ' Same flow as btnBack_Click, mirrored: the comparison checks whether the saved record
            ' moved down past its old row.
            Dim iRow As Integer = AcademicYear.ExtendedDataGridView1.GetRowIndex(ID)
            Dim IntDataAction As Integer = DataAction_Update()
            If IntDataAction = Enums.DataAction_Update.NoUpdate_NoContinue Then
                Exit Sub
            ElseIf IntDataAction = Enums.DataAction_Update.Update_Continue Then
                TimerDisplay.Interval = 4000
                lblSaveInfo.Text = "The record was saved successfully"
                lblSaveInfo.Visible = True
                TimerDisplay.Enabled = True
                AcademicYear.ExtendedDataGridView1.RefreshRow(iRow)
                If AcademicYear.ExtendedDataGridView1.GetRowIndex(ID) > iRow Then
                    AcademicYear.ExtendedDataGridView1.MoveNextRecord(False)
                Else
                    AcademicYear.ExtendedDataGridView1.MoveNextRecord(True)
                End If
                SelectedRowIndex = AcademicYear.ExtendedDataGridView1.SelectedRowIndex
            ElseIf IntDataAction = Enums.DataAction_Update.NoUpdate_Continue Then
                AcademicYear.ExtendedDataGridView1.MoveNextRecord(True)
            End If

            ID = AcademicYear.ExtendedDataGridView1.SelectedRecordID
            LoadData(ID)
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Writes only the Visible column for the given ID from the checkbox. The result starts as True
    ''' and becomes False when the database call throws.
    ''' </summary>
    Private Function UpdateData(ID As Integer) As Boolean
        UpdateData = True
        Dim GradingDB As DBConnectionString = New DBConnectionString
        Dim DBConnection As String = GradingDB.DatabaseConnectionString
        ' When ConnectionOK is False nothing is written and the function returns False.
        If GradingDB.ConnectionOK Then
            Try
                Using myConnection As SqlClient.SqlConnection _
                = New SqlConnection(DBConnection)
                    Using myCommand As SqlClient.SqlCommand _
                    = New SqlClient.SqlCommand("UPDATE AcademicYear SET Visible = @Visible WHERE ID = @ID", myConnection)
                        myCommand.Parameters.Add("@ID", SqlDbType.Int)
                        myCommand.Parameters("@ID").Value = ID
                        myCommand.Parameters.Add("@Visible", SqlDbType.Bit)
                        ' The Boolean Checked value goes into the Bit parameter, so the stored
                        ' value matches the checkbox.
                        myCommand.Parameters("@Visible").Value = chkVisible.Checked
                        myCommand.CommandType = CommandType.Text
                        myConnection.Open()
                        '' Sql Query Execution
                        myCommand.ExecuteNonQuery()
                        myConnection.Close()
                    End Using
                End Using
            Catch ex As Exception
                ErrMsgbox.Show("There was a problem saving the data to the database." _
                               & vbCrLf & ex.Message, ex.StackTrace)
                UpdateData = False
            Finally

            End Try
        Else
            UpdateData = False
        End If
    End Function

    ''' <summary>
    ''' m_DataSaved is set before Me.Close so that the Closing handler sees the save. When the save
    ''' fails, the form stays open with the user's edits intact.
    ''' </summary>
    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        Try
            If SaveData() Then
                AcademicYear.Enabled = True
                m_DataSaved = True
                Me.Close()
            Else
                m_DataSaved = False
            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Returns True for both continuing outcomes, so a form with no changes still closes. The
    ''' success message goes on the parent form's label with its own timer, because this form is
    ''' about to close.
    ''' </summary>
    Private Function SaveData() As Boolean
        SaveData = False
        Dim IntDataAction As Integer = DataAction_Update()

        If IntDataAction = Enums.DataAction_Update.Update_Continue Or IntDataAction = Enums.DataAction_Update.NoUpdate_Continue Then
            SaveData = True
            If IntDataAction = Enums.DataAction_Update.Update_Continue Then
                MainFormTimerDisplay.Interval = 4000
                AcademicYear.lblSaveInfo.Text = "The record was saved successfully"
                AcademicYear.lblSaveInfo.Visible = True
                MainFormTimerDisplay.Enabled = True
            End If
            ' When the grid has no rows left, the navigation and save buttons are disabled, since
            ' there is no record to act on.
            If AcademicYear.ExtendedDataGridView1.RowCount = 0 Then
                btnBack.Enabled = False
                btnNext.Enabled = False
                btnSave.Enabled = False
            End If
        Else
            SaveData = False
        End If
    End Function

    ''' <summary>
    ''' Returns 1 when validation or the save failed (stay on this record), 3 when a change was
    ''' written and the grid refreshed, and 4 when nothing had changed.
    ''' </summary>
    Private Function DataAction_Update() As Integer
        ' Defaults to the no-change outcome; it is replaced only by a validation failure, a failed
        ' write, or a successful write.
        Dim intRowType As Integer = Enums.DataAction_Update.NoUpdate_Continue
        Dim msg As String = ValidateData()
        If msg = "" Then
            If HasDataChanged() Then
                If Not UpdateData(ID) Then
                    DataAction_Update = Enums.DataAction_Update.NoUpdate_NoContinue
                    Exit Function
                End If
                ' After a write, the grid is reloaded so it shows the new value, and the same
                ' record is reselected so navigation continues from it.
                AcademicYear.ExtendedDataGridView1.RefreshGrid()
                AcademicYear.ExtendedDataGridView1.SelectRecord(ID)

                intRowType = Enums.DataAction_Update.Update_Continue
                If AcademicYear.ExtendedDataGridView1.RowCount = 0 Then
                    btnBack.Enabled = False
                    btnNext.Enabled = False
                    btnSave.Enabled = False
                End If
            End If
        Else
            MsgBox(msg)
            intRowType = Enums.DataAction_Update.NoUpdate_NoContinue
        End If
        DataAction_Update = intRowType
    End Function

    Friend WithEvents TimerDisplay As New Timer
    ''' <summary>
    ''' Works as a one-shot timer: it switches itself off on the first tick, hiding the save message
    ''' once the 4000 ms interval has passed.
    ''' </summary>
    Private Sub TimerDisplay_Tick(sender As Object, e As EventArgs) Handles TimerDisplay.Tick
        TimerDisplay.Enabled = False
        lblSaveInfo.Visible = False
    End Sub

    Friend WithEvents MainFormTimerDisplay As New System.Windows.Forms.Timer
    ''' <summary>
    ''' Also a one-shot timer, but it hides the save message on the parent AcademicYear form, which
    ''' SaveData showed before this form closed.
    ''' </summary>
    Private Sub MainFormTimerDisplay_Tick(sender As Object, e As EventArgs) Handles MainFormTimerDisplay.Tick
        MainFormTimerDisplay.Enabled = False
        AcademicYear.lblSaveInfo.Visible = False
    End Sub
End Class
