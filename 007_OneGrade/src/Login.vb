Imports System.Security.Principal
Imports OneGrade.DBConnectionString

Public Class Login


    ''' <summary>
    ''' Construction runs the whole start-up sequence before the caller gets the form back, and the
    ''' outcome is left in SystemUserName, LicenceKeyProblem and DBConnectProblemOnLogon rather than
    ''' in a return value.
    ''' </summary>
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Try
            Me.StartPosition = FormStartPosition.CenterScreen

            Call Login_Start()
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        Dim DBConn As New DBConnectionString
        Dim strMsg As String

        Try
            ' If the connection test fails, the click shows nothing and the form stays open.
            If DBConn.ConnectionOK Then
                strMsg = ValidateFields()

                ' ValidateFields signals success with an empty string, so any text means at least
                ' one check failed and the password is never checked.
                If Len(strMsg) = 0 Then
                    If ValidatePassword() Then
                        ' SystemUserName is set only after both checks pass, so closing the form
                        ' here marks a successful login.
                        SystemUserName = txtUserName.Text.ToString

                        Me.Close()
                    Else
                        MsgBox("The password is incorrect.", MsgBoxStyle.Information + MsgBoxStyle.SystemModal, ApplicationName)
                    End If
                Else
                    MsgBox(strMsg, MsgBoxStyle.Information, ApplicationName)
                End If
            End If
        Catch eX As Exception
            ErrMsgbox.Show(eX.Message, eX.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' The checks run in a fixed order: connection with a short timeout, database check, version
    ''' check, licence check, then the Windows authentication setting. Each check returns an empty
    ''' string when it passes.
    ''' </summary>
    Private Sub Login_Start()
        Dim strMsg As String
        Dim strMsg2 As String
        Dim strWindowsIdentity As String
        Dim blnUserIsValidAdmin As Boolean
        Dim DBConn As New DBConnectionString

        Try
            Cursor.Current = Cursors.WaitCursor
            If DBConn.ConnectionOK_with_5secTimeout Then
                strMsg = SystemChecks.DatabaseCheck()
                If Len(strMsg) = 0 Then
                    strMsg2 = SystemChecks.VersionCheck()
                    If Len(strMsg2) = 0 Then

                        'Do a Licence Check now.
                        strMsg = SystemChecks.LicenceCheck()
                        ' A licence problem is recorded but does not stop the login from going on.
                        If Len(strMsg) > 0 Then
                            If MsgBox(strMsg, MsgBoxStyle.Information + MsgBoxStyle.SystemModal, ApplicationName) = MsgBoxResult.Ok Then
                                LicenceKeyProblem = "True"
                            End If
                        End If

                        ' VB converts the returned string to Boolean, so the setting must hold
                        ' text such as "True" or a number; any other text throws and ends in the
                        ' Catch below.
                        If SQLData.GetSingleSQLStringValue("SELECT Value FROM SystemSettingFlag WHERE ID = 1") Then
                            strWindowsIdentity = Mid(WindowsIdentity.GetCurrent().Name, InStr(WindowsIdentity.GetCurrent().Name, "\") + 1)
                            blnUserIsValidAdmin = False
                            ' Apostrophes are doubled so the name stays inside the SQL string
                            ' literal; only an enabled member of permission group 1 counts.
                            If Len(SQLData.GetSingleSQLStringValue("SELECT UserName FROM [User] INNER JOIN PermissionGroupUser ON [User].UserID = PermissionGroupUser.UserID WHERE [User].UserName = '" & Replace(strWindowsIdentity, "'", "''") & "' AND [User].[Enabled] = 1 AND PermissionGroupUser.PermissionGroupID = 1")) > 0 Then
                                blnUserIsValidAdmin = True
                            End If
                            If blnUserIsValidAdmin Then
                                SystemUserName = strWindowsIdentity
                                Me.Close()
                            Else
                                MsgBox("Windows Authentication is switched on." & Chr(13) & Chr(10) &
                                       "The username " & strWindowsIdentity & " is not valid or is not an administrator." & Chr(13) & Chr(10) &
                                       "If you have a username and password for " & ApplicationName & " you may enter it now.", MsgBoxStyle.Information + MsgBoxStyle.SystemModal, ApplicationName)
                                ' Shows the form modally so the user can type a username and
                                ' password instead.
                                Me.ShowDialog()
                            End If
                        Else
                            Me.ShowDialog()
                        End If

                    Else
                        ' On OK the form closes with DBConnectProblemOnLogon set; on Cancel the
                        ' whole process ends.
                        If MsgBox(strMsg2 & vbCrLf & vbCrLf & "Press OK to open the DB Connection screen." & vbCrLf & "Press Cancel to close.", MsgBoxStyle.Information + MsgBoxStyle.OkCancel + MsgBoxStyle.SystemModal, ApplicationName) = MsgBoxResult.Ok Then
                            DBConnectProblemOnLogon = "True"
                            Me.Close()
                        Else
                            Application.Exit()
                            End
                        End If
                    End If
                Else
                    ' With only an OK button the box returns Ok, so the flag is set and the form
                    ' closes.
                    If MsgBox(strMsg & vbCrLf & "The Database Connection Details screen will now be displayed.", MsgBoxStyle.Information + MsgBoxStyle.SystemModal, ApplicationName) = MsgBoxResult.Ok Then
                        DBConnectProblemOnLogon = "True"
                        Me.Close()
                    End If
                End If
            Else
                If MsgBox("A connection could not be made to the database." & vbCrLf & "The Database Connection Details screen will now be displayed.", MsgBoxStyle.Information + MsgBoxStyle.SystemModal, ApplicationName) = MsgBoxResult.Ok Then
                    DBConnectProblemOnLogon = "True"
                    Me.Close()
                End If
            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        Finally
            ' Restores the cursor whichever branch ran, including after an exception.
            Cursor.Current = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' Messages accumulate, so several can appear together: an administrator whose account is
    ''' disabled gets "locked out" and then "Please enter a valid username.", because the first
    ''' query finds no enabled row.
    ''' </summary>
    Private Function ValidateFields() As String
        Dim strMsg As String = ""

        If String.IsNullOrWhiteSpace(txtUserName.Text) Then strMsg += "Please enter a username."

        If Len(strMsg) = 0 Then
            Dim blnUserIsAdmin As Boolean = False
            Dim strUserName As String = Replace(txtUserName.Text.ToString, "'", "''")

            If Len(SQLData.GetSingleSQLStringValue("SELECT UserName FROM [User] INNER JOIN PermissionGroupUser ON [User].UserID = PermissionGroupUser.UserID WHERE [User].UserName = '" & strUserName & "' AND [User].[Enabled] = 1 AND PermissionGroupUser.PermissionGroupID = 1")) > 0 Then
                blnUserIsAdmin = True
            End If
            If Len(SQLData.GetSingleSQLStringValue("SELECT UserName FROM [User] INNER JOIN PermissionGroupUser ON [User].UserID = PermissionGroupUser.UserID WHERE UserName = '" & strUserName & "' AND [Enabled] = 0 AND PermissionGroupUser.PermissionGroupID = 1")) > 0 Then
                strMsg += "The User has been locked out.  "
            End If
            If Len(SQLData.GetSingleSQLStringValue("SELECT PermissionGroupID FROM [User] INNER JOIN PermissionGroupUser ON [User].UserID = PermissionGroupUser.UserID WHERE UserName = '" & strUserName & "' AND PermissionGroupUser.PermissionGroupID = 1")) = 0 Then
                strMsg += "The User is not an administrator.  "
            End If
            If Not blnUserIsAdmin Then strMsg += "Please enter a valid username."
        End If

        Return strMsg

    End Function

    ''' <summary>
    ''' The stored password is looked up by username alone, without the enabled or group conditions,
    ''' so this relies on ValidateFields having passed first.
    ''' </summary>
    Private Function ValidatePassword() As Boolean
        Dim Pass_OK As Boolean = False
        Dim strPasswordEntered As String
        Dim strPasswordDB As String


        strPasswordEntered = txtPassword.Text.ToString
        strPasswordDB = SQLData.GetSingleSQLStringValue("SELECT [Password] FROM [User] WHERE UserName = '" & Replace(txtUserName.Text.ToString, "'", "''") & "'")


        ' An empty entry is compared with the stored value as it is, so it passes only when that
        ' stored value is also empty; any other entry is compared with the decrypted stored value.
        If strPasswordEntered = "" Then
            If strPasswordEntered = strPasswordDB Then Pass_OK = True
        Else
            If EncryptDecrypt.Decrypt(strPasswordDB, "<ENCRYPTION_KEY>") = strPasswordEntered Then Pass_OK = True
        End If

        ValidatePassword = Pass_OK

    End Function


    ''' <summary>
    ''' Cancel ends the whole application, not just this form; End stops the process at once.
    ''' </summary>
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Try
            Application.Exit()
            End
        Catch ex As Exception

        End Try
    End Sub

End Class
