' Shows one InYearGradeSetting row in an edit form opened from InYearGradeSettings, lets the user
' change its description and two flags, and writes them back with a parameterised UPDATE. On load
' it takes the selected record ID from the main form's ExtendedDataGridView1, and LoadData copies
' the row into fields that serve as the baseline for HasDataChanged and into the controls. Back,
' Next and Save all go through DataAction_Update, which validates, compares with the baseline and
' calls UpdateData only when something changed. It returns a MoveAction that decides whether the
' grid moves and whether a save message appears. Save pushes the new values into the grid row,
' marks the data saved and closes; the Closing handler asks for confirmation only when unsaved
' changes remain and re-enables the main form whenever the close goes ahead.
Option Explicit On
Imports System.Data.SqlClient
Imports System.ComponentModel

Public Class InYearGradeSettings_Details

    Private m_ExtendedDataGridSelectedValue As Integer = 0
    ''' <summary>
    ''' Grid row index of the record being edited; captured on load and after saved moves, and used
    ''' by btnSave_Click to write the new values into that grid row.
    ''' </summary>
    Private SelectedRowIndex As Integer
    ''' <summary>
    ''' Record ID taken from the main grid's selection; it drives LoadData, UpdateData and the row
    ''' lookups in the navigation handlers.
    ''' </summary>
    Private ID As Integer
    Private Source As String = ""

    ''' <summary>
    ''' Values from the last row read by LoadData; the description and the two flags are the
    ''' baseline that HasDataChanged compares the controls against.
    ''' </summary>
    Private strAcademicYearID As String = ""
    Private intInYearGradeID As Integer = 0
    Private strDefaultDescription As String = ""
    Private strInYearGradeDescription As String = ""
    Private blnShowByDefault As Boolean = False
    Private blnIsEditable As Boolean = True

    ''' <summary>
    ''' ID column of the last row read; LoadData fills the controls only when it is above zero, so
    ''' it stays 0 until a row has been found.
    ''' </summary>
    Private intID As Integer = 0

    'The Main Form does not wish to know if the user cancels because it knows nothing was changed
    Private m_DataSaved As Boolean = False

    Private Sub InYearGradeSettings_Details_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            'Get the record ID of the record selected on the main screen
            SelectedRowIndex = InYearGradeSettings.ExtendedDataGridView1.SelectedRowIndex
            ID = InYearGradeSettings.ExtendedDataGridView1.SelectedRecordID
            LoadData(ID)
            ' The form is shown before Focus is called because a control that is not yet visible
            ' cannot take focus.
            Me.Show()
            Me.txtInYearGradeDescription.Focus()
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub LoadData(ID As Integer)
        Dim ClassDBConnectionString As New DBConnectionString
        Dim strConnection As String = ClassDBConnectionString.DatabaseConnectionString

        ' When the connection check fails nothing is read, and on first load the controls stay
        ' blank because intID is still 0.
        If ClassDBConnectionString.ConnectionOK = True Then
            Try
                Using sqlConnection1 As New SqlConnection(strConnection)
                    Using cmd As New SqlCommand("SELECT * FROM InYearGradeSetting WHERE ID = @ID", sqlConnection1)
                        ' The ID is sent as an Int parameter rather than being concatenated into
                        ' the SQL text.
                        cmd.Parameters.Add("@ID", SqlDbType.Int)
                        cmd.Parameters("@ID").Value = ID
                        cmd.CommandType = CommandType.Text
                        sqlConnection1.Open()
                        Dim reader As SqlDataReader = cmd.ExecuteReader()
                        ' The loop keeps the values of the last row returned, so if several rows
                        ' matched the last one would win.
                        While reader.Read
                            strAcademicYearID = reader("AcademicYearID").ToString()
                            ' InYearGradeID goes through its string form before CInt, so a NULL
                            ' there becomes an empty string and makes CInt throw, which lands in
                            ' the catch below.
                            intInYearGradeID = CInt(reader("InYearGradeID").ToString())
                            strDefaultDescription = reader("DefaultDescription").ToString()
                            strInYearGradeDescription = reader("InYearGradeDescription").ToString()
                            blnShowByDefault = CBool(reader("ShowByDefault"))
                            blnIsEditable = CBool(reader("IsEditable"))
                            intID = CInt(reader("ID"))
                        End While
                        sqlConnection1.Close()
                    End Using
                End Using
            Catch ex As Exception
                ' A read failure is reported here and execution falls through to the control
                ' update, using whatever fields were set before the error.
                ErrMsgbox.Show("The record could not be read from the database." & vbNewLine & ex.Message, ex.StackTrace)
            Finally
            End Try
        End If
        If intID > 0 Then
            ' IIf turns a null or whitespace value into an empty string, so a value of only spaces
            ' is displayed as empty.
            txtAcademicYearID.Text = IIf(String.IsNullOrWhiteSpace(strAcademicYearID), "", strAcademicYearID)
            ' AcademicYearID, InYearGradeID and DefaultDescription are only displayed; UpdateData
            ' writes back just the description and the two flags.
            txtInYearGradeID.Text = intInYearGradeID.ToString()
            chkShowByDefault.Checked = blnShowByDefault
            chkIsEditable.Checked = blnIsEditable
            txtInYearGradeDescription.Text = IIf(String.IsNullOrWhiteSpace(strInYearGradeDescription), "", strInYearGradeDescription)
            txtDefaultDescription.Text = IIf(String.IsNullOrWhiteSpace(strDefaultDescription), "", strDefaultDescription)
        End If
    End Sub

    ''' <summary>
    ''' Returns an empty string when the input is acceptable, otherwise a message; each check
    ''' overwrites ErrorMessage, so when several fail the last one's text wins, e.g. 36 spaces
    ''' yields the length message rather than the missing-description one.
    ''' </summary>
    Private Function ValidateData() As String
        Dim ErrorMessage As String = ""

        If String.IsNullOrWhiteSpace(txtInYearGradeDescription.Text.ToString) Then
            ErrorMessage = "A description must be entered."
        End If
        ' Len counts characters, so 35 passes and 36 is rejected.
        If Len(txtInYearGradeDescription.Text.ToString) > 35 Then
            ErrorMessage = "The Description is longer than 35 characters."
        End If
        If chkShowByDefault.Checked = False And chkShowByDefault.Checked = True Then
            ErrorMessage = "The Show By default Checkbox must be ticked or unticked."
        End If
        If chkIsEditable.Checked = False And chkIsEditable.Checked = True Then
            ErrorMessage = "The Is Editable Checkbox must be ticked or unticked."
        End If

        ValidateData = ErrorMessage
    End Function

    ''' <summary>
    ''' Compares only the three editable values against the baseline from LoadData; the description
    ''' comparison is exact, so adding a trailing space counts as a change.
    ''' </summary>
    Private Function HasDataChanged() As Boolean
        Dim dataChanged As Boolean = False
        If strInYearGradeDescription <> txtInYearGradeDescription.Text.ToString Then
            dataChanged = True
        End If
        If blnShowByDefault <> chkShowByDefault.Checked Then
            dataChanged = True
        End If
        If blnIsEditable <> chkIsEditable.Checked Then
            dataChanged = True
        End If
        HasDataChanged = dataChanged
    End Function

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Try
            ' Closing goes through Details_Closing, which may still cancel it.
            Me.Close()
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Runs for every close, including the one from btnSave_Click; m_DataSaved lets that path skip
    ''' the prompt.
    ''' </summary>
    Private Sub Details_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        Try
            If m_DataSaved = False Then
                If HasDataChanged() Then
                    ' Answering No sets e.Cancel so the form stays open with the edits intact;
                    ' every other path re-enables InYearGradeSettings.
                    If MsgBox("Are you sure you wish to close?", vbQuestion + vbYesNo) = vbYes Then
                        InYearGradeSettings.Enabled = True
                    Else
                        e.Cancel = True
                    End If
                Else
                    InYearGradeSettings.Enabled = True
                End If
            Else
                InYearGradeSettings.Enabled = True
            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' On the primary screen the top-left corner is clamped to at least (30, 45), e.g. a drag to
    ''' (10, 100) snaps to (30, 100). The screen test uses the screen holding Main.TabControl1, not
    ''' this form. Setting Location raises Move again, but the clamped point passes both checks, so
    ''' it settles after one extra call.
    ''' </summary>
    Private Sub InYearGradeSettings_Details_Move(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Move
        Try
            'If the form is being displayed on the primary screen
            'Check the form is not off the top of the screen or off the screen
            If Screen.FromControl(Main.TabControl1).Primary Then
                Dim xx As Integer = Me.Location.X
                Dim yy As Integer = Me.Location.Y
                If xx < 30 Then xx = 30
                If yy < 45 Then yy = 45
                Me.Location = New Point(xx, yy)
            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub btnBack_Click(sender As Object, e As EventArgs) Handles btnBack.Click
        'Move back to the previous record on the main screen
        Try
            ' RecID is the grid row index of the current record before saving, used to see whether
            ' the refresh moved the row.
            Dim RecID As Integer = InYearGradeSettings.ExtendedDataGridView1.GetRowIndex(ID)
            Dim rv As Integer = DataAction_Update()
            ' On DoNothing (invalid input or failed update) the selection is unchanged, so the
            ' reload below reads the same record again from the database, replacing what is in the
            ' controls.
            If rv = MoveAction.DoNothing Then
                'do nothing
            ElseIf rv = MoveAction.ActionComplete Then
                TimerDisplay.Interval = 4000
                lblSaveInfo.Text = "The record was saved successfully"
                lblSaveInfo.Visible = True
                TimerDisplay.Enabled = True
                ' After the refresh the record's row index is compared with RecID; MoveBackRecord
                ' gets False when the row now sits earlier and True otherwise.
                InYearGradeSettings.ExtendedDataGridView1.RefreshRow(RecID)
                If InYearGradeSettings.ExtendedDataGridView1.GetRowIndex(ID) < RecID Then
                    InYearGradeSettings.ExtendedDataGridView1.MoveBackRecord(False)
                Else
                    InYearGradeSettings.ExtendedDataGridView1.MoveBackRecord(True)
                End If
                SelectedRowIndex = InYearGradeSettings.ExtendedDataGridView1.SelectedRowIndex
            ElseIf rv = MoveAction.NoAction Then
                ' NoAction means nothing needed saving, so the grid simply moves back.
                InYearGradeSettings.ExtendedDataGridView1.MoveBackRecord(True)
            End If

            ' Whatever branch ran, the form is reloaded from the grid's current selection.
            ID = InYearGradeSettings.ExtendedDataGridView1.SelectedRecordID
            LoadData(ID)
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Mirrors btnBack_Click, but moves forward and passes False to MoveNextRecord when the saved
    ''' row's index has grown past RecID.
    ''' </summary>
    Private Sub btnNext_Click(sender As Object, e As EventArgs) Handles btnNext.Click
        Try
            Dim RecID As Integer = InYearGradeSettings.ExtendedDataGridView1.GetRowIndex(ID)
            Dim rv As Integer = DataAction_Update()
            If rv = MoveAction.DoNothing Then
                'do nothing
            ElseIf rv = MoveAction.ActionComplete Then
                TimerDisplay.Interval = 4000
                lblSaveInfo.Text = "The record was saved successfully"
                lblSaveInfo.Visible = True
                TimerDisplay.Enabled = True
                InYearGradeSettings.ExtendedDataGridView1.RefreshRow(RecID)
                If InYearGradeSettings.ExtendedDataGridView1.GetRowIndex(ID) > RecID Then
                    InYearGradeSettings.ExtendedDataGridView1.MoveNextRecord(False)
                Else
                    InYearGradeSettings.ExtendedDataGridView1.MoveNextRecord(True)
                End If
                SelectedRowIndex = InYearGradeSettings.ExtendedDataGridView1.SelectedRowIndex
            ElseIf rv = MoveAction.NoAction Then
                InYearGradeSettings.ExtendedDataGridView1.MoveNextRecord(True)
            End If

            ID = InYearGradeSettings.ExtendedDataGridView1.SelectedRecordID
            LoadData(ID)
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Returns False when the connection check fails, or when the update throws after the error has been shown.
    ''' </summary>
    Private Function UpdateData(ID As Integer) As Boolean
        Dim rValue As Boolean = True
        Dim ClassDBConnectionString As New DBConnectionString
        Dim strConnection As String = ClassDBConnectionString.DatabaseConnectionString
        If ClassDBConnectionString.ConnectionOK = True Then
            Try
                Using sqlConnection1 As New SqlConnection(strConnection)
                    ' Only the description and the two flags are written, and the row is matched
                    ' on the ID field rather than intID.
                    Using cmd As New SqlCommand("UPDATE InYearGradeSetting SET InYearGradeDescription = @InYearGradeDescription, ShowByDefault = @ShowByDefault, IsEditable = @IsEditable WHERE ID = @ID", sqlConnection1)
                        cmd.Parameters.Add("@ID", SqlDbType.Int)
                        cmd.Parameters("@ID").Value = ID
                        cmd.Parameters.Add("@InYearGradeDescription", SqlDbType.VarChar)
                        ' The text is sent as typed; UpdateData is reached only through
                        ' DataAction_Update, after ValidateData has accepted it as non-blank and
                        ' at most 35 characters.
                        cmd.Parameters("@InYearGradeDescription").Value = Me.txtInYearGradeDescription.Text.ToString
                        cmd.Parameters.Add("@ShowByDefault", SqlDbType.Bit)
                        ' Checked Booleans map to the bit columns as 1 for True and 0 for False.
                        cmd.Parameters("@ShowByDefault").Value = chkShowByDefault.Checked
                        cmd.Parameters.Add("@IsEditable", SqlDbType.Bit)
                        cmd.Parameters("@IsEditable").Value = chkIsEditable.Checked

                        cmd.CommandType = CommandType.Text
                        sqlConnection1.Open()
                        cmd.ExecuteNonQuery()
                        sqlConnection1.Close()
                    End Using
                End Using
            Catch ex As Exception
                ErrMsgbox.Show("There was a problem saving the data to the database." & vbNewLine & ex.Message, ex.StackTrace)
                rValue = False
            Finally
            End Try
        Else
            rValue = False
        End If
        UpdateData = rValue
    End Function

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        Try
            ' SaveData returns True for the unchanged case as well, so Save closes the form even
            ' when nothing was written.
            If SaveData() Then
                InYearGradeSettings.Enabled = True
                ' The grid row at SelectedRowIndex is patched in place instead of being reloaded;
                ' CStr gives the flags as "True" or "False".
                InYearGradeSettings.ExtendedDataGridView1.UpdateValue(SelectedRowIndex, "InYearGradeDescription", txtInYearGradeDescription.Text)
                InYearGradeSettings.ExtendedDataGridView1.UpdateValue(SelectedRowIndex, "ShowByDefault", CStr(chkShowByDefault.Checked))
                InYearGradeSettings.ExtendedDataGridView1.UpdateValue(SelectedRowIndex, "IsEditable", CStr(chkIsEditable.Checked))
                ' Set before Close so Details_Closing skips the unsaved-changes prompt.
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
    ''' Wraps DataAction_Update for the Save button: ActionComplete and NoAction both count as
    ''' saved, and only ActionComplete shows the message on the main form's lblSaveInfo, which
    ''' MainFormTimerDisplay hides again after 4000 ms.
    ''' </summary>
    Private Function SaveData() As Boolean
        Dim dataSaved As Boolean = False
        Dim rv As Integer = DataAction_Update()
        If rv = MoveAction.ActionComplete Or rv = MoveAction.NoAction Then
            dataSaved = True
            If rv = MoveAction.ActionComplete Then
                MainFormTimerDisplay.Interval = 4000
                InYearGradeSettings.lblSaveInfo.Text = "The record was saved successfully"
                InYearGradeSettings.lblSaveInfo.Visible = True
                MainFormTimerDisplay.Enabled = True
            End If
            'If all data was deleted there is a problem when going back to the main form
            'This error check prevents the error from occuring
            If InYearGradeSettings.ExtendedDataGridView1.RowCount = 0 Then
                btnBack.Enabled = False
                btnNext.Enabled = False
                btnSave.Enabled = False
            End If
        Else
            'If Datasave fails then dont change the form (i.e. dont change to the next record
            dataSaved = False
        End If
        SaveData = dataSaved
    End Function

    ''' <summary>
    ''' Returns NoAction when the data is valid and unchanged, ActionComplete after an update, and
    ''' DoNothing after showing the validation message or when the update fails.
    ''' </summary>
    Private Function DataAction_Update() As Integer
        ' Defaults to NoAction, which is what comes back when the input is valid but matches the
        ' baseline.
        Dim rValue As Integer = MoveAction.NoAction
        If ValidateData() = "" Then
            If HasDataChanged() = True Then
                'Data has been entered and data changed so save and move to the next record
                rValue = MoveAction.Ignore
                ' Ignore is set only briefly; UpdateData's result always replaces it with
                ' ActionComplete or DoNothing.
                If UpdateData(ID) Then
                    rValue = MoveAction.ActionComplete
                Else
                    rValue = MoveAction.DoNothing
                End If
                ' Same empty-grid guard as in SaveData: with no rows left, navigation and Save are
                ' disabled.
                If InYearGradeSettings.ExtendedDataGridView1.RowCount = 0 Then
                    btnBack.Enabled = False
                    btnNext.Enabled = False
                    btnSave.Enabled = False
                End If
            Else
                'Data has been entered but data has not changed
                'No action needed
            End If
        Else
            'Prompt for action as invalid data or no data has been entered
            MsgBox(ValidateData)
            ' ValidateData runs again to fetch the message shown just above, so its checks execute
            ' twice on invalid input.
            rValue = MoveAction.DoNothing
        End If
        DataAction_Update = rValue
    End Function

    ''' <summary>
    ''' One-shot timer: each save during navigation enables it with a 4000 ms interval, and its
    ''' first Tick disables it and hides lblSaveInfo.
    ''' </summary>
    Friend WithEvents TimerDisplay As System.Windows.Forms.Timer = New System.Windows.Forms.Timer()
    Private Sub TimerDisplay_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles TimerDisplay.Tick
        TimerDisplay.Enabled = False
        lblSaveInfo.Visible = False
    End Sub

    ''' <summary>
    ''' Same one-shot pattern for the main form's lblSaveInfo, started by SaveData.
    ''' </summary>
    Friend WithEvents MainFormTimerDisplay As System.Windows.Forms.Timer = New System.Windows.Forms.Timer()
    Private Sub MainFormTimerDisplay_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles MainFormTimerDisplay.Tick
        MainFormTimerDisplay.Enabled = False
        InYearGradeSettings.lblSaveInfo.Visible = False
    End Sub

    ''' <summary>
    ''' Result codes of DataAction_Update, compared as Integers by the callers.
    ''' </summary>
    Private Enum MoveAction
        DoNothing = 1
        Ignore = 2
        ActionComplete = 3
        NoAction = 4
    End Enum
End Class
