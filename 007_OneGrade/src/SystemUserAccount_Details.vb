Imports System.Data.SqlClient

Public Class SystemUserAccount_Details
    Dim m_ExtendedDataGridSelectedValue As Integer = 0
    ''' <summary>
    ''' Row index of the list grid's selection. It is captured on load in edit mode and refreshed
    ''' after a saved Back or Next move.
    ''' </summary>
    Private SelectedRowIndex As Integer
    ''' <summary>
    ''' Key of the record being edited. It is set from the grid selection, from the identity
    ''' InsertData returns, or from the grid after navigation, and is then used by UpdateData and
    ''' LoadData. It is zero after a failed insert.
    ''' </summary>
    Private ID As Integer
    ''' <summary>
    ''' These snapshot fields hold the values last read by LoadData. HasDataChanged compares the
    ''' controls against them to decide whether an update or a close prompt is needed.
    ''' </summary>
    Private strUserName As String = ""
    Private strSurname As String = ""
    Private strForenames As String = ""
    Private strPassword As String = ""
    ''' <summary>
    ''' Holds the stored encrypted password only when LoadData could not decrypt it. It is cleared
    ''' on every row read, so it never carries over between records.
    ''' </summary>
    Private strUnreadPassword As String = ""
    Private blnIsLocked As Boolean = False
    ''' <summary>
    ''' Record key as read back by LoadData, which fills the controls only when it is above zero. It
    ''' is overwritten only when a row is read, so it keeps the last successful read.
    ''' </summary>
    Private intID As Integer = 0
    ''' <summary>
    ''' Insert or update, chosen once on load from the list form's mode. SaveData branches on it,
    ''' and Save and Close clears the controls only for inserts.
    ''' </summary>
    Private DataAction As Integer
    ''' <summary>
    ''' Set by Save and Close just before closing so that Details_Closing skips the unsaved-changes
    ''' prompt.
    ''' </summary>
    Private m_DataSaved As Boolean = False

    ''' <summary>
    ''' Sets the form up for add or edit according to the list form's mode. In add mode Back and
    ''' Next are hidden because there is no current record. In edit mode Add Another is hidden and
    ''' the record selected in the list grid is loaded.
    ''' </summary>
    Private Sub EntryLearningAimType_Details_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            ' Focus only succeeds on a visible control, so the form is shown before the Focus
            ' calls below.
            Me.Show()
            If SystemUserAccount.FormMode = ClsFormMode.FormAdd Then
                DataAction = ClsDataAction.InsertData
                btnBack.Visible = False
                btnNext.Visible = False
                txtUserName.Focus()
            Else
                DataAction = ClsDataAction.UpdateData
                btnAddAnother.Visible = False
                ' The row index and the record key both come from the list grid's current
                ' selection before the record is loaded.
                SelectedRowIndex = SystemUserAccount.ExtendedDataGridView1.SelectedRowIndex
                ID = SystemUserAccount.ExtendedDataGridView1.SelectedRecordID
                LoadData(ID)
                btnCancel.Focus()
            End If

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True if any control differs from the snapshot taken by LoadData. In add mode the
    ''' snapshot is still the initial empty strings and False, so any typed value counts as a
    ''' change. The password box is compared with the decrypted text, or with an empty string when
    ''' decryption failed, so a blank box then counts as unchanged.
    ''' </summary>
    Private Function HasDataChanged() As Boolean
        Dim blnReturn As Boolean = False
        If strUserName <> txtUserName.Text.ToString Then
            blnReturn = True
        End If
        If strSurname <> txtSurname.Text.ToString Then
            blnReturn = True
        End If
        If strForenames <> txtForeNames.Text.ToString Then
            blnReturn = True
        End If
        If strPassword <> txtPassword.Text.ToString Then
            blnReturn = True
        End If
        If blnIsLocked <> chkIsLocked.Checked Then
            blnReturn = True
        End If

        Return blnReturn
    End Function

    ''' <summary>
    ''' Returns an empty string when the form passes, otherwise one message. The checks run in order
    ''' and each failure overwrites the message, so only the last failure is shown. For example, a
    ''' blank user name with a 120-character surname yields only the surname message.
    ''' </summary>
    Private Function ValidateData() As String
        Dim strErrMsg As String = ""

        If String.IsNullOrWhiteSpace(txtUserName.Text.ToString) Then
            strErrMsg = "A UserName must be entered."
        End If

        If Len(txtUserName.Text.ToString) > 50 Then
            strErrMsg = "The UserName is longer than 50 characters."
        End If

        If Len(txtSurname.Text.ToString) > 100 Then
            strErrMsg = "The Surname is longer than 100 characters."
        End If

        If Len(txtForeNames.Text.ToString) > 100 Then
            strErrMsg = "The Forenames is longer than 100 characters."
        End If

        ' The 50-character limit applies to the typed plain text, not to the encrypted value that
        ' is saved.
        If Len(txtPassword.Text.ToString) > 50 Then
            strErrMsg = "The Password is longer than 50 characters."
        End If

        If chkIsLocked.Checked = False And chkIsLocked.Checked = True Then
            strErrMsg = "IsLocked must be checked or unchecked"
        End If

        Return strErrMsg
    End Function

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Try
            ' Closing runs Details_Closing, which may prompt and cancel the close.
            Me.Close()
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Whenever the close goes ahead, this re-enables the list form and puts it back in edit mode.
    ''' The prompt appears only when the close did not follow a successful save and the controls
    ''' differ from the snapshot. Answering No sets e.Cancel, which keeps this form open and leaves
    ''' the list form as it was.
    ''' </summary>
    Private Sub Details_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Try
            If m_DataSaved = False Then
                If HasDataChanged() Then
                    If MsgBox("Are you sure you wish to close?", MsgBoxStyle.YesNo + MsgBoxStyle.Question) = MsgBoxResult.Yes Then
                        SystemUserAccount.Enabled = True
                        SystemUserAccount.FormMode = ClsFormMode.FormEdit
                    Else
                        e.Cancel = True
                    End If
                Else
                    SystemUserAccount.Enabled = True
                    SystemUserAccount.FormMode = ClsFormMode.FormEdit
                End If
            Else
                SystemUserAccount.Enabled = True
                SystemUserAccount.FormMode = ClsFormMode.FormEdit
            End If

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' On the primary screen this keeps the form's corner at least 30 pixels from the left and 45
    ''' from the top. For example, dragging to (10, 20) snaps the form to (30, 45). The screen is
    ''' judged from the main form's tab control. Setting Location raises Move again, but the clamped
    ''' point is already in range, so it settles.
    ''' </summary>
    Private Sub SystemUserAccount_Details_Move(sender As Object, e As EventArgs) Handles Me.Move
        Try
            If Screen.FromControl(Main.TabControl1).Primary = True Then
                Dim X As Integer = Me.Location.X
                Dim Y As Integer = Me.Location.Y
                If X < 30 Then X = 30
                If Y < 45 Then Y = 45
                Me.Location = New Point(X, Y)
            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Saves the current record when needed, then steps the list grid back one record and loads it.
    ''' The saved record's row index is captured before the save so it can be compared with the
    ''' row's position afterwards.
    ''' </summary>
    Private Sub btnBack_Click(sender As Object, e As EventArgs) Handles btnBack.Click
        Try
            Dim intIndex As Integer = SystemUserAccount.ExtendedDataGridView1.GetRowIndex(ID)
            Dim intUpdateResult As Integer = DataAction_Update()
            Select Case intUpdateResult
                Case ClsErrCodes.InvalidForm
                    Exit Sub
                Case ClsErrCodes.DataChangedAndSaved
                    TimerDisplay.Interval = 4000
                    lblSaveInfo.Text = "The record was saved successfully"
                    lblSaveInfo.Visible = True
                    TimerDisplay.Enabled = True
                    SystemUserAccount.ExtendedDataGridView1.RefreshRow(intIndex)
                    ' The flag passed to MoveBackRecord depends on whether the saved record's row
                    ' moved above its former index. A row that was at 5 and is now at 2 passes
                    ' False; one still at 5 passes True.
                    If SystemUserAccount.ExtendedDataGridView1.GetRowIndex(ID) < intIndex Then
                        SystemUserAccount.ExtendedDataGridView1.MoveBackRecord(False)
                    Else
                        SystemUserAccount.ExtendedDataGridView1.MoveBackRecord(True)
                    End If
                    SelectedRowIndex = SystemUserAccount.ExtendedDataGridView1.SelectedRowIndex
                ' Nothing was saved, so the grid steps back with True, as for a row that has not
                ' moved.
                Case ClsErrCodes.DataNotChanged
                    SystemUserAccount.ExtendedDataGridView1.MoveBackRecord(True)
                ' A failed update or an unsaved change exits like invalid input, leaving the
                ' current record loaded and the form untouched.
                Case ClsErrCodes.SystemError
                    Exit Sub
                Case ClsErrCodes.DataChangedNotSaved
                    Exit Sub
            End Select
            ' Reloads from whichever record the grid now selects, which also resets the snapshot
            ' that HasDataChanged uses.
            ID = SystemUserAccount.ExtendedDataGridView1.SelectedRecordID
            LoadData(ID)
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Forward counterpart of btnBack_Click, with the same save-then-move steps and exit cases.
    ''' </summary>
    Private Sub btnNext_Click(sender As Object, e As EventArgs) Handles btnNext.Click
        Try
            Dim intIndex As Integer = SystemUserAccount.ExtendedDataGridView1.GetRowIndex(ID)
            Dim intUpdateResult As Integer = DataAction_Update()
            Select Case intUpdateResult
                Case ClsErrCodes.InvalidForm
                    Exit Sub
                Case ClsErrCodes.DataChangedAndSaved
                    TimerDisplay.Interval = 4000
                    lblSaveInfo.Text = "The record was saved successfully"
                    lblSaveInfo.Visible = True
                    TimerDisplay.Enabled = True
                    SystemUserAccount.ExtendedDataGridView1.RefreshRow(intIndex)
                    ' Here False is passed when the saved row moved below its former index, for
                    ' example from 2 to 5.
                    If SystemUserAccount.ExtendedDataGridView1.GetRowIndex(ID) > intIndex Then
                        SystemUserAccount.ExtendedDataGridView1.MoveNextRecord(False)
                    Else
                        SystemUserAccount.ExtendedDataGridView1.MoveNextRecord(True)
                    End If
                    SelectedRowIndex = SystemUserAccount.ExtendedDataGridView1.SelectedRowIndex
                Case ClsErrCodes.DataNotChanged
                    SystemUserAccount.ExtendedDataGridView1.MoveNextRecord(True)
                Case ClsErrCodes.SystemError
                    Exit Sub
                Case ClsErrCodes.DataChangedNotSaved
                    Exit Sub
            End Select
            ID = SystemUserAccount.ExtendedDataGridView1.SelectedRecordID
            LoadData(ID)
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Inserts a new account from the controls and returns its key, read with SCOPE_IDENTITY in the
    ''' same batch. It returns 0 when the connection check fails or the insert throws, and callers
    ''' treat 0 as failure. The result is also written into the ID field.
    ''' </summary>
    Private Function InsertData() As Integer
        Dim db As New DBConnectionString
        Dim connectionString As String = db.DatabaseConnectionString
        If db.ConnectionOK = True Then
            Try
                Using connection As New SqlConnection(connectionString)
                    Using command As New SqlCommand("INSERT SystemUserAccount " &
                                "(UserName, Surname, Forenames, Password, IsLocked)" &
                                " VALUES (@UserName, @Surname, @Forenames, @Password, @ISLocked); SELECT SCOPE_IDENTITY()", connection)
                        command.Parameters.Add("@UserName", SqlDbType.VarChar)
                        command.Parameters("@UserName").Value = txtUserName.Text.ToString
                        command.Parameters.Add("@Surname", SqlDbType.VarChar)
                        command.Parameters("@Surname").Value = txtSurname.Text.ToString
                        command.Parameters.Add("@Forenames", SqlDbType.VarChar)
                        command.Parameters("@Forenames").Value = txtForeNames.Text.ToString
                        command.Parameters.Add("@Password", SqlDbType.VarChar)
                        Try
                            ' IIf evaluates both branches, so Encrypt is called even for a blank
                            ' password and can reach the catch. A blank box is stored as an empty
                            ' string. If encryption throws, the user is told and the row is still
                            ' inserted with an empty password.
                            command.Parameters("@Password").Value = IIf(String.IsNullOrWhiteSpace(txtPassword.Text), "", EncryptDecrypt.Encrypt(txtPassword.Text))
                        Catch ex As Exception
                            MsgBox("The password could not be saved." & vbCrLf & ex.Message, MsgBoxStyle.Information, "Problem Saving Password")
                            command.Parameters("@Password").Value = ""
                        End Try
                        command.Parameters.Add("@IsLocked", SqlDbType.Bit)
                        command.Parameters("@IsLocked").Value = chkIsLocked.Checked
                        command.CommandType = CommandType.Text

                        connection.Open()
                        ' SCOPE_IDENTITY comes back as a decimal, which CInt turns into the
                        ' integer key.
                        ID = CInt(command.ExecuteScalar())
                        connection.Close()
                    End Using
                End Using
            Catch ex As Exception
                ErrMsgbox.Show("There was a problem saving the data to the database." & vbCrLf & ex.Message, ex.StackTrace)
                ID = 0
            Finally
            End Try
        Else
            ID = 0
        End If
        Return ID
    End Function

    ''' <summary>
    ''' Writes the controls back to the row with the given key, which shadows the ID field. It
    ''' returns True once the command runs without throwing; the affected row count is not checked.
    ''' It returns False when the connection check fails or an error was shown.
    ''' </summary>
    Private Function UpdateData(ByVal ID As Integer) As Boolean
        Dim blnReturn As Boolean = False
        Dim db As New DBConnectionString
        Dim connectionString As String = db.DatabaseConnectionString
        If db.ConnectionOK = True Then
            Try
                Using connection As New SqlConnection(connectionString)
                    Using command As New SqlCommand("UPDATE SystemUserAccount SET UserName = @UserName, Surname = @Surname, Forenames = @Forenames, Password = @Password, " &
                                "IsLocked = @IsLocked WHERE ID = @ID", connection)
                        command.Parameters.Add("@ID", SqlDbType.Int)
                        command.Parameters("@ID").Value = ID
                        command.Parameters.Add("@UserName", SqlDbType.VarChar)
                        command.Parameters("@UserName").Value = txtUserName.Text.ToString
                        command.Parameters.Add("@Surname", SqlDbType.VarChar)
                        command.Parameters("@Surname").Value = txtSurname.Text.ToString
                        command.Parameters.Add("@Forenames", SqlDbType.VarChar)
                        command.Parameters("@Forenames").Value = txtForeNames.Text.ToString
                        command.Parameters.Add("@Password", SqlDbType.VarChar)
                        Try
                            ' strUnreadPassword is empty unless decryption failed, so clearing a
                            ' readable password writes an empty string. If encryption throws, the
                            ' rest of the update still runs with an empty password.
                            command.Parameters("@Password").Value = IIf(String.IsNullOrWhiteSpace(txtPassword.Text), strUnreadPassword, EncryptDecrypt.Encrypt(txtPassword.Text))
                        Catch ex As Exception
                            MsgBox("The password could not be saved." & vbCrLf & ex.Message, MsgBoxStyle.Information, "Problem Saving Password")
                            command.Parameters("@Password").Value = ""
                        End Try
                        command.Parameters.Add("@IsLocked", SqlDbType.Bit)
                        command.Parameters("@IsLocked").Value = chkIsLocked.Checked
                        command.CommandType = CommandType.Text

                        connection.Open()
                        command.ExecuteNonQuery()
                        blnReturn = True
                        connection.Close()
                    End Using
                End Using
            Catch ex As Exception
                ErrMsgbox.Show("There was a problem saving the data to the database." & vbCrLf & ex.Message, ex.StackTrace)
                blnReturn = False
            Finally
            End Try
        End If
        Return blnReturn
    End Function

    ''' <summary>
    ''' Reads one account by key into the snapshot fields, then copies them to the controls, so
    ''' HasDataChanged reports no change right after a load. The password is decrypted for display,
    ''' and the snapshot is replaced with the decrypted text.
    ''' </summary>
    Private Sub LoadData(ByVal ID As Integer)
        Dim db As New DBConnectionString
        Dim connectionString As String = db.DatabaseConnectionString
        If db.ConnectionOK = True Then
            Try
                Using connection As New SqlConnection(connectionString)
                    Using command As New SqlCommand("SELECT * FROM SystemUserAccount WHERE ID = @ID", connection)
                        command.Parameters.Add("@ID", SqlDbType.Int)
                        command.Parameters("@ID").Value = ID
                        command.CommandType = CommandType.Text
                        connection.Open()

                        Dim reader As SqlDataReader = command.ExecuteReader()

                        ' If several rows matched, the last one read would fill the snapshot. If
                        ' none matched, the fields keep their previous values.
                        While reader.Read
                            strUserName = reader("UserName").ToString
                            strSurname = reader("Surname").ToString
                            strForenames = reader("Forenames").ToString
                            strPassword = reader("Password").ToString
                            strUnreadPassword = ""
                            ' A NULL IsLocked or ID would fail the conversion here and be reported
                            ' by the catch below.
                            blnIsLocked = reader("IsLocked")
                            intID = reader("ID")
                        End While
                        connection.Close()
                    End Using
                End Using
            Catch ex As Exception
                ErrMsgbox.Show("The record could not be read from the database." & vbCrLf & ex.Message, ex.StackTrace)
            Finally
            End Try
        End If
        ' The controls are filled only once some row has been read. Because intID is not reset,
        ' they show whatever the snapshot now holds.
        If intID > 0 Then
            chkIsLocked.Checked = blnIsLocked
            txtUserName.Text = IIf(String.IsNullOrWhiteSpace(strUserName), "", strUserName)
            txtSurname.Text = IIf(String.IsNullOrWhiteSpace(strSurname), "", strSurname)
            txtForeNames.Text = IIf(String.IsNullOrWhiteSpace(strForenames), "", strForenames)
            If String.IsNullOrWhiteSpace(strPassword) Then
                txtPassword.Text = ""
            Else
                Try
                    txtPassword.Text = EncryptDecrypt.Decrypt(strPassword, "<decryption-key>")
                    ' Keeping the decrypted text as the snapshot makes an untouched box compare
                    ' equal in HasDataChanged.
                    strPassword = txtPassword.Text
                Catch ex As Exception
                    MsgBox("The password could not be retrived and decrypted from the database." & vbCrLf & ex.Message, MsgBoxStyle.Information, "Password Reading Problem")
                    txtPassword.Text = ""
                    ' The blank box stands for the stored password, which UpdateData keeps.
                    strUnreadPassword = strPassword
                    ' With the snapshot empty and the box blank, HasDataChanged sees no password
                    ' change.
                    strPassword = ""
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' On success this re-enables the list form and sets m_DataSaved before closing, so
    ''' Details_Closing does not prompt. On failure the form stays open with the user's input
    ''' intact.
    ''' </summary>
    Private Sub btnSaveandClose_Click(sender As Object, e As EventArgs) Handles btnSaveandClose.Click
        Try
            If SaveData() = True Then
                SystemUserAccount.Enabled = True
                SystemUserAccount.FormMode = ClsFormMode.FormEdit
                If DataAction = ClsDataAction.InsertData Then
                    txtUserName.Text = ""
                    txtSurname.Text = ""
                    txtForeNames.Text = ""
                    txtPassword.Text = ""
                    chkIsLocked.Checked = False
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
    ''' Inserts the record, then selects it in the list grid and clears the controls for the next
    ''' entry while the form stays open. The snapshot fields are never filled in add mode, so
    ''' HasDataChanged keeps comparing against blanks. On invalid input, ValidateData runs a second
    ''' time to produce the message.
    ''' </summary>
    Private Sub btnAddAnother_Click(sender As Object, e As EventArgs) Handles btnAddAnother.Click
        Try
            If ValidateData() = "" Then
                ID = InsertData()
                ' A zero key means the insert did not happen, so the typed values are left for
                ' another try.
                If ID > 0 Then
                    SystemUserAccount.ExtendedDataGridView1.RefreshGrid()
                    SystemUserAccount.ExtendedDataGridView1.SelectRecord(ID)
                    txtUserName.Text = ""
                    txtSurname.Text = ""
                    txtForeNames.Text = ""
                    txtPassword.Text = ""
                    chkIsLocked.Checked = False
                    TimerDisplay.Interval = 4000
                    lblSaveInfo.Text = "The record was saved successfully"
                    lblSaveInfo.Visible = True
                    TimerDisplay.Enabled = True
                End If
            Else
                MsgBox(ValidateData(), MsgBoxStyle.OkOnly)
                Exit Sub
            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Saves according to DataAction and returns True when the form may close. That means a
    ''' successful insert, or an update that either saved or found nothing changed. Success messages
    ''' go to the list form's label through MainFormTimerDisplay, because Save and Close shuts this
    ''' form next.
    ''' </summary>
    Private Function SaveData() As Boolean
        Dim blnReturn As Boolean = False
        Select Case DataAction
            Case ClsDataAction.InsertData
                If ValidateData() = "" Then
                    ID = InsertData()
                    If ID > 0 Then
                        SystemUserAccount.ExtendedDataGridView1.RefreshGrid()
                        SystemUserAccount.ExtendedDataGridView1.SelectRecord(ID)
                        blnReturn = True
                        MainFormTimerDisplay.Interval = 4000
                        SystemUserAccount.lblSaveInfo.Text = "The record was saved successfully"
                        SystemUserAccount.lblSaveInfo.Visible = True
                        MainFormTimerDisplay.Enabled = True
                    End If
                Else
                    MsgBox(ValidateData(), MsgBoxStyle.OkOnly)
                End If
            Case ClsDataAction.UpdateData
                Dim intUpdateResult As Integer = DataAction_Update()
                If intUpdateResult = ClsErrCodes.DataChangedAndSaved Or intUpdateResult = ClsErrCodes.DataNotChanged Then
                    blnReturn = True
                    If intUpdateResult = ClsErrCodes.DataChangedAndSaved Then
                        MainFormTimerDisplay.Interval = 4000
                        SystemUserAccount.lblSaveInfo.Text = "The record was saved successfully"
                        SystemUserAccount.lblSaveInfo.Visible = True
                        MainFormTimerDisplay.Enabled = True
                    End If
                Else
                    blnReturn = False
                End If
        End Select
        ' An empty grid leaves nothing to navigate or save, so the buttons are disabled.
        If SystemUserAccount.ExtendedDataGridView1.RowCount = 0 Then
            btnBack.Enabled = False
            btnNext.Enabled = False
            btnSaveandClose.Enabled = False
            btnAddAnother.Enabled = False
        End If
        Return blnReturn
    End Function

    ''' <summary>
    ''' Returns InvalidForm after showing the validation message, DataNotChanged when the controls
    ''' match the snapshot, DataChangedAndSaved after a successful update and grid refresh, or
    ''' SystemError when UpdateData fails. DataChangedNotSaved and NoError are not produced here.
    ''' </summary>
    Private Function DataAction_Update() As Integer
        Dim intReturn As Integer = ClsErrCodes.DataNotChanged
        If ValidateData() = "" Then
            If HasDataChanged() Then
                If UpdateData(ID) Then
                    ' The grid is refreshed and the saved record reselected, so the Back and Next
                    ' handlers can compare its new row index.
                    SystemUserAccount.ExtendedDataGridView1.RefreshGrid()
                    SystemUserAccount.ExtendedDataGridView1.SelectRecord(ID)
                    intReturn = ClsErrCodes.DataChangedAndSaved
                    If SystemUserAccount.ExtendedDataGridView1.RowCount = 0 Then
                        btnBack.Enabled = False
                        btnNext.Enabled = False
                        btnSaveandClose.Enabled = False
                        btnAddAnother.Enabled = False
                    End If
                Else
                    intReturn = ClsErrCodes.SystemError
                End If
            End If
        Else
            MsgBox(ValidateData(), MsgBoxStyle.OkOnly)
            intReturn = ClsErrCodes.InvalidForm
        End If
        Return intReturn
    End Function

    ''' <summary>
    ''' One-shot timer: the first tick disables it and hides this form's save message, so the label
    ''' shows for the 4000 ms interval set before each start.
    ''' </summary>
    Friend WithEvents TimerDisplay As New Timer

    Private Sub TimerDisplay_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerDisplay.Tick
        TimerDisplay.Enabled = False
        lblSaveInfo.Visible = False
    End Sub

    ''' <summary>
    ''' Same pattern for the list form's save label, which is used when a save is followed by
    ''' closing this form.
    ''' </summary>
    Friend WithEvents MainFormTimerDisplay As New Timer

    Private Sub MainFormTimerDisplay_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainFormTimerDisplay.Tick
        MainFormTimerDisplay.Enabled = False
        SystemUserAccount.lblSaveInfo.Visible = False
    End Sub
    ''' <summary>
    ''' Mode values compared with and written to the list form's FormMode property.
    ''' </summary>
    Private Enum ClsFormMode
        FormAdd = 1
        FormEdit = 2
    End Enum
    Private Enum ClsDataAction
        InsertData = 1
        UpdateData = 2
    End Enum
    ''' <summary>
    ''' Result codes produced by DataAction_Update and switched on by the navigation and save
    ''' handlers.
    ''' </summary>
    Private Enum ClsErrCodes
        NoError = 0
        InvalidForm = 1
        DataChangedNotSaved = 2
        DataChangedAndSaved = 3
        DataNotChanged = 4
        SystemError = 5
    End Enum
End Class
