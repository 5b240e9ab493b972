' Keeps the data-source settings for the import form. It reads a row from the Import table of the
' settings database and fills the CSV, SQL Server or XLS fields that match the checked source. It
' then writes the edited values back to that row. SQL Server details are built into a connection
' string, which is test-opened before the details form opens and again during validation. Saving
' runs ValidateImportSettings first and updates only the columns of the checked source. It then
' switches the form to its second panel and sets an enrolment message from two database values.
Imports System.Data.SqlClient
Partial Public Class ImportData
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The Save button is enabled only when both an import-type radio button and one of the three
    ''' source radio buttons (SQL Server, CSV, XLS) are checked. A source alone or a type alone
    ''' leaves it disabled.
    ''' </summary>
    Private Sub EnableDisableSaveSettingsBtn()
        ' Uses the non-short-circuit Or, so every radio button is read. This has no side effects
        ' here because each operand is just a Checked property.
        If rbStudent.Checked Or rbEnrolment.Checked Or rbQOE.Checked Or rbQOEPoints.Checked Or
            rbCourse.Checked Or rbL3VAStudent.Checked Or rbInYearGrade.Checked Or rbKS5Aim.Checked Or
            rbKS5Pup.Checked Or rbStaffUser.Checked Or rbStudentUser.Checked Or rbStaffTeachingGroup.Checked Or
            rbPersonalTargetGrade.Checked Or rbUnit.Checked Or rbQualificationUnit.Checked Or rbQualExpiry.Checked Then
            ' Within the import-type branch, the source choice alone decides the final state.
            If rbSQLServer.Checked Or rbCSV.Checked Or rbXLS.Checked Then
                btnSaveSettings.Enabled = True
            Else
                btnSaveSettings.Enabled = False
            End If
        Else
            btnSaveSettings.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' When Windows authentication is ticked, the user name and password boxes and their labels are
    ''' greyed out, because the connection string then omits credentials. Unticking re-enables all
    ''' four.
    ''' </summary>
    Private Sub chkWinAuth_CheckedChanged(sender As Object, e As EventArgs) Handles chkWinAuth.CheckedChanged
        Try
            txtUserName.Enabled = Not chkWinAuth.Checked
            txtPassword.Enabled = Not chkWinAuth.Checked
            lblUserName.Enabled = Not chkWinAuth.Checked
            lblPassword.Enabled = Not chkWinAuth.Checked

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub
    ''' <summary>
    ''' The timeout is the whole number SQLConnectionStringTimeout gives, so "12.5" becomes 12.
    ''' </summary>
    Private Function SQLConnectionString() As String
        ' Compared against chkWinAuth.Checked in the Select Case below, so the first branch runs
        ' when Windows authentication is ticked and Case Else runs for SQL authentication.
        Const ConStringGenerated As Boolean = True
        Dim strConnection As String = ""
        Dim strServerName As String = txtServer.Text
        Dim strDatabase As String = txtDatabase.Text
        Dim bolWinAuth As Boolean = chkWinAuth.Checked
        Dim strUserName As String = txtUserName.Text
        Dim strPword As String = txtPassword.Text
        ' Reads the timeout through SQLConnectionStringTimeout, so a blank, non-numeric or
        ' under-10 entry is written into the string as 10.
        Dim strTimeOut As String = SQLConnectionStringTimeout().ToString
Select Case bolWinAuth
    Case ConStringGenerated
        ' Treats the server text as an IP address when it has at least three dots. For example,
        ' "a.b.c.d" splits into four parts, giving three dots and the TCP form with Network
        ' Library. "srv.domain.local" has only two dots and takes the Server= form.
        If ((strServerName.Split(New Char() {"."c})).Length - 1 >= 3) Then
            'serverName is an IP address
            strConnection = "Data Source = " & QuoteConnValue(strServerName) & ";" &
                            "Network Library=DBMSSOCN;" &
                            "Initial Catalog = " & strDatabase & ";" &
                            "Trusted_Connection=True;" &
                            "Connect Timeout=" & strTimeOut & ""
        Else
            'serverName is a name of a server 
            strConnection = "Server=" & QuoteConnValue(strServerName) & ";" &
                            "Database=" & strDatabase & ";" &
                            "Trusted_Connection=True;" &
                            "Connect Timeout=" & strTimeOut & ""
        End If

    ' SQL authentication adds User ID and Password to the same two server forms. Both values go
    ' through QuoteConnValue, so semicolons or quotes in them cannot break the string apart.
    Case Else
        'SQL Authentication
        If ((strServerName.Split(New Char() {"."c})).Length - 1 >= 3) Then
            'serverName is an IP address
            strConnection = "Data Source = " & QuoteConnValue(strServerName) & ";" &
                            "Network Library=DBMSSOCN;" &
                            "Initial Catalog = " & strDatabase & ";" &
                            "User ID=" & QuoteConnValue(strUserName) & ";" &
                            "Password=" & QuoteConnValue(strPword) & ";" &
                            "Connect Timeout=" & strTimeOut & ""
        Else
            'serverName is a name of a server 
            strConnection = "Server=" & QuoteConnValue(strServerName) & ";" &
                        "Database=" & strDatabase & ";" &
                        "User Id=" & QuoteConnValue(strUserName) & ";" &
                        "Password=" & QuoteConnValue(strPword) & ";" &
                        "Connect Timeout=" & strTimeOut & ""
        End If

End Select
' Returns the string built by whichever branch ran. The database name is concatenated without
' quoting in every branch.
SQLConnectionString = strConnection
End Function

    ''' <summary>
    ''' Wraps the value in double quotes and doubles any embedded double quote. For example, pa"ss
    ''' becomes "pa""ss", which the connection-string parser reads back as pa"ss.
    ''' </summary>
    Private Function QuoteConnValue(value As String) As String
        Return """" & value.Replace("""", """""") & """"
    End Function

    ''' <summary>
    ''' Mirrors the timeout checks in btnChooseDataSource_Click and ValidateImportSettings, but
    ''' falls back to 10 instead of reporting an error. The result is therefore always at least 10.
    ''' </summary>
    Private Function SQLConnectionStringTimeout() As Integer
        Dim ReturnInt As Integer

If String.IsNullOrWhiteSpace(txttimeout.Text) Then
    ReturnInt = 10
ElseIf Not IsNumeric(txttimeout.Text) Then
    ReturnInt = 10
ElseIf CDbl(txttimeout.Text) < CDbl(10) Then
    ReturnInt = 10
Else
    ' CInt rounds to the nearest whole number, with halves going to the even number. So "12.7"
    ' gives 13 and "12.5" gives 12.
    ReturnInt = CInt(txttimeout.Text)
End If

SQLConnectionStringTimeout = ReturnInt
End Function
    ''' <summary>
    ''' Loads the stored settings for one Import row into whichever source fields are currently
    ''' checked. When SetDataSource is True, it also checks the source radio button recorded in the
    ''' row.
    ''' </summary>
    Private Sub ReadImportSettings(ImportTypeID As Integer, SetDataSource As Boolean)
        Dim DataSource As String = ""
        Dim FilePathplusFile As String = ""
        Dim DatabaseName As String = ""
        Dim ServerName As String = ""
        Dim WinAuth As Boolean = True
        Dim UserName As String = ""
        Dim Password As String = ""
        Dim DataSourceTable As String = ""
        Dim DataSourceFileXLS As String = ""
        Dim AcademicYearID As String = ""
        ' Stays 0 unless a row is read all the way to its ID column. A missing row, an unavailable
        ' settings database or an exception while reading columns therefore ends the method at the
        ' ID check with nothing applied.
        Dim ID As Integer = 0
        Dim Timeout As String = ""
        'Establish connection to system settings database
        Dim clsdbconstr = New DBConnectionString()
        Dim strConnection As String = clsdbconstr.DatabaseConnectionString
        If clsdbconstr.ConnectionOK = True Then
            Try
                Using conn As SqlConnection = New SqlConnection(strConnection)
                    Using cmd As New SqlCommand("Select * FROM Import WHERE ID = @ID", conn)
                        cmd.Parameters.Add("@ID", SqlDbType.Int)
                        cmd.Parameters("@ID").Value = ImportTypeID
                        cmd.CommandType = CommandType.Text
                        conn.Open()
                        Dim dr As SqlDataReader = cmd.ExecuteReader()
                        ' If several rows matched, each read overwrites the locals, so only the
                        ' last row's values are used.
                        While dr.Read()
                            Dim ImportName As String = dr.Item("ImportName").ToString
                            DataSource = dr.Item("ImportSource").ToString
                            FilePathplusFile = dr.Item("CSVFilePath").ToString
                            DatabaseName = dr.Item("DatabaseName").ToString
                            ServerName = dr.Item("ServerName").ToString
                            ' Assigned straight from the column without ToString, so a value that
                            ' does not convert to Boolean raises an exception. That exception is
                            ' caught below before ID is set.
                            WinAuth = dr.Item("WinAuth")
                            UserName = dr.Item("UserName").ToString
                            Password = dr.Item("Password").ToString
                            Timeout = dr.Item("Timeout").ToString
                            DataSourceTable = dr.Item("DataSource").ToString
                            DataSourceFileXLS = dr.Item("XLSFilePath").ToString
                            AcademicYearID = dr.Item("AcademicYearID").ToString
                            ID = dr.Item("ID")
                        End While
                        conn.Close()
                    End Using
                End Using
            Catch ex As Exception
                ErrMsgbox.Show("The settings could Not be read from the database." & vbCrLf & ex.Message, ex.StackTrace)
            Finally
            End Try
        End If

        If ID <= 0 Then Exit Sub

        'ID greater than 0
        If rbCSV.Checked Then
            txtFilePathplusFile.Text = IIf(String.IsNullOrWhiteSpace(FilePathplusFile), "", FilePathplusFile)
            ' Only for Import rows 5, 7 and 8 does the CSV source show the academic-year combo and
            ' preselect the stored year. Other rows hide it.
            If ID = 7 Or ID = 5 Or ID = 8 Then
                'QOE or KS5 Pupil or qualification Unit CSV Import
                cboAcademicYearIDcsv.Visible = True
                lblAcYrIDcsv.Visible = True
                cboAcademicYearIDcsv.SelectedValue = IIf(String.IsNullOrWhiteSpace(AcademicYearID), "", AcademicYearID)
            Else
                cboAcademicYearIDcsv.Visible = False
                lblAcYrIDcsv.Visible = False
            End If

        End If
        If rbSQLServer.Checked Then
            txtServer.Text = IIf(String.IsNullOrWhiteSpace(ServerName), "", ServerName)
            txtDatabase.Text = IIf(String.IsNullOrWhiteSpace(DatabaseName), "", DatabaseName)
            chkWinAuth.Checked = WinAuth
            txtUserName.Text = IIf(String.IsNullOrWhiteSpace(UserName), "", UserName)
            If String.IsNullOrWhiteSpace(Password) Then
                txtPassword.Text = ""
            Else
                Try
                    ' Decryption failure is reported and leaves the password box empty, so the
                    ' rest of the SQL fields are still filled.
                    txtPassword.Text = EncryptDecrypt.Decrypt(Password, "<decryption-key>")
                Catch ex As Exception
                    ErrMsgbox.Show("The password could Not be retrived And decrypted from the database." & vbCrLf & ex.Message, ex.StackTrace)
                    txtPassword.Text = ""
                End Try
            End If
            ' An empty stored timeout shows as 10, the same default SQLConnectionStringTimeout
            ' uses.
            txttimeout.Text = IIf(String.IsNullOrWhiteSpace(Timeout), "10", Timeout)
            txtDataSource.Text = IIf(String.IsNullOrWhiteSpace(DataSourceTable), "", DataSourceTable)
        End If
        If rbXLS.Checked Then
            txtXLSFilePathplusFile.Text = IIf(String.IsNullOrWhiteSpace(DataSourceFileXLS), "", DataSourceFileXLS)
            cboAcademicYearID.SelectedValue = IIf(String.IsNullOrWhiteSpace(AcademicYearID), "", AcademicYearID)

        End If

        ' The field filling above used the radio button already checked. Checking a different
        ' source radio here does not refill those fields within this call.
        If SetDataSource = True Then
            'Set the datasource radiobuttons as stored in the system settings database
            If Not String.IsNullOrWhiteSpace(DataSource) Then
                ' Each recognised source checks its radio button, re-evaluates the Save button and
                ' returns. An unrecognised non-empty value falls through and changes nothing.
                If DataSource = "CSV" Then
                    rbCSV.Checked = True
                    EnableDisableSaveSettingsBtn()
                    Exit Sub
                ElseIf DataSource = "SQL" Then
                    rbSQLServer.Checked = True
                    EnableDisableSaveSettingsBtn()
                    Exit Sub
                ElseIf DataSource = "XLS" Then
                    rbXLS.Checked = True
                    EnableDisableSaveSettingsBtn()
                    Exit Sub
                End If
            Else
                ' An empty stored source clears the CSV and SQL Server radio buttons.
                rbCSV.Checked = False
                rbSQLServer.Checked = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Validates the SQL Server inputs and collects every problem into one message. Only when the
    ''' list is empty does it try to open a connection. If the connection opens, it opens the
    ''' ImportData_Details form.
    ''' </summary>
    Private Sub btnChooseDataSource_Click(sender As Object, e As EventArgs) Handles btnChooseDataSource.Click
        Cursor.Current = Cursors.WaitCursor
        Dim errMsg As String = ""

        If String.IsNullOrWhiteSpace(txtServer.Text) Then
            errMsg = errMsg & "Please complete the Server Name." & vbCrLf
        End If
        If String.IsNullOrWhiteSpace(txtDatabase.Text) Then
            errMsg = errMsg & "Please complete the Database Name." & vbCrLf
        End If
        ' Credentials are required only for SQL authentication, matching the Case Else branch of
        ' SQLConnectionString.
        If chkWinAuth.Checked = False Then
            If String.IsNullOrWhiteSpace(txtUserName.Text) Then
                errMsg = errMsg & "Please complete the UserName." & vbCrLf
            End If
            If String.IsNullOrWhiteSpace(txtPassword.Text) Then
                errMsg = errMsg & "Please complete the Password." & vbCrLf
            End If
        End If
        ' These checks accept the same values as SQLConnectionStringTimeout, so a value that
        ' passes here is used unchanged, apart from rounding.
        If String.IsNullOrWhiteSpace(txttimeout.Text) Then
            errMsg = errMsg & "Please complete the Timeout value In seconds (Default Is 10)." & vbCrLf
        ElseIf Not IsNumeric(txttimeout.Text) Then
            errMsg = errMsg & "Please enter a number For the Timeout value In seconds (Default Is 10)." & vbCrLf
        ElseIf CDbl(txttimeout.Text) < CDbl(10) Then
            errMsg = errMsg & "Please enter a numeric Timeout value Of 10 Or more (Default Is 10) seconds." & vbCrLf
        End If
        If Len(errMsg) > 0 Then
            MsgBox(errMsg, MsgBoxStyle.Information, "SQL Connection")
        Else
            Dim conn As New SqlConnection
            ' A newly created SqlConnection starts Closed, so this branch always runs.
            If (conn.State = ConnectionState.Closed) Then
                conn.ConnectionString = SQLConnectionString()
                Try
                    conn.Open()
                    ' The details form opens only after a successful Open. The test connection is
                    ' then disposed in Finally, whether or not the open succeeded.
                    FormHandler.OpenForm(Me, "ImportData_Details")
                Catch ex As Exception
                    ErrMsgbox.Show("There was a problem connecting To the SQL Server." & vbCrLf & ex.Message, ex.StackTrace)
                Finally
                    conn.Dispose()
                    conn = Nothing
                    Cursor.Current = Cursors.Default
                End Try
            End If
        End If
        ' Resets the cursor on the validation-failure path too, where the Finally block above does
        ' not run.
        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Returns True only if Open succeeds. Any exception, including one from a malformed connection
    ''' string, is swallowed and gives False. The parameter is untyped, so it is taken as Object and
    ''' assigned to ConnectionString.
    ''' </summary>
    Private Function IsConnectionOK(strConnection) As Boolean
        IsConnectionOK = False
        Dim conn As New SqlConnection
        If (conn.State = ConnectionState.Closed) Then
            conn.ConnectionString = strConnection
            Try
                conn.Open()
                IsConnectionOK = True
            Catch ex As Exception
                IsConnectionOK = False
            Finally
                conn.Dispose()
            End Try
        End If
    End Function

    ''' <summary>
    ''' Returns an empty string when the checked source's settings are complete. Otherwise it
    ''' returns the problems joined together. Several CSV messages are concatenated without line
    ''' breaks.
    ''' </summary>
    Private Function ValidateImportSettings() As String
        Dim ValidatedMessage As String = ""
        If rbCSV.Checked Then
            If String.IsNullOrWhiteSpace(txtFilePathplusFile.Text) Then
                ValidatedMessage = ValidatedMessage & "Please Select the file And path."
            ElseIf Not (System.IO.File.Exists(txtFilePathplusFile.Text)) Then
                ValidatedMessage = ValidatedMessage & "The file does Not exist."
            End If
            ' Both an absent selection and a blank selected value count as no academic year.
            If IsNothing(cboAcademicYearIDcsv.SelectedValue) Then
                ValidatedMessage = ValidatedMessage & "Please Select an Academic Year from the list."
            ElseIf String.IsNullOrWhiteSpace(cboAcademicYearIDcsv.SelectedValue.ToString) Then
                ValidatedMessage = ValidatedMessage & "Please Select an Academic Year from the list."
            End If
            End If
        If rbSQLServer.Checked Then
            'TimeOutValue
            If String.IsNullOrWhiteSpace(txttimeout.Text) Then
                ValidatedMessage = ValidatedMessage & "Please complete the Timeout value In seconds (Default Is 10)." & vbCrLf
            ElseIf Not IsNumeric(txttimeout.Text) Then
                ValidatedMessage = ValidatedMessage & "Please enter a number For the Timeout value In seconds (Default Is 10)." & vbCrLf
            ElseIf CDbl(txttimeout.Text) < CDbl(10) Then
                ValidatedMessage = ValidatedMessage & "Please enter a numeric Timeout value Of 10 Or more (Default Is 10) seconds." & vbCrLf
            End If
            ' The connection test runs only when nothing has been reported so far, because it
            ' opens a real connection and can wait up to the timeout.
            If Len(ValidatedMessage) = 0 Then
                If String.IsNullOrWhiteSpace(txtDataSource.Text) Then
                    ValidatedMessage = ValidatedMessage & "Please Select a datasource."
                ElseIf Not IsConnectionOK(SQLConnectionString()) Then
                    ValidatedMessage = ValidatedMessage & "The database connection settings are incorrect.  Please check And test by pressing the 'Select DataSource' button."
                End If
                End If
            End If
        If rbXLS.Checked Then
            If IsNothing(cboAcademicYearID.SelectedValue) Then
                ValidatedMessage = ValidatedMessage & "Please select an Academic Year from the list."
            ElseIf String.IsNullOrWhiteSpace(cboAcademicYearID.SelectedValue.ToString) Then
                ValidatedMessage = ValidatedMessage & "Please select an Academic Year from the list."
            End If
            ' This message is prefixed with a line break so it appears on its own line after the
            ' academic-year message.
            If String.IsNullOrWhiteSpace(txtXLSFilePathplusFile.Text) Then ValidatedMessage = ValidatedMessage & vbCrLf & "Please select a suitable .xls file."
            End If
        Return ValidatedMessage
    End Function


    ''' <summary>
    ''' Saves only when ValidateImportSettings returns an empty string. On failure, the validation
    ''' is run a second time to build the message box text, which repeats any SQL connection test.
    ''' </summary>
    Private Sub btnSaveSettings_Click(sender As Object, e As EventArgs) Handles btnSaveSettings.Click
        Try
            Dim WMSummaryMessage As Boolean
            Dim SummariseAfterEnrolmentImportFlag As Boolean
            If Len(ValidateImportSettings()) = 0 Then
                Dim clsdbconstr = New DBConnectionString
                Dim strConnection As String = clsdbconstr.DatabaseConnectionString
                If clsdbconstr.ConnectionOK = True Then
                    Try
                        Using conn As SqlConnection = New SqlConnection(strConnection)
                            If rbCSV.Checked Then
                                ' Updates only the CSV columns of the row keyed by ImportID. The
                                ' SQL Server and XLS columns already in that row are left as they
                                ' were.
                                Using cmd As New SqlCommand("UPDATE Import SET ImportSource = @ImportSource, CSVFilePath = @CSVFilePath, AcademicYearID = @AcademicYearID WHERE Import.ID = @ID", conn)
                                    cmd.Parameters.Add("@ID", SqlDbType.Int)
                                    cmd.Parameters("@ID").Value = ImportID
                                    cmd.Parameters.Add("@ImportSource", SqlDbType.VarChar)
                                    cmd.Parameters("@ImportSource").Value = "CSV"
                                    cmd.Parameters.Add("@CSVFilePath", SqlDbType.VarChar)
                                    cmd.Parameters("@CSVFilePath").Value = txtFilePathplusFile.Text
                                    cmd.Parameters.Add("@AcademicYearID", SqlDbType.VarChar)
                                    ' SelectedValue is not Nothing here, because validation
                                    ' rejects a missing academic year before this point.
                                    cmd.Parameters("@AcademicYearID").Value = cboAcademicYearIDcsv.SelectedValue.ToString
                                    cmd.CommandType = CommandType.Text
                                    conn.Open()
                                    cmd.ExecuteNonQuery()
                                    conn.Close()
                                End Using
                            End If
                            If rbSQLServer.Checked Then
                                Using cmd As New SqlCommand("UPDATE Import SET ImportSource = @ImportSource, ServerName = @ServerName, " & _
                                                            "DatabaseName = @DatabaseName, WinAuth = @WinAuth, UserName = @UserName," & _
                                                            " Password = @Password, Timeout = @Timeout WHERE Import.ID = @ID", conn)
                                    cmd.Parameters.Add("@ID", SqlDbType.Int)
                                    cmd.Parameters("@ID").Value = ImportID

                                    cmd.Parameters.Add("@ImportSource", SqlDbType.VarChar)
                                    cmd.Parameters("@ImportSource").Value = "SQL"

                                    cmd.Parameters.Add("@ServerName", SqlDbType.VarChar)
                                    cmd.Parameters("@ServerName").Value = txtServer.Text

                                    cmd.Parameters.Add("@DatabaseName", SqlDbType.VarChar)
                                    cmd.Parameters("@DatabaseName").Value = txtDatabase.Text

                                    cmd.Parameters.Add("@WinAuth", SqlDbType.Bit)
                                    cmd.Parameters("@WinAuth").Value = chkWinAuth.Checked

                                    cmd.Parameters.Add("@UserName", SqlDbType.VarChar)
                                    cmd.Parameters("@UserName").Value = txtUserName.Text

                                    cmd.Parameters.Add("@Password", SqlDbType.VarChar)
                                    Try
                                        ' A non-blank password is stored as the text ENCRYPTED:
                                        ' followed by the Encrypt output, and a blank one as an
                                        ' empty string. If encryption fails, the user is told and
                                        ' an empty password is saved, so the rest of the row is
                                        ' still written.
                                        cmd.Parameters("@Password").Value = IIf(String.IsNullOrWhiteSpace(txtPassword.Text), "", "ENCRYPTED:" & EncryptDecrypt.Encrypt(txtPassword.Text))
                                    Catch ex As Exception
                                        MsgBox("The password could not be saved." & vbCrLf & ex.Message, MsgBoxStyle.Information, "Problem Saving Password")
                                        cmd.Parameters("@Password").Value = ""
                                    End Try

                                    cmd.Parameters.Add("@Timeout", SqlDbType.VarChar)
                                    ' Stores the raw timeout text rather than the rounded value
                                    ' from SQLConnectionStringTimeout, so "12.7" is saved as
                                    ' "12.7".
                                    cmd.Parameters("@Timeout").Value = txttimeout.Text

                                    cmd.CommandType = CommandType.Text
                                    conn.Open()
                                    cmd.ExecuteNonQuery()
                                    conn.Close()
                                End Using
                            End If
                            If rbXLS.Checked Then
                                Using cmd As New SqlCommand("UPDATE Import SET ImportSource = @ImportSource, XLSFilePath = @XLSFilePath, " & _
                                                            "AcademicYearID = @AcademicYearID WHERE Import.ID = @ID", conn)
                                    cmd.Parameters.Add("@ID", SqlDbType.Int)
                                    cmd.Parameters("@ID").Value = ImportID

                                    cmd.Parameters.Add("@ImportSource", SqlDbType.VarChar)
                                    cmd.Parameters("@ImportSource").Value = "XLS"

                                    cmd.Parameters.Add("@XLSFilePath", SqlDbType.VarChar)
                                    cmd.Parameters("@XLSFilePath").Value = txtXLSFilePathplusFile.Text

                                    cmd.Parameters.Add("@AcademicYearID", SqlDbType.VarChar)
                                    cmd.Parameters("@AcademicYearID").Value = cboAcademicYearID.SelectedValue.ToString

                                    cmd.CommandType = CommandType.Text
                                    conn.Open()
                                    cmd.ExecuteNonQuery()
                                    conn.Close()
                                End Using
                            End If
                        End Using
                        'cmd now disposed
                        pnlStep1.Enabled = False
                        ' Reached only if the update did not throw. This locks step one and
                        ' reveals step two.
                        pnlStep2.Visible = True

                        'If Enrolment importl
                        'display settings
                        '            1 = Summarise data only on summary screen 
                        '            0 = Summarise data immediately after enrolment data Import 
                        SummariseAfterEnrolmentImportFlag = False
                        WMSummaryMessage = False
                        ' The integer result is converted to Boolean, so any non-zero value in
                        ' setting 27 counts as True.
                        SummariseAfterEnrolmentImportFlag = SQLData.GetSingleSQLIntegerValue("SELECT [VALUE] FROM SystemSettingFlag WHERE SystemSettingFlag.ID = 27")
                        ' Yields 1 only when a licence row with ProductCode 'WM' exists and that
                        ' code has non-zero length. ISNULL turns a missing row into 0.
                        WMSummaryMessage = SQLData.GetSingleSQLIntegerValue("SELECT ISNULL( (SELECT CASE LEN(ProductCode) WHEN 0 THEN 0 ELSE 1 END AS [Value] FROM SystemLicenceKey WHERE ProductCode = 'WM') ,0)")
                        ' Setting 27 takes priority. The summarise-manually advice appears only
                        ' when that setting is off and the WM licence is present. Otherwise the
                        ' label text is cleared.
                        If SummariseAfterEnrolmentImportFlag = True Then
                            lblEnrolmentImportMessage.Text = "The Summarisation process will begin after successful completion of the Enrolment data import." & vbCrLf &
                                "This may take a few minutes.  The Summary will then be available on the [Estimated vs Actual Summary] screen. " & vbCrLf &
                                "To save time, it is recommended that the Student and QOE Imports are completed before proceeding with the Enrolment import."
                        ElseIf SummariseAfterEnrolmentImportFlag = False And WMSummaryMessage Then
                            lblEnrolmentImportMessage.Text = "After an Enrolment import, data must be summarised." & vbCrLf &
                                "This is to avoid problems when saving InYear Grades within OneGrade Web. " & vbCrLf &
                                "It is recommended that the System Setting [Summarise data immediately after Enrolment data Import] is set to True." & vbCrLf &
                                "Alternatively, summarise the data by pressing the Summarise button above after the Enrolment Import." & vbCrLf &
                                "(it is recommended that the Student and QOE Imports are also completed before summarising."
                        Else
                            lblEnrolmentImportMessage.Text = ""
                        End If

                        ' The label text is set for every import, but it is made visible only when
                        ' ImportID is 2.
                        Select Case ImportID
                            Case 2
                                lblEnrolmentImportMessage.Visible = True
                            Case Else
                                lblEnrolmentImportMessage.Visible = False
                        End Select
                    Catch ex As Exception
                        ErrMsgbox.Show("There was a problem saving the settings to the database." & vbCrLf & ex.Message, ex.StackTrace)
                    End Try
                End If
            Else
                MsgBox(ValidateImportSettings, MsgBoxStyle.Exclamation, "DataSource Details Incomplete")
            End If
        Catch ex As Exception
            ' The outer handler catches failures outside the save block, such as an exception
            ' raised while validating.
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub
End Class
