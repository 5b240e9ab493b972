' Adds or edits one row of the UngradedQualifications_PointsGrades table (grade text, points,
' grade number and two flags) in a dialog opened from the UngradedQualifications_PointsGrades list
' form. On load, the list's FormMode picks add or edit. Edit loads the row by ID into both the
' controls and a set of snapshot fields, which HasDataChanged compares against the controls. Every
' save path runs ValidateData first, then InsertData or UpdateData through SaveData or
' DataAction_Update, then refreshes the list's grid and reselects the record. Back and Next save
' pending edits before stepping through the grid, and closing re-enables the list form unless the
' user cancels it.
Imports System.ComponentModel
Imports System.Data.SqlClient

Public Class UngradedQualifications_PointsGrades_Details
    Dim m_ExtendedDataGridSelectedValue As Integer = 0
    Dim SelectedRowIndex As Integer
    ''' <summary>
    ''' Database key of the record on screen. It is set from the list grid on load and by Back and
    ''' Next, replaced by the new identity after an insert, and passed to LoadData and UpdateData.
    ''' </summary>
    Dim ID As Integer
    ''' <summary>
    ''' These five fields hold the values last read by LoadData, and HasDataChanged compares them
    ''' with the controls. In add mode they keep these defaults, so any typed grade counts as a
    ''' change.
    ''' </summary>
    Dim strGrade As String = ""
    Dim decPoints As Decimal = 0.0
    Dim intGradeNo As Integer = 0
    Dim blnViewOnWebSite As Boolean = False
    Dim blnObsolete As Boolean = False
    ''' <summary>
    ''' Set only when LoadData reads a row; the controls are filled only when it is above zero.
    ''' </summary>
    Dim intID As Integer = 0
    ''' <summary>
    ''' Holds FormMode.AddNew or FormMode.Edit and decides which branch SaveData runs.
    ''' </summary>
    Dim DataAction As Integer
    ''' <summary>
    ''' Set True only after Save and Close succeeds, so the Closing handler skips the
    ''' unsaved-changes prompt.
    ''' </summary>
    Dim m_DataSaved As Boolean = False
    ''' <summary>
    ''' Result flag written by UpdateData and read by DataAction_Update straight after the call.
    ''' </summary>
    Dim m_UpdateSaved As Boolean = False

    Private Sub UngradedQualifications_PointsGrades_Details_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            ' Showing the form before the Focus calls below lets them take effect, since a control
            ' that is not yet visible cannot take focus.
            Me.Show()

            ' The list form's FormMode is compared by value with this form's private FormMode
            ' enum, so both must use 1 for add and 2 for edit.
            If UngradedQualifications_PointsGrades.FormMode = FormMode.AddNew Then
                DataAction = FormMode.AddNew
                ' A new record has no position in the grid, so Back and Next are hidden.
                btnBack.Visible = False
                btnNext.Visible = False
                txtGrade.Focus()
            Else
                DataAction = FormMode.Edit
                ' Edit mode saves in place, so Add Another is hidden and the record to show comes
                ' from the grid's current selection.
                btnAddAnother.Visible = False
                SelectedRowIndex = UngradedQualifications_PointsGrades.ExtendedDataGridView1.SelectedRowIndex
                ID = UngradedQualifications_PointsGrades.ExtendedDataGridView1.SelectedRecordID
                LoadData(ID)
                btnCancel.Focus()
            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Compares each control with its snapshot field and returns True if any one differs.
    ''' </summary>
    Private Function HasDataChanged() As Boolean
        Dim m_HasDataChanged As Boolean = False

        If strGrade <> txtGrade.Text.ToString Then
            m_HasDataChanged = True
        End If

        ' An empty box counts as 0, and the text is compared numerically, so "2.50" against a
        ' loaded 2.5 counts as unchanged. Text that is not numeric cannot be converted here, which
        ' is why DataAction_Update validates before calling this.
        If decPoints <> IIf(Len(txtPoints.Text) = 0, 0, txtPoints.Text) Then
            m_HasDataChanged = True
        End If

        If intGradeNo <> IIf(Len(txtGradeNo.Text) = 0, 0, txtGradeNo.Text) Then
            m_HasDataChanged = True
        End If

        If blnViewOnWebSite <> chkViewOnWebsite.Checked Then
            m_HasDataChanged = True
        End If

        If blnObsolete <> chkObsolete.Checked Then
            m_HasDataChanged = True
        End If


        HasDataChanged = m_HasDataChanged

    End Function

    ''' <summary>
    ''' Returns an empty string when the input is acceptable, otherwise one message. The checks run
    ''' in order and each failure overwrites the message, so the last failing check wins. For
    ''' example, an empty Points box fails both the "must be entered" and the "numeric" test, and
    ''' the numeric message is the one returned.
    ''' </summary>
    Private Function ValidateData() As String
        Dim m_ValidateData As String = ""

        'VALIDATE 

        If String.IsNullOrWhiteSpace(txtGrade.Text.ToString) Then
            m_ValidateData = "A Grade must be entered."
        End If

        ' Grades of 101 characters or more are rejected here before they reach the VarChar
        ' parameter.
        If Len(txtGrade.Text.ToString) > 100 Then
            m_ValidateData = "The Grade is longer than 100 characters."
        End If


        If String.IsNullOrWhiteSpace(txtPoints.Text.ToString) Then
            m_ValidateData = "Points must be entered." & Chr(13) & Chr(10) & "e.g. P++ = 3, P+ = 2, P = 1, U = 0"
        End If

        If Not IsNumeric(txtPoints.Text) Then
            m_ValidateData = "The Points must be numeric." & Chr(13) & Chr(10) & "e.g. P++ = 3, P+ = 2, P = 1, U = 0"
        End If

        If String.IsNullOrWhiteSpace(txtGradeNo.Text.ToString) Then
            m_ValidateData = "GradeNo must be entered." & Chr(13) & Chr(10) & "The lowest Grade must have the highest GradeNo" & Chr(13) & Chr(10) & "e.g. U = 4, P++ = 3, P+ = 2, P = 1"
        End If

        Dim val As String = txtGradeNo.Text
        Dim num As Integer = 1
        ' TryParse rejects decimals and values outside the Int32 range, so "2.5" or "3000000000"
        ' gives the integer message, and the parsed value is discarded.
        If Not Int32.TryParse(val, num) Then
            m_ValidateData = "The GradeNo must be an integer." & Chr(13) & Chr(10) & "e.g. U = 4, P++ = 3, P+ = 2, P = 1"
        End If

        If chkViewOnWebsite.Checked = False And chkViewOnWebsite.Checked = 1 Then
            m_ValidateData = "The View Checkbox must be ticked or unticked."
        End If

        If chkObsolete.Checked = False And chkObsolete.Checked = 1 Then
            m_ValidateData = "The Obsolete Checkbox must be ticked or unticked."
        End If

        ValidateData = m_ValidateData

    End Function

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Try
            Me.Close()
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Only a "No" answer to the prompt keeps the form open. Every other path, including the Catch,
    ''' re-enables the list form and sets its FormMode back to Edit, so it is not left disabled.
    ''' </summary>
    Private Sub Details_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        Try
            If Not m_DataSaved Then
                ' No prompt is shown when nothing differs from the loaded snapshot.
                If HasDataChanged() Then
                    Dim vbAnswer As Integer = MsgBox("Are you sure you wish to close?", vbQuestion + vbYesNo)
                    If vbAnswer = vbYes Then
                        UngradedQualifications_PointsGrades.Enabled = True
                        UngradedQualifications_PointsGrades.FormMode = FormMode.Edit
                    Else
                        e.Cancel = True
                    End If
                Else
                    UngradedQualifications_PointsGrades.Enabled = True
                    UngradedQualifications_PointsGrades.FormMode = FormMode.Edit
                End If
            Else
                UngradedQualifications_PointsGrades.Enabled = True
                UngradedQualifications_PointsGrades.FormMode = FormMode.Edit
            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
            UngradedQualifications_PointsGrades.Enabled = True
            UngradedQualifications_PointsGrades.FormMode = FormMode.Edit
        End Try
    End Sub

    ''' <summary>
    ''' While the screen showing Main.TabControl1 is the primary screen, the dialog's top-left
    ''' corner is held at x 30 or more and y 45 or more. For example, dragging it to (10, 100) puts
    ''' it at (30, 100).
    ''' </summary>
    Private Sub UngradedQualifications_PointsGrades_Details_Move(sender As Object, e As EventArgs) Handles Me.Move
        Try
            If Screen.FromControl(Main.TabControl1).Primary Then
                Dim NewX As Integer = Me.Location.X
                Dim NewY As Integer = Me.Location.Y
                'Prevent moving control off screen to the left or top
                If NewX < 30 Then
                    NewX = 30
                End If
                If NewY < 45 Then
                    NewY = 45
                End If
                Me.Location = New Point(NewX, NewY)
            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Saves any edit, then moves one record back in the list grid and loads it. On a validation or
    ''' database error it returns early and stays on the current record.
    ''' </summary>
    Private Sub btnBack_Click(sender As Object, e As EventArgs) Handles btnBack.Click
        Try
            ' The position is taken before saving, because the save refreshes the grid and can
            ' move the edited row.
            Dim LastSelectedPosition As Integer = UngradedQualifications_PointsGrades.ExtendedDataGridView1.GetRowIndex(ID)
            Dim SaveStatus As DataSaveStatus = DataAction_Update()
            If SaveStatus = DataSaveStatus.UserNotifiedOfDataSaveError Then
                Exit Sub
            ElseIf SaveStatus = DataSaveStatus.UserNotifiedOfDataHasBeenSaved Then
                TimerDisplay.Interval = 4000
                lblSaveInfo.Text = "The record was saved successfully"
                lblSaveInfo.Visible = True
                TimerDisplay.Enabled = True
                UngradedQualifications_PointsGrades.ExtendedDataGridView1.RefreshRow(LastSelectedPosition)
                ' If the refresh placed the saved record before its old position, MoveBackRecord
                ' gets False, otherwise True. For example, an edit that moves the row from index 5
                ' to index 2 takes the False branch.
                If UngradedQualifications_PointsGrades.ExtendedDataGridView1.GetRowIndex(ID) < LastSelectedPosition Then
                    UngradedQualifications_PointsGrades.ExtendedDataGridView1.MoveBackRecord(False)
                Else
                    UngradedQualifications_PointsGrades.ExtendedDataGridView1.MoveBackRecord(True)
                End If
                SelectedRowIndex = UngradedQualifications_PointsGrades.ExtendedDataGridView1.SelectedRowIndex
            ElseIf SaveStatus = DataSaveStatus.NoChangeNotMoved Then
                UngradedQualifications_PointsGrades.ExtendedDataGridView1.MoveBackRecord(True)
            End If

            ' Whatever branch ran, the record now selected in the grid becomes the one shown.
            ID = UngradedQualifications_PointsGrades.ExtendedDataGridView1.SelectedRecordID
            LoadData(ID)
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' The same as btnBack_Click, but moving forward. The False branch is taken when the saved
    ''' record now sits after its old position, e.g. moved from index 2 to index 5.
    ''' </summary>
    Private Sub btnNext_Click(sender As Object, e As EventArgs) Handles btnNext.Click
        Try
            Dim LastSelectedPosition As Integer = UngradedQualifications_PointsGrades.ExtendedDataGridView1.GetRowIndex(ID)
            Dim SaveStatus As DataSaveStatus = DataAction_Update()
            If SaveStatus = DataSaveStatus.UserNotifiedOfDataSaveError Then
                Exit Sub
            ElseIf SaveStatus = DataSaveStatus.UserNotifiedOfDataHasBeenSaved Then
                TimerDisplay.Interval = 4000
                lblSaveInfo.Text = "The record was saved successfully"
                lblSaveInfo.Visible = True
                TimerDisplay.Enabled = True
                UngradedQualifications_PointsGrades.ExtendedDataGridView1.RefreshRow(LastSelectedPosition)
                If UngradedQualifications_PointsGrades.ExtendedDataGridView1.GetRowIndex(ID) > LastSelectedPosition Then
                    UngradedQualifications_PointsGrades.ExtendedDataGridView1.MoveNextRecord(False)
                Else
                    UngradedQualifications_PointsGrades.ExtendedDataGridView1.MoveNextRecord(True)
                End If
                SelectedRowIndex = UngradedQualifications_PointsGrades.ExtendedDataGridView1.SelectedRowIndex
            ElseIf SaveStatus = DataSaveStatus.NoChangeNotMoved Then
                UngradedQualifications_PointsGrades.ExtendedDataGridView1.MoveNextRecord(True)
            End If

            ID = UngradedQualifications_PointsGrades.ExtendedDataGridView1.SelectedRecordID
            LoadData(ID)
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Inserts the controls' values and returns the new identity, or 0 when the connection check
    ''' fails or the insert throws. The caller treats 0 as "nothing saved".
    ''' </summary>
    Private Function InsertData() As Integer
        Dim DBCON As New DBConnectionString
        Dim DBCONstr As [String] = DBCON.DatabaseConnectionString
        If DBCON.ConnectionOK Then
            Try
                Using connection As New SqlConnection(DBCONstr)
                    ' SELECT SCOPE_IDENTITY() in the same batch returns the identity created by
                    ' this insert, which ExecuteScalar hands back as the single result.
                    Using command As New SqlCommand("INSERT UngradedQualifications_PointsGrades (Grade, Points, GradeNo, ViewOnWebsite, Obsolete) VALUES (@Grade, @Points, @GradeNo, @ViewOnWebsite, @Obsolete); SELECT SCOPE_IDENTITY()", connection)
                        command.Parameters.Add("@Grade", SqlDbType.VarChar)
                        command.Parameters("@Grade").Value = txtGrade.Text.ToString

                        command.Parameters.Add("@Points", SqlDbType.Decimal)
                        ' The raw text is sent and converted to decimal by SqlClient when the
                        ' command runs, which relies on ValidateData having already checked that
                        ' it is numeric.
                        command.Parameters("@Points").Value = txtPoints.Text

                        command.Parameters.Add("@GradeNo", SqlDbType.Int)
                        command.Parameters("@GradeNo").Value = txtGradeNo.Text

                        command.Parameters.Add("@ViewOnWebsite", SqlDbType.Bit)
                        command.Parameters("@ViewOnWebsite").Value = chkViewOnWebsite.Checked

                        command.Parameters.Add("@Obsolete", SqlDbType.Bit)
                        command.Parameters("@Obsolete").Value = chkObsolete.Checked

                        command.CommandType = CommandType.Text
                        connection.Open()
                        ' ExecuteScalar returns the identity as an object, and assigning it to the
                        ' Integer ID converts it.
                        ID = command.ExecuteScalar()
                        connection.Close()
                    End Using
                End Using
            Catch ex As Exception
                ErrMsgbox.Show("There was a problem saving the data to the database." & Chr(13) & Chr(10) & ex.Message, ex.StackTrace)
                ID = 0
            Finally
            End Try
        Else
            ID = 0
        End If

        InsertData = ID

    End Function

    ''' <summary>
    ''' Writes the controls' values to the row with the given ID. Success is reported only through
    ''' m_UpdateSaved, which is reset first so that a failed connection check or an exception leaves
    ''' it False.
    ''' </summary>
    Private Sub UpdateData(ByVal ID As Integer)
        m_UpdateSaved = False
        Dim DBCON As New DBConnectionString
        Dim DBCONstr As [String] = DBCON.DatabaseConnectionString
        If DBCON.ConnectionOK Then
            Try
                Using connection As New SqlConnection(DBCONstr)
                    Using command As New SqlCommand("UPDATE UngradedQualifications_PointsGrades SET Grade = @Grade, Points = @Points, GradeNo = @GradeNo, ViewOnWebsite = @ViewOnWebsite, Obsolete = @Obsolete WHERE ID = @ID", connection)
                        command.Parameters.Add("@ID", SqlDbType.Int)
                        command.Parameters("@ID").Value = ID

                        command.Parameters.Add("@Grade", SqlDbType.VarChar)
                        command.Parameters("@Grade").Value = txtGrade.Text.ToString

                        command.Parameters.Add("@Points", SqlDbType.Decimal)
                        command.Parameters("@Points").Value = txtPoints.Text

                        command.Parameters.Add("@GradeNo", SqlDbType.Int)
                        command.Parameters("@GradeNo").Value = txtGradeNo.Text

                        command.Parameters.Add("@ViewOnWebsite", SqlDbType.Bit)
                        command.Parameters("@ViewOnWebsite").Value = chkViewOnWebsite.Checked

                        command.Parameters.Add("@Obsolete", SqlDbType.Bit)
                        command.Parameters("@Obsolete").Value = chkObsolete.Checked

                        command.CommandType = CommandType.Text
                        connection.Open()
                        command.ExecuteNonQuery()
                        ' This is reached once ExecuteNonQuery returns without throwing, whether
                        ' or not a row matched the ID.
                        m_UpdateSaved = True
                        connection.Close()
                    End Using
                End Using
            Catch ex As Exception
                ErrMsgbox.Show("There was a problem saving the data to the database." & Chr(13) & Chr(10) & ex.Message, ex.StackTrace)
            Finally
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Reads the row into the snapshot fields, then copies them to the controls. Read errors are
    ''' shown here, and the controls keep their current contents if no row has been read.
    ''' </summary>
    Private Sub LoadData(ByVal ID As Integer)
        Dim DBCON As New DBConnectionString
        Dim DBCONstr As [String] = DBCON.DatabaseConnectionString
        If DBCON.ConnectionOK Then
            Try
                Using connection As New SqlConnection(DBCONstr)
                    Using command As New SqlCommand("SELECT * FROM UngradedQualifications_PointsGrades WHERE ID = @ID", connection)
                        command.Parameters.Add("@ID", SqlDbType.Int)
                        command.Parameters("@ID").Value = ID
                        command.CommandType = CommandType.Text
                        connection.Open()
                        Dim reader As SqlDataReader = command.ExecuteReader()
                        ' If more than one row came back, the last one read would win.
                        While reader.Read()
                            strGrade = reader("Grade").ToString
                            decPoints = CDec(reader("Points"))
                            intGradeNo = CInt(reader("GradeNo"))
                            blnViewOnWebSite = CBool(reader("ViewOnWebSite"))
                            blnObsolete = CBool(reader("Obsolete"))
                            intID = CInt(reader("ID"))
                        End While
                        connection.Close()
                    End Using
                End Using
            Catch ex As Exception
                ErrMsgbox.Show("The record could not be read from the database." & Chr(13) & Chr(10) & ex.Message, ex.StackTrace)
            Finally
            End Try
        End If

        ' intID is only written when a row is read, so this check skips filling the controls when
        ' nothing was read.
        If intID > 0 Then
            txtGrade.Text = IIf(String.IsNullOrWhiteSpace(strGrade), "", strGrade)
            txtPoints.Text = decPoints
            txtGradeNo.Text = intGradeNo
            chkViewOnWebsite.Checked = blnViewOnWebSite
            chkObsolete.Checked = blnObsolete
        End If

    End Sub

    ''' <summary>
    ''' On success it re-enables the list, clears the inputs in add mode and marks the data saved
    ''' before closing, so the Closing prompt is skipped. On failure the form stays open.
    ''' </summary>
    Private Sub btnSaveandClose_Click(sender As Object, e As EventArgs) Handles btnSaveandClose.Click
        Try
            Dim SaveStatus As Boolean = SaveData()
            If SaveStatus Then
                UngradedQualifications_PointsGrades.Enabled = True
                UngradedQualifications_PointsGrades.FormMode = FormMode.Edit
                If DataAction = FormMode.AddNew Then
                    txtGrade.Text = ""
                    txtPoints.Text = ""
                    txtGradeNo.Text = ""
                    chkViewOnWebsite.Checked = False
                    chkObsolete.Checked = False
                End If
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
    ''' Inserts the record and keeps the dialog open with empty inputs for the next entry.
    ''' DataAction stays AddNew, so a later Save and Close inserts again.
    ''' </summary>
    Private Sub btnAddAnother_Click(sender As Object, e As EventArgs) Handles btnAddAnother.Click
        Try

            If ValidateData() = "" Then
                ID = InsertData()
                ' A zero ID means InsertData failed and has already shown its error, so the inputs
                ' are kept for another try.
                If ID > 0 Then
                    'Populate the datagrid view and refresh it
                    UngradedQualifications_PointsGrades.ExtendedDataGridView1.RefreshGrid()
                    ' The grid is refreshed before the new ID is selected, so the new row is
                    ' present to select.
                    UngradedQualifications_PointsGrades.ExtendedDataGridView1.SelectRecord(ID)
                    txtGrade.Text = ""
                    txtPoints.Text = ""
                    txtGradeNo.Text = ""
                    chkViewOnWebsite.Checked = False
                    chkObsolete.Checked = False
                    TimerDisplay.Interval = 4000
                    lblSaveInfo.Text = "The record was saved successfully"
                    lblSaveInfo.Visible = True
                    TimerDisplay.Enabled = True
                End If
            Else
                MsgBox(ValidateData())
            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Runs an insert or an edit-save according to DataAction and returns True when the caller may
    ''' close the form.
    ''' </summary>
    Private Function SaveData() As Boolean
        SaveData = False
        ' Any other value saves nothing and returns False.
        Select Case DataAction
            Case FormMode.AddNew
                If ValidateData() = "" Then
                    ID = InsertData()
                    If ID > 0 Then
                        'Populate the datagrid view and refresh it
                        UngradedQualifications_PointsGrades.ExtendedDataGridView1.RefreshGrid()
                        UngradedQualifications_PointsGrades.ExtendedDataGridView1.SelectRecord(ID)
                        SaveData = True

                        ' The success message goes on the list form's label, because Save and
                        ' Close shuts this dialog. MainFormTimerDisplay hides that label again
                        ' after 4 seconds.
                        MainFormTimerDisplay.Interval = 4000
                        UngradedQualifications_PointsGrades.lblSaveInfo.Text = "The record was saved successfully"
                        UngradedQualifications_PointsGrades.lblSaveInfo.Visible = True
                        MainFormTimerDisplay.Enabled = True
                    End If
                Else
                    MsgBox(ValidateData())
                End If
            Case FormMode.Edit
                Dim returnValue As Integer = DataAction_Update
                ' UserNotifiedOfDataHasBeenSaved and NoChangeNotMoved both count as success, and
                ' only UserNotifiedOfDataHasBeenSaved puts the saved message on the list.
                If returnValue = DataSaveStatus.UserNotifiedOfDataHasBeenSaved Or returnValue = DataSaveStatus.NoChangeNotMoved Then
                    SaveData = True
                    If returnValue = DataSaveStatus.UserNotifiedOfDataHasBeenSaved Then
                        MainFormTimerDisplay.Interval = 4000
                        UngradedQualifications_PointsGrades.lblSaveInfo.Text = "The record was saved successfully"
                        UngradedQualifications_PointsGrades.lblSaveInfo.Visible = True
                        MainFormTimerDisplay.Enabled = True
                    End If
                Else
                    SaveData = False
                End If
        End Select
        ' Once the grid is empty there is nothing left to navigate or save, so the action buttons
        ' are disabled.
        If UngradedQualifications_PointsGrades.ExtendedDataGridView1.RowCount = 0 Then
            btnBack.Enabled = False
            btnNext.Enabled = False
            btnSaveandClose.Enabled = False
            btnAddAnother.Enabled = False
        End If

    End Function

    ''' <summary>
    ''' Returns NoChangeNotMoved when the input is valid but matches the loaded values, and nothing
    ''' is written then. UpdateData shows its own database errors, and a failed update yields
    ''' UserNotifiedOfDataSaveError instead of UserNotifiedOfDataHasBeenSaved.
    ''' </summary>
    Private Function DataAction_Update() As Integer
        ' Starts as NoChangeNotMoved, which is returned when the input is valid but HasDataChanged
        ' finds nothing to write.
        Dim returnValue As Integer = DataSaveStatus.NoChangeNotMoved

        If ValidateData() = "" Then
            If HasDataChanged() Then
                UpdateData(ID)
                ' The grid is refreshed and the record reselected even when the update failed, so
                ' the list reflects what the database now holds.
                UngradedQualifications_PointsGrades.ExtendedDataGridView1.RefreshGrid()
                UngradedQualifications_PointsGrades.ExtendedDataGridView1.SelectRecord(ID)
                ' Set to the error value first, then raised to saved only if UpdateData set
                ' m_UpdateSaved.
                returnValue = DataSaveStatus.UserNotifiedOfDataSaveError
                If m_UpdateSaved Then
                    returnValue = DataSaveStatus.UserNotifiedOfDataHasBeenSaved
                End If
                If UngradedQualifications_PointsGrades.ExtendedDataGridView1.RowCount = 0 Then
                    btnBack.Enabled = False
                    btnNext.Enabled = False
                    btnSaveandClose.Enabled = False
                    btnAddAnother.Enabled = False
                End If
            End If
        Else
            MsgBox(ValidateData())
            returnValue = DataSaveStatus.UserNotifiedOfDataSaveError
        End If

        DataAction_Update = returnValue

    End Function


    ''' <summary>
    ''' One-shot timer: the Tick handler disables it, so lblSaveInfo is hidden once per save, after
    ''' the 4000 ms interval set by the caller.
    ''' </summary>
    Friend WithEvents TimerDisplay As New Timer

    Private Sub TimerDisplay_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles TimerDisplay.Tick
        TimerDisplay.Enabled = False
        lblSaveInfo.Visible = False
    End Sub
    ''' <summary>
    ''' Same one-shot pattern as TimerDisplay, but it hides the list form's lblSaveInfo after a save
    ''' made by SaveData.
    ''' </summary>
    Friend WithEvents MainFormTimerDisplay As New Timer

    Private Sub MainFormTimerDisplay_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles MainFormTimerDisplay.Tick
        MainFormTimerDisplay.Enabled = False
        UngradedQualifications_PointsGrades.lblSaveInfo.Visible = False

    End Sub
    Private Enum FormMode
        AddNew = 1
        Edit = 2
    End Enum
    ''' <summary>
    ''' DataAction_Update returns only UserNotifiedOfDataSaveError, UserNotifiedOfDataHasBeenSaved
    ''' or NoChangeNotMoved, and the callers compare against these values by number.
    ''' </summary>
    Private Enum DataSaveStatus
        UserNotifiedOfDataSaveError = 1
        UserNotifiedOfError = 2
        UserNotifiedOfDataHasBeenSaved = 3
        NoChangeNotMoved = 4
    End Enum
End Class
