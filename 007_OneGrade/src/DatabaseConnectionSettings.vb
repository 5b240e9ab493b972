''' <summary>
''' Lets the user view, test and save the SQL Server connection settings kept in
''' DataBaseConnection.xml under the common application data folder. The constructor fills the form
''' from that file. The test button validates the fields, builds a connection string from the form
''' and opens and closes a SqlConnection as a probe. Only after a successful open are the settings
''' written back, followed in turn by SystemChecks' database, version and licence checks, each of
''' which reports a problem as a non-empty string. Once the settings are saved, the main menu is
''' disabled in every outcome and the user is asked to restart.
''' </summary>
Public Class DatabaseConnectionSettings
    Public Sub New()
        InitializeComponent()
        Try
            ReadXMLConnectionSettings()
            SetTooltips()
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub
#Region "Tooltips"
    ''' <summary>
    ''' Only btnTestConnection gets a tooltip. Its balloon stays up for 8000 ms, which is 8 seconds.
    ''' </summary>
    Private Sub SetTooltips()
        Dim SaveBTNinfo As String

        Dim MyToolTip As New ToolTip 'Create a new tooltip
        MyToolTip.IsBalloon = True    ' * Tooltip has balloon shape
        MyToolTip.UseFading = True    ' * Tooltip fades after display
        MyToolTip.AutoPopDelay = 8000 ' * Set the display time (milliseconds)

        SaveBTNinfo = "Test and save the settings (if test is successful) to the DatabaseConnection.xml file."
        MyToolTip.SetToolTip(btnTestConnection, SaveBTNinfo)

    End Sub
#End Region

#Region "Event Handlers"
    Private Sub ImgInformation_Click(sender As Object, e As EventArgs) Handles ImgInformation.Click
        ' Several of these formats, such as a dotted IP address with or without an instance and
        ' port, contain three dots. SQLConnectionString builds its TCP/IP form of the connection
        ' string for those.
        MsgBox("For a named server (database not on an instance), enter SERVERNAME" & vbCrLf & "For a named server (database on an instance), enter SERVERNAME\INSTANCENAME" & vbCrLf & "For an IP address (database not on an instance, default port), enter 99.99.99.99" & vbCrLf & "For an IP address (database not on an instance, port 1400), enter 99.99.99.99,1400" & vbCrLf & "For an IP address (database on an instance, port 1400), enter 99.99.99.99\INSTANCENAME,1400", MsgBoxStyle.Information, GlobalVariables.ApplicationName)
    End Sub

    Private Sub chkWinAuth_CheckedChanged(sender As Object, e As EventArgs) Handles chkWinAuth.CheckedChanged
        ' Enable / Disable the UserName & Password fields if winauth is checked
        Try
            ' While Windows authentication is checked, the login fields are greyed out but keep
            ' their text. Validation skips them, and SQLConnectionString leaves them out of the
            ' string.
            txtUserName.Enabled = Not chkWinAuth.Checked
            txtPassword.Enabled = Not chkWinAuth.Checked

            lblUserName.Enabled = Not chkWinAuth.Checked
            lblPassword.Enabled = Not chkWinAuth.Checked
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Runs validation, a probe connection, a save and then the system checks, strictly in that
    ''' order. A later step runs only if the earlier one succeeded.
    ''' </summary>
    Private Sub btnTestConnection_Click(sender As Object, e As EventArgs) Handles btnTestConnection.Click
        Try
            Dim ConnectedToSQLDatabase As Boolean = False
            ' Error if any of these are not completed
            ' txtServer
            ' txtDatabase
            ' If Win Auth is not checked, also
            ' txtUserName
            ' txtPassword
            Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

            ' Every problem is appended to this string, so the user sees all missing fields in one
            ' message rather than one at a time.
            Dim strError As String = ""

            If String.IsNullOrWhiteSpace(txtServer.Text) Then
                strError = strError & "Please complete the Server Name." & vbNewLine
            End If

            If String.IsNullOrWhiteSpace(txtDatabase.Text) Then
                strError = strError & "Please complete the Database Name." & vbNewLine
            End If

            If chkWinAuth.Checked = False Then
                If String.IsNullOrWhiteSpace(txtUserName.Text) Then
                    strError = strError & "Please complete the UserName." & vbNewLine
                End If

                If String.IsNullOrWhiteSpace(txtPassword.Text) Then
                    strError = strError & "Please complete the Password." & vbNewLine
                End If
            End If

            If String.IsNullOrWhiteSpace(txtTimeout.Text) Then
                strError = strError & "Please complete the Timeout value in seconds (default is 10)." & vbNewLine
            Else
                If Not IsNumeric(txtTimeout.Text) Then
                    strError = strError & "Please enter a number for the Timeout value in seconds (default is 10)." & vbNewLine
                ElseIf CDbl(txtTimeout.Text) < 10 Then
                    strError = strError & "Please enter a numeric Timeout value of 10 or more (default is 10) seconds." & vbNewLine
                End If
            End If

            ' Nothing is opened or saved while any validation message exists.
            If Len(strError) > 0 Then
                MsgBox(strError, MsgBoxStyle.Information, "SQL Connection")
                Exit Sub 'exit the sub if info missing From the file
            End If

            ' The connection is used only to prove the settings work. It is closed and released in
            ' the Finally block whether Open succeeded or threw.
            Dim SQLConnect As New System.Data.SqlClient.SqlConnection

                With SQLConnect
                    If .State = ConnectionState.Closed Then
                        ' The string comes from the current form values, not from the saved file,
                        ' so unsaved edits are what get tested.
                        .ConnectionString = SQLConnectionString()
                        Try
                            .Open()
                            ConnectedToSQLDatabase = True
                        Catch ex As Exception
                            ErrMsgbox.Show("There was a problem connecting To the SQL Server." & vbNewLine & ex.Message, ex.StackTrace)
                        Finally
                            .Close()
                            SQLConnect = Nothing
                            Cursor.Current = System.Windows.Forms.Cursors.Default
                        End Try
                    End If
                End With

                ' SaveSettings returns True even when nothing changed, so the checks still run
                ' when the user retests unchanged settings.
                If ConnectedToSQLDatabase Then
                    If SaveSettings() Then
                        Dim strProblem As String = SystemChecks.DatabaseCheck()
                        ' An empty string from a SystemChecks call is treated as success. Any text
                        ' is shown to the user as the reason, and the chain stops there.
                        If Len(strProblem) = 0 Then
                            Dim strVersion As String = SystemChecks.VersionCheck()
                            If Len(strVersion) = 0 Then
                            Dim strLicense As String = SystemChecks.LicenceCheck()
                            If Len(strLicense) = 0 Then
                                ' Shows the success label for 4000 ms. TimerDisplay_Tick then
                                ' hides it and stops the timer.
                                TimerDisplay.Interval = 4000
                                lblSaveInfo.Text = "The connection test to the Database was successful"
                                lblSaveInfo.Visible = True
                                lblSaveInfo.Refresh()
                                TimerDisplay.Enabled = True
                                Main.MenuStrip1.Enabled = False
                                MsgBox("The connection test to the Database was successful and settings have been saved." & vbNewLine & "Please restart " & GlobalVariables.ApplicationName & ".", MsgBoxStyle.Information, GlobalVariables.ApplicationName)
                            Else
                                MsgBox("Please restart " & GlobalVariables.ApplicationName & "." & vbNewLine & strLicense, MsgBoxStyle.Information, GlobalVariables.ApplicationName)
                                Main.MenuStrip1.Enabled = False
                            End If
                        Else
                                Main.MenuStrip1.Enabled = False

                            MsgBox(strVersion, MsgBoxStyle.Information, GlobalVariables.ApplicationName)
                        End If

                    Else
                            Main.MenuStrip1.Enabled = False

                            MsgBox(strProblem, MsgBoxStyle.Information, GlobalVariables.ApplicationName)
                        End If
                    End If
                End If
        Catch ex As Exception
            ErrMsgbox.Show("There was a problem Testing / Saving." & vbNewLine & ex.Message, ex.StackTrace)
        Finally
            Cursor.Current = System.Windows.Forms.Cursors.Default
        End Try
    End Sub

#End Region

#Region "SysInit functions"
    ''' <summary>
    ''' Builds one of four connection strings: Windows or SQL login, each in a dotted-server form or
    ''' a plain form. ExtendedServerCheck is set to True here, so the True branch is the one taken.
    ''' </summary>
    Private Function SQLConnectionString() As String
        SQLConnectionString = ""
        Dim ExtendedServerCheck As Boolean = True
        Dim strServerName, strDatabaseName, strTimeout As String
        Dim blnTrustedConnection As Boolean
        Dim strSQLUserName, strSQLPassword As String
        strServerName = txtServer.Text
        strDatabaseName = txtDatabase.Text
        blnTrustedConnection = chkWinAuth.Checked
        strSQLUserName = txtUserName.Text
        strSQLPassword = txtPassword.Text
        strTimeout = txtTimeout.Text

        Select Case chkWinAuth.Checked
            Case True
                Select Case ExtendedServerCheck
                    Case True
                        'If strServerName contains a "." then it's likely that a fqdn or ip has been provided for the server name 
                        ' so we'll allow a connection on port 1433
                        Dim intDotNameParts As Integer = strServerName.Split("."c).Length - 1
                        If intDotNameParts >= 3 Then
                            SQLConnectionString = "Data Source = " & strServerName &
                                    ";Network Library=DBMSSOCN" &
                                    ";Initial Catalog = " & strDatabaseName &
                                    ";Trusted_Connection=True" & ";Connect Timeout=" & strTimeout & ""
                        Else
                            SQLConnectionString = "Server=" & strServerName & ";Database=" & strDatabaseName &
                                ";Trusted_Connection=True" & ";Connect Timeout=" & strTimeout & ""
                        End If
                End Select
            Case Else
                Select Case ExtendedServerCheck
                    Case True
                        Dim intDotNameParts As Integer = strServerName.Split("."c).Length - 1
                        If intDotNameParts >= 3 Then
                            SQLConnectionString = "Data Source = " & strServerName &
                                    ";Network Library=DBMSSOCN" &
                                    ";Initial Catalog = " & strDatabaseName &
                                    ";User ID=" & strSQLUserName & ";Password=""" & strSQLPassword.Replace("""", """""") & """;Connect Timeout=" & strTimeout & ""
                        Else
                            SQLConnectionString = "Server=" & strServerName & ";Database=" & strDatabaseName &
                            ";User Id=" & strSQLUserName & ";Password=""" & strSQLPassword.Replace("""", """""") & """;Connect Timeout=" & strTimeout & ""
                        End If
                End Select
        End Select
        Return SQLConnectionString
    End Function

    ''' <summary>
    ''' Each query takes the first matching element by index. A missing element makes the index
    ''' throw, the remaining assignments are skipped, and the outer handler reports the problem.
    ''' </summary>
    Private Sub ReadXMLConnectionSettings()
        Try
            Dim strPassword As String = ""

            Dim xDoc As XDocument = XDocument.Load(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\ZalreRex\" & GlobalVariables.ApplicationName & "\DataBaseConnection.xml")
            Dim ServerName = From x In xDoc.Descendants("servername")
                             Select x.Value

            Dim DatabaseName = From x In xDoc.Descendants("databasename")
                               Select x.Value

            Dim TrustedConnection = From x In xDoc.Descendants("trustedconnection")
                                    Select x.Value

            Dim SQLuserName = From x In xDoc.Descendants("username")
                              Select x.Value

            Dim SQLPassword = From x In xDoc.Descendants("password")
                              Select x.Value

            Dim TimeOut = From x In xDoc.Descendants("timeout")
                          Select x.Value

            Try
                ' Decrypts with a fixed key. If decryption throws, the stored text is used as it
                ' stands, so a plain-text password in the file still loads.
                strPassword = EncryptDecrypt.Decrypt(SQLPassword(0).ToString, "ENCRYPTION_KEY_PLACEHOLDER")
            Catch ex As Exception
                strPassword = SQLPassword(0).ToString
            End Try

            txtServer.Text = ServerName(0).ToString
            txtDatabase.Text = DatabaseName(0).ToString
            ' TrustedConnection(0) is the element's text converted implicitly to Boolean. The file
            ' stores "1" or "0", which SaveSettings writes.
            chkWinAuth.Checked = TrustedConnection(0)
            txtUserName.Text = SQLuserName(0).ToString
            txtPassword.Text = strPassword
            txtTimeout.Text = TimeOut(0).ToString

        Catch ex As Exception
            ErrMsgbox.Show("The settings could not be read." & ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Compares each node with the trimmed form value and, where they differ, writes the untrimmed
    ''' value. A missing node throws, the error is shown and False is returned. The file is
    ''' rewritten only when at least one node changed.
    ''' </summary>
    Private Function SaveSettings() As Boolean
        SaveSettings = False
        Try
            Dim xmlChanged As Boolean = False
            Dim xDoc As Xml.XmlDocument = New Xml.XmlDocument()
            xDoc.Load(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\ZalreRex\" & GlobalVariables.ApplicationName & "\DataBaseConnection.xml")

            If xDoc.SelectSingleNode("databaseconnectioninfo/servername").InnerText <> Trim(txtServer.Text.ToString) Then
                xDoc.SelectSingleNode("databaseconnectioninfo/servername").InnerText = txtServer.Text
                xmlChanged = True
            End If

            If xDoc.SelectSingleNode("databaseconnectioninfo/databasename").InnerText <> Trim(txtDatabase.Text.ToString) Then
                xDoc.SelectSingleNode("databaseconnectioninfo/databasename").InnerText = txtDatabase.Text
                xmlChanged = True
            End If

            ' Trusted connection is persisted as "1" or "0", not as True/False.
            If xDoc.SelectSingleNode("databaseconnectioninfo/trustedconnection").InnerText <> IIf(chkWinAuth.Checked, "1", "0") Then
                xDoc.SelectSingleNode("databaseconnectioninfo/trustedconnection").InnerText = IIf(chkWinAuth.Checked, "1", "0")
                xmlChanged = True
            End If

            If xDoc.SelectSingleNode("databaseconnectioninfo/username").InnerText <> Trim(txtUserName.Text.ToString) Then
                xDoc.SelectSingleNode("databaseconnectioninfo/username").InnerText = txtUserName.Text
                xmlChanged = True
            End If

            Dim strEpassword As String = xDoc.SelectSingleNode("databaseconnectioninfo/password").InnerText
            ' The entered password is trimmed before encryption, unlike the other fields, which
            ' are saved untrimmed.
            Dim strEnteredPassword As String = EncryptDecrypt.Encrypt(Trim(txtPassword.Text).ToString)

            If strEpassword <> strEnteredPassword Or EncryptDecrypt.Encrypt(strEpassword) <> strEnteredPassword Then
                ' The new value is stored with an "ENCRYPTED:" prefix in front of the encrypted
                ' text.
                xDoc.SelectSingleNode("databaseconnectioninfo/password").InnerText = "ENCRYPTED:" & strEnteredPassword
                xmlChanged = True
            End If

            If xDoc.SelectSingleNode("databaseconnectioninfo/timeout").InnerText <> Trim(txtTimeout.Text.ToString) Then
                xDoc.SelectSingleNode("databaseconnectioninfo/timeout").InnerText = txtTimeout.Text
                xmlChanged = True
            End If

            ' Skipping the save when nothing changed leaves the file untouched, for example its
            ' timestamp.
            If xmlChanged Then xDoc.Save(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\ZalreRex\" & GlobalVariables.ApplicationName & "\DataBaseConnection.xml")
            SaveSettings = True
        Catch ex As Exception
            ErrMsgbox.Show("There was a problem saving the settings." & vbNewLine & "Please ensure that you have the DatabaseConnection.xml file in the location shown and you have permission to read / write to the file." & ex.Message, ex.StackTrace)
        End Try
    End Function


#End Region

    ''' <summary>
    ''' Drives the brief display of lblSaveInfo after a successful test. It is enabled only from
    ''' btnTestConnection_Click.
    ''' </summary>
    Friend WithEvents TimerDisplay As New Timer

    Private Sub TimerDisplay_Tick(sender As Object, e As EventArgs) Handles TimerDisplay.Tick
        ' Disabling the timer on the first tick makes it fire once, so the label is hidden a
        ' single time per successful test.
        TimerDisplay.Enabled = False
        lblSaveInfo.Visible = False
    End Sub
End Class
