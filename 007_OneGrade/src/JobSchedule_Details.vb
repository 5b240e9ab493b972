' Edits the schedule of one job: the record selected in the JobSchedule form's grid is read into a
' set of snapshot fields and shown in date, time and checkbox controls, and edits are written back
' with a parameterised UPDATE. Load, Back and Next all go through LoadData, which refreshes both
' the snapshot and the controls. HasDataChanged compares the two, and DataAction_Update uses that
' comparison to decide whether UpdateData runs. Back and Next save first and then move the grid's
' selection, Save saves and closes, and the Closing handler asks before dropping unsaved edits.
' The JobSchedule form's grid is shared state: this form reads its selected ID, refreshes it after
' a save and moves its selection.
Imports OneGrade
Imports System.Data.SqlClient
Imports System.ComponentModel
Imports ValnoRa


Namespace Global.OneGrade
''' <summary>
''' No connection stays open between calls; each read and write opens its own connection from
''' DBConnectionString and goes ahead only when ConnectionOK is True.
''' </summary>
Public Class JobSchedule_Details

    Private m_ExtendedDataGridSelectedValue As Integer = 0
    Private SelectedRowIndex As Integer

    ''' <summary>
    ''' Record ID taken from the grid's selection. LoadSchedule reads this record and UpdateData
    ''' writes to it, and Back and Next replace it after moving the selection.
    ''' </summary>
    Private ID As Integer = 0

    Private strJobScheduleID As String = ""
    Private blnVisible As Boolean
    Private strJobDescription As String = ""
    Private strJobType As String = ""
    ''' <summary>
    ''' Snapshot of the last loaded values, which HasDataChanged compares against the controls.
    ''' These defaults (today, and one year later for the end date) are replaced by each successful
    ''' read. The fields are not updated after a save, only on the next load.
    ''' </summary>
    Private dtStartDate As DateTime? = Today
    Private dtEndDate As DateTime? = DateAdd(DateInterval.Year, 1, Today)
    ''' <summary>
    ''' Filled from the same StartExecution column as dtStartDate; only its time of day is shown and
    ''' compared.
    ''' </summary>
    Private tmStartTime As DateTime ' Not Nullable
    Private intJobID As Integer = 0
    Private blnEnabled As Boolean = False
    Private blnMonday As Boolean = False
    Private blnTuesday As Boolean = False
    Private blnWednesday As Boolean = False
    Private blnThursday As Boolean = False
    Private blnFriday As Boolean = False
    Private blnSaturday As Boolean = False
    Private blnSunday As Boolean = False
    Private dtLastExecuted As DateTime? = Today
    Private strExecutionMessage As String = ""
    Private strImportDetails As String = ""

    ''' <summary>
    ''' ID of the row actually read. DataAction_Update writes nothing while it is 0.
    ''' </summary>
    Private intID As Integer = 0

    ''' <summary>
    ''' Set only by the Save button after a successful save, so Closing skips the unsaved-changes
    ''' prompt. This is needed because the snapshot fields still hold the pre-save values, and
    ''' HasDataChanged would otherwise keep reporting a change.
    ''' </summary>
    Private m_DataSaved As Boolean = False

    Private Sub UserDefinedFields_Details_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' Both values are taken from the JobSchedule grid as the form loads; ID decides which
            ' record is shown.
            SelectedRowIndex = JobSchedule.ExtendedDataGridView1.SelectedRowIndex
            ID = JobSchedule.ExtendedDataGridView1.SelectedRecordID

            LoadData(ID)

            Show()

        Catch ex As Exception : ErrMsgbox.Show(ex.Message, ex.StackTrace) : End Try
    End Sub

    Private Sub LoadData(ID As Integer)

        LoadSchedule(ID)
    End Sub

    Private Sub LoadSchedule(ID As Integer)

        ' Reset so that an empty or failed read cannot leave the previous record's ID in place.
        intID = 0

        Dim DBConnectionString = New DBConnectionString
        Dim strConnectionSQL As String = DBConnectionString.DatabaseConnectionString

        If DBConnectionString.ConnectionOK Then

            Try
                Using ConnectionSQL As New SqlConnection(strConnectionSQL)
                    ' For Import jobs the subquery builds a source description, such as "(CSV) "
                    ' followed by the file path for CSV imports, and a server, database and data
                    ' source text otherwise. For other job types it returns NULL, which becomes an
                    ' empty string below.
                    Using SelectSQL As New SqlCommand("SELECT JobSchedule.*, Job.JobType, Job.JobDescription,
                                                    (SELECT 
	                                                (CASE Import.ImportSource WHEN 'CSV' THEN '(' + Import.ImportSource + ') ' + Import.CSVFilePath  
	                                                ELSE '(' + Import.ImportSource + ') ' + ' Server:' + Import.ImportSource + ' DB:' + Import.DatabaseName + ' DataSource:' + Import.DataSource 
	                                                END) 
	                                                FROM Import WHERE Import.ID = Job.JobTypeRefID AND JobType = 'Import') AS ImportDetails
                                                FROM Job LEFT JOIN JobSchedule ON Job.ID = JobSchedule.JobID WHERE JobSchedule.ID = @ID", ConnectionSQL)
                        ' The ID is passed as a typed parameter rather than being concatenated
                        ' into the SQL text.
                        SelectSQL.Parameters.Add("@ID", SqlDbType.Int)
                        SelectSQL.Parameters("@ID").Value = ID

                        SelectSQL.CommandType = CommandType.Text

                        ConnectionSQL.Open()

                        Dim SqlReader As SqlDataReader = SelectSQL.ExecuteReader
                        ' The query filters on JobSchedule.ID, so the loop normally runs once; if
                        ' several rows came back, the last one read would overwrite the fields.
                        While SqlReader.Read()

                            strJobDescription = CType(SqlReader("JobDescription"), String)
                            strJobType = CType(SqlReader("JobType"), String)
                            dtStartDate = CType(SqlReader("StartExecution"), Date?)
                            ' DBNull.ToString() is an empty string, so a NULL StopExecution
                            ' becomes Nothing instead of failing the cast; LastExecuted below uses
                            ' the same pattern. StartExecution has no such guard, so a NULL there
                            ' throws and is reported by the Catch.
                            dtEndDate = CType(IIf(SqlReader("StopExecution").ToString() = "", Nothing, SqlReader("StopExecution")), Date?)
                            tmStartTime = CType(SqlReader("StartExecution"), DateTime)
                            intJobID = CType(SqlReader("JobID"), Integer)
                            blnEnabled = CType(SqlReader("Enabled"), Boolean)
                            blnMonday = CType(SqlReader("ExecuteMonday"), Boolean)
                            blnTuesday = CType(SqlReader("ExecuteTuesday"), Boolean)
                            blnWednesday = CType(SqlReader("ExecuteWednesday"), Boolean)
                            blnThursday = CType(SqlReader("ExecuteThursday"), Boolean)
                            blnFriday = CType(SqlReader("ExecuteFriday"), Boolean)
                            blnSaturday = CType(SqlReader("ExecuteSaturday"), Boolean)
                            blnSunday = CType(SqlReader("ExecuteSunday"), Boolean)
                            dtLastExecuted = CType(IIf(SqlReader("LastExecuted").ToString() = "", Nothing, SqlReader("LastExecuted")), Date?)
                            strExecutionMessage = CType(SqlReader("ExecutionMessage").ToString(), String)
                            strImportDetails = CType(SqlReader("ImportDetails").ToString(), String)

                            ' Assigned after every other column, so if any conversion above
                            ' throws, intID stays 0 and the controls are not filled.
                            intID = SqlReader("ID")

                        End While

                        ConnectionSQL.Close()

                    End Using
                End Using
            Catch ex As Exception
                ErrMsgbox.Show("There was a problem reading the JobSchedule data from the database." & vbNewLine & ex.Message, ex.StackTrace)
            Finally
            End Try


        End If

        ' intID is set only when a row was read, so the controls are filled only after a
        ' successful read; otherwise the job heading is cleared and DataAction_Update saves
        ' nothing.
        If intID > 0 Then
            lblJobDescription.Text = strJobType & " - " & strJobDescription
            txtStartDate.Text = dtStartDate.Value
            ' An unchecked end-date picker with a single-space custom format shows blank, standing
            ' for no end date. UpdateData saves NULL for it because of the Checked flag, not
            ' because of the displayed value.
            If Not IsNothing(dtEndDate) Then
                txtEndDate.Value = dtEndDate.Value
                txtEndDate.Checked = True
                Me.txtEndDate.CustomFormat = "dd/MM/yyyy"
            Else
                Me.txtEndDate.CustomFormat = " "
                Me.txtEndDate.Format = DateTimePickerFormat.Custom
                txtEndDate.Checked = False
            End If
            ' Only the time of day is shown here; the date part of StartExecution goes to
            ' txtStartDate.
            txtStartTime.Text = tmStartTime.ToShortTimeString()

            ChkEnabled.Checked = blnEnabled

            chkMonday.Checked = blnMonday
            chkTuesday.Checked = blnTuesday
            chkWednesday.Checked = blnWednesday
            chkThursday.Checked = blnThursday
            chkFriday.Checked = blnFriday
            chkSaturday.Checked = blnSaturday
            chkSunday.Checked = blnSunday

            If Not IsNothing(dtLastExecuted) Then
                ' ToString uses the current culture's date and time format.
                txtLastExecuted.Text = dtLastExecuted.ToString()
            Else
                txtLastExecuted.Text = ""
            End If

            txtExecutionMessage.Text = strExecutionMessage.ToString()
            txtImportDetails.Text = strImportDetails.ToString()
        Else
            lblJobDescription.Text = ""
        End If

    End Sub

    ''' <summary>
    ''' Returns the last message set, or an empty string. DataAction_Update treats an empty string
    ''' as valid and shows any other value in a message box.
    ''' </summary>
    Private Function ValidateData() As String

        Dim ValidationErrMsg As String = ""

        If ChkEnabled.Checked = False And ChkEnabled.Checked = True Then ValidationErrMsg = "The Enabled Checkbox must be ticked or unticked."

        If chkMonday.Checked = False And chkMonday.Checked = True Then ValidationErrMsg = "The Enabled Checkbox must be ticked or unticked."
        If chkTuesday.Checked = False And chkTuesday.Checked = True Then ValidationErrMsg = "The Enabled Checkbox must be ticked or unticked."
        If chkWednesday.Checked = False And chkWednesday.Checked = True Then ValidationErrMsg = "The Enabled Checkbox must be ticked or unticked."
        If chkThursday.Checked = False And chkThursday.Checked = True Then ValidationErrMsg = "The Enabled Checkbox must be ticked or unticked."
        If chkFriday.Checked = False And chkFriday.Checked = True Then ValidationErrMsg = "The Enabled Checkbox must be ticked or unticked."
        If chkSaturday.Checked = False And chkSaturday.Checked = True Then ValidationErrMsg = "The Enabled Checkbox must be ticked or unticked."
        If chkSunday.Checked = False And chkSunday.Checked = True Then ValidationErrMsg = "The Enabled Checkbox must be ticked or unticked."

        ValidateData = ValidationErrMsg

    End Function

    ''' <summary>
    ''' Returns True when any checkbox, the start date, the end date or the start time differs from
    ''' the snapshot. Each test only sets the flag, so all of them run and their order does not
    ''' matter.
    ''' </summary>
    Private Function HasDataChanged() As Boolean

        Dim blnHasDataChanged = False

        If blnEnabled <> ChkEnabled.Checked Then blnHasDataChanged = True
        If blnMonday <> chkMonday.Checked Then blnHasDataChanged = True
        If blnTuesday <> chkTuesday.Checked Then blnHasDataChanged = True
        If blnWednesday <> chkWednesday.Checked Then blnHasDataChanged = True
        If blnThursday <> chkThursday.Checked Then blnHasDataChanged = True
        If blnFriday <> chkFriday.Checked Then blnHasDataChanged = True
        If blnSaturday <> chkSaturday.Checked Then blnHasDataChanged = True
        If blnSunday <> chkSunday.Checked Then blnHasDataChanged = True

        ' With no stored start date, a checked picker counts as a change.
        If IsNothing(dtStartDate) Then
            If txtStartDate.Checked Then
                If Len(txtStartDate.Value.ToString()) > 0 Then blnHasDataChanged = True
            End If
        Else
            ' Both sides are reduced to the date alone, so only the calendar date is compared.
            If dtStartDate.Value.Date <> txtStartDate.Value.Date Then blnHasDataChanged = True
            ' Unchecking a picker that had a stored date is also a change, even when its date
            ' still matches.
            If Not txtStartDate.Checked Then blnHasDataChanged = True
        End If

        ' The end date follows the same rules. For example, a NULL StopExecution with the picker
        ' left unchecked is no change, while ticking the picker is.
        If IsNothing(dtEndDate) Then
            If txtEndDate.Checked Then
                If Len(txtEndDate.Value.ToString()) > 0 Then blnHasDataChanged = True
            End If
        Else
            If dtEndDate.Value.Date <> txtEndDate.Value.Date Then blnHasDataChanged = True
            If Not txtEndDate.Checked Then blnHasDataChanged = True
        End If

        If IsNothing(tmStartTime.TimeOfDay) Then
            If Len(txtStartTime.Value.TimeOfDay.ToString()) > 0 Then blnHasDataChanged = True
        Else
            ' Only the time of day is compared, so a different date part in the time picker is
            ' ignored.
            If tmStartTime.TimeOfDay <> txtStartTime.Value.TimeOfDay Then blnHasDataChanged = True
        End If

        HasDataChanged = blnHasDataChanged

    End Function

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click

        Try
            Me.Close()

        Catch ex As Exception : ErrMsgbox.Show(ex.Message, ex.StackTrace) : End Try
    End Sub

    ''' <summary>
    ''' Runs for every close, including the one started by Save. Each path that lets the close
    ''' continue re-enables the JobSchedule form, and answering No cancels the close so the edits
    ''' stay on screen.
    ''' </summary>
    Private Sub Details_Closing(sender As Object, e As CancelEventArgs) Handles MyBase.Closing

        Try
            If Not m_DataSaved Then

                If HasDataChanged() Then
                    If MsgBox("Are you sure you wish to close?", MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                        JobSchedule.Enabled = True
                    Else
                        e.Cancel = True
                    End If
                Else
                    JobSchedule.Enabled = True
                End If

            Else
                JobSchedule.Enabled = True
            End If

        Catch ex As Exception : ErrMsgbox.Show(ex.Message, ex.StackTrace) : End Try
    End Sub

    Private Sub JobSchedule_Details_Move(sender As Object, e As EventArgs) Handles MyBase.Move

        Try
            ' Clamping applies only when the main tab control is on the primary screen. For
            ' example, a move to (10, 100) becomes (30, 100).
            If Screen.FromControl(Main.TabControl1).Primary Then
                Dim x As Integer = Me.Location.X
                Dim y As Integer = Me.Location.Y
                'Check the limits and adjust
                If x < 30 Then x = 30
                If y < 45 Then y = 45
                Me.Location = New Drawing.Point(x, y)
            End If
        Catch ex As Exception : ErrMsgbox.Show(ex.Message, ex.StackTrace) : End Try

    End Sub

    Private Sub btnBack_Click(sender As Object, e As EventArgs) Handles btnBack.Click
        Try

            ' Captured before saving because DataAction_Update refreshes the grid, which can put
            ' the edited record on a different row.
            Dim intCurrentRowIndex = JobSchedule.ExtendedDataGridView1.GetRowIndex(ID)

            ' Any result other than 3 or 4 leaves the form on the current record.
            Dim Result As Integer = DataAction_Update()
            Select Case Result
                Case -1
                    Exit Sub ' Prevent losing unsaved data
                Case -2
                    Exit Sub ' Prevent losing unsaved data
                Case 0
                    Exit Sub ' Do Nothing
                Case 1
                    Exit Sub
                Case 2
                    Exit Sub ' Newly added record for saving but user opted not to save.
                Case 3
                    ' The save notice is shown on this form's label, and TimerDisplay hides it
                    ' after 4 seconds.
                    TimerDisplay.Interval = 4000
                    lblSaveInfo.Text = "The record was saved successfully"
                    lblSaveInfo.Visible = True
                    TimerDisplay.Enabled = True

                    JobSchedule.ExtendedDataGridView1.RefreshRow(intCurrentRowIndex)

                    ' The flag depends on where the saved record now sits. If it moved above its
                    ' old row, for example from row 5 to row 2, MoveBackRecord gets False;
                    ' otherwise it gets True.
                    If JobSchedule.ExtendedDataGridView1.GetRowIndex(ID) < intCurrentRowIndex Then
                        JobSchedule.ExtendedDataGridView1.MoveBackRecord(False)
                    Else
                        JobSchedule.ExtendedDataGridView1.MoveBackRecord(True)
                    End If

                    SelectedRowIndex = JobSchedule.ExtendedDataGridView1.SelectedRowIndex
                Case 4
                    ' Nothing was written, so the move happens without refreshing any row.
                    JobSchedule.ExtendedDataGridView1.MoveBackRecord(True)
            End Select

            ' Reloads from the grid's new selection, which also refreshes the snapshot used by
            ' HasDataChanged.
            ID = JobSchedule.ExtendedDataGridView1.SelectedRecordID

            LoadData(ID)

        Catch ex As Exception : ErrMsgbox.Show(ex.Message, ex.StackTrace) : End Try
    End Sub

    Private Sub btnNext_Click(sender As Object, e As EventArgs) Handles btnNext.Click
        Try

            ' Mirrors btnBack_Click, but moves forward with MoveNextRecord.
            Dim intCurrentRowIndex = JobSchedule.ExtendedDataGridView1.GetRowIndex(ID)

            Dim Result As Integer = DataAction_Update()
            Select Case Result
                Case -1
                    Exit Sub ' Prevent losing unsaved data
                Case -2
                    Exit Sub ' Prevent losing unsaved data
                Case 0
                    Exit Sub ' Do Nothing
                Case 1
                    Exit Sub
                Case 2
                    Exit Sub ' Newly added record for saving but user opted not to save.
                Case 3
                    TimerDisplay.Interval = 4000
                    lblSaveInfo.Text = "The record was saved successfully"
                    lblSaveInfo.Visible = True
                    TimerDisplay.Enabled = True

                    JobSchedule.ExtendedDataGridView1.RefreshRow(intCurrentRowIndex)

                    ' Here a record that moved below its old row, for example from row 2 to row 5,
                    ' passes False.
                    If JobSchedule.ExtendedDataGridView1.GetRowIndex(ID) > intCurrentRowIndex Then
                        JobSchedule.ExtendedDataGridView1.MoveNextRecord(False)
                    Else
                        JobSchedule.ExtendedDataGridView1.MoveNextRecord(True)
                    End If

                    SelectedRowIndex = JobSchedule.ExtendedDataGridView1.SelectedRowIndex
                Case 4
                    JobSchedule.ExtendedDataGridView1.MoveNextRecord(True)
            End Select

            ID = JobSchedule.ExtendedDataGridView1.SelectedRecordID

            LoadData(ID)

        Catch ex As Exception : ErrMsgbox.Show(ex.Message, ex.StackTrace) : End Try

    End Sub

    ''' <summary>
    ''' Writes the controls' values to the row with the given ID. Only the start, stop, day and
    ''' Enabled columns are written, so LastExecuted, ExecutionMessage and the import details stay
    ''' display-only.
    ''' </summary>
    Private Function UpdateData(ID As Integer) As Boolean

        ' Starts True and becomes False when the connection check fails or the update throws.
        UpdateData = True

        Dim DBConnectionString = New DBConnectionString
        Dim strConnectionSQL As String = DBConnectionString.DatabaseConnectionString

        If DBConnectionString.ConnectionOK Then

            Try
                Using ConnectionSQL As New SqlConnection(strConnectionSQL)
                    Using UpdateSQL As New SqlCommand("UPDATE JobSchedule SET 
                                                                StartExecution = @StartExecution, StopExecution = @StopExecution, ExecuteSunday = @ExecuteSunday,
                                                                ExecuteMonday = @ExecuteMonday, ExecuteTuesday = @ExecuteTuesday, ExecuteWednesday = @ExecuteWednesday,
                                                                ExecuteThursday = @ExecuteThursday, ExecuteFriday = @ExecuteFriday, ExecuteSaturday = @ExecuteSaturday,
                                                                Enabled = @Enabled 
                                                        FROM JobSchedule WHERE ID = @ID", ConnectionSQL)

                        ' Date and time come from two controls' text and are parsed with the
                        ' current culture. Text that does not parse throws into the Catch, and the
                        ' save is reported as failed.
                        Dim dtJLStartDate As Date = CType(txtStartDate.Text, Date)
                        Dim dtJLStartTime As Date = CType(txtStartTime.Text, Date)

                        UpdateSQL.Parameters.Add("@ID", SqlDbType.Int)
                        UpdateSQL.Parameters("@ID").Value = ID
                        UpdateSQL.Parameters.Add("@StartExecution", SqlDbType.DateTime)
                        ' Takes the date part of the start-date box plus the time of day of the
                        ' time box. For example, any time on day D in the date box and 14:30 in
                        ' the time box gives D at 14:30.
                        UpdateSQL.Parameters("@StartExecution").Value = dtJLStartDate.Date.Add(dtJLStartTime.TimeOfDay)
                        UpdateSQL.Parameters.Add("@StopExecution", SqlDbType.DateTime)
                        ' An unchecked end date is stored as NULL, which LoadSchedule turns back
                        ' into an unchecked, blank picker; a checked one keeps only its date.
                        UpdateSQL.Parameters("@StopExecution").Value = IIf(txtEndDate.Checked, txtEndDate.Value.Date, System.DBNull.Value)
                        UpdateSQL.Parameters.Add("@ExecuteSunday", SqlDbType.Bit)
                        UpdateSQL.Parameters("@ExecuteSunday").Value = chkSunday.Checked
                        UpdateSQL.Parameters.Add("@ExecuteMonday", SqlDbType.Bit)
                        UpdateSQL.Parameters("@ExecuteMonday").Value = chkMonday.Checked
                        UpdateSQL.Parameters.Add("@ExecuteTuesday", SqlDbType.Bit)
                        UpdateSQL.Parameters("@ExecuteTuesday").Value = chkTuesday.Checked
                        UpdateSQL.Parameters.Add("@ExecuteWednesday", SqlDbType.Bit)
                        UpdateSQL.Parameters("@ExecuteWednesday").Value = chkWednesday.Checked
                        UpdateSQL.Parameters.Add("@ExecuteThursday", SqlDbType.Bit)
                        UpdateSQL.Parameters("@ExecuteThursday").Value = chkThursday.Checked
                        UpdateSQL.Parameters.Add("@ExecuteFriday", SqlDbType.Bit)
                        UpdateSQL.Parameters("@ExecuteFriday").Value = chkFriday.Checked
                        UpdateSQL.Parameters.Add("@ExecuteSaturday", SqlDbType.Bit)
                        UpdateSQL.Parameters("@ExecuteSaturday").Value = chkSaturday.Checked
                        UpdateSQL.Parameters.Add("@Enabled", SqlDbType.Bit)
                        UpdateSQL.Parameters("@Enabled").Value = ChkEnabled.Checked

                        ConnectionSQL.Open()

                        UpdateSQL.ExecuteNonQuery()

                        ConnectionSQL.Close()

                    End Using
                End Using
            Catch ex As Exception
                ErrMsgbox.Show("There was a problem saving the data to the database." & vbNewLine & ex.Message, ex.StackTrace)
                UpdateData = False
            Finally
            End Try

        Else
            UpdateData = False
        End If

    End Function

    ''' <summary>
    ''' On success the form closes through Closing with m_DataSaved already True, so no prompt
    ''' appears. On failure the form stays open with the edits.
    ''' </summary>
    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click

        Try
            If SaveData() Then
                JobSchedule.Enabled = True
                m_DataSaved = True
                Me.Close()
            Else
                m_DataSaved = False
            End If

        Catch ex As Exception : ErrMsgbox.Show(ex.Message, ex.StackTrace) : End Try

    End Sub

    ''' <summary>
    ''' Returns True for result 3 (saved) and result 4 (nothing to save), so Save closes the form in
    ''' both cases; result 1 or -1 returns False.
    ''' </summary>
    Private Function SaveData() As Boolean
        SaveData = False

        Dim Result As Integer = DataAction_Update()
        If Result = 3 Or Result = 4 Then

            SaveData = True
            If Result = 3 Then
                ' This form is about to close, so the notice goes on the JobSchedule form's label,
                ' and MainFormTimerDisplay hides it after 4 seconds.
                MainFormTimerDisplay.Interval = 4000
                JobSchedule.lblSaveInfo.Text = "The record was saved successfully"
                JobSchedule.lblSaveInfo.Visible = True
                MainFormTimerDisplay.Enabled = True
            End If

            ' The navigation and save buttons are turned off when the grid has no rows left.
            If JobSchedule.ExtendedDataGridView1.RowCount = 0 Then
                btnBack.Enabled = False
                btnNext.Enabled = False
                btnSave.Enabled = False
            End If
        Else
            SaveData = False
        End If

    End Function

    Private Function DataAction_Update() As Integer

        ' Result codes: 4 means nothing changed (or no record was read) and nothing was written, 3
        ' means the update ran, 1 means validation returned a message, and -1 that the update
        ' failed. The Back, Next and Save handlers branch on these values.
        DataAction_Update = 4

        ' ValidateData is called again below to get the message for display.
        If ValidateData() = "" Then
            ' UpdateData is keyed by ID, the grid's selection, while intID only confirms that a
            ' row was read.
            If HasDataChanged() And intID > 0 Then

                If Not UpdateData(ID) Then Return -1

                ' The grid is refreshed and the record reselected so the selection stays on the
                ' edited record; Back and Next read their row positions from it.
                JobSchedule.ExtendedDataGridView1.RefreshGrid()
                JobSchedule.ExtendedDataGridView1.SelectRecord(ID)

                DataAction_Update = 3

                If JobSchedule.ExtendedDataGridView1.RowCount = 0 Then
                    btnBack.Enabled = False
                    btnNext.Enabled = False
                    btnSave.Enabled = False
                End If

            End If
        Else
            MsgBox(ValidateData())
            DataAction_Update = 1
        End If

    End Function

    ''' <summary>
    ''' One-shot: the Tick handler disables the timer, so the label is hidden once per save.
    ''' </summary>
    Friend WithEvents TimerDisplay As New Timer()
    Private Sub TimerDisplay_Tick(sender As Object, e As EventArgs) Handles TimerDisplay.Tick
        TimerDisplay.Enabled = False
        lblSaveInfo.Visible = False
    End Sub

    ''' <summary>
    ''' Belongs to this form but hides the JobSchedule form's label, which shows the notice after
    ''' Save closes this form.
    ''' </summary>
    Friend WithEvents MainFormTimerDisplay As New Timer()
    Private Sub MainFormTimerDisplay_Tick(sender As Object, e As EventArgs) Handles MainFormTimerDisplay.Tick
        MainFormTimerDisplay.Enabled = False
        JobSchedule.lblSaveInfo.Visible = False
    End Sub


    ''' <summary>
    ''' Restores the date format whenever the value changes, so a picker blanked with the
    ''' single-space format shows the chosen date once the user picks one.
    ''' </summary>
    Private Sub txtEndDate_ValueChanged(sender As Object, e As EventArgs) Handles txtEndDate.ValueChanged

        Me.txtEndDate.CustomFormat = "dd/MM/yyyy"

    End Sub
End Class
End Namespace
