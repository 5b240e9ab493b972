' Shows one SystemSettingFlag database row as a checkbox and a category label, writes the ticked
' state back as the row's Value, and steps back or forward through the rows of the
' SystemSettingFlag list form's grid. LoadData stores the Value it reads in blnSystemSettingFlag,
' and HasDataChanged compares the checkbox against that stored value. DataAction_Update validates,
' checks for a change, calls UpdateData, refreshes the grid and returns a code. Save, Back and
' Next each act on that code. Closing asks for confirmation when there are unsaved changes, and
' re-enables the list form when the close goes ahead.
Imports System.ComponentModel
Imports System.Data.SqlClient

Public Class SystemSettingFlag_Details

    ''' <summary>
    ''' Row index of the grid's selection, copied when the form loads and after each saved Back or
    ''' Next move.
    ''' </summary>
    Private SelectedRowIndex As Integer
    ''' <summary>
    ''' The record shown now; it is set from the grid's SelectedRecordID and used by LoadData,
    ''' UpdateData and the grid lookups.
    ''' </summary>
    Private ID As Integer
    ''' <summary>
    ''' The Value that LoadData last read; HasDataChanged treats it as the baseline for unsaved
    ''' edits.
    ''' </summary>
    Dim blnSystemSettingFlag As Boolean = False
    Dim strSettingName As String = ""
    Dim strCategory As String = ""
    Dim intID As Integer = 0
    ''' <summary>
    ''' Set True by btnSave_Click only after a successful save, so that Closing skips the
    ''' confirmation prompt.
    ''' </summary>
    Private m_DataSaved As Boolean = False

    Private Sub SystemSettingFlag_Details_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' Reads the list form's current grid selection, so that form must have a row selected
            ' before this form loads.
            SelectedRowIndex = SystemSettingFlag.ExtendedDataGridView1.SelectedRowIndex
            ID = SystemSettingFlag.ExtendedDataGridView1.SelectedRecordID
            LoadData(ID)
            Me.Show()
            chkSystemSettingFlag.Focus()

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub LoadData(ID As Integer)
        ' The fields are reset before the query. If no row matches, or the read fails before the
        ' ID column is read, intID stays 0 and the controls below are cleared.
        blnSystemSettingFlag = False
        strSettingName = ""
        strCategory = ""
        intID = 0


        Dim objConnectionString As New DBConnectionString
        Dim SQL As String
        Dim connectionString As String = objConnectionString.DatabaseConnectionString

        ' When the connection check fails the query is skipped, and the form shows the cleared,
        ' empty state.
        If objConnectionString.ConnectionOK Then

            Try
                Using SQLConnection As New SqlClient.SqlConnection(connectionString)
                    SQL = "SELECT * FROM SystemSettingFlag " & _
                               "WHERE ID = @ID"

                    Using SqlCmd As New SqlClient.SqlCommand(SQL, SQLConnection)

                        'Add Parameters here
                        SqlCmd.Parameters.Add("@ID", SqlDbType.Int)
                        SqlCmd.Parameters("@ID").Value = ID

                        SqlCmd.CommandType = CommandType.Text
                        SQLConnection.Open()
                        Dim Reader As SqlClient.SqlDataReader = SqlCmd.ExecuteReader()
                        While Reader.Read()

                            ' Value is read before ID. If Value is DBNull, the Boolean conversion
                            ' throws, the Catch shows the error, intID stays 0 and the controls
                            ' are cleared.
                            blnSystemSettingFlag = Reader("Value")
                            strSettingName = Reader("SettingName").ToString
                            intID = Reader("ID")
                            strCategory = Reader("Category").ToString

                        End While
                        SQLConnection.Close()
                    End Using

                End Using

            Catch ex As Exception
                ErrMsgbox.Show("The record could not be read from the database." & vbCrLf & ex.Message, ex.StackTrace)
            Finally

            End Try

        End If

        ' The controls are filled once a row with a positive ID has been read, and cleared otherwise.
        If intID > 0 Then
            chkSystemSettingFlag.Checked = blnSystemSettingFlag
            chkSystemSettingFlag.Text = strSettingName
            lblCategory.Text = "Category: " & strCategory
        Else
            chkSystemSettingFlag.Checked = False
            chkSystemSettingFlag.Text = ""
            lblCategory.Text = ""
        End If

    End Sub

    ''' <summary>
    ''' An empty string means valid. Any text returned here is shown by DataAction_Update and stops
    ''' the save.
    ''' </summary>
    Private Function ValidateData() As String
        ValidateData = ""

        If Not chkSystemSettingFlag.Checked And chkSystemSettingFlag.Checked = True Then
                ValidateData &= "The Checkbox must be ticked or unticked."
        End If

        Return ValidateData
    End Function

    ''' <summary>
    ''' Only the checkbox is compared, because setting name and category are display-only here. For
    ''' example, a loaded False with the box now ticked gives True.
    ''' </summary>
    Private Function HasDataChanged() As Boolean
        HasDataChanged = False
        If blnSystemSettingFlag <> chkSystemSettingFlag.Checked Then
            HasDataChanged = True
        End If
        Return HasDataChanged
    End Function

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Try
            Me.Close()

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Unless a save just happened, changed data needs a Yes to close. Both Yes and the no-change
    ''' case re-enable the list form. No cancels the close, and the list form stays disabled.
    ''' </summary>
    Private Sub Details_Closing(sender As Object, e As CancelEventArgs) Handles MyBase.Closing

        Try
            If m_DataSaved = False Then
                If HasDataChanged() Then
                    If MsgBox("Are you sure you wish to close?", vbYesNo + vbQuestion) = MsgBoxResult.Yes Then
                        SystemSettingFlag.Enabled = True
                    Else
                        e.Cancel = True
                    End If
                Else
                    SystemSettingFlag.Enabled = True
                End If
            Else
                SystemSettingFlag.Enabled = True
            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try

    End Sub

    Private Sub SystemSettingFlag_Details_Move(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Move
        Try
            ' Clamping applies only when the screen holding Main.TabControl1 is primary. For
            ' example, a drag to (10, 20) snaps back to (30, 45).
            If Screen.FromControl(Main.TabControl1).Primary Then
                Dim x As Integer = Me.Location.X
                Dim y As Integer = Me.Location.Y

                If x < 30 Then x = 30
                If y < 45 Then y = 45

                Me.Location = New Point(x, y)
            End If

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub btnBack_Click(sender As Object, e As EventArgs) Handles btnBack.Click
        Try
            Dim intSelectedRowIndex As Integer
            Dim intDataAction As Integer = 0
            ' The row index is taken before the save, because DataAction_Update refreshes the grid
            ' and the record may move to another row.
            intSelectedRowIndex = SystemSettingFlag.ExtendedDataGridView1.GetRowIndex(ID)
            intDataAction = DataAction_Update()

            ' Jumping to ExitMod skips the reload, so an invalid or unsaved edit stays on screen.
            If intDataAction = Enums.DataAction_Update.NoUpdate_NoContinue Then GoTo ExitMod
            If intDataAction = Enums.DataAction_Update.Update_Continue Then
                TimerDisplay.Interval = 4000
                lblSaveInfo.Text = "The record was saved successfully"
                lblSaveInfo.Visible = True
                TimerDisplay.Enabled = True

                ' Refreshes the row at the record's position from before the save.
                SystemSettingFlag.ExtendedDataGridView1.RefreshRow(intSelectedRowIndex)
                ' GetRowIndex(ID) gives the record's row after the refresh. Comparing it with the row
                ' from before the save decides the flag passed to MoveBackRecord.
                If SystemSettingFlag.ExtendedDataGridView1.GetRowIndex(ID) < intSelectedRowIndex Then
                    SystemSettingFlag.ExtendedDataGridView1.MoveBackRecord(False) 'Update case passing True ensures that the record will be selected even if it has moved position
                Else
                    SystemSettingFlag.ExtendedDataGridView1.MoveBackRecord(True) 'Update case passing True ensures that the record will be selected even if it has moved position
                End If
                SelectedRowIndex = SystemSettingFlag.ExtendedDataGridView1.SelectedRowIndex
            ElseIf intDataAction = Enums.DataAction_Update.NoUpdate_Continue Then
                SystemSettingFlag.ExtendedDataGridView1.MoveBackRecord(True) 'When no changes have been made - passing True ensures that the record will be selected even if it has moved position

            End If
            ' Reloads whichever record the grid selected after the move. On the save path, the
            ' reload also resets the baseline used by HasDataChanged.
            ID = SystemSettingFlag.ExtendedDataGridView1.SelectedRecordID
            LoadData(ID)
ExitMod:
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub
    Private Sub btnNext_Click(sender As Object, e As EventArgs) Handles btnNext.Click

        Try
            Dim intSelectedRowIndex As Integer
            Dim intDataAction As Integer = 0
            ' Follows the same steps as btnBack_Click, but uses MoveNextRecord. False is passed
            ' when the saved record now sits on a later row than before.
            intSelectedRowIndex = SystemSettingFlag.ExtendedDataGridView1.GetRowIndex(ID)
            intDataAction = DataAction_Update()

            If intDataAction = Enums.DataAction_Update.NoUpdate_NoContinue Then GoTo ExitMod
            If intDataAction = Enums.DataAction_Update.Update_Continue Then
                TimerDisplay.Interval = 4000
                lblSaveInfo.Text = "The record was saved successfully"
                lblSaveInfo.Visible = True
                TimerDisplay.Enabled = True
                SystemSettingFlag.ExtendedDataGridView1.RefreshRow(intSelectedRowIndex)
                If SystemSettingFlag.ExtendedDataGridView1.GetRowIndex(ID) > intSelectedRowIndex Then
                    SystemSettingFlag.ExtendedDataGridView1.MoveNextRecord(False)
                Else
                    SystemSettingFlag.ExtendedDataGridView1.MoveNextRecord(True)
                End If
                SelectedRowIndex = SystemSettingFlag.ExtendedDataGridView1.SelectedRowIndex
            ElseIf intDataAction = Enums.DataAction_Update.NoUpdate_Continue Then
                SystemSettingFlag.ExtendedDataGridView1.MoveNextRecord(True) 'When no changes have been made - passing True ensures that the record will be selected even if it has moved position

            End If
            ID = SystemSettingFlag.ExtendedDataGridView1.SelectedRecordID
            LoadData(ID)
ExitMod:
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Writes only the Value column, taken from the checkbox, for the given ID. It returns False
    ''' when the connection check fails or the command throws. The affected-row count from
    ''' ExecuteNonQuery is not checked, so an ID that matches no row still returns True.
    ''' </summary>
    Private Function UpdateData(ID As Integer) As Boolean

        UpdateData = True
        Dim objConnectionString As New DBConnectionString
        Dim SQL As String
        Dim connectionString As String = objConnectionString.DatabaseConnectionString

        If objConnectionString.ConnectionOK Then

            Try
                Using SQLConnection As New SqlClient.SqlConnection(connectionString)
                    SQL = "UPDATE SystemSettingFlag SET Value = @Value " & _
                               "WHERE ID = @ID"

                    Using SqlCmd As New SqlClient.SqlCommand(SQL, SQLConnection)

                        'Add Parameters here
                        SqlCmd.Parameters.Add("@ID", SqlDbType.Int)
                        SqlCmd.Parameters("@ID").Value = ID

                        SqlCmd.Parameters.Add("@Value", SqlDbType.Bit)
                        SqlCmd.Parameters("@Value").Value = chkSystemSettingFlag.Checked

                        SqlCmd.CommandType = CommandType.Text
                        SQLConnection.Open()
                        SqlCmd.ExecuteNonQuery()
                        SQLConnection.Close()
                    End Using


                End Using
            Catch ex As Exception
                ErrMsgbox.Show("There was a problem saving the data to the database." & vbCrLf & ex.Message, ex.StackTrace)
                UpdateData = False
            Finally

            End Try

        Else
            UpdateData = False
        End If

        Return UpdateData

    End Function

    ''' <summary>
    ''' The form closes only when SaveData returns True. m_DataSaved is set before Close so that
    ''' Closing does not prompt.
    ''' </summary>
    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        Try
            Dim boolRetVal As Boolean

            boolRetVal = SaveData()

            If boolRetVal Then
                SystemSettingFlag.Enabled = True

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
    ''' Returns True for both an update and a no-change result, so Save with nothing changed still
    ''' closes the form. The success message goes on the list form's label because this form closes
    ''' straight afterwards.
    ''' </summary>
    Private Function SaveData() As Boolean
        SaveData = False

        Dim intDataAction As Integer = 0

        intDataAction = DataAction_Update()

        If intDataAction = Enums.DataAction_Update.Update_Continue Or intDataAction = Enums.DataAction_Update.NoUpdate_Continue Then
            SaveData = True
            If intDataAction = Enums.DataAction_Update.Update_Continue Then
                MainFormTimerDisplay.Interval = 4000
                SystemSettingFlag.lblSaveInfo.Text = "The record was saved successfully"
                SystemSettingFlag.lblSaveInfo.Visible = True
                MainFormTimerDisplay.Enabled = True

            End If
            ' With an empty grid there is nothing to navigate to or save, so the three buttons are
            ' disabled.
            If SystemSettingFlag.ExtendedDataGridView1.RowCount = 0 Then
                btnBack.Enabled = False
                btnNext.Enabled = False
                btnSave.Enabled = False
            End If
        Else
            SaveData = False
        End If

    End Function

    ''' <summary>
    ''' Return codes used by the callers: 4 means nothing changed, 3 means an update was attempted
    ''' and the grid refreshed, and 1 means the validation or save error message was shown.
    ''' </summary>
    Private Function DataAction_Update() As Integer

        ' This default is what a valid record with no change returns.
        DataAction_Update = Enums.DataAction_Update.NoUpdate_Continue

        If ValidateData() = "" Then 'Valid
            If HasDataChanged() Then
                ' UpdateData has already shown its error, so the grid is left unrefreshed and the
                ' caller is told to stop.
                If Not UpdateData(ID) Then Return Enums.DataAction_Update.NoUpdate_NoContinue
                ' A refresh can reorder the rows, so the saved record is selected again by its ID
                ' rather than by its position.
                SystemSettingFlag.ExtendedDataGridView1.RefreshGrid()
                SystemSettingFlag.ExtendedDataGridView1.SelectRecord(ID)
                DataAction_Update = Enums.DataAction_Update.Update_Continue
                If SystemSettingFlag.ExtendedDataGridView1.RowCount = 0 Then
                    btnBack.Enabled = False
                    btnNext.Enabled = False
                    btnSave.Enabled = False
                End If
            End If
        Else
            ' ValidateData runs again here to get the message text it built.
            MsgBox(ValidateData) '"They are changes but the record is not valid so prompt the user to  save or cancel the changes
            DataAction_Update = Enums.DataAction_Update.NoUpdate_NoContinue
        End If


        Return DataAction_Update
    End Function

    ''' <summary>
    ''' Hides this form's lblSaveInfo after a Back or Next save. The Tick handler disables the
    ''' timer, so the label hides once per save.
    ''' </summary>
    Friend WithEvents TimerDisplay As New System.Windows.Forms.Timer

    Private Sub TimerDisplay_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TimerDisplay.Tick
        TimerDisplay.Enabled = False
        Me.lblSaveInfo.Visible = False
    End Sub

    ''' <summary>
    ''' Does the same for the list form's lblSaveInfo after Save, once the 4000 ms interval set in
    ''' SaveData has passed.
    ''' </summary>
    Friend WithEvents MainFormTimerDisplay As New System.Windows.Forms.Timer

    Private Sub MainFormTimerDisplay_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles MainFormTimerDisplay.Tick
        MainFormTimerDisplay.Enabled = False
        SystemSettingFlag.lblSaveInfo.Visible = False
    End Sub

End Class
