Imports System.Data.SqlClient

''' <summary>
''' Details window for one effort grade. It adds records when the list's FormMode is 1 and otherwise
''' edits the list's selected record.
''' </summary>
Public Class InYearGradeEffort_Details

    'Current record
    Private m_ExtendedDataGridSelectedValue As Integer = 0 'Needed to work with the DataGrid control. e.g. may change from database ID to a string.
    Private SelectedRowIndex As Integer 'The current highlighted item on the datagrid
    Private ID As Integer 'Current ID
    ''' <summary>
    ''' strDescription, blnObsolete and strOrderBy hold the values last read by LoadData.
    ''' HasDataChanged compares the controls against them, so in add mode any typed text counts as a
    ''' change.
    ''' </summary>
    Private strDescription As String = ""
    Private blnObsolete As Boolean = False
    Private strOrderBy = ""
    Private intID As Integer = 0
    ''' <summary>
    ''' 1 means insert, 2 means update and 3 means view. SaveData does nothing for 3.
    ''' </summary>
    Private DataAction As Integer 'To set whether the data should be loaded or a new record (add mode)
    Private m_DataSaved As Boolean = False
    Private m_UpdateFailed As Boolean = False 'Set by UpdateData when the database update does not complete.


    'Task - Load the Details form, populate the form with the currently selected record
    Private Sub InYearGradeEffort_Details_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' The form is shown first because Focus has no effect on a control that is not yet
            ' visible.
            Me.Show()
            If InYearGradeEffort.FormMode = Enums.FormMode.NewForm Then
                DataAction = Enums.DataAction.INSERT
                btnBack.Visible = False : btnNext.Visible = False
                txtDescription.Focus()
            Else
                DataAction = Enums.DataAction.UPDATE
                btnAddAnother.Visible = False : SelectedRowIndex = InYearGradeEffort.ExtendedDataGridView1.SelectedRowIndex
                ID = InYearGradeEffort.ExtendedDataGridView1.SelectedRecordID : LoadData(ID) : btnCancel.Focus()
            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub


    'Task - Record function to check whether any data has changed
    Private Function HasDataChanged() As Boolean
        Dim DataHasChanged As Boolean = False
        If strDescription <> txtDescription.Text.ToString Then DataHasChanged = True
        If blnObsolete <> chkObsolete.Checked Then DataHasChanged = True
        If strOrderBy <> txtOrderBy.Text.ToString Then DataHasChanged = True
        Return DataHasChanged
    End Function


    'Task - Record function to check whether data is valid
    'NOTE: ONLY INCLUDE MANDATORY FIELDS IN THIS VALIDATION. ENSURE FIELD WIDTHS MATCH THOSE INSERTED INTO THE FORM
    Private Function ValidateData() As String
        ValidateData = ""
        ' Every check runs, and each failure overwrites the earlier message, so only the last
        ' failing check is reported. For example, an empty Order By fails the numeric check and
        ' then the "must be entered" check, so the user sees "Order By must be entered." An empty
        ' string means the data is valid.
        If String.IsNullOrWhiteSpace(txtDescription.Text.ToString) Then ValidateData = "A Grade must be entered."
        If Len(txtDescription.Text.ToString) > 100 Then ValidateData = "The Grade is longer than 100 characters."
        If Not Integer.TryParse(txtOrderBy.Text.ToString, Nothing) Then ValidateData = "Order By must be numeric."
        If String.IsNullOrWhiteSpace(txtOrderBy.Text.ToString) Then ValidateData = "Order By must be entered."
        If chkObsolete.Checked = False And chkObsolete.Checked = True Then ValidateData = "The Checkbox must be ticked or unticked."
    End Function


    'Task - Handle the click event if the user clicks the Cancel button
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Try
            Me.Close()
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub


    'Task - Code to run when the form is closing
    Private Sub Details_Closing(sender As Object, e As ComponentModel.CancelEventArgs) Handles Me.Closing
        Try
            ' The list is re-enabled and returned to FormMode 2 on every path that lets the close
            ' go ahead. When the user answers No, the list stays disabled and this window stays
            ' open.
            If Not m_DataSaved Then
                If HasDataChanged() Then
                    If MsgBox("Are you sure you wish to close?", MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                        InYearGradeEffort.Enabled = True : InYearGradeEffort.FormMode = Enums.FormMode.EditForm 'Not in edit mode, so reset form to readonly.
                    Else
                        e.Cancel = True
                    End If
                Else : InYearGradeEffort.Enabled = True : InYearGradeEffort.FormMode = Enums.FormMode.EditForm 'Not in edit mode, so reset form to readonly.
                End If
            Else : InYearGradeEffort.Enabled = True : InYearGradeEffort.FormMode = Enums.FormMode.EditForm 'Not in edit mode, so reset form to readonly.
            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    'KEEP THE FORM ON THE CORRECT MONITOR AND RESET IF NECESSARY
    Private Sub InYearGradeEffort_Details_Move(sender As Object, e As EventArgs) Handles Me.Move
        Try
            ' This applies only when the main tab control is on the primary screen. Setting
            ' Location raises Move again, but the new values already meet the limits, so the
            ' handler does not loop.
            If Screen.FromControl(Main.TabControl1).Primary Then
                Dim x, y As Integer
                x = Me.Location.X : y = Me.Location.Y
                If x < 30 Then x = 30
                If y < 45 Then y = 45
                Me.Location = New Point(x, y)
            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub


    'Task - Handle the click event if the user clicks the Back button
    Private Sub btnBack_Click(sender As Object, e As EventArgs) Handles btnBack.Click
        Try
            'Save start point
            Dim intStart As Integer = InYearGradeEffort.ExtendedDataGridView1.GetRowIndex(ID)
            Dim intResult As Integer = DataAction_Update()
            Select Case intResult
                Case Enums.DataAction_Update.NoUpdate_NoContinue 'Error
                    ' On a validation failure the window stays on the current record with the
                    ' user's edits intact.
                    Exit Sub
                Case Enums.DataAction_Update.Update_Continue 'Updated a record
                    TimerDisplay.Interval = 4000 : lblSaveInfo.Text = "The record was saved successfully" : lblSaveInfo.Visible = True : TimerDisplay.Enabled = True
                    InYearGradeEffort.ExtendedDataGridView1.RefreshRow(intStart)
                    If InYearGradeEffort.ExtendedDataGridView1.GetRowIndex(ID) < intStart Then 'Record has moved down
                        InYearGradeEffort.ExtendedDataGridView1.MoveBackRecord(False)
                    Else 'Record has moved up
                        InYearGradeEffort.ExtendedDataGridView1.MoveBackRecord(True)
                    End If
                    SelectedRowIndex = InYearGradeEffort.ExtendedDataGridView1.SelectedRowIndex
                Case Enums.DataAction_Update.NoUpdate_Continue 'No data has changed
                    InYearGradeEffort.ExtendedDataGridView1.MoveBackRecord(True)
            End Select
            'Refresh fields
            ID = InYearGradeEffort.ExtendedDataGridView1.SelectedRecordID : LoadData(ID)
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub


    'Task - Handle the click event if the user clicks the Next button
    Private Sub btnNext_Click(sender As Object, e As EventArgs) Handles btnNext.Click
        Try
            'Save start location so that we can determine if the record has moved up or down.
            Dim intStart As Integer = InYearGradeEffort.ExtendedDataGridView1.GetRowIndex(ID)
            Dim intResult As Integer = DataAction_Update()
            Select Case intResult
                Case Enums.DataAction_Update.NoUpdate_NoContinue 'Error
                    Exit Sub
                Case Enums.DataAction_Update.Update_Continue 'Updated a record
                    TimerDisplay.Interval = 4000 : lblSaveInfo.Text = "The record was saved successfully" : lblSaveInfo.Visible = True : TimerDisplay.Enabled = True
                    InYearGradeEffort.ExtendedDataGridView1.RefreshRow(intStart)
                    If InYearGradeEffort.ExtendedDataGridView1.GetRowIndex(ID) > intStart Then 'Record has moved down
                        InYearGradeEffort.ExtendedDataGridView1.MoveNextRecord(False)
                    Else 'Record has moved up
                        InYearGradeEffort.ExtendedDataGridView1.MoveNextRecord(True)
                    End If
                    SelectedRowIndex = InYearGradeEffort.ExtendedDataGridView1.SelectedRowIndex
                Case Enums.DataAction_Update.NoUpdate_Continue 'No data has changed
                    InYearGradeEffort.ExtendedDataGridView1.MoveNextRecord(True)
            End Select
            'Refresh fields
            ID = InYearGradeEffort.ExtendedDataGridView1.SelectedRecordID : LoadData(ID)
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub


    'Task - Save new record to database
    Private Function InsertData() As Integer 'Function to add new record to the database. Returns the new record's unique ID number.
        'Step 1 - Declare variables
        Dim connectionstring As New DBConnectionString
        Dim connString As String
        'Step 2 - Initialise variables
        connString = connectionstring.DatabaseConnectionString
        If connectionstring.ConnectionOK Then
            Try
                'Step 3 - Insert data
                Using Conn As New SqlConnection(connString)
                    ' SCOPE_IDENTITY returns the identity created by this INSERT, which
                    ' ExecuteScalar hands back as the new ID.
                    Using cmd As New SqlCommand("INSERT InYearGradeEffort (Description, OrderBY, Obsolete) VALUES (@Description, @OrderBy, @Obsolete); SELECT SCOPE_IDENTITY()", Conn)
                        cmd.Parameters.Add("@Description", SqlDbType.VarChar)
                        cmd.Parameters("@Description").Value = txtDescription.Text.ToString
                        cmd.Parameters.Add("@OrderBy", SqlDbType.Int)
                        ' The text is converted to Int only when the command runs, so ValidateData
                        ' must pass before this is called.
                        cmd.Parameters("@OrderBy").Value = txtOrderBy.Text
                        cmd.Parameters.Add("@Obsolete", SqlDbType.Bit)
                        cmd.Parameters("@Obsolete").Value = chkObsolete.Checked
                        cmd.CommandType = CommandType.Text
                        Conn.Open()
                        ID = cmd.ExecuteScalar() 'Capture unique ID of record just saved
                        Conn.Close()
                    End Using
                End Using
            Catch ex As Exception
                ErrMsgbox.Show("There was a problem saving the data to the database." & vbNewLine & ex.Message, ex.StackTrace)
                ' Callers treat 0 as "not saved" and test for ID > 0.
                ID = 0
            Finally
            End Try
        Else
            ID = 0
        End If
        ' If the connection check fails, no insert runs and 0 is returned.
        Return ID
    End Function


    'Task - Update record on the database
    Private Sub UpdateData(ByVal ID As Integer)
        Dim connectionstring As New DBConnectionString
        Dim connString As String
        connString = connectionstring.DatabaseConnectionString
        If connectionstring.ConnectionOK Then
            Try
                Using Conn As New SqlConnection(connString)
                    Using cmd As New SqlCommand("UPDATE InYearGradeEffort SET Description = @Description, OrderBy = @OrderBy, Obsolete = @Obsolete WHERE ID = @ID", Conn)
                        cmd.Parameters.Add("@ID", SqlDbType.Int)
                        cmd.Parameters("@ID").Value = ID
                        cmd.Parameters.Add("@Description", SqlDbType.VarChar)
                        cmd.Parameters("@Description").Value = txtDescription.Text.ToString
                        cmd.Parameters.Add("@OrderBy", SqlDbType.Int)
                        ' The text is converted to Int only when the command runs, so ValidateData
                        ' must pass before this is called.
                        cmd.Parameters("@OrderBy").Value = txtOrderBy.Text
                        cmd.Parameters.Add("@Obsolete", SqlDbType.Bit)
                        cmd.Parameters("@Obsolete").Value = chkObsolete.Checked
                        cmd.CommandType = CommandType.Text

                        Conn.Open()
                        cmd.ExecuteNonQuery()
                        Conn.Close()
                    End Using
                End Using
            Catch ex As Exception
                ' The error is shown here, and the flag tells the caller that the update
                ' did not succeed.
                ErrMsgbox.Show("There was a problem saving the data to the database." & vbNewLine & ex.Message, ex.StackTrace)
                m_UpdateFailed = True
            Finally
            End Try
        Else
            m_UpdateFailed = True
        End If
    End Sub


    'Task - Load data on the database to the form
    Private Sub LoadData(ByVal ID As Integer)
        'Step 1 - Declare variable
        Dim ConnectionString As New DBConnectionString 'New blank variable for the connection string
        Dim _connString As String 'Variable to hold the database connection string
        'Step 2 - Initialise variable
        _connString = ConnectionString.DatabaseConnectionString 'Pass connection string to Global class function and capture resulting connection string
        If ConnectionString.ConnectionOK Then 'Check whether we can connect to the database
            Try 'Stop system default error display and let us define the message that appears
                'Read data from InYearGradeEffort and populate the controls
                Using _connection As New SqlConnection(_connString) 'Create the connection
                    Using _command As New SqlCommand("SELECT * FROM InYearGradeEffort WHERE ID = @ID", _connection) 'Define the statement
                        _command.Parameters.Add("@ID", SqlDbType.Int) : _command.Parameters("@ID").Value = ID
                        _command.CommandType = CommandType.Text 'Select the command type
                        _connection.Open() 'Open connection
                        Dim _datareader As SqlDataReader = _command.ExecuteReader 'Execute the command and assign the result set to variable
                        ' ID is the key, so at most one row is expected. If no row is read, the
                        ' loaded values keep their previous contents.
                        While _datareader.Read 'While we have a record to process
                            strDescription = _datareader.Item("Description").ToString : strOrderBy = _datareader.Item("OrderBy").ToString
                            blnObsolete = _datareader.Item("Obsolete") : intID = _datareader.Item("ID") 'Get values for data
                        End While
                        _connection.Close()
                    End Using
                End Using
            Catch ex As Exception
                ErrMsgbox.Show("The record could not be read from the database." & vbNewLine & ex.Message, ex.StackTrace)
            Finally
            End Try
        End If
        ' The controls are overwritten only once some record has been read.
        If intID > 0 Then 'Populate fields with captured information if we have an ID
            txtDescription.Text = IIf(String.IsNullOrWhiteSpace(strDescription), "", strDescription)
            txtOrderBy.Text = IIf(String.IsNullOrWhiteSpace(strOrderBy), "", strOrderBy)
            chkObsolete.Checked = blnObsolete
        End If
    End Sub


    'Task - Handle case where the user clicks the Save and Close button
    Private Sub btnSaveandClose_Click(sender As Object, e As EventArgs) Handles btnSaveandClose.Click
        Try
            If SaveData() Then
                InYearGradeEffort.Enabled = True : InYearGradeEffort.FormMode = Enums.FormMode.EditForm 'Not in edit mode, so reset form to readonly.
                ' Clearing the fields also makes HasDataChanged false for the closing check.
                If DataAction = Enums.DataAction.INSERT Then 'User was inserting a record, so reset the fields
                    txtDescription.Text = ""
                    txtOrderBy.Text = ""
                    chkObsolete.Checked = False
                End If
                ' This must be set before Me.Close. In update mode the loaded values are not
                ' refreshed after saving, so without this flag the closing handler would see a
                ' change and ask for confirmation.
                m_DataSaved = True
                Me.Close()
            Else
                m_DataSaved = False
            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub


    'Task - Handle case where the user clicks the Add Another button
    Private Sub btnAddAnother_Click(sender As Object, e As EventArgs) Handles btnAddAnother.Click
        Try
            If ValidateData() = "" Then
                ' The window stays in add mode for the next entry. Order By is kept, while
                ' Description and Obsolete are cleared.
                ID = InsertData()
                If ID > 0 Then 'New record
                    InYearGradeEffort.ExtendedDataGridView1.RefreshGrid() : InYearGradeEffort.ExtendedDataGridView1.SelectRecord(ID) : txtDescription.Text = "" : chkObsolete.Checked = False
                    TimerDisplay.Interval = 4000 : lblSaveInfo.Text = "The record was saved successfully" : lblSaveInfo.Visible = True : TimerDisplay.Enabled = True
                End If
            Else : MsgBox(ValidateData()) 'Display the next error message upon failed validation
            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub


    'Task - Record function to save data
    Private Function SaveData() As Boolean
        'WARNING WARNING WARNING - INSERT / UPDATE FUNCTIONS ARE SEPARATED BECAUSE AN INSERT SHOULD SELECT / SHOW THE NEW RECORD ; WHEREAS AN UPDATE OF AN OLD RECORD REMAINS CURRENTLY SELECTED.
        'Step 1 - High level logic
        SaveData = False
        Select Case DataAction
            Case Enums.DataAction.INSERT 'Insert
                If ValidateData() = "" Then
                    ID = InsertData()
                    If ID > 0 Then 'We have a new record
                        InYearGradeEffort.ExtendedDataGridView1.RefreshGrid() : InYearGradeEffort.ExtendedDataGridView1.SelectRecord(ID) : SaveData = True
                        MainFormTimerDisplay.Interval = 4000 : InYearGradeEffort.lblSaveInfo.Text = "The record was saved successfully" : InYearGradeEffort.lblSaveInfo.Visible = True : MainFormTimerDisplay.Enabled = True
                    End If
                Else : MsgBox(ValidateData())
                End If
            Case Enums.DataAction.UPDATE 'Update
                Dim intResult As Integer = DataAction_Update()
                If intResult = Enums.DataAction_Update.Update_Continue Or intResult = Enums.DataAction_Update.NoUpdate_Continue Then
                    ' In a single-line If, every colon-separated statement after Then is
                    ' conditional, so the parent's message shows only when a record was actually
                    ' updated.
                    SaveData = True : If intResult = Enums.DataAction_Update.Update_Continue Then MainFormTimerDisplay.Interval = 4000 : InYearGradeEffort.lblSaveInfo.Text = "The record was saved successfully" : InYearGradeEffort.lblSaveInfo.Visible = True : MainFormTimerDisplay.Enabled = True
                Else
                    SaveData = False
                End If
            Case 3 'View
        End Select
        ' When the grid is empty, the navigation and save buttons are disabled.
        If InYearGradeEffort.ExtendedDataGridView1.RowCount = 0 Then
            btnBack.Enabled = False : btnNext.Enabled = False : btnAddAnother.Enabled = False : btnSaveandClose.Enabled = False
        End If
    End Function


    'Task - Refactoring function to save any updates if required
    Private Function DataAction_Update() As Integer
        'Possible return values:
        ' - 1 - Error
        ' - 3 - We updated a record
        ' - 4 - No data had changed
        Dim intOrialResult As Integer = Enums.DataAction_Update.NoUpdate_Continue
        ' Validation runs before the change check, so invalid input is reported even when nothing
        ' was edited.
        If ValidateData() = "" Then
            If HasDataChanged() Then
                m_UpdateFailed = False : UpdateData(ID)
                If m_UpdateFailed Then Return Enums.DataAction_Update.NoUpdate_NoContinue
                InYearGradeEffort.ExtendedDataGridView1.RefreshGrid() : InYearGradeEffort.ExtendedDataGridView1.SelectRecord(ID) : intOrialResult = -1 : intOrialResult = Enums.DataAction_Update.Update_Continue
                If InYearGradeEffort.ExtendedDataGridView1.RowCount = 0 Then 'Empty table, so set flag to disable buttons.
                    btnBack.Enabled = False : btnNext.Enabled = False : btnAddAnother.Enabled = False : btnSaveandClose.Enabled = False
                End If
            End If
        Else : MsgBox(ValidateData()) : intOrialResult = Enums.DataAction_Update.NoUpdate_NoContinue
        End If
        ' The result is 4 when the data is valid and unchanged.
        Return intOrialResult
    End Function


    'Task - Timer to control the display of the 'data has saved' message
    Friend WithEvents TimerDisplay As New Timer
    ''' <summary>
    ''' The tick fires once: it disables the timer, so the message hides after the 4000 ms, or 4
    ''' second, interval.
    ''' </summary>
    Private Sub TimerDisplay_Tick(sender As Object, e As EventArgs) Handles TimerDisplay.Tick
        TimerDisplay.Enabled = False : lblSaveInfo.Visible = False
    End Sub
    Friend WithEvents MainFormTimerDisplay As New Timer
    ''' <summary>
    ''' This timer hides the confirmation on the list form after a save from this window.
    ''' </summary>
    Private Sub MainFormTimerDisplay_Tick(sender As Object, e As EventArgs) Handles MainFormTimerDisplay.Tick
        MainFormTimerDisplay.Enabled = False : InYearGradeEffort.lblSaveInfo.Visible = False
    End Sub
End Class
