' Drives the database step of an installer wizard, where the user enters SQL Server connection
' details and tests them before moving on. btnTestConnection_Click validates the form, builds a
' connection string through SQLConnectionString and runs one query against the server. For a new
' database it checks that the name is free; for a pre-created one it checks that the database
' holds no objects. A passing test enables the Next button on Main and sets
' GlobalVariables.ValidSQLConnectionString. Every edit to the server, database or credential
' inputs disables Next again, so the test has to be repeated after any change.
Imports System.Data.SqlClient
Imports System.IO

Public Class Step3_Database
    Private Sub Step3_Database_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The tooltip is local to the load handler and is attached to the test button;
        ' AutoPopDelay keeps the balloon visible for 8000 ms.
        Dim ToolTip1 As New ToolTip()
        ToolTip1.IsBalloon = True
        ToolTip1.UseFading = True
        ToolTip1.AutoPopDelay = 8000


        Dim Caption As String = "Test the settings."
        ToolTip1.SetToolTip(Me.btnTestConnection, Caption)

        ' These defaults are filled in at load. Assigning txtDatabase.Text here also raises its
        ' TextChanged handler, which disables Main.btnNext from the start.
        txtDBFolderLocation.Text = "C:\ZalreRex\OneGrade\Database"
        txtDatabase.Text = "OneGrade"
        txttimeout.Text = "10"

    End Sub

    Private Sub ImgInformation_Click(sender As Object, e As EventArgs) Handles ImgInformation.Click
        ' In every IP form listed here the address has three dots, and SQLConnectionString uses
        ' that count to choose its TCP/IP connection-string format.
        MsgBox("For a named server (database not on an instance), enter SERVERNAME" & vbCrLf _
               & "For a named server (database on an instance), enter SERVERNAME\INSTANCENAME" & vbCrLf _
               & "For an IP address (database not on an instance, default port), enter 99.99.99.99" & vbCrLf _
               & "For an IP address (database not on an instance, port 1400), enter 99.99.99.99,1400" & vbCrLf _
               & "For an IP address (database on an instance, port 1400), enter 99.99.99.99\INSTANCENAME,1400", vbInformation, GlobalVariables.ApplicationName)

    End Sub

    Private Sub chkWinAuth_CheckedChanged(sender As Object, e As EventArgs) Handles chkWinAuth.CheckedChanged
        Try
            ' Under Windows authentication the SQL login fields are greyed out, and the validation
            ' in btnTestConnection_Click skips them too.
            txtUserName.Enabled = Not chkWinAuth.Checked
            txtPassword.Enabled = Not chkWinAuth.Checked
            lblUserName.Enabled = Not chkWinAuth.Checked
            lblPassword.Enabled = Not chkWinAuth.Checked
        Catch ex As Exception
            MsgBox(ex.Message)

        End Try
    End Sub

    Private Sub ChkCreateDBFilePath_CheckedChanged(sender As Object, e As EventArgs) Handles ChkCreateDBFilePath.CheckedChanged
        Try
            ' Copies the checkbox into shared state for later steps to read. This handler also
            ' runs when chkEmptyDBalreadyexists_CheckedChanged clears the box, so the flag goes
            ' back to False there.
            GlobalVariables.CreateDBFolder = ChkCreateDBFilePath.Checked

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Validates the inputs, then runs one of two checks depending on chkEmptyDBalreadyexists. Only
    ''' a passing check enables Next and shows the success label.
    ''' </summary>
    Private Sub btnTestConnection_Click(sender As Object, e As EventArgs) Handles btnTestConnection.Click
        Try
            Dim TestPassed As Boolean = False
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

            Dim ErrMsg As String = ""

            ' A folder for the database files is required only when the installer will create the
            ' database itself.
            If chkEmptyDBalreadyexists.Checked = False Then
                If String.IsNullOrWhiteSpace(txtDBFolderLocation.Text) Then
                    ErrMsg = ErrMsg & "Please complete the DB folder location" & vbNewLine
                End If
            End If

            If String.IsNullOrWhiteSpace(txtServer.Text) Then
                ErrMsg = ErrMsg & "Please complete the Server Name." & vbNewLine
            End If
            If String.IsNullOrWhiteSpace(txtDatabase.Text) Then
                ErrMsg = ErrMsg & "Please complete the Database Name." & vbNewLine
            End If
            ' A name such as "One Grade" is rejected here even though the other checks pass.
            If txtDatabase.Text.Contains(" ") Then
                ErrMsg = ErrMsg & "The Database Name must not contain blank spaces." & vbNewLine
            End If
            If chkWinAuth.Checked = False Then
                If String.IsNullOrWhiteSpace(txtUserName.Text) Then
                    ErrMsg = ErrMsg & "Please complete the UserName." & vbNewLine
                End If
                If String.IsNullOrWhiteSpace(txtPassword.Text) Then
                    ErrMsg = ErrMsg & "Please complete the Password." & vbNewLine
                End If
            End If
            ' The timeout is checked in order: blank, then non-numeric, then below 10. For example
            ' "abc" gets the number message, and "5" is converted to a number and gets the minimum
            ' message.
            If String.IsNullOrWhiteSpace(txttimeout.Text) Then
                ErrMsg = ErrMsg & "Please complete the Timeout value in seconds (default is 10)." & vbNewLine
            ElseIf IsNumeric(txttimeout.Text) = False Then
                ErrMsg = ErrMsg & "Please enter a number for the Timeout value in seconds (default is 10)." & vbNewLine
            ElseIf txttimeout.Text < 10 Then
                ErrMsg = ErrMsg & "Please enter a numeric Timeout value of 10 or more (default is 10) seconds." & vbNewLine

            End If


            Dim FoundDB As String = ""

            Dim returnValue As String = ""
            ' All validation messages are collected and shown together, and no connection is
            ' attempted. TestPassed stays False and both result strings stay empty, so the block
            ' below adds no further message.
            If Len(ErrMsg) > 0 Then

                MsgBox(ErrMsg, vbInformation, "SQL Connection")
            ElseIf chkEmptyDBalreadyexists.Checked = False Then
                Dim Connection As New System.Data.SqlClient.SqlConnection

                If Connection.State = ConnectionState.Closed Then


                    ' The connection string always points at the Master catalog, so the named
                    ' database does not have to exist for the connection to open.
                    Connection.ConnectionString = SQLConnectionString()
                    Try
                        ' Looks the name up in master's database list, passing it as a parameter.
                        ' ExecuteScalar returns the first matching name, or Nothing when there is
                        ' none.
                        Using Command As New SqlCommand("SELECT name FROM master.dbo.sysdatabases WHERE name = @name", Connection)
                            Command.Parameters.Add("@name", SqlDbType.VarChar)
                            Command.Parameters.Item("@name").Value = txtDatabase.Text
                            Command.CommandType = CommandType.Text
                            Connection.Open()
                            FoundDB = Command.ExecuteScalar
                            Connection.Close()
                        End Using

                        ' ExecuteScalar gives Nothing when no row matches, and Len(Nothing) is 0.
                        ' So a length of 0 means no database has this name yet, and a new one may
                        ' be created. TestPassed is then set True as the "test passed" flag that
                        ' the block below reads.
                        If Len(FoundDB) = 0 Then
                            TestPassed = True
                            ' Records the outcome in shared state; a name that already exists sets
                            ' it False.
                            GlobalVariables.ValidSQLConnectionString = True

                        Else
                            GlobalVariables.ValidSQLConnectionString = False

                        End If
                    Catch ex As Exception
                        ' A connection or query failure lands here. TestPassed stays False and
                        ' FoundDB stays empty, so this message is the only one shown.
                        MsgBox("There was a problem connecting To the SQL Server." & vbCrLf & ex.Message)
                    Finally
                        Connection = Nothing
                        System.Windows.Forms.Cursor.Current = Cursors.Default
                    End Try
                End If


            Else

                Dim Connection2 As New System.Data.SqlClient.SqlConnection

                If Connection2.State = ConnectionState.Closed Then

                    Connection2.ConnectionString = SQLConnectionString()
                    Try
                        ' The database name cannot be a parameter inside a three-part object name,
                        ' so it is bracket-quoted with any "]" doubled. For example a]b becomes
                        ' [a]]b]. The query lists user tables, views, procedures and scalar
                        ' functions; ExecuteScalar yields the first such name, or Nothing when the
                        ' database has none.
                        Using Command2 As New SqlCommand("SELECT Name FROM [" & txtDatabase.Text.Replace("]", "]]") & "]..sysobjects WHERE xtype IN ('U', 'V', 'P', 'FN') ", Connection2)
                            Command2.Parameters.Add("@name", SqlDbType.VarChar)
                            Command2.Parameters.Item("@name").Value = txtDatabase.Text

                            Command2.CommandType = CommandType.Text
                            Connection2.Open()
                            returnValue = Command2.ExecuteScalar

                            Connection2.Close()
                        End Using


                        ' An empty result means no objects of those types exist, which is the
                        ' empty database this path requires.
                        If Len(returnValue) = 0 Then
                            TestPassed = True
                            GlobalVariables.ValidSQLConnectionString = True
                        Else
                            GlobalVariables.ValidSQLConnectionString = False

                        End If
                    Catch ex As Exception
                        ' This message also covers a database name that does not exist on the
                        ' server, because the query then fails instead of returning Nothing.
                        MsgBox("The Database does not exist or a connection cannot be made to it." & vbCrLf & "Please clear all objects from the database " & vbCrLf & "or alternatively allow the installer to create a new database." & vbCrLf & ex.Message)
                    Finally
                        Connection2.Dispose()
                        Connection2 = Nothing
                        System.Windows.Forms.Cursor.Current = Cursors.Default
                    End Try
                End If


            End If

            ' On success the label is shown for 4000 ms until TimerDisplay_Tick hides it, and
            ' Main's Next button is enabled.
            If TestPassed = True Then
                TimerDisplay.Interval = 4000
                lblTestConnection.Visible = True
                lblTestConnection.Text = "The connection test to the SQL Server was successful"
                TimerDisplay.Enabled = True
                Main.btnNext.Enabled = True

            Else
                ' FoundDB is filled only on the new-database path and returnValue only on the
                ' existing-database path, so at most one of these messages appears. After an
                ' exception both stay empty, and only the Catch message is shown.
                If Len(FoundDB) > 0 Then
                    MsgBox("There was a problem testing the connection." & vbCrLf & "The database already exists.")


                End If
                If Len(returnValue) > 0 Then
                    MsgBox("There was a problem testing the connection." & vbCrLf & "The database exists, but it is not empty. Please clear all objects from the database " & vbCrLf & "or alternatively allow the installer to create a new database.")
                End If

            End If


        Catch ex As Exception
            ' Catches failures outside the inner Try blocks, such as an error raised during
            ' validation.
            MsgBox("There was a problem Testing the connection." & vbCrLf & ex.Message)

        Finally
            ' Runs on every exit, including the validation-failure path that never reaches the
            ' inner Finally blocks.
            System.Windows.Forms.Cursor.Current = Cursors.Default

        End Try

    End Sub

    ''' <summary>
    ''' Declared WithEvents so that the Handles clause on TimerDisplay_Tick can bind to it.
    ''' </summary>
    Friend WithEvents TimerDisplay As New System.Windows.Forms.Timer

    Private Sub TimerDisplay_Tick(sender As Object, e As EventArgs) Handles TimerDisplay.Tick
        ' Disabling the timer on its first tick makes the success label a single 4-second display
        ' and not a repeating one.
        TimerDisplay.Enabled = False
        lblTestConnection.Visible = False

    End Sub

    ''' <summary>
    ''' Builds a connection string from the form's current text boxes, choosing one of four formats
    ''' by authentication mode and by whether the server looks like an IP address.
    ''' </summary>
    Private Function SQLConnectionString() As String
        Dim GotOnline As Boolean = True
        Dim ConnString As String = ""

        Dim netInstance As String = txtServer.Text
        Dim ODA_Databasename As String = "Master"


        Dim WindowsAuthentication As Boolean = chkWinAuth.Checked
        Dim SQLNetworkLoginName As String = txtUserName.Text
        Dim SQLNetworkPassword As String = txtPassword.Text
        Dim SQL_Timeout As String = txttimeout.Text

        Select Case chkWinAuth.Checked
            Case True
                If GotOnline = True Then

                    If netInstance.Split("."c).Length - 1 >= 3 Then
                        ConnString = "Data Source = " & netInstance & ";Network Library=DBMSSOCN;Initial Catalog = " & ODA_Databasename & ";Trusted_Connection=True;Connect Timeout=" & SQL_Timeout & ""
                    Else
                        ConnString = "Server=" & netInstance & ";Database=" & ODA_Databasename & ";Trusted_Connection=True;Connect Timeout=" & SQL_Timeout & ""
                    End If

                End If


            Case False

                If netInstance.Split("."c).Length - 1 >= 3 Then
                    ' IP address so use this format
                    ConnString = "Data Source = " & netInstance & ";Network Library=DBMSSOCN;Initial Catalog = " & ODA_Databasename & ";User ID=" & SQLNetworkLoginName & ";Password=""" & SQLNetworkPassword.Replace("""", """""") & """;Connect Timeout=" & SQL_Timeout & ""

                Else
                    ConnString = "Server=" & netInstance & ";Database=" & ODA_Databasename & ";User Id=" & SQLNetworkLoginName & ";Password=""" & SQLNetworkPassword.Replace("""", """""") & """;Connect Timeout=" & SQL_Timeout & ""

                End If

        End Select
        ' Assigning to the function name sets the return value. The result is an empty string only
        ' if neither Select branch assigns it.
        SQLConnectionString = ConnString

    End Function

    ''' <summary>
    ''' Cancelling the dialog leaves the current folder text unchanged.
    ''' </summary>
    Private Sub btnSelectLocation_Click(sender As Object, e As EventArgs) Handles btnSelectLocation.Click
        Dim dlg As New FolderBrowserDialog()
        Dim result As DialogResult = dlg.ShowDialog()
        If result = DialogResult.OK Then
            txtDBFolderLocation.Text = dlg.SelectedPath
        End If

    End Sub

    ''' <summary>
    ''' With a pre-created database, the folder path and the create-folder option do not apply, so
    ''' they are disabled. The create box is also cleared so that no folder creation stays
    ''' requested.
    ''' </summary>
    Private Sub chkEmptyDBalreadyexists_CheckedChanged(sender As Object, e As EventArgs) Handles chkEmptyDBalreadyexists.CheckedChanged
        Try
            txtDBFolderLocation.Enabled = Not chkEmptyDBalreadyexists.Checked
            btnSelectLocation.Enabled = Not chkEmptyDBalreadyexists.Checked
            ChkCreateDBFilePath.Enabled = Not chkEmptyDBalreadyexists.Checked

            If chkEmptyDBalreadyexists.Checked = True Then
                ChkCreateDBFilePath.Checked = False
            End If


        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub ImgEmptyDBInfo_Click(sender As Object, e As EventArgs) Handles ImgEmptyDBInfo.Click
        ' A static help text explaining the two checkboxes; it does not read or change any state.
        MsgBox("In some cases (e.g. via a remote installation or on a cloud platform), " & vbCrLf _
               & "the installer may not have access to the location where the database" & vbCrLf _
               & "files reside.  If you create an empty database using SQL Management" & vbCrLf _
               & "Studio or alternative method, you can use this installer to" & vbCrLf _
               & "populate it with the objects and data necessary for OneGrade by " & vbCrLf _
               & "ticking the 'DB Created' checkbox and supplying the name of the database." & vbCrLf & vbCrLf _
               & "If the 'DB Created' checkbox is unticked, you must enter a path to " & vbCrLf _
               & "where the database files will be created on the SQL Server.  When the " & vbCrLf _
               & "'Create?' checkbox is ticked, the installer will attempt to create the " & vbCrLf _
               & " folder when you press the 'Next' button.", vbInformation, GlobalVariables.ApplicationName)
    End Sub

    Private Sub ImgUserAccountInfo_Click(sender As Object, e As EventArgs) Handles ImgUserAccountInfo.Click
        MsgBox("Ensure that you use an account that has sufficient permission to" & vbCrLf _
               & "create the database / create objects within a database." & vbCrLf _
               & "e.g. A System Administrator account.", vbInformation, GlobalVariables.ApplicationName)
    End Sub
    ''' <summary>
    ''' Any edit to the connection inputs invalidates an earlier successful test, so Next stays
    ''' disabled until btnTestConnection_Click passes again.
    ''' </summary>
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
    ''' <summary>
    ''' MouseClick and KeyPress are handled here because the CheckedChanged handlers are used for
    ''' enabling fields. Toggling either checkbox by mouse or keyboard therefore also disables Next.
    ''' </summary>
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
End Class
