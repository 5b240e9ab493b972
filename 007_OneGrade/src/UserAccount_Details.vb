Option Explicit On

Imports System.Data.SqlClient
Imports System.ComponentModel

Public Class UserAccount_Details

    Dim m_ExtendedDataGridSelectedValue As Integer = 0
    Dim SelectedRowIndex As Integer
    Dim ID As Integer
    Dim strUserName As String = ""
    Dim strSurname As String = ""
    Dim strForenames As String = ""
    Dim strPassword As String = ""
    Dim strUnreadPassword As String = ""
    Dim strEmailAddress As String = ""
    Dim blnEnabled As Boolean = True
    Dim PermissionGroupTypeID As Integer = 0
    Dim blnAdministrator As Boolean = True
    Dim OriginalPermissionGroup As Integer = 0
    Dim strOAuthUserName As String = ""
    Dim intID As Integer = 0
    Dim DataAction As Integer
    Dim m_DataSaved As Boolean = False
    Dim dtAllocated As New DataTable
    Dim dtUnAllocated As New DataTable
    Dim HasPermissionDataChanged As Boolean = False

    Private Sub Details_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            Me.Show()

            Loadcbo()

            If UserAccount.FormMode = Enums.FormMode.NewForm Then
                'We are adding a record - Disable Left and Right Navigation buttons.
                DataAction = Enums.DataAction.INSERT
                btnBack.Visible = False
                btnNext.Visible = False
                txtUserName.Focus()

                'ensure the cbo isn't set to anything already.
                cboPermissionGroupType.SelectedValue = DBNull.Value

                'The initial dt needs to have some columns in it before you can try to declair & call them.
                Dim dtAllocatedColumnID = New DataColumn("PermissionGroupID")
                dtAllocatedColumnID.DataType = Type.GetType("System.Int32")

                Dim dtAllocatedColumnName = New DataColumn("PermissionGroupName")
                dtAllocatedColumnName.DataType = Type.GetType("System.String")

                dtAllocated.Columns.Add(dtAllocatedColumnID)
                dtAllocated.Columns.Add(dtAllocatedColumnName)
            Else
                'We are editing a record - Hide the Add Another button.
                DataAction = Enums.DataAction.UPDATE
                btnAddAnother.Visible = False

                'Let's find out which row is selected.....
                SelectedRowIndex = UserAccount.ExtendedDataGridView1.SelectedRowIndex

                'And which ID this is linked to.
                ID = UserAccount.ExtendedDataGridView1.SelectedRecordID

                'Then we can load the data for this ID.
                LoadData(ID)

                btnCancel.Focus()

            End If

            HasPermissionDataChanged = False
            ReplaceOAuthUserNameEmptySpacesWithNulls()

        Catch ex As Exception
            'Report the exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub Loadcbo()

        'This loads the Combobox with the data from the database which is needed for the user to choose from!
        Dim DBConnStringOBJ As New DBConnectionString
        Dim ConnString As String = DBConnStringOBJ.DatabaseConnectionString

        Try
            'We are about to get data, so let's display the wait cursor.
            Cursor.Current = Cursors.WaitCursor

            Dim sql = "SELECT PermissionGroupTypeID, PermissionGroupTypeName FROM PermissionGroupType "

            Using sqlConnection1 As New SqlConnection(ConnString)
                sqlConnection1.Open()

                Using cmd As New SqlCommand(sql, sqlConnection1)
                    'Just trying a reader for this one!
                    Dim reader As SqlDataReader = cmd.ExecuteReader()

                    ' connect the reader to the control and bind to field(s)
                    Dim data = New DataTable()

                    data.Load(reader)

                    cboPermissionGroupType.ValueMember = "PermissionGroupTypeID"
                    cboPermissionGroupType.DisplayMember = "PermissionGroupTypeName"
                    cboPermissionGroupType.DataSource = data

                    cboPermissionGroupType.Enabled = True

                    sqlConnection1.Close()
                End Using
            End Using

        Catch ex As Exception
            'Report the exception
            ErrMsgbox.Show("There was a problem connecting to the SQL Server Database." + vbNewLine + ex.Message, ex.StackTrace)
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub
    Private Sub ReplaceOAuthUserNameEmptySpacesWithNulls()

        'Only needs to be incorporated for OneGrade updates pre-v1.24.  Post v1.24 we are unlikely to need it.

        'This was used due to a bug back when this screen was being developed.  Empty spaces were entered into the DB for OAuthUserName.  (or indeed blank spaces)
        'It was understood that OAuthUserName could remain NULL (It is used for web logins)
        'In order for the onegrade webapp (and API) to operate properly, all empty OAuth's should be null in the database.
        'Therefore, this process will fix it (it will become mandatory for all OneGrade webapp user accounts to have defined OAuthUserNames set from V1.37 onwards)

        'NOTE: A null OAuthUserName will not break anything to do with the Onegrade WindowsApp

        'NOTE2: this maintenance should be completed prior to any live OAuthUserName (or UserName) changes being allowed in this screen.

        Dim DBConnStringOBJ As New DBConnectionString
        Dim ConnString As String = DBConnStringOBJ.DatabaseConnectionString

        If DBConnStringOBJ.ConnectionOK Then
            Try

                Using sqlConnection1 As New SqlConnection(ConnString)
                    Using cmd As New SqlCommand("UPDATE [User] SET OAuthUserName = NULL WHERE LEN(LTRIM(RTRIM(OAuthUserName))) = 0", sqlConnection1)
                        cmd.CommandType = CommandType.Text

                        sqlConnection1.Open()

                        cmd.ExecuteNonQuery()

                        sqlConnection1.Close()
                    End Using
                End Using

            Catch ex As Exception
                'Report the exception
                ErrMsgbox.Show("Replacing empty spaces with NULLs for OAuthUserName." + vbNewLine + ex.Message, ex.StackTrace)
            Finally

            End Try
        End If
    End Sub
    Private Function HasDataChanged() As Boolean
        'This compares the data in all the boxes on the screen with the original data.  If any have changed, True is returned, otherwise False is returned.
        Dim blnChanged As Boolean = False

        If strUserName <> txtUserName.Text.ToString Then blnChanged = True
        If strSurname <> txtSurname.Text.ToString Then blnChanged = True
        If strForenames <> txtForeNames.Text.ToString Then blnChanged = True
        If strPassword <> txtPassword.Text.ToString Then blnChanged = True
        If strEmailAddress <> txtEmailAddress.Text.ToString Then blnChanged = True
        If blnEnabled <> chkEnabled.Checked Then blnChanged = True
        If PermissionGroupTypeID <> IIf(IsNothing(cboPermissionGroupType.SelectedValue), 0, cboPermissionGroupType.SelectedValue) Then blnChanged = True

        If strOAuthUserName <> txtOAuthUserName.Text.ToString Then blnChanged = True

        If HasPermissionDataChanged = True Then blnChanged = True

        HasDataChanged = blnChanged
    End Function
    Private Function ValidateData() As String
        'This validates the data and returns an error message.  Each test overwrites the previous result, so the last error found is returned.

        'Define a Variable to hold the Result of the validation process.
        Dim strValidationResult As String = ""

        'Clean up Fields
        If String.IsNullOrWhiteSpace(txtUserName.Text.ToString) Then txtUserName.Text = ""
        If Len(txtUserName.Text.ToString) > 255 Then
            strValidationResult = "The UserName is longer than 255 characters."
        End If

        If String.IsNullOrWhiteSpace(txtSurname.Text.ToString) Then txtSurname.Text = ""
        If Len(txtSurname.Text.ToString) > 100 Then
            strValidationResult = "The Surname is longer than 100 characters."
        End If

        If String.IsNullOrWhiteSpace(txtForeNames.Text.ToString) Then txtForeNames.Text = ""
        If Len(txtForeNames.Text.ToString) > 100 Then
            strValidationResult = "The Forenames is longer than 100 characters."
        End If

        If Len(txtPassword.Text.ToString) > 50 Then
            strValidationResult = "The Password is longer than 50 characters."
        End If

        If String.IsNullOrWhiteSpace(txtEmailAddress.Text.ToString) Then txtEmailAddress.Text = ""
        If Len(txtEmailAddress.Text.ToString) > 100 Then
            strValidationResult = "The Email Address is longer than 100 characters."
        End If

        If Not chkEnabled.Checked And chkEnabled.Checked Then
            strValidationResult = "Enabled must be checked or unchecked."
        End If

        If String.IsNullOrWhiteSpace(txtOAuthUserName.Text.ToString) Then txtOAuthUserName.Text = ""
        If Len(txtOAuthUserName.Text.ToString) > 255 Then
            strValidationResult = "The OAuthUserName is longer than 255 characters."
        End If

        If IsNothing(cboPermissionGroupType.SelectedValue) Then
            strValidationResult = "You must select whether this User Account is for Staff or a Student."
        End If

        'Finally, return the result!!
        ValidateData = strValidationResult
    End Function
    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        Try
            Me.Close()
        Catch ex As Exception
            'Report the exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub
    Private Sub Details_Closing(ByVal sender As Object, ByVal e As CancelEventArgs) Handles Me.Closing
        'Do NOT restore the record selector of the main grid here.  Try the Move subroutine of the main grid.
        Try


            If Not m_DataSaved Then
                If HasDataChanged() Then
                    If MsgBox("Are you sure you wish to close?", MsgBoxStyle.YesNo + MsgBoxStyle.Question) = MsgBoxResult.Yes Then
                        'Continue closing.  - no need to do anything as this is already on its way to being closed.
                        UserAccount.Enabled = True
                        UserAccount.FormMode = Enums.FormMode.EditForm
                    Else
                        e.Cancel = True

                    End If
                Else
                    'Even if nothing has changed, we must enable  the main form, set it to the correct mode and then close the details form.
                    UserAccount.Enabled = True
                    UserAccount.FormMode = Enums.FormMode.EditForm
                End If
            Else
                'We have saved data at some point during this session.  No need to ask if the user if they are sure (as the changes have been saved) 
                'simply enable this screen, set it to the correct mode and close the details form!
                UserAccount.Enabled = True
                UserAccount.FormMode = Enums.FormMode.EditForm

            End If

        Catch ex As Exception
            'Report the exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub
    Private Sub UserAccount_Details_Move(sender As Object, e As EventArgs) Handles Me.Move
        'This keeps the screen away from the top left corner when it is on the primary monitor.

        Try
            If Screen.FromControl(Main.TabControl1).Primary = True Then
                Dim X As Integer = Me.Location.X
                Dim Y As Integer = Me.Location.Y

                If X < 30 Then X = 30
                If Y < 45 Then Y = 45

                Me.Location = New Point(X, Y)
            End If
        Catch ex As Exception
            'Report the exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub
    Private Sub btnBack_Click(sender As Object, e As EventArgs) Handles btnBack.Click
        'Move back a record in the main ExtendedDataGrid
        Dim intCurrentRecordID As Integer
        Dim intDataAction As Integer

        Try
            'Let's get the current record ID so we can check if it has been successful and highlight the correct row.
            intCurrentRecordID = UserAccount.ExtendedDataGridView1.GetRowIndex(ID)

            intDataAction = DataAction_Update()

            Select Case intDataAction
                Case Enums.DataAction_Update.NoUpdate_NoContinue      'data isn't valid - stay on this record.
                    Exit Try

                Case Enums.DataAction_Update.Update_Continue      'data successfully updated.
                    'Refresh the row in the dgv and move to preceding record.
                    TimerDisplay.Interval = 4000
                    lblSaveInfo.Text = "The record was saved successfully"
                    lblSaveInfo.Visible = True
                    TimerDisplay.Enabled = True

                    'Refresh row in the DGV.
                    UserAccount.ExtendedDataGridView1.RefreshRow(intCurrentRecordID)

                    'Finally Move back a record in the ExtendedDataGrid
                    If UserAccount.ExtendedDataGridView1.GetRowIndex(ID) < intCurrentRecordID Then
                        UserAccount.ExtendedDataGridView1.MoveBackRecord(False)
                    Else
                        UserAccount.ExtendedDataGridView1.MoveBackRecord(True)
                    End If

                    SelectedRowIndex = UserAccount.ExtendedDataGridView1.SelectedRowIndex

                Case Enums.DataAction_Update.NoUpdate_Continue      'data hasn't changed so move to previous record.
                    'Finally Move back a record in the ExtendedDataGrid
                    UserAccount.ExtendedDataGridView1.MoveBackRecord(True)
            End Select

            ID = UserAccount.ExtendedDataGridView1.SelectedRecordID


            If ID > 0 Then
                'we can populate another record in full.
                'Read the data from the edited record from the DB and update the form UI.
                LoadData(ID)
            Else
                'This is the end of the recordset or the recordset has been reduced to zero records
                btnBack.Enabled = False
                btnNext.Enabled = False
                btnSaveandClose.Enabled = False
            End If

        Catch ex As Exception
            'Report the exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub
    Private Sub btnNext_Click(sender As Object, e As EventArgs) Handles btnNext.Click
        'Move to the  next record in the main ExtendedDataGrid
        Dim intCurrentRecordID As Integer
        Dim intDataAction As Integer

        Try
            'Let's get the current record ID so we can check if it has been successful and highlight the correct row.
            intCurrentRecordID = UserAccount.ExtendedDataGridView1.GetRowIndex(ID)

            intDataAction = DataAction_Update()

            Select Case intDataAction
                Case Enums.DataAction_Update.NoUpdate_NoContinue      'data isn't valid - stay on this record.
                    Exit Try

                Case Enums.DataAction_Update.Update_Continue      'data successfully updated.
                    'Refresh the row in the dgv and move to next record.
                    TimerDisplay.Interval = 4000
                    lblSaveInfo.Text = "The record was saved successfully"
                    lblSaveInfo.Visible = True
                    TimerDisplay.Enabled = True

                    'Refresh row in the DGV.
                    UserAccount.ExtendedDataGridView1.RefreshRow(intCurrentRecordID)

                    'Finally Move forward a record in the ExtendedDataGrid
                    If UserAccount.ExtendedDataGridView1.GetRowIndex(ID) > intCurrentRecordID Then
                        UserAccount.ExtendedDataGridView1.MoveNextRecord(False)
                    Else
                        UserAccount.ExtendedDataGridView1.MoveNextRecord(True)
                    End If

                    SelectedRowIndex = UserAccount.ExtendedDataGridView1.SelectedRowIndex

                Case Enums.DataAction_Update.NoUpdate_Continue      'data hasn't changed so move to next record.
                    'Finally Move forward a record in the ExtendedDataGrid
                    UserAccount.ExtendedDataGridView1.MoveNextRecord(True)
            End Select

            ID = UserAccount.ExtendedDataGridView1.SelectedRecordID

            If ID > 0 Then
                'we can populate another record in full.
                'Read the data from the edited record from the DB and update the form UI.
                LoadData(ID)

            Else
                'This is the end of the recordset or the recordset has been reduced to zero records
                btnBack.Enabled = False
                btnNext.Enabled = False
                btnSaveandClose.Enabled = False

            End If
        Catch ex As Exception
            'Report the exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub
    Private Function InsertData() As Integer
        Dim DBConnStringOBJ As New DBConnectionString
        Dim ConnString As String = DBConnStringOBJ.DatabaseConnectionString

        If DBConnStringOBJ.ConnectionOK Then
            Try

                Using sqlConnection1 As New SqlConnection(ConnString)
                    Using cmd As New SqlCommand("INSERT [User] (UserName, Title, Forenames, Surname, EmailAddress, Enabled, Password, PermissionGroupTypeID, CreatedBy, CreatedDate, OAuthUserName) VALUES (@UserName, @Title, @Forenames, @Surname, @EmailAddress, @Enabled, @Password, @PermissionGroupTypeID, @CreatedBy, @CreatedDate, @OAuthUserName); SELECT SCOPE_IDENTITY()", sqlConnection1)

                        cmd.Parameters.Add("@UserName", SqlDbType.VarChar)
                        cmd.Parameters("@UserName").Value = txtUserName.Text.ToString()

                        cmd.Parameters.Add("@Title", SqlDbType.VarChar)
                        cmd.Parameters("@Title").Value = "" 'Title was removed from the design in version 1.13

                        cmd.Parameters.Add("@Forenames", SqlDbType.VarChar)
                        cmd.Parameters("@Forenames").Value = txtForeNames.Text.ToString()

                        cmd.Parameters.Add("@Surname", SqlDbType.VarChar)
                        cmd.Parameters("@Surname").Value = txtSurname.Text.ToString()

                        cmd.Parameters.Add("@EmailAddress", SqlDbType.VarChar)
                        cmd.Parameters("@EmailAddress").Value = txtEmailAddress.Text.ToString()

                        cmd.Parameters.Add("@Password", SqlDbType.VarChar)
                        Try
                            cmd.Parameters("@Password").Value = IIf(String.IsNullOrWhiteSpace(txtPassword.Text), "", "ENCRYPTED:" + EncryptDecrypt.Encrypt(txtPassword.Text))
                            'If the Encrypt function fails, the record is saved without a password.

                        Catch ex As Exception
                            MsgBox("The password could not be saved." + vbCrLf + ex.Message, MsgBoxStyle.Information, "Problem Saving Password")
                            cmd.Parameters("@Password").Value = ""
                        End Try

                        cmd.Parameters.Add("@Enabled", SqlDbType.Bit)
                        cmd.Parameters("@Enabled").Value = chkEnabled.Checked

                        cmd.Parameters.Add("@PermissionGroupTypeID", SqlDbType.Int)
                        cmd.Parameters("@PermissionGroupTypeID").Value = cboPermissionGroupType.SelectedValue

                        cmd.Parameters.Add("@CreatedBy", SqlDbType.VarChar)
                        cmd.Parameters("@CreatedBy").Value = GlobalVariables.SystemUserName

                        cmd.Parameters.Add("@CreatedDate", SqlDbType.DateTime)
                        cmd.Parameters("@CreatedDate").Value = Now

                        cmd.Parameters.Add("@OAuthUserName", SqlDbType.VarChar)
                        'Prevent this from going in empty - better if enter a null if empty.
                        cmd.Parameters("@OAuthUserName").Value = IIf(String.IsNullOrWhiteSpace(txtOAuthUserName.Text.ToString), Convert.DBNull, txtOAuthUserName.Text.ToString)

                        cmd.CommandType = CommandType.Text

                        sqlConnection1.Open()

                        ID = cmd.ExecuteScalar()

                        sqlConnection1.Close()
                    End Using
                End Using

            Catch ex As Exception
                'Report the exception
                ErrMsgbox.Show("There was a problem saving the User data to the database." + vbNewLine + ex.Message, ex.StackTrace)
                ID = 0
            End Try

            'So, we have added a new User, has the new permission data (HasPermissionDataChanged = True) and have the new User committed to the DB (ID > 0)
            'Then insert the Permission Data into PermissionGroupUser.
            If HasPermissionDataChanged And ID > 0 And cboPermissionGroupType.SelectedValue = 1 Then


                'loop through the dtAllocated datatable
                Dim intCounter As Integer = 0
                For Each row As DataRow In dtAllocated.Rows
                    'Insert the PermissionData for this PermissionGroupUser to the DB
                    InsertPermissionGroupUser(ID, dtAllocated.Rows(intCounter)(0))
                    intCounter += 1
                Next
            End If

        Else
            ID = 0
        End If
        'Here we can check if ID > 0 and refresh the data grid view and (or) select the row with the returned ID:
        InsertData = ID
    End Function
    Private Function UpdateData(ByVal ID As Integer) As Boolean
        Dim blnSuccess As Boolean = True
        Dim blnRecordWasUpdatedCorrectly As Boolean = False
        Dim DBConnStringOBJ As New DBConnectionString
        Dim ConnString As String = DBConnStringOBJ.DatabaseConnectionString

        If DBConnStringOBJ.ConnectionOK Then
            Try

                Using sqlConnection1 As New SqlConnection(ConnString)
                    Using cmd As New SqlCommand("UPDATE [User] SET UserName = @UserName, Forenames = @Forenames, Surname = @Surname, EmailAddress = @EmailAddress, Password = @Password, Enabled = @Enabled, PermissionGroupTypeID = @PermissionGroupTypeID, LastModifiedBy = @LastModifiedBy, LastModifiedDate = @LastModifiedDate, OAuthUserName = @OAuthUserName WHERE UserID = @ID", sqlConnection1)

                        cmd.Parameters.Add("@ID", SqlDbType.Int)
                        cmd.Parameters("@ID").Value = ID

                        cmd.Parameters.Add("@UserName", SqlDbType.VarChar)
                        cmd.Parameters("@UserName").Value = txtUserName.Text.ToString()

                        cmd.Parameters.Add("@Forenames", SqlDbType.VarChar)
                        cmd.Parameters("@Forenames").Value = txtForeNames.Text.ToString()

                        cmd.Parameters.Add("@Surname", SqlDbType.VarChar)
                        cmd.Parameters("@Surname").Value = txtSurname.Text.ToString()

                        cmd.Parameters.Add("@EmailAddress", SqlDbType.VarChar)
                        cmd.Parameters("@EmailAddress").Value = txtEmailAddress.Text.ToString()

                        cmd.Parameters.Add("@Password", SqlDbType.VarChar)
                        Try
                            cmd.Parameters("@Password").Value = IIf(String.IsNullOrWhiteSpace(txtPassword.Text), strUnreadPassword, "ENCRYPTED:" + EncryptDecrypt.Encrypt(txtPassword.Text))
                            'If the Encrypt function fails, the record is saved without a password.

                        Catch ex As Exception
                            MsgBox("The password could not be saved." + vbCrLf + ex.Message, MsgBoxStyle.Information, "Problem Saving Password")
                            cmd.Parameters("@Password").Value = ""
                        End Try

                        cmd.Parameters.Add("@Enabled", SqlDbType.Bit)
                        cmd.Parameters("@Enabled").Value = chkEnabled.Checked

                        cmd.Parameters.Add("@PermissionGroupTypeID", SqlDbType.Int)
                        cmd.Parameters("@PermissionGroupTypeID").Value = cboPermissionGroupType.SelectedValue

                        cmd.Parameters.Add("@LastModifiedBy", SqlDbType.VarChar)
                        cmd.Parameters("@LastModifiedBy").Value = GlobalVariables.SystemUserName

                        cmd.Parameters.Add("@LastModifiedDate", SqlDbType.DateTime)
                        cmd.Parameters("@LastModifiedDate").Value = Now

                        cmd.Parameters.Add("@OAuthUserName", SqlDbType.VarChar)
                        cmd.Parameters("@OAuthUserName").Value = IIf(String.IsNullOrWhiteSpace(txtOAuthUserName.Text.ToString), DBNull.Value, txtOAuthUserName.Text.ToString)

                        cmd.CommandType = CommandType.Text

                        sqlConnection1.Open()

                        cmd.ExecuteNonQuery()

                        sqlConnection1.Close()

                        'It is good to separate this test (record being updated successfully) as opposed to any old update failure.
                        'Only when the record has been updated correctly are the permission groups rewritten.
                        blnRecordWasUpdatedCorrectly = True

                    End Using
                End Using

            Catch ex As Exception
                'Report the exception
                ErrMsgbox.Show("There was a problem saving the User data to the database." + vbNewLine + ex.Message, ex.StackTrace)
                blnSuccess = False
            Finally

            End Try

            'The User has been updated.
            'Now check to see if HasPermissionDataChanged = True
            'This tells you if the User has been allocated a new Permission Group
            'So delete existing rows in PermissionGroupUser for the relevant UserID
            'With it's allocated PermissionGroupID and insert the new one according to 
            'what has been allocated by the admin user.
            If HasPermissionDataChanged And ID > 0 And blnRecordWasUpdatedCorrectly Then

                DeletePermissionGroupUser(ID)
                If cboPermissionGroupType.SelectedValue = 1 Then

                    'loop through the dtAllocated datatable
                    Dim intCounter As Integer = 0
                    For Each row As DataRow In dtAllocated.Rows
                        'Insert the PermissionData for this PermissionGroupUser to the DB
                        InsertPermissionGroupUser(ID, dtAllocated.Rows(intCounter)(0))
                        intCounter += 1
                    Next
                End If
            End If

        Else
            blnSuccess = False
        End If

        UpdateData = blnSuccess
    End Function
    Private Sub InsertPermissionGroupUser(UserID As Integer, PermissionGroupID As Integer)
        Dim DBConnStringOBJ As New DBConnectionString
        Dim ConnString As String = DBConnStringOBJ.DatabaseConnectionString

        If DBConnStringOBJ.ConnectionOK Then
            Try

                Using sqlConnection1 As New SqlConnection(ConnString)
                    Using cmd As New SqlCommand("INSERT [PermissionGroupUser] (UserID, PermissionGroupID, CreatedBy, CreatedDate) VALUES (@UserID, @PermissionGroupID, @CreatedBy, @CreatedDate)", sqlConnection1)

                        cmd.Parameters.Add("@UserID", SqlDbType.Int)
                        cmd.Parameters("@UserID").Value = UserID

                        cmd.Parameters.Add("@PermissionGroupID", SqlDbType.Int)
                        cmd.Parameters("@PermissionGroupID").Value = PermissionGroupID

                        cmd.Parameters.Add("@CreatedBy", SqlDbType.VarChar)
                        cmd.Parameters("@CreatedBy").Value = GlobalVariables.SystemUserName

                        cmd.Parameters.Add("@CreatedDate", SqlDbType.DateTime)
                        cmd.Parameters("@CreatedDate").Value = Now

                        cmd.CommandType = CommandType.Text

                        sqlConnection1.Open()

                        cmd.ExecuteNonQuery()

                        sqlConnection1.Close()

                    End Using
                End Using

            Catch ex As Exception
                'Report the exception
                ErrMsgbox.Show("There was a problem saving the PermissionGroupUser data to the database." + vbNewLine + ex.Message, ex.StackTrace)
            Finally

            End Try

        End If
    End Sub
    Private Sub DeletePermissionGroupUser(UserID As Integer)
        Dim DBConnStringOBJ As New DBConnectionString
        Dim ConnString As String = DBConnStringOBJ.DatabaseConnectionString

        If DBConnStringOBJ.ConnectionOK Then
            Try

                Using sqlConnection1 As New SqlConnection(ConnString)
                    Using cmd As New SqlCommand("DELETE [PermissionGroupUser] FROM [PermissionGroupUser] WHERE UserID = @UserID", sqlConnection1)
                        cmd.Parameters.Add("@UserID", SqlDbType.Int)
                        cmd.Parameters("@UserID").Value = UserID

                        cmd.CommandType = CommandType.Text

                        sqlConnection1.Open()

                        cmd.ExecuteNonQuery()

                        sqlConnection1.Close()
                    End Using
                End Using

            Catch ex As Exception
                'Report the exception
                ErrMsgbox.Show("There was a problem removing the PermissionGroupUser data from the database." + vbNewLine + ex.Message, ex.StackTrace)
            Finally

            End Try

        End If
    End Sub
    Private Sub LoadData(ID As Integer)
        Dim DBConnStringOBJ As New DBConnectionString
        Dim ConnString As String = DBConnStringOBJ.DatabaseConnectionString

        If DBConnStringOBJ.ConnectionOK Then
            Try

                'This is all it takes to make a reader.  No need for create instance of objects now.
                Using sqlConnection1 As New SqlConnection(ConnString)
                    Using cmd As New SqlCommand("SELECT * FROM [User] WHERE UserID = @ID", sqlConnection1)
                        cmd.Parameters.Add("@ID", SqlDbType.Int)
                        cmd.Parameters("@ID").Value = ID

                        cmd.CommandType = CommandType.Text

                        sqlConnection1.Open()

                        Dim readercommand = cmd.ExecuteReader

                        While readercommand.Read
                            'Note: no datatable, straight into variables - smashing!

                            strUserName = (readercommand("UserName").ToString())
                            strSurname = (readercommand("Surname").ToString())
                            strForenames = (readercommand("Forenames").ToString())
                            strEmailAddress = (readercommand("EmailAddress").ToString())
                            strPassword = (readercommand("Password").ToString())
                            strUnreadPassword = ""
                            blnEnabled = CBool(readercommand("Enabled"))
                            intID = CInt(readercommand("UserID"))

                            PermissionGroupTypeID = IIf(IsNumeric(readercommand("PermissionGroupTypeID")), readercommand("PermissionGroupTypeID"), 0)

                            strOAuthUserName = readercommand("OAuthUserName").ToString

                        End While

                        sqlConnection1.Close()
                    End Using
                End Using

            Catch ex As Exception
                'Report the exception
                ErrMsgbox.Show("The record could not be read from the database." + vbNewLine + ex.Message, ex.StackTrace)
            Finally

            End Try

        End If

        If intID > 0 Then

            chkEnabled.Checked = blnEnabled
            txtUserName.Text = IIf(String.IsNullOrWhiteSpace(strUserName), "", strUserName)

            txtSurname.Text = IIf(String.IsNullOrWhiteSpace(strSurname), "", strSurname)

            txtForeNames.Text = IIf(String.IsNullOrWhiteSpace(strForenames), "", strForenames)

            txtEmailAddress.Text = IIf(String.IsNullOrWhiteSpace(strEmailAddress), "", strEmailAddress)
            txtOAuthUserName.Text = IIf(String.IsNullOrWhiteSpace(strOAuthUserName), "", strOAuthUserName)

            cboPermissionGroupType.SelectedValue = PermissionGroupTypeID
            'Setting the combo above runs its change handler; loading a record is not a user change.
            HasPermissionDataChanged = False

            If String.IsNullOrWhiteSpace(strPassword) Then
                txtPassword.Text = ""
            Else
                Try

                    txtPassword.Text = EncryptDecrypt.Decrypt(strPassword, "YOUR_DECRYPTION_KEY")
                    strPassword = txtPassword.Text
                Catch ex As Exception
                    MsgBox("The password could not be retrived and decrypted from the database." + vbCrLf + ex.Message, MsgBoxStyle.Information, "Password Reading Problem")
                    txtPassword.Text = ""
                    ' The blank box stands for the stored password, which UpdateData keeps.
                    strUnreadPassword = strPassword
                    strPassword = ""
                End Try
            End If
        End If

        If IsNothing(cboPermissionGroupType.SelectedValue) Then
            'Disable all buttons
            btnAlloc.Enabled = False
            btnUnAlloc.Enabled = False
            Exit Sub
        End If

        'Populate the Permissions Listboxes.
        '#####################################
        'Get and populate the allocated items:
        Dim DBConnStringOBJ2 As New DBConnectionString
        Dim ConnString2 As String = DBConnStringOBJ2.DatabaseConnectionString

        If DBConnStringOBJ2.ConnectionOK Then
            Try
                'Can totally reset the datatable here as the record has already been selected and updated from before 
                dtAllocated.Clear()

                Using sqlConnection1 As New SqlConnection(ConnString2)
                    Using cmd As New SqlCommand("SELECT PG.PermissionGroupID, PG.PermissionGroupName FROM PermissionGroupUser PGU INNER JOIN PermissionGroup PG ON PGU.PermissionGroupID = PG.PermissionGroupID WHERE UserID = @ID", sqlConnection1)

                        cmd.Parameters.Add("@ID", SqlDbType.Int)
                        cmd.Parameters("@ID").Value = ID

                        cmd.CommandType = CommandType.Text

                        Using sdapDisplay As New SqlDataAdapter(cmd)
                            Using dtAllocated ' Clean up after us!
                                sdapDisplay.Fill(dtAllocated)
                            End Using
                        End Using
                    End Using
                End Using
            Catch ex As Exception
                'Report the exception
                MsgBox("There was a problem with the datasource.  " + ex.Message, MsgBoxStyle.Critical, "Problem loading from datasource")
            End Try
        End If

        'The sql command may not execute if it can't find a valid recordset!!
        lbAllocated.DataSource = dtAllocated
        lbAllocated.DisplayMember = "PermissionGroupName"

        '#####################################
        'Next, gather and populate the UnAllocated ListBox
        Dim DBConnStringOBJ3 As New DBConnectionString
        Dim ConnString3 As String = DBConnStringOBJ3.DatabaseConnectionString

        If DBConnStringOBJ3.ConnectionOK Then
            Try
                'Can totally reset the datatable here as the record has already been selected and updated from before 
                dtUnAllocated.Clear()

                Using sqlConnection1 As New SqlConnection(ConnString3)
                    Using cmd As New SqlCommand("SELECT PG.PermissionGroupID, PG.PermissionGroupName FROM PermissionGroup PG WHERE PG.IsActive = 1 AND PG.PermissionGroupTypeID = @PermissionGroupTypeID AND NOT EXISTS (SELECT PGU.PermissionGroupID FROM PermissionGroupUser PGU WHERE UserID = @ID AND PGU.PermissionGroupID = PG.PermissionGroupID)", sqlConnection1)

                        cmd.Parameters.Add("@ID", SqlDbType.Int)
                        cmd.Parameters("@ID").Value = ID

                        cmd.Parameters.Add("@PermissionGroupTypeID", SqlDbType.Int)
                        cmd.Parameters("@PermissionGroupTypeID").Value = cboPermissionGroupType.SelectedValue

                        cmd.CommandType = CommandType.Text

                        Using sdapDisplay As New SqlDataAdapter(cmd)
                            Using dtUnAllocated ' Clean up after us!
                                sdapDisplay.Fill(dtUnAllocated)
                            End Using
                        End Using
                    End Using
                End Using
            Catch ex As Exception
                'Report the exception
                MsgBox("There was a problem with the datasource.  " + ex.Message, MsgBoxStyle.Critical, "Problem loading from datasource")
            End Try
        End If

        'The sql command may not execute if it can't find a valid recordset!!
        lbUnallocated.DataSource = dtUnAllocated
        lbUnallocated.DisplayMember = "PermissionGroupName"
    End Sub
    Private Sub btnSaveandClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSaveandClose.Click
        'Save the data and close the form.
        Try

            If SaveData() Then
                'We've just saved data and can now close.

                UserAccount.Enabled = True
                'Set the main screen back to View Only.
                UserAccount.FormMode = Enums.FormMode.EditForm

                If DataAction = Enums.DataAction.INSERT Then
                    txtUserName.Text = ""
                    txtSurname.Text = ""
                    txtForeNames.Text = ""
                    txtPassword.Text = ""
                    txtEmailAddress.Text = ""
                    txtOAuthUserName.Text = ""
                    chkEnabled.Checked = True
                End If

                m_DataSaved = True

                Me.Close()


            Else
                'Don't close, let the user finish inputting the data and try again.
                m_DataSaved = False
            End If
        Catch ex As Exception
            'Report the exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub
    Private Sub btnAddAnother_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAddAnother.Click
        'Only a new record can be inserted here when the screen is in Add mode.  Therefore btnAddAnother is hidden in Modify mode.
        Try
            'Validate Data and return the result
            If ValidateData() = "" Then
                'if validation result = "" then insert data
                ID = InsertData()

                If ID > 0 Then
                    'Refresh the datagrid
                    UserAccount.ExtendedDataGridView1.RefreshGrid()
                    UserAccount.ExtendedDataGridView1.SelectRecord(ID)

                    'Clear the form
                    txtUserName.Text = ""
                    txtSurname.Text = ""
                    txtForeNames.Text = ""
                    txtPassword.Text = ""
                    txtEmailAddress.Text = ""
                    txtOAuthUserName.Text = ""
                    chkEnabled.Checked = True


                    'Display a message to the user that the data has been saved.
                    TimerDisplay.Interval = 4000
                    lblSaveInfo.Text = "The record was saved successfully"
                    lblSaveInfo.Visible = True
                    TimerDisplay.Enabled = True
                End If
            Else
                MsgBox(ValidateData())
            End If
        Catch ex As Exception
            'Report the exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try

    End Sub
    Private Function SaveData() As Boolean
        'Called from the SaveandClose Click event.  If the data has been changed by the user AND is valid, an update takes place 
        'AND the EDGV on the main screen is updated.
        'SaveData will return True if data is valid or hasn't changed as in both cases a successful save will have taken place.
        Dim blnSaved As Boolean = False
        Dim intDataAction As Integer

        intDataAction = DataAction

        Select Case intDataAction
            Case Enums.DataAction.INSERT
                'We have a .add
                'First check if validation is OK:
                If ValidateData() = "" Then
                    'if validation result = "" then insert data
                    ID = InsertData()

                    If ID > 0 Then
                        'Refresh the datagrid
                        UserAccount.ExtendedDataGridView1.RefreshGrid()
                        UserAccount.ExtendedDataGridView1.SelectRecord(ID)

                        blnSaved = True
                        'Display a message to the user that the data has been saved.
                        MainFormTimerDisplay.Interval = 4000
                        UserAccount.lblSaveInfo.Text = "The record was saved successfully"
                        UserAccount.lblSaveInfo.Visible = True
                        MainFormTimerDisplay.Enabled = True
                    End If
                Else
                    MsgBox(ValidateData())
                End If

            Case Enums.DataAction.UPDATE
                Dim intReturn As Integer
                intReturn = DataAction_Update()
                'DataAction_Update will Return with 1 (not OK), 4 (No data change) or 3 (Data update successful)

                If intReturn = Enums.DataAction_Update.Update_Continue Or intReturn = Enums.DataAction_Update.NoUpdate_Continue Then
                    blnSaved = True
                    'We want to display a message to the user that the record has been updated successfully if.....
                    If intReturn = Enums.DataAction_Update.Update_Continue Then
                        'the data has been saved.
                        MainFormTimerDisplay.Interval = 4000
                        UserAccount.lblSaveInfo.Text = "The record was saved successfully"
                        UserAccount.lblSaveInfo.Visible = True
                        MainFormTimerDisplay.Enabled = True
                    End If
                Else
                    blnSaved = False
                End If

        End Select

        'Enable or Disable the Back and Next Buttons according to if record selected or not.
        If UserAccount.ExtendedDataGridView1.RowCount = 0 Then
            btnBack.Enabled = False
            btnNext.Enabled = False
            btnSaveandClose.Enabled = False
            btnAddAnother.Enabled = False
        End If

        SaveData = blnSaved

    End Function
    Private Function DataAction_Update() As Integer
        'Validates and, if the data has changed, updates the current record and the matching row of the main DGV.
        'DataAction_Update Function should only be called from the SaveandClose Click Event Handler, the btnNext_click and btnback_click event handlers.
        Dim intReturn As Integer = Enums.DataAction_Update.NoUpdate_Continue

        'First check if validation is OK:
        If ValidateData() = "" Then
            'if validation result = "" Then start update record
            'Now check if data has changed:
            If HasDataChanged() Then

                'Update data, if successful, then refresh the datagrid row:
                If UpdateData(ID) Then
                    'Refresh the datagridrow
                    UserAccount.ExtendedDataGridView1.UpdateValue(SelectedRowIndex, "UserName", txtUserName.Text)
                    UserAccount.ExtendedDataGridView1.UpdateValue(SelectedRowIndex, "OAuthUserName", txtOAuthUserName.Text)
                    UserAccount.ExtendedDataGridView1.UpdateValue(SelectedRowIndex, "Surname", txtSurname.Text)
                    UserAccount.ExtendedDataGridView1.UpdateValue(SelectedRowIndex, "Forenames", txtForeNames.Text)
                    UserAccount.ExtendedDataGridView1.UpdateValue(SelectedRowIndex, "EmailAddress", txtEmailAddress.Text)
                    UserAccount.ExtendedDataGridView1.UpdateValue(SelectedRowIndex, "Enabled", CStr(chkEnabled.Checked)) 'Handles obscure conversion error.
                    UserAccount.ExtendedDataGridView1.UpdateValue(SelectedRowIndex, "PermissionGroupTypeName", cboPermissionGroupType.SelectedItem(1))

                    'Now update the EDGV with the new data which is in dtAllocated.

                    'To do this, I need to concatenate the values in dtAllocated
                    'Then trim the last 2 characters
                    'Then write this to the unbound column "PermissionGroupNames" 
                    Dim strPermissionGroupNames As String = ""

                    'loop through the dtAllocated datatable
                    Dim intCounter As Integer = 0
                    For Each row As DataRow In dtAllocated.Rows
                        strPermissionGroupNames += dtAllocated.Rows(intCounter).Item(1) + ", "
                        intCounter += 1
                    Next

                    'trim the last 2 characters (bring the length of the string back by 2 characters)
                    If Len(strPermissionGroupNames) > 2 Then
                        strPermissionGroupNames = Strings.Left(strPermissionGroupNames, Len(strPermissionGroupNames) - 2)
                    End If

                    'Write this to the unbound column "PermissionGroupNames"
                    UserAccount.ExtendedDataGridView1.UpdateValue(SelectedRowIndex, "PermissionGroupNames", strPermissionGroupNames)

                    'The update was successful.
                    intReturn = Enums.DataAction_Update.Update_Continue

                    If UserAccount.ExtendedDataGridView1.RowCount = 0 Then
                        btnBack.Enabled = False
                        btnNext.Enabled = False
                        btnSaveandClose.Enabled = False
                        btnAddAnother.Enabled = False
                    End If
                Else
                    'Update has failed due to SQL error.
                    intReturn = Enums.DataAction_Update.NoUpdate_NoContinue
                End If
            Else
                'We didn't need to Update.
            End If
        Else
            'Data didn't validate.
            MsgBox(ValidateData())
            intReturn = Enums.DataAction_Update.NoUpdate_NoContinue
        End If

        DataAction_Update = intReturn
    End Function

    Friend WithEvents TimerDisplay As New Timer

    Private Sub TimerDisplay_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles TimerDisplay.Tick
        'When the timer counter reaches the prescribed figure, disable the timer and then the save info as appropriate.
        TimerDisplay.Enabled = False
        lblSaveInfo.Visible = False
    End Sub

    Friend WithEvents MainFormTimerDisplay As New Timer

    Private Sub MainFormTimerDisplay_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles MainFormTimerDisplay.Tick
        'When the timer counter reaches the prescribed figure, disable the timer and then the save info as appropriate.
        MainFormTimerDisplay.Enabled = False
        UserAccount.lblSaveInfo.Visible = False
    End Sub

    Private Sub btnAlloc_Click(sender As Object, e As EventArgs) Handles btnAlloc.Click
        If lbUnallocated.Items.Count > 0 And cboPermissionGroupType.SelectedValue > 0 Then
            Dim PermissionGroupID As Integer = lbUnallocated.SelectedItem(0)
            Dim intCounter As Integer = 0

            Dim dr As DataRow = dtAllocated.NewRow

            dr("PermissionGroupID") = lbUnallocated.SelectedItem(0)
            dr("PermissionGroupName") = lbUnallocated.SelectedItem(1)

            dtAllocated.Rows.Add(dr)
            dtUnAllocated.AcceptChanges()
            For Each dr In dtUnAllocated.Rows
                If dtUnAllocated.Rows(intCounter)(0) = PermissionGroupID Then
                    dtUnAllocated.Rows(intCounter).Delete()
                End If
                intCounter += 1
            Next

            dtUnAllocated.AcceptChanges()

            lbAllocated.DataSource = dtAllocated
            lbUnallocated.DataSource = dtUnAllocated

            HasPermissionDataChanged = True
        End If
    End Sub

    Private Sub btnUnAlloc_Click(sender As Object, e As EventArgs) Handles btnUnAlloc.Click
        If lbAllocated.Items.Count > 0 And cboPermissionGroupType.SelectedValue > 0 Then
            Dim PermissionGroupID As Integer = lbAllocated.SelectedItem(0)
            Dim intCounter As Integer = 0

            Dim dr As DataRow = dtUnAllocated.NewRow

            dr("PermissionGroupID") = lbAllocated.SelectedItem(0)
            dr("PermissionGroupName") = lbAllocated.SelectedItem(1)

            dtUnAllocated.Rows.Add(dr)
            dtAllocated.AcceptChanges()

            For Each dr In dtAllocated.Rows
                If dtAllocated.Rows(intCounter)(0) = PermissionGroupID Then
                    dtAllocated.Rows(intCounter).Delete()
                End If
                intCounter += 1
            Next

            dtAllocated.AcceptChanges()

            lbAllocated.DataSource = dtAllocated
            lbUnallocated.DataSource = dtUnAllocated

            HasPermissionDataChanged = True
        End If
    End Sub

    Private Sub cboPermissionGroupType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboPermissionGroupType.SelectedIndexChanged
        'NOTE: Here we will enable and disable the permission area according to PermissionGroupType.  Students don't get to use this screen for permissions.  Permission on students is given on the Student Screen.
        lblStudentPermissionInfo.Visible = False

        If Not IsNothing(cboPermissionGroupType.SelectedValue) Then

            If cboPermissionGroupType.SelectedValue = 1 Then
                pnlPermissions.Visible = True
                lblStudentPermissionInfo.Visible = False
                '#####################################
                'Next, gather and populate the UnAllocated ListBox
                Dim DBConnStringOBJ3 As New DBConnectionString
                Dim ConnString3 As String = DBConnStringOBJ3.DatabaseConnectionString

                If DBConnStringOBJ3.ConnectionOK Then
                    Try
                        'Can totally reset both datatables here as the record has already been selected and updated from before 
                        dtUnAllocated.Clear()
                        dtAllocated.Clear()

                        Using sqlConnection1 As New SqlConnection(ConnString3)
                            Using cmd As New SqlCommand("SELECT PG.PermissionGroupID, PG.PermissionGroupName FROM PermissionGroup PG WHERE PG.PermissionGroupTypeID = @PermissionGroupTypeID", sqlConnection1)

                                cmd.Parameters.Add("@PermissionGroupTypeID", SqlDbType.Int)
                                cmd.Parameters("@PermissionGroupTypeID").Value = IIf(IsNothing(cboPermissionGroupType.SelectedValue), 0, cboPermissionGroupType.SelectedValue)

                                cmd.CommandType = CommandType.Text

                                Using sdapDisplay As New SqlDataAdapter(cmd)
                                    Using dtUnAllocated ' Clean up after us!
                                        sdapDisplay.Fill(dtUnAllocated)
                                    End Using
                                End Using
                            End Using
                        End Using

                        lbUnallocated.DataSource = dtUnAllocated
                        lbUnallocated.DisplayMember = "PermissionGroupName"

                        lbAllocated.DataSource = dtAllocated
                        lbAllocated.DisplayMember = "PermissionGroupName"

                        btnAlloc.Enabled = True
                        btnUnAlloc.Enabled = True

                        HasPermissionDataChanged = True
                    Catch ex As Exception
                        'Report the exception
                        MsgBox("There was a problem with the datasource.  " + ex.Message, MsgBoxStyle.Critical, "Problem loading from datasource")
                    End Try
                End If

            Else
                'PermissionGroupType is 2, so don't give Permission Groups to this User
                pnlPermissions.Visible = False
                lblStudentPermissionInfo.Visible = True
            End If

        Else
            'Disable all buttons
            btnAlloc.Enabled = False
            btnUnAlloc.Enabled = False
            pnlPermissions.Visible = False
            lblStudentPermissionInfo.Visible = False
        End If
    End Sub
End Class
