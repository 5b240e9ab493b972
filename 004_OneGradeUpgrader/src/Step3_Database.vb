' Validates the SQL Server connection settings typed on this wizard page, then runs a chain of
' read-only queries against the chosen database before Main's Next button is switched on.
' btnTestConnection_Click drives the flow in this order: field checks, a lookup that the database
' exists, a default-schema check and a collation comparison. After those come the OneGrade table,
' version and compatibility-level checks, which stop at the first one that returns a message.
' Every query helper builds its own connection from SQLConnectionString, so each one reads the
' current text boxes rather than any stored settings. Results are shared through GlobalVariables
' flags, and the TextChanged, click and key handlers switch Next off again whenever an entry
' changes.
Imports System.Data.SqlClient

Public Class Step3_Database

    ''' <summary>
    ''' Load fills in defaults for the folder, the database name and the timeout, and leaves the
    ''' server box for the user to fill. Any of these assignments that changes a box's text also
    ''' raises that box's TextChanged handler, which switches Next off.
    ''' </summary>
    Private Sub Step3_Database_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Dim toolTip As New ToolTip()
        toolTip.IsBalloon = True
        toolTip.UseFading = True
        ' AutoPopDelay is in milliseconds, so the balloon stays up for 8 seconds.
        toolTip.AutoPopDelay = 8000
        toolTip.SetToolTip(Me.btnTestConnection, "Test the settings.")

        txtDBFolderLocation.Text = "C:\ZalreRex\OneGrade\Database"
        txtDatabase.Text = "OneGrade"
        ' The default of 10 seconds is also the lowest value that btnTestConnection_Click accepts.
        txttimeout.Text = "10"

    End Sub

    ''' <summary>
    ''' Format guide for the server box. The IP forms shown here contain three dots, and that dot
    ''' count is what makes SQLConnectionString choose its Data Source form.
    ''' </summary>
    Private Sub ImgInformation_Click(sender As Object, e As EventArgs) Handles ImgInformation.Click
        MsgBox("For a named server (database not on an instance), enter SERVERNAME" & vbCrLf &
               "For a named server (database on an instance), enter SERVERNAME\INSTANCENAME" & vbCrLf &
               "For an IP address (database not on an instance, default port), enter 99.99.99.99" & vbCrLf &
               "For an IP address (database not on an instance, port 1400), enter 99.99.99.99,1400" & vbCrLf &
               "For an IP address (database on an instance, port 1400), enter 99.99.99.99\INSTANCENAME,1400",
               MsgBoxStyle.Information, GlobalVariables.ApplicationName)
    End Sub

    ''' <summary>
    ''' With Windows authentication ticked, the user name and password boxes and their labels are
    ''' greyed out. Their text is kept, and SQLConnectionString uses it again if the box is cleared.
    ''' </summary>
    Private Sub chkWinAuth_CheckedChanged(sender As Object, e As EventArgs) Handles chkWinAuth.CheckedChanged
        Try
            txtUserName.Enabled = Not chkWinAuth.Checked
            txtPassword.Enabled = Not chkWinAuth.Checked
            lblUserName.Enabled = Not chkWinAuth.Checked
            lblPassword.Enabled = Not chkWinAuth.Checked

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Only records the choice in GlobalVariables.CreateDBFolder; no folder is created on this
    ''' page.
    ''' </summary>
    Private Sub ChkCreateDBFilePath_CheckedChanged(sender As Object, e As EventArgs) Handles ChkCreateDBFilePath.CheckedChanged
        Try
            GlobalVariables.CreateDBFolder = ChkCreateDBFilePath.Checked
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Runs the whole connection test. Input errors are gathered into one message so the user sees
    ''' every problem at once. If there are none, the database's existence is confirmed, then the
    ''' schema and collation are checked. The OneGrade, version and compatibility checks run only
    ''' while CanUpgrade is still True. Success shows a timed label, enables Next and sets
    ''' DBAlreadyExists.
    ''' </summary>
    Private Sub btnTestConnection_Click(sender As Object, e As EventArgs) Handles btnTestConnection.Click
        Try
            Dim CanUpgrade As Boolean = False
            Dim ErrMsg As String = ""
            Dim LocalConn As SqlConnection
            ' Each query helper's Finally sets Cursor.Default again, so the wait cursor shows only
            ' until the first query returns; the outer Finally resets it once more.
            Cursor.Current = Cursors.WaitCursor

            ErrMsg = ""
            ' The folder location is only required when the installer creates the database itself.
            ' With 'DB Created' ticked, the folder controls are disabled and this check is
            ' skipped.
            If chkEmptyDBalreadyexists.Checked = False Then
                If String.IsNullOrWhiteSpace(txtDBFolderLocation.Text) Then ErrMsg = ErrMsg & "Please complete the DB folder location." & vbCrLf
            End If
            If String.IsNullOrWhiteSpace(txtServer.Text) Then ErrMsg = ErrMsg & "Please complete the Server Name." & vbCrLf
            If String.IsNullOrWhiteSpace(txtDatabase.Text) Then ErrMsg = ErrMsg & "Please complete the Database Name." & vbCrLf
            ' Only a plain space character is rejected here; other whitespace passes this test.
            If txtDatabase.Text.Contains(" ") Then ErrMsg = ErrMsg & "The Database Name must not contain blank spaces." & vbCrLf
            ' The login fields are only required when Windows authentication is off, matching the
            ' branch that SQLConnectionString takes.
            If chkWinAuth.Checked = False Then
                If String.IsNullOrWhiteSpace(txtUserName.Text) Then ErrMsg = ErrMsg & "Please complete the UserName." & vbCrLf
                If String.IsNullOrWhiteSpace(txtPassword.Text) Then ErrMsg = ErrMsg & "Please complete the Password." & vbCrLf
            End If

            If String.IsNullOrWhiteSpace(txtDatabase.Text) Then ErrMsg = ErrMsg & "Please enter the Database Name" & vbCrLf
            ' The timeout goes into the connection string as typed, so it must be numeric and at
            ' least 10. For example, "9" fails the last test while "10" and "30" pass; IsNumeric
            ' also accepts "12.5", which CDbl compares as 12.5.
            If String.IsNullOrWhiteSpace(txttimeout.Text) Then
                ErrMsg = ErrMsg & "Please complete the Timeout value in seconds (default is 10)." & vbCrLf
            ElseIf Not IsNumeric(txttimeout.Text) Then
                ErrMsg = ErrMsg & "Please enter a number for the Timeout value in seconds (default is 10)." & vbCrLf
            ElseIf CDbl(txttimeout.Text) < 10 Then
                ErrMsg = ErrMsg & "Please enter a numeric Timeout value of 10 or more (default is 10) seconds." & vbCrLf
            End If

            ' Starts as the typed name so that SQLConnectionString uses it as the catalog, then is
            ' reused to hold the lookup result.
            Dim CheckDB As String = txtDatabase.Text
            If Len(ErrMsg) > 0 Then
                MsgBox(ErrMsg, MsgBoxStyle.Information, "SQL Connection")
                ' A validation error leaves CanUpgrade False, so the general connection-problem
                ' message further down follows this list too.
                GlobalVariables.ValidSQLConnectionString = False
            Else
                LocalConn = New SqlConnection()
                ' LocalConn was just created, so it is always Closed and this branch always runs.
                If LocalConn.State = ConnectionState.Closed Then
                    ' The connection's catalog is the database being checked, so a database that
                    ' is missing or cannot be opened makes Open fail and lands in the Catch below.
                    LocalConn.ConnectionString = SQLConnectionString(CheckDB)
                    Try
                        '' check to see if the database name to be used actually exists (even if it is completely empty)
                        Using ChkCmd As New SqlCommand("SELECT name FROM sys.databases WHERE name = @name", LocalConn)
                            ' The name is passed as a parameter, so quotes or brackets in the
                            ' typed name cannot alter the query.
                            ChkCmd.Parameters.Add("@name", SqlDbType.VarChar)
                            ChkCmd.Parameters("@name").Value = txtDatabase.Text
                            ChkCmd.CommandType = CommandType.Text
                            LocalConn.Open()
                            ' ExecuteScalar returns Nothing when no row matches, and Len(Nothing)
                            ' is 0, so that case is handled the same way as an empty name.
                            CheckDB = ChkCmd.ExecuteScalar
                            LocalConn.Close()
                        End Using
                        ' Only an existing database marks the settings valid.
                        ' ValidSQLConnectionString stays True even if later checks below fail,
                        ' while CanUpgrade carries the overall result.
                        If Len(CheckDB) > 0 Then
                            CanUpgrade = True
                            GlobalVariables.ValidSQLConnectionString = True
                        Else
                            GlobalVariables.ValidSQLConnectionString = False
                        End If
                    Catch ex As Exception
                        MsgBox("There was a problem connecting To the SQL Server." & vbCrLf & ex.Message)
                        CanUpgrade = False
                        GlobalVariables.ValidSQLConnectionString = False
                    Finally
                        ' Closing again here covers the path where Open succeeded but the query
                        ' threw before the inner Close.
                        LocalConn.Close()
                        LocalConn = Nothing
                        Cursor.Current = Cursors.Default
                    End Try
                End If
            End If

            '' Check the default user profile Schema to see if it is dbo.
            '' if the Schema is something other than dbo, warn the user that this may cause problems.
            If GlobalVariables.ValidSQLConnectionString Then
                ' If the schema lookup fails, the helper shows its own message and returns an
                ' empty string. That differs from "dbo", so the failure also produces this warning
                ' and blocks the upgrade.
                Dim UserSchema As String = GetDefaultUserSchemaPermission()
                If UserSchema <> "dbo" Then
                    MsgBox("The default Schema for the selected user account is '" & UserSchema & "'.  This will cause problems." & vbCrLf _
                         & "Please use an account with 'dbo' as the default Schema." & vbCrLf _
                         & "Alternatively, assign 'dbo' to be the default Schema" & vbCrLf & "for this account on the database.",
                           MsgBoxStyle.Information, "User Schema Issue")
                    ' Blocks only the upgrade checks. The collation check below still runs because
                    ' it depends on ValidSQLConnectionString, not CanUpgrade.
                    CanUpgrade = False
                End If
            End If

            If GlobalVariables.ValidSQLConnectionString Then
                '' Check the collation of the server, database and database table.
                '' Give the user a warning if it is different for any of the three, but don't actually stop them from upgrading.
                Dim CollationCheckResults As String = CollationCheck()
                If Len(CollationCheckResults) > 0 Then
                    MsgBox(CollationCheckResults, MsgBoxStyle.Exclamation, "Database Collation Issue")
                End If
            End If

            If CanUpgrade Then
                '' Check that the database is actually a OneGrade database
                Dim DBCheckResults As String = DatabaseCheck()
                If Len(DBCheckResults) > 0 Then
                    MsgBox(DBCheckResults)
                Else
                    '' Make sure this is the correct version to upgrade
                    Dim VersionCheckResults As String = VersionCheck()
                    If Len(VersionCheckResults) > 0 Then
                        MsgBox(VersionCheckResults)
                    Else
                        '' Check the compatablity version for the database is equal to 130 or more
                        Dim CurrentCompatabilityLevel As String = CompatabilityLevelCheck()
                        If Len(CurrentCompatabilityLevel) > 0 Then
                            MsgBox(CurrentCompatabilityLevel)
                        Else
                            ' The interval is in milliseconds, so TimerDisplay_Tick hides the
                            ' success label 4 seconds later.
                            TimerDisplay.Interval = 4000
                            lblTestConnection.Visible = True
                            lblTestConnection.Text = "The connection test to the SQL Server OneGrade database was successful"
                            TimerDisplay.Enabled = True
                            ' This is the only place that enables Next. Changes to the server,
                            ' database, user name, password, timeout and folder location, or clicks
                            ' and key presses on the two checkboxes, disable it again. Next therefore only stays on after
                            ' a full successful test with the current entries.
                            Main.btnNext.Enabled = True
                            ' Set only on success here; nothing in this form sets it back to
                            ' False.
                            GlobalVariables.DBAlreadyExists = True
                        End If
                    End If
                End If
            Else
                ' Reached whenever CanUpgrade is False: after a validation error, a connection
                ' failure, a missing database or a non-dbo schema warning.
                MsgBox("There was a problem connecting to the database")
            End If

        Catch ex As Exception
            MsgBox("There was a problem Testing the connection." & vbCrLf & ex.Message)
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Form-level timer used only to hide the success label; WithEvents lets TimerDisplay_Tick
    ''' handle its Tick event.
    ''' </summary>
    Friend WithEvents TimerDisplay As New Timer
    Private Sub TimerDisplay_Tick(sender As Object, e As EventArgs) Handles TimerDisplay.Tick
        ' Disabling the timer on its first tick makes it fire once for each successful test.
        TimerDisplay.Enabled = False
        lblTestConnection.Visible = False
    End Sub

    ''' <summary>
    ''' Asks the server for SCHEMA_NAME(), which with no argument returns the connecting user's
    ''' default schema in the target database. If the connection or query fails, it shows a message
    ''' and returns an empty string.
    ''' </summary>
    Private Function GetDefaultUserSchemaPermission() As String
        Dim LocalConn As New SqlConnection
        GetDefaultUserSchemaPermission = ""
        If LocalConn.State = ConnectionState.Closed Then
            ' An empty argument makes SQLConnectionString fall back to txtDatabase, so the schema
            ' reported is the one for that database.
            LocalConn.ConnectionString = SQLConnectionString("")
            Try
                Using SqlCmd As New SqlCommand("SELECT SCHEMA_NAME()", LocalConn)
                    SqlCmd.CommandType = CommandType.Text
                    LocalConn.Open()
                    GetDefaultUserSchemaPermission = SqlCmd.ExecuteScalar
                    LocalConn.Close()
                End Using
            Catch ex As Exception
                MsgBox("There was a problem retrieving the default Schema for the user account." & vbCrLf & ex.Message)
            Finally
                LocalConn.Close()
                LocalConn = Nothing
                Cursor.Current = Cursors.Default
            End Try
        End If
        Return GetDefaultUserSchemaPermission
    End Function

    ''' <summary>
    ''' Passes at level 130 or above. For example, 130 or 150 returns an empty string, while 120
    ''' returns a message ending "(120)". A failed lookup yields 0, which also fails, with "(0)".
    ''' </summary>
    Public Function CompatabilityLevelCheck() As String
        Dim CurrentCompatabilityLevel As Integer = 0
        CurrentCompatabilityLevel = GetCompatabilityLevel()
        If CurrentCompatabilityLevel >= 130 Then
            CompatabilityLevelCheck = ""
        Else
            CompatabilityLevelCheck = "The Database compatablility version should be 130 or more (" & CurrentCompatabilityLevel.ToString & ")"
        End If
    End Function

    ''' <summary>
    ''' Compares the server, database and table-column collations after trimming spaces, ignoring
    ''' case. The table value is a comma-separated list, so it matches only when every collated
    ''' column shares one collation; columns using A and B give "A, B", which never equals the
    ''' database collation. A database with no collated table columns gives an empty string and also
    ''' fails, as does any lookup that errors.
    ''' </summary>
    Public Function CollationCheck() As String
        Dim CollationServer As String = LTrim(RTrim(GetServerCollation))
        Dim CollationDB As String = LTrim(RTrim(GetDBCollation))
        Dim CollationTable As String = LTrim(RTrim(GetDBTablesCollation))
        If (String.Equals(CollationServer, CollationDB, StringComparison.OrdinalIgnoreCase)) _
                    AndAlso (String.Equals(CollationDB, CollationTable, StringComparison.OrdinalIgnoreCase)) Then
            CollationCheck = ""
        Else
            CollationCheck = "A database collation check has failed." & vbCrLf _
                & "This will likely result in problems with OneGrade." & vbCrLf _
                & "Contact ZalreRex Ltd. for advice." & vbCrLf _
                & "Server: " & CollationServer & vbCrLf _
                & "Database: " & CollationDB & vbCrLf _
                & "Database Tables: " & CollationTable
        End If
        Return CollationCheck
    End Function

    ''' <summary>
    ''' Reads cmptlevel from master.dbo.sysdatabases by name; the connection's own catalog does not
    ''' matter because master is named explicitly. A missing row makes ExecuteScalar return Nothing,
    ''' and CInt(Nothing) gives 0. Errors are shown and also give 0.
    ''' </summary>
    Private Function GetCompatabilityLevel() As Integer

        Dim LocalConn As SqlConnection
        Dim CompatLevel As Integer
        LocalConn = New SqlConnection()

        CompatLevel = 0
        If LocalConn.State = ConnectionState.Closed Then
            LocalConn.ConnectionString = SQLConnectionString("")
            Try
                Using SqlCmd As New SqlCommand("SELECT cmptlevel FROM master.dbo.sysdatabases WHERE name = @name", LocalConn)
                    SqlCmd.Parameters.Add("@name", SqlDbType.VarChar)
                    SqlCmd.Parameters("@name").Value = txtDatabase.Text
                    SqlCmd.CommandType = CommandType.Text
                    LocalConn.Open()
                    CompatLevel = CInt(SqlCmd.ExecuteScalar)
                    LocalConn.Close()
                End Using
            Catch ex As Exception
                MsgBox("There was a problem retrieving the Compatability Level." & vbCrLf & ex.Message)
            Finally
                LocalConn.Close()
                LocalConn = Nothing
                Cursor.Current = Cursors.Default
            End Try
        End If

        GetCompatabilityLevel = CompatLevel
        Return CompatLevel
    End Function

    ''' <summary>
    ''' SERVERPROPERTY('collation') reports the instance-level collation, whatever the database; an
    ''' error leaves the result as an empty string.
    ''' </summary>
    Private Function GetServerCollation() As String

        Dim LocalConn As SqlConnection
        Dim ServerCollation As String
        LocalConn = New SqlConnection()

        ServerCollation = ""
        If LocalConn.State = ConnectionState.Closed Then
            LocalConn.ConnectionString = SQLConnectionString("")
            Try
                Using SqlCmd As New SqlCommand("SELECT SERVERPROPERTY('collation')", LocalConn)
                    SqlCmd.CommandType = CommandType.Text
                    LocalConn.Open()
                    ServerCollation = SqlCmd.ExecuteScalar
                    LocalConn.Close()
                End Using
            Catch ex As Exception
                MsgBox("There was a problem retrieving the Server Collation." & vbCrLf & ex.Message)
            Finally
                LocalConn.Close()
                LocalConn = Nothing
                Cursor.Current = Cursors.Default
            End Try
        End If

        GetServerCollation = ServerCollation
        Return ServerCollation
    End Function

    Private Function GetDBCollation() As String

        Dim LocalConn As SqlConnection
        Dim DBCollation As String
        LocalConn = New SqlConnection()

        DBCollation = ""
        If LocalConn.State = ConnectionState.Closed Then
            LocalConn.ConnectionString = SQLConnectionString("")
            Try
                ' DATABASEPROPERTYEX takes the database name as a value, so here it can be passed
                ' as a parameter.
                Using SqlCmd As New SqlCommand("SELECT DATABASEPROPERTYEX(@name,'collation')", LocalConn)
                    SqlCmd.Parameters.Add("@name", SqlDbType.VarChar)
                    SqlCmd.Parameters("@name").Value = txtDatabase.Text
                    SqlCmd.CommandType = CommandType.Text
                    LocalConn.Open()
                    DBCollation = SqlCmd.ExecuteScalar
                    LocalConn.Close()
                End Using
            Catch ex As Exception
                MsgBox("There was a problem retrieving the Database Collation." & vbCrLf & ex.Message)
            Finally
                LocalConn.Close()
                LocalConn = Nothing
                Cursor.Current = Cursors.Default
            End Try
        End If

        GetDBCollation = DBCollation
        Return DBCollation
    End Function

    ''' <summary>
    ''' Collects the distinct collations of all collated columns in the target database's user
    ''' tables into one comma-separated string, or an empty string on error.
    ''' </summary>
    Private Function GetDBTablesCollation() As String
        Dim LocalConn As SqlConnection
        Dim TablesCollation As String
        LocalConn = New SqlConnection()

        TablesCollation = ""
        If LocalConn.State = ConnectionState.Closed Then
            LocalConn.ConnectionString = SQLConnectionString("")
            Try
                Dim QuotedDB As String = ""
                ' A database name cannot be a parameter in a three-part name, so it is quoted
                ' instead. QuoteIdentifier wraps it in brackets and doubles any closing bracket,
                ' turning OneGrade into [OneGrade].
                Using CmdBuilder As New SqlCommandBuilder
                    QuotedDB = CmdBuilder.QuoteIdentifier(txtDatabase.Text)
                End Using

                ' The inner FOR XML PATH('') query joins ", name" for each distinct collation.
                ' STUFF then removes the first two characters, and ISNULL turns the no-column case
                ' into an empty string, so ", A, B" becomes "A, B". Both placeholders get the same
                ' quoted name, so columns and tables come from the same database.
                Dim SelectStr As String = String.Format("SELECT DISTINCT 
                                        ISNULL(
                                            STUFF(
                                                    (SELECT DISTINCT ', ' + c.collation_name 
                                                    FROM {0}.sys.columns c 
                                                    INNER JOIN {1}.sys.tables t ON c.object_id = t.object_id 
                                                    WHERE collation_name IS NOT NULL
                                                    FOR XML PATH('')
                                                    ) 
                                            ,1,2,'')
                                        ,'')
                                        AS Information ", QuotedDB, QuotedDB)

                Using SqlCmd As New SqlCommand(SelectStr, LocalConn)
                    SqlCmd.CommandType = CommandType.Text
                    LocalConn.Open()
                    TablesCollation = SqlCmd.ExecuteScalar
                    LocalConn.Close()
                End Using
            Catch ex As Exception
                MsgBox("There was a problem retrieving the Database Tables Collation." & vbCrLf & ex.Message)
            Finally
                LocalConn.Close()
                LocalConn = Nothing
                Cursor.Current = Cursors.Default
            End Try
        End If

        GetDBTablesCollation = TablesCollation
        Return TablesCollation
    End Function

    ''' <summary>
    ''' Builds the connection string from the form's current entries. It uses AltDatabaseName as the
    ''' catalog when that is non-empty, and txtDatabase otherwise.
    ''' </summary>
    Private Function SQLConnectionString(AltDatabaseName As String) As String
        Dim UseWinAuth As Boolean = True

        SQLConnectionString = ""
        Dim SQLLogin As String
        Dim SQLPass As String
        Dim SQLServer As String
        Dim SQLDB As String = txtDatabase.Text
        Dim TimeOut As String

        If Len(AltDatabaseName) > 0 Then SQLDB = AltDatabaseName

        SQLServer = txtServer.Text
        SQLLogin = txtUserName.Text
        ' Only the password is quoted; the server, login, database and timeout are inserted as
        ' typed.
        SQLPass = QuoteConnectionValue(txtPassword.Text)
        TimeOut = txttimeout.Text

        ' UseWinAuth holds True, so this first branch runs when Win Auth is ticked and builds a
        ' Trusted_Connection string. The Case Else branch runs when the box is clear and puts the
        ' typed login and password into the string.
        Select Case chkWinAuth.Checked
            Case UseWinAuth
                If SQLServer.Split(".").Length - 1 >= 3 Then
                    SQLConnectionString = "Data Source = " & SQLServer & ";Network Library=DBMSSOCN;Initial Catalog = " & SQLDB & ";Trusted_Connection=True;Connect Timeout=" & TimeOut & "" & ""
                Else
                    SQLConnectionString = "Server=" & SQLServer & ";Database=" & SQLDB & ";Trusted_Connection=True;Connect Timeout=" & TimeOut & "" & ""
                End If

            Case Else
                ' Same dot test as above, with the typed login and quoted password in place of
                ' Trusted_Connection.
                If SQLServer.Split(".").Length - 1 >= 3 Then
                    SQLConnectionString = "Data Source = " & SQLServer & ";Network Library=DBMSSOCN;Initial Catalog = " & SQLDB & ";User ID=" & SQLLogin & ";Password=" & SQLPass & ";Connect Timeout=" & TimeOut & "" & ""
                Else
                    SQLConnectionString = "Server=" & SQLServer & ";Database=" & SQLDB & ";User Id=" & SQLLogin & ";Password=" & SQLPass & ";Connect Timeout=" & TimeOut & "" & ""
                End If
        End Select

        Return SQLConnectionString
    End Function

    ''' <summary>
    ''' Wraps a value in double quotes and doubles any quote inside it, so semicolons and quotes in
    ''' a password stay part of the value: p;w"d becomes "p;w""d".
    ''' </summary>
    Private Function QuoteConnectionValue(Value As String) As String
        Return """" & Value.Replace("""", """""") & """"
    End Function

    Private Sub btnSelectLocation_Click(sender As Object, e As EventArgs) Handles btnSelectLocation.Click

        Dim fbd = New FolderBrowserDialog
        ' The path changes only when the dialog returns OK. Setting the text raises
        ' txtDBFolderLocation_TextChanged, which switches Next off.
        If (fbd.ShowDialog() = DialogResult.OK) Then
            txtDBFolderLocation.Text = fbd.SelectedPath
        End If

    End Sub
    ''' <summary>
    ''' With an existing empty database no file location is needed, so the folder box, the browse
    ''' button and the Create? checkbox are disabled. btnTestConnection_Click skips the folder check
    ''' in the same case.
    ''' </summary>
    Private Sub chkEmptyDBalreadyexists_CheckedChanged(sender As Object, e As EventArgs) Handles chkEmptyDBalreadyexists.CheckedChanged
        Try
            txtDBFolderLocation.Enabled = Not chkEmptyDBalreadyexists.Checked
            btnSelectLocation.Enabled = Not chkEmptyDBalreadyexists.Checked
            ChkCreateDBFilePath.Enabled = Not chkEmptyDBalreadyexists.Checked
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    Private Sub ImgEmptyDBInfo_Click(sender As Object, e As EventArgs) Handles ImgEmptyDBInfo.Click
        MsgBox("In some cases (e.g. via a remote installation or on a cloud platform), " & vbCrLf _
            & "the installer may not have access to the location where the database" & vbCrLf _
            & "files reside.  If you create an empty database using SQL Management" & vbCrLf _
            & "Studio or alternative method, you can use this installer to" & vbCrLf _
            & "populate it with the objects and data necessary for OneGrade by " & vbCrLf _
            & "ticking the 'DB Created' checkbox and supplying the name of the database." & vbCrLf _
            & vbCrLf _
            & "If the 'DB Created' checkbox is unticked, you must enter a path to " & vbCrLf _
            & "where the database files will be created on the SQL Server.  When the " & vbCrLf _
            & "'Create?' checkbox is ticked, the installer will attempt to create the " & vbCrLf _
            & " folder when you press the 'Next' button.",
            MsgBoxStyle.Information, GlobalVariables.ApplicationName)
    End Sub
    Private Sub ImgUserAccountInfo_Click(sender As Object, e As EventArgs) Handles ImgUserAccountInfo.Click
        MsgBox("Ensure that you use an account that has sufficient permission to" & vbCrLf _
            & "update the database." & vbCrLf _
            & "e.g. A System Administrator account.",
            MsgBoxStyle.Information, GlobalVariables.ApplicationName)
    End Sub
    Private Sub txtDatabase_TextChanged(sender As Object, e As EventArgs) Handles txtDatabase.TextChanged
        Main.btnNext.Enabled = False
    End Sub
    Private Sub txtServer_TextChanged(sender As Object, e As EventArgs) Handles txtServer.TextChanged
        Main.btnNext.Enabled = False
    End Sub
    Private Sub txtUserName_TextChanged(sender As Object, e As EventArgs) Handles txtUserName.TextChanged
        Main.btnNext.Enabled = False
    End Sub
    Private Sub txtPassword_TextChanged(sender As Object, e As EventArgs) Handles txtPassword.TextChanged
        Main.btnNext.Enabled = False
    End Sub
    Private Sub txttimeout_TextChanged(sender As Object, e As EventArgs) Handles txttimeout.TextChanged
        Main.btnNext.Enabled = False
    End Sub
    Private Sub txtDBFolderLocation_TextChanged(sender As Object, e As EventArgs) Handles txtDBFolderLocation.TextChanged
        Main.btnNext.Enabled = False
    End Sub
    Private Sub chkWinAuth_MouseClick(sender As Object, e As MouseEventArgs) Handles chkWinAuth.MouseClick
        Main.btnNext.Enabled = False
    End Sub
    Private Sub chkWinAuth_KeyPress(sender As Object, e As KeyPressEventArgs) Handles chkWinAuth.KeyPress
        Main.btnNext.Enabled = False
    End Sub
    Private Sub chkEmptyDBalreadyexists_MouseClick(sender As Object, e As MouseEventArgs) Handles chkEmptyDBalreadyexists.MouseClick
        Main.btnNext.Enabled = False
    End Sub
    Private Sub chkEmptyDBalreadyexists_KeyPress(sender As Object, e As KeyPressEventArgs) Handles chkEmptyDBalreadyexists.KeyPress
        Main.btnNext.Enabled = False
    End Sub

    ''' <summary>
    ''' Runs a query through SqlDataAdapter, which opens and closes the connection itself, and
    ''' returns the filled table. On any error it shows a message and returns the table as it
    ''' stands, so callers see missing rows rather than an exception.
    ''' </summary>
    Private Function FillDatatable(SelectStr As String) As DataTable
        Dim dt As New DataTable
        Try
            Using LocalConn = New SqlConnection(SQLConnectionString(""))

                Using SqlCmd = New SqlCommand(SelectStr, LocalConn)
                    SqlCmd.CommandType = CommandType.Text
                    Using da As New SqlDataAdapter(SqlCmd)
                        Using dt
                            da.Fill(dt)
                        End Using
                    End Using
                End Using
            End Using
        Catch ex As Exception
            MsgBox("There was a problem with the datasource.  " & ex.Message, MsgBoxStyle.Critical, "Problem loading form datasource")
        End Try
        Return dt
    End Function

    ''' <summary>
    ''' Reads the first column of the first row as an Integer: "7" gives 7, while NULL (DBNull
    ''' prints as empty), no rows or non-numeric text give 0. CInt rounds halves to even, so 2.5
    ''' gives 2, and a value beyond Integer's range throws to the caller.
    ''' </summary>
    Private Function GetSingleSQLIntegerValue(SelectStr As String) As Integer
        Dim dt As DataTable = FillDatatable(SelectStr)
        If dt.Rows.Count > 0 Then
            If String.IsNullOrWhiteSpace(dt.Rows(0).ItemArray(0).ToString) Then
                GetSingleSQLIntegerValue = 0
            Else
                If IsNumeric(dt.Rows(0).ItemArray(0)) Then
                    GetSingleSQLIntegerValue = CInt(dt.Rows(0).ItemArray(0))
                Else
                    GetSingleSQLIntegerValue = 0
                End If

            End If
        Else
            GetSingleSQLIntegerValue = 0
        End If
    End Function

    ''' <summary>
    ''' Same first-row, first-column read as GetSingleSQLIntegerValue, returning an empty string for
    ''' no rows, NULL or whitespace.
    ''' </summary>
    Public Function GetSingleSQLStringValue(SelectStr As String) As String
        Dim dt As DataTable = FillDatatable(SelectStr)
        If dt.Rows.Count > 0 Then
            If String.IsNullOrWhiteSpace(dt.Rows(0).ItemArray(0).ToString) Then
                GetSingleSQLStringValue = ""
            Else
                GetSingleSQLStringValue = dt.Rows(0).ItemArray(0)
            End If
        Else
            GetSingleSQLStringValue = ""
        End If
    End Function

    Public Function VersionCheck() As String
        VersionCheck = ""
        Try

            '' We need to know if the systemversion table is Major, Minor, Build, Revision
            Dim CurrentMajor As Integer = GetSingleSQLIntegerValue("SELECT TOP(1) Major FROM SystemVersion")
            Dim CurrentMinor As Integer = GetSingleSQLIntegerValue("SELECT TOP(1) Minor FROM SystemVersion")
            Dim CurrentBuild As Integer = GetSingleSQLIntegerValue("SELECT TOP(1) Build FROM SystemVersion")
            Dim CurrentRevision As Integer = GetSingleSQLIntegerValue("SELECT TOP(1) Revision FROM SystemVersion")

            ' The Version constructor throws for negative parts; the Catch below turns that into
            ' the returned message.
            Dim CurrentVersion As New Version(CurrentMajor, CurrentMinor, CurrentBuild, CurrentRevision)
            Dim MinVersion As New Version(GlobalVariables.MajorVersion, 0, 0, 0)
            Dim MaxVersion As New Version(GlobalVariables.MajorVersion, GlobalVariables.MinorVersion, GlobalVariables.BuildVersion, 0)
            '' check the current version to see if it is 
            '' a lower version than the minimum applicable for this upgrade
            '' a higher version than the maximum applicable for this upgrade
            '' exactly the same as the maximum build expected for this upgrade
            Select Case CurrentVersion.CompareTo(MinVersion)
                Case 0
                    '' the current version is equal to the minumum version required
                    VersionCheck = ""
                Case 1
                    '' the current version is higher than the minimum version required
                    VersionCheck = ""
                Case -1
                    '' the current version is lower than the minimum version required
                    VersionCheck = "The Database Version (" & CurrentVersion.ToString & ") is lower than expected.  The minimum version this upgrader requires is (" & MinVersion.ToString & ")  Please contact ZalreRex for a suitable update."
            End Select
            If Len(VersionCheck) = 0 Then
            ' Runs only if the minimum check passed. An exact match with MaxVersion is refused
            ' with the "same as this upgrader" message.
            Select Case CurrentVersion.CompareTo(MaxVersion)
                Case 0
                    '' the current version is equal to this upgrader version
                    VersionCheck = "The Database version (" & CurrentVersion.ToString & ") is the same as this upgrader (" & MaxVersion.ToString & ")."
                Case 1
                    '' the current version is higher than the Maximum version this upgrader is expecting
                    VersionCheck = "The Database Version (" & CurrentVersion.ToString & ") Is higher than expected.  The maximum version this upgrader requires Is (" & MaxVersion.ToString & "). Please contact ZalreRex For a suitable update."
                Case -1
                    '' the current version is lower than the Maximum version this upgrader is expecting and thus it is acceptable to upgrade
                    VersionCheck = ""
            End Select
            End If

        Catch ex As Exception
            VersionCheck = "There was a problem reading the Version Numbers of the System." & vbCrLf & ex.Message
        End Try
        Return VersionCheck
    End Function

    ''' <summary>
    ''' Confirms the product in two steps: a base table named SystemProduct must exist, and it must
    ''' then hold a row with ProductCode 'VA'. Either failure gives the same message. A query error
    ''' inside GetSingleSQLStringValue is shown there and returns an empty string, which counts as a
    ''' failure here.
    ''' </summary>
    Public Function DatabaseCheck() As String
        DatabaseCheck = ""
        Try

            Dim CheckAnswer As String

            CheckAnswer = GetSingleSQLStringValue("Select TABLE_NAME FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_TYPE='BASE TABLE' AND TABLE_NAME = 'SystemProduct'")
            If String.IsNullOrWhiteSpace(CheckAnswer) Then
                DatabaseCheck = "Please ensure that you are connected to a " & GlobalVariables.ApplicationName & " database."
            End If

            ' The second query runs only when the table exists, since selecting from a missing
            ' table would raise an error.
            If Len(DatabaseCheck) = 0 Then
                CheckAnswer = GetSingleSQLStringValue("SELECT ProductCode FROM SystemProduct WHERE ProductCode = 'VA'")
                If String.IsNullOrWhiteSpace(CheckAnswer) Then
                    DatabaseCheck = "Please ensure that you are connected to a " & GlobalVariables.ApplicationName & " database."
                End If
            End If


        Catch ex As Exception
            DatabaseCheck = "There was a problem detecting the database.  Please ensure you are connected to a " & GlobalVariables.ApplicationName & " database." & vbCrLf & ex.Message
        End Try
        Return DatabaseCheck
    End Function

End Class
