' Loads, checks, saves and runs the settings for one data import on this form, keeping them in the
' Import table of the application database. ReadImportSettings fills the CSV, SQL Server or Excel
' controls from the Import row. btnSaveSettings_Click checks those controls through
' ValidateImportSettings, writes them back and moves the form from step 1 to step 2.
' btnImportData_Click then reads the chosen source and checks its column counts, field values and
' duplicates, and either previews the rows or copies them onward. The checked radio button (rbCSV,
' rbSQLServer or rbXLS) picks the branch in most methods, and the form member ImportID picks both
' the row that is saved and the column specification used.
Imports System.Data.SqlClient

Partial Public Class EngMatImportData
    Inherits Form

    ''' <summary>
    ''' Reads the Import row whose ID equals ImportTypeID into locals, then copies them into the
    ''' controls of whichever source radio button is already checked. With SetDataSource True it
    ''' afterwards checks the radio button named by the row's ImportSource. Because the radio
    ''' buttons change only at the end, the fields that get filled belong to the source that was
    ''' checked before the call.
    ''' </summary>
    Private Sub ReadImportSettings(ImportTypeID As Integer, SetDataSource As Boolean)
        Dim ImportName As String = ""
        Dim ConnectionSource As String = ""
        Dim CSVFilePath As String = ""
        Dim SQLDatabaseName As String = ""
        Dim SQLServerName As String = ""
        Dim WinAuth As Boolean = True
        Dim UserName As String = ""
        Dim Password As String = ""
        Dim strDataSource As String = ""
        Dim strXLSFilePath As String = ""
        Dim strAcademicYearID As String = ""


        ' Stays 0 when no row matches, when the settings database is unavailable or when reading
        ' fails. The ID > 0 test below then skips every control update and leaves the form as it
        ' was.
        Dim ID As Integer = 0
        Dim strTimeout As String = ""
        Dim clsDBConSting As New DBConnectionString
        Dim strOneGradeDBConnectionString As String = clsDBConSting.DatabaseConnectionString

        ' DBConnectionString supplies both the application connection string and a ConnectionOK
        ' flag. When the flag is False nothing is read and no message is shown.
        If clsDBConSting.ConnectionOK = True Then

            Try
                Using sqlConnection1 As New SqlClient.SqlConnection(strOneGradeDBConnectionString)
                    Using cmd As New SqlClient.SqlCommand("SELECT * FROM Import WHERE ID = @ID", sqlConnection1)
                        cmd.Parameters.Add("@ID", SqlDbType.Int)
                        cmd.Parameters("@ID").Value = ImportTypeID
                        cmd.CommandType = CommandType.Text
                        sqlConnection1.Open()
                        Dim reader As SqlClient.SqlDataReader = cmd.ExecuteReader()
                        ' Every matching row overwrites the locals, so if several rows came back,
                        ' the values of the last one would remain.
                        Do While reader.Read()
                            ImportName = reader.Item("ImportName").ToString
                            ConnectionSource = reader.Item("ImportSource").ToString()
                            CSVFilePath = reader.Item("CSVFilePath").ToString()
                            SQLDatabaseName = reader.Item("DatabaseName").ToString()
                            SQLServerName = reader.Item("ServerName").ToString()
                            ' CBool throws on a NULL WinAuth. The Catch below then reports the
                            ' error, and since ID is assigned last in the loop it stays 0 and the
                            ' controls are not touched.
                            WinAuth = CBool(reader.Item("WinAuth"))
                            UserName = reader.Item("UserName").ToString
                            Password = reader.Item("Password").ToString
                            strTimeout = reader.Item("Timeout").ToString
                            strDataSource = reader.Item("DataSource").ToString()
                            strXLSFilePath = reader.Item("XLSFilePath").ToString()
                            strAcademicYearID = reader.Item("AcademicYearID").ToString()
                            ID = CInt(reader.Item("ID"))

                        Loop

                        sqlConnection1.Close()
                    End Using
                End Using

            Catch ex As Exception
                ' The error is shown and not rethrown, so the method carries on to the ID test
                ' with whatever was read.
                ErrMsgbox.Show("The settings could not be read from the database." +
                                vbNewLine & ex.Message, ex.StackTrace)

            Finally
            End Try
        End If

        If ID > 0 Then


            If rbCSV.Checked = True Then
                ' A path made only of spaces becomes "", so the text box never shows stray
                ' whitespace.
                txtFilePathplusFile.Text = IIf(String.IsNullOrWhiteSpace(CSVFilePath), "", CSVFilePath)


                ' Only import type 13 shows the academic-year selector on the CSV panel. Every
                ' other type hides it together with its label.
                If ID = 13 Then
                    cboAcademicYearIDcsv.Visible = True
                    lblAcYrIDcsv.Visible = True
                    ' A blank stored year sets SelectedValue to "", which leaves nothing selected
                    ' unless the list holds an empty value.
                    cboAcademicYearIDcsv.SelectedValue = IIf(String.IsNullOrWhiteSpace(strAcademicYearID), "", strAcademicYearID)

                Else
                    cboAcademicYearIDcsv.Visible = False
                    lblAcYrIDcsv.Visible = False

                End If

            End If

            If rbSQLServer.Checked = True Then
                txtServer.Text = IIf(String.IsNullOrWhiteSpace(SQLServerName), "", SQLServerName)
                txtDatabase.Text = IIf(String.IsNullOrWhiteSpace(SQLDatabaseName), "", SQLDatabaseName)
                ' The stored WinAuth bit sets the checkbox directly. It defaults to True only when
                ' no row was read, and in that case this block is skipped anyway.
                chkWinAuth.Checked = WinAuth
                txtUserName.Text = IIf(String.IsNullOrWhiteSpace(UserName), "", UserName)
                ' A blank stored password is never passed to Decrypt. It simply clears the box.
                If String.IsNullOrWhiteSpace(Password) Then
                    txtPassword.Text = ""
                Else
                    Try
                        ' The stored value is decrypted before display, so the text box holds
                        ' plain text that btnSaveSettings_Click encrypts again on save.
                        txtPassword.Text = EncryptDecrypt.Decrypt(Password, "<ENCRYPTION_KEY>")
                    Catch ex As Exception
                        ' After reporting the failure the box is emptied, so the user can retype
                        ' the password instead of seeing garbled text.
                        ErrMsgbox.Show("The password could not be retrived and decrypted from the database." +
                    vbNewLine & ex.Message, ex.StackTrace)
                        txtPassword.Text = ""

                    End Try

                End If

                ' A blank stored timeout shows "10", the lowest value the validation below
                ' accepts.
                txttimeout.Text = IIf(String.IsNullOrWhiteSpace(strTimeout), "10", strTimeout)

                txtDataSource.Text = IIf(String.IsNullOrWhiteSpace(strDataSource), "", strDataSource)
            End If


            If rbXLS.Checked = True Then
                txtXLSFilePathplusFile.Text = IIf(String.IsNullOrWhiteSpace(strXLSFilePath), "", strXLSFilePath)
                cboAcademicYearID.SelectedValue = IIf(String.IsNullOrWhiteSpace(strAcademicYearID), "", strAcademicYearID)
            End If

            ' Callers that only want the fields refreshed pass False, which leaves the user's
            ' current choice of source alone.
            If SetDataSource = True Then

                If String.IsNullOrWhiteSpace(ConnectionSource) = False Then
                    ' Only the exact values "CSV", "SQL" and "XLS" change the selection; any other
                    ' value leaves the radio buttons as they are. Each match also refreshes the
                    ' Save button state through EnableDisableSaveSettingsBtn.
                    Select Case ConnectionSource
                        Case "CSV"
                            rbCSV.Checked = True
                            EnableDisableSaveSettingsBtn()
                        Case "SQL"
                            rbSQLServer.Checked = True
                            EnableDisableSaveSettingsBtn()
                        Case "XLS"
                            rbXLS.Checked = True
                            EnableDisableSaveSettingsBtn()
                        Case Else
                    End Select
                Else
                    ' A blank ImportSource unchecks the CSV and SQL buttons; rbXLS keeps its
                    ' state.
                    rbCSV.Checked = False
                    rbSQLServer.Checked = False
                End If
            End If

        End If
    End Sub

    ''' <summary>
    ''' Checks the SQL connection fields, gathering every problem into one message so the user sees
    ''' them all at once. Only when all pass does it try to open a connection built by
    ''' SQLConnectionString, and it opens the EngMatImportData_Details form only if that open
    ''' succeeds.
    ''' </summary>
    Private Sub btnChooseDataSource_Click(sender As Object, e As EventArgs) Handles btnChooseDataSource.Click
        Cursor.Current = Cursors.WaitCursor
        Dim ErrMsg As String = ""
        If String.IsNullOrWhiteSpace(txtServer.Text) Then
            ErrMsg = ErrMsg & "Please complete the Server Name." & vbCrLf
        End If
        If String.IsNullOrWhiteSpace(txtDatabase.Text) Then
            ErrMsg = ErrMsg & "Please complete the Database Name." & vbCrLf
        End If
        ' A user name and password are required only when Windows authentication is unchecked.
        If chkWinAuth.Checked = False Then
            If String.IsNullOrWhiteSpace(txtUserName.Text) Then
                ErrMsg = ErrMsg & "Please complete the UserName." & vbCrLf
            End If
            If String.IsNullOrWhiteSpace(txtPassword.Text) Then
                ErrMsg = ErrMsg & "Please complete the Password." & vbCrLf
            End If
        End If
        If String.IsNullOrWhiteSpace(txttimeout.Text) Then
            ErrMsg = ErrMsg & "Please complete the Timeout value in seconds (default is 10)." & vbCrLf
        Else
            ' IsNumeric accepts decimals, so "12.5" passes. The CDbl test below then rejects
            ' anything under 10: "5" fails, while "10" and "12.5" pass.
            If IsNumeric(txttimeout.Text) = False Then
                ErrMsg = ErrMsg & "Please enter a number for the Timeout value in seconds (default is 10)." & vbCrLf
            Else
                If CDbl(txttimeout.Text) < 10 Then
                    ErrMsg = ErrMsg & "Please enter a numeric Timeout value of 10 or more (default is 10) seconds." & vbCrLf
                End If
            End If
        End If

        ' A non-empty message means at least one check failed, so no connection is attempted.
        If Len(ErrMsg) > 0 Then
            MsgBox(ErrMsg, MsgBoxStyle.Information, "SQL Connection")
        Else
            Dim sqlConnection1 As New SqlClient.SqlConnection
            ' A freshly created connection is always Closed, so this branch always runs.
            If sqlConnection1.State = ConnectionState.Closed Then
                Dim sqlServerLogin As String = SQLConnectionString()
                sqlConnection1.ConnectionString = sqlServerLogin
                Try
                    sqlConnection1.Open()
                    ' The details form opens only after the connection opened, so a failed login
                    ' reaches the Catch and never opens it.
                    FormHandler.OpenForm(Me, "EngMatImportData_Details")

                Catch ex As Exception
                    ErrMsgbox.Show("There was a problem connecting to the SQL Server." +
                        vbNewLine & ex.Message, ex.StackTrace)
                Finally
                    ' The connection is disposed whether or not the open succeeded. The cursor is
                    ' reset here for the connection path.
                    sqlConnection1.Dispose()
                    sqlConnection1 = Nothing
                    Cursor.Current = Cursors.Default

                End Try
            End If
        End If
        ' Resets the cursor on the validation-failure path too, which never enters the Try above.
        Cursor.Current = Cursors.Default

    End Sub

    ''' <summary>
    ''' Returns True only when a connection using the given string actually opens. A failure to open
    ''' sets False instead of raising, so ValidateImportSettings can turn it into a message.
    ''' </summary>
    Private Function IsConnectionOK(strConnection As Object) As Boolean
        IsConnectionOK = False
        Dim sqlConnection1 As New SqlClient.SqlConnection
        If sqlConnection1.State = ConnectionState.Closed Then
            ' The Object parameter is converted to a String here and used unchanged as the
            ' connection string.
            Dim sqlServerLogin As String = strConnection
            sqlConnection1.ConnectionString = sqlServerLogin
            Try
                sqlConnection1.Open()
                IsConnectionOK = True
            Catch ex As Exception
                IsConnectionOK = False
            Finally
                ' Disposing in Finally closes the test connection on both the success and failure
                ' paths.
                sqlConnection1.Dispose()
            End Try
        End If
    End Function

    ''' <summary>
    ''' Returns "" when the settings of the checked source are complete; otherwise it returns the
    ''' joined messages. Callers treat a length of zero as success and show the returned text as it
    ''' is. The CSV messages carry no line breaks, so they run together on one line.
    ''' </summary>
    Private Function ValidateImportSettings() As String
        Dim ErrMSG As String = ""
        If rbCSV.Checked = True Then
            If String.IsNullOrWhiteSpace(txtFilePathplusFile.Text) Then
                ErrMSG += "Please select the file and path."
            Else

                ' The CSV path must exist on disk now, not just be filled in.
                If IO.File.Exists(txtFilePathplusFile.Text) = False Then
                    ErrMSG += "The file does not exist."
                End If

            End If

            ' A SelectedValue of Nothing and a blank one give the same message. ToString is
            ' reached only when the value is not Nothing, so it cannot throw here.
            If IsNothing(cboAcademicYearIDcsv.SelectedValue) Then
                ErrMSG += "Please select an Academic Year from the list."
            Else
                If String.IsNullOrWhiteSpace(cboAcademicYearIDcsv.SelectedValue.ToString) Then
                    ErrMSG += "Please select an Academic Year from the list."
                End If
            End If
        End If

        If rbSQLServer.Checked = True Then

            ' Uses the same timeout rules as btnChooseDataSource_Click: required, numeric and at
            ' least 10.
            If String.IsNullOrWhiteSpace(txttimeout.Text) Then
                ErrMSG = ErrMSG & "Please complete the Timeout value in seconds (default is 10)." & vbCrLf
            Else
                If IsNumeric(txttimeout.Text) = False Then
                    ErrMSG = ErrMSG & "Please enter a number for the Timeout value in seconds (default is 10)." & vbCrLf
                Else
                    If CDbl(txttimeout.Text) < 10 Then
                        ErrMSG = ErrMSG & "Please enter a numeric Timeout value of 10 or more (default is 10) seconds." & vbCrLf
                    End If
                End If
            End If

            ' The data source and the live connection are checked only once the timeout is valid,
            ' so a bad timeout never costs a connection attempt.
            If Len(ErrMSG) = 0 Then
                If String.IsNullOrWhiteSpace(txtDataSource.Text) Then
                    ErrMSG += "Please select a datasource."
                Else
                    ' The test connection is built from the current control values, not from the
                    ' saved row, so unsaved edits are what get checked.
                    If Not IsConnectionOK(SQLConnectionString()) Then
                        ErrMSG += "The database connection settings are incorrect.  Please check and test by pressing the 'Select DataSource' button."
                    End If
                End If
            End If

        End If
        If rbXLS.Checked = True Then
            If IsNothing(cboAcademicYearID.SelectedValue) Then
                ErrMSG += "Please select an Academic Year from the list."
            Else
                If String.IsNullOrWhiteSpace(cboAcademicYearID.SelectedValue.ToString) Then
                    ErrMSG += "Please select an Academic Year from the list."
                End If
            End If


            ' For Excel only a non-blank path is required; unlike CSV, the file's existence is not
            ' checked here.
            If String.IsNullOrWhiteSpace(txtXLSFilePathplusFile.Text) Then
                ErrMSG += vbNewLine & "Please select a suitable .xls file."
            End If
        End If
        Return ErrMSG
    End Function

    ''' <summary>
    ''' Saves the checked source's settings to the Import row for ImportID, then locks step 1, shows
    ''' step 2 and sets the enrolment guidance label.
    ''' </summary>
    Private Sub btnSaveSettings_Click(sender As Object, e As EventArgs) Handles btnSaveSettings.Click
        Try


            ' Validation runs here and again when the error is shown in the Else branch. On the
            ' SQL path this can attempt the test connection twice.
            If Len(ValidateImportSettings) = 0 Then

                Dim clsDBConSting As New DBConnectionString
                Dim strOneGradeDBConnectionString As String = clsDBConSting.DatabaseConnectionString

                ' If the settings database is unavailable, nothing is saved, no message appears
                ' and step 1 stays active.
                If clsDBConSting.ConnectionOK = True Then

                    Try
                        ' Each branch opens and closes the shared connection around its own
                        ' UPDATE, because a SqlConnection cannot be opened while it is already
                        ' open.
                        Using sqlConnection1 As New SqlConnection(strOneGradeDBConnectionString)
                            If rbCSV.Checked = True Then
                                Using cmd As New SqlCommand("UPDATE Import SET ImportSource = @ImportSource, CSVFilePath = @CSVFilePath, AcademicYearID = @AcademicYearID WHERE Import.ID = @ID", sqlConnection1)
                                    cmd.Parameters.Add("@ID", SqlDbType.Int)
                                    cmd.Parameters("@ID").Value = ImportID
                                    cmd.Parameters.Add("@ImportSource", SqlDbType.VarChar)
                                    cmd.Parameters("@ImportSource").Value = "CSV"
                                    cmd.Parameters.Add("@CSVFilePath", SqlDbType.VarChar)
                                    cmd.Parameters("@CSVFilePath").Value = txtFilePathplusFile.Text
                                    cmd.Parameters.Add("@AcademicYearID", SqlDbType.VarChar)
                                    ' ToString is safe here because validation has already
                                    ' rejected a Nothing or blank year.
                                    cmd.Parameters("@AcademicYearID").Value = cboAcademicYearIDcsv.SelectedValue.ToString
                                    cmd.CommandType = CommandType.Text
                                    sqlConnection1.Open()
                                    cmd.ExecuteNonQuery()
                                    sqlConnection1.Close()
                                End Using

                            End If

                            If rbSQLServer.Checked = True Then
                                Using cmd As New SqlCommand("UPDATE Import SET ImportSource = @ImportSource, ServerName = @ServerName, DatabaseName = @DatabaseName, WinAuth = @WinAuth, UserName = @UserName, Password = @Password, Timeout = @Timeout WHERE Import.ID = @ID", sqlConnection1)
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
                                        ' A blank password is stored as "". Otherwise the
                                        ' encrypted text is stored with the literal prefix
                                        ' "ENCRYPTED:".
                                        cmd.Parameters("@Password").Value = IIf(String.IsNullOrWhiteSpace(txtPassword.Text), "", "ENCRYPTED:" & EncryptDecrypt.Encrypt(txtPassword.Text))
                                    Catch ex As Exception
                                        ' An encryption failure stores an empty password and lets
                                        ' the rest of the row save, instead of abandoning the
                                        ' UPDATE.
                                        MsgBox("The password could not be saved." +
                                                vbNewLine & ex.Message, MsgBoxStyle.Information, "Problem Saving Password")
                                        cmd.Parameters("@Password").Value = ""
                                    End Try
                                    cmd.Parameters.Add("@Timeout", SqlDbType.VarChar)
                                    ' The timeout is stored as the text the user entered;
                                    ' validation has already ensured it is numeric and at least
                                    ' 10.
                                    cmd.Parameters("@Timeout").Value = txttimeout.Text
                                    cmd.CommandType = CommandType.Text
                                    sqlConnection1.Open()
                                    cmd.ExecuteNonQuery()
                                    sqlConnection1.Close()
                                End Using

                            End If

                            If rbXLS.Checked = True Then
                                Using cmd As New SqlCommand("UPDATE Import SET ImportSource = @ImportSource, XLSFilePath = @XLSFilePath, AcademicYearID = @AcademicYearID WHERE Import.ID = @ID", sqlConnection1)
                                    cmd.Parameters.Add("@ID", SqlDbType.Int)
                                    cmd.Parameters("@ID").Value = ImportID
                                    cmd.Parameters.Add("@ImportSource", SqlDbType.VarChar)
                                    cmd.Parameters("@ImportSource").Value = "XLS"
                                    cmd.Parameters.Add("@XLSFilePath", SqlDbType.VarChar)
                                    cmd.Parameters("@XLSFilePath").Value = txtXLSFilePathplusFile.Text
                                    cmd.Parameters.Add("@AcademicYearID", SqlDbType.VarChar)
                                    cmd.Parameters("@AcademicYearID").Value = cboAcademicYearID.SelectedValue.ToString
                                    cmd.CommandType = CommandType.Text
                                    sqlConnection1.Open()
                                    cmd.ExecuteNonQuery()
                                    sqlConnection1.Close()
                                End Using
                            End If

                        End Using
                        ' These two lines run only when no UPDATE threw, since an exception jumps
                        ' straight to the Catch below.
                        pnlStep1.Enabled = False
                        pnlStep2.Visible = True

                        Dim blnSummariseData As Boolean = False
                        Dim blnEnrolmentSummaryOK As Boolean = False

                        ' Any non-zero flag value counts as set.
                        blnSummariseData = SQLData.GetSingleSQLIntegerValue("SELECT [VALUE] FROM SystemSettingFlag WHERE SystemSettingFlag.ID = 27") <> 0

                        ' ISNULL turns "no matching licence row" into 0. A matching row gives 1
                        ' when its ProductCode is non-empty and 0 when it is empty.
                        blnEnrolmentSummaryOK = SQLData.GetSingleSQLIntegerValue("SELECT ISNULL( (SELECT CASE LEN(ProductCode) WHEN 0 THEN 0 ELSE 1 END AS [Value] FROM SystemLicenceKey WHERE ProductCode = 'WM') ,0)") <> 0

                        ' With the flag set, the first message is used. With the flag clear but
                        ' the licence row present, the second is used. Otherwise the label is
                        ' cleared.
                        If blnSummariseData Then
                            lblEnrolmentImportMessage.Text = "The Summarisation process will begin after successful completion of the Enrolment data import." & vbNewLine & "This may take a few minutes.  The Summary will then be available on the [English/Maths Analysis] screen. " & vbNewLine & "To save time, it is recommended that the Student and QOE Imports are completed before proceeding with the Enrolment import."
                        ElseIf blnSummariseData = False And blnEnrolmentSummaryOK = True Then
                            lblEnrolmentImportMessage.Text = "After an Enrolment import, data must be summarised." & vbNewLine & "This is to avoid problems when saving InYear Grades within OneGrade Web. " & vbNewLine & "It is recommended that the System Setting [Summarise data immediately after Enrolment data Import] is set to True." & vbNewLine & "Alternatively, summarise the data by pressing the Summarise button above after the Enrolment Import." & vbNewLine & "(it is recommended that the Student and QOE Imports are also completed before summarising."
                        Else
                            lblEnrolmentImportMessage.Text = ""
                        End If

                        ' The guidance is shown only for import 10, even though the text is set
                        ' for every import.
                        Select Case ImportID

                            Case 10
                                lblEnrolmentImportMessage.Visible = True
                            Case Else
                                lblEnrolmentImportMessage.Visible = False


                        End Select

                    Catch ex As Exception
                        ErrMsgbox.Show("There was a problem saving the settings to the database." +
                        vbNewLine & ex.Message, ex.StackTrace)
                    End Try
                End If
            Else
                MsgBox(ValidateImportSettings, vbExclamation, "DataSource Details Incomplete")
            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Runs the import pipeline: choose the column specification, confirm with the user, check
    ''' column counts, read the source, check field values, normalise values, remove or report
    ''' duplicates, check teaching groups for import 10, then either preview or copy. Each failing
    ''' stage puts its problem table in the grid and stops there.
    ''' </summary>
    Private Sub btnImportData_Click(sender As Object, e As EventArgs) Handles btnImportData.Click
        Try
            Cursor.Current = Cursors.WaitCursor

            Dim myImportSpec As New ImportSpecification
            Dim ImportSpec As List(Of List(Of String)) = Nothing

            ' An ImportID missing from this list leaves ImportSpec Nothing. ImportSpec.Count below
            ' then throws, and the outer Catch reports it as an import problem.
            Select Case ImportID

                Case 9
                    ImportSpec = myImportSpec.EngMatStudentImportColumnList

                Case 10
                    ImportSpec = myImportSpec.EngMatEnrolmentImportColumnList
                Case 11
                    ImportSpec = myImportSpec.EngMatQOEImportColumnList

                Case 4
                    ImportSpec = myImportSpec.CourseImportColumnList

                Case 12
                    ImportSpec = myImportSpec.InYearGradeImportColumnList

                Case 13
                    Dim AcadYrID As String = cboAcademicYearIDcsv.SelectedValue.ToString

                    ' Only the exact string "16/17" uses the plain specification; every other year
                    ' uses the one with start and end columns.
                    Select Case AcadYrID

                        Case "16/17"
                            ImportSpec = myImportSpec.EngMatKS5PupImportColumnList
                        Case Else
                            ImportSpec = myImportSpec.EngMatKS5PupWithStartEndImportColumnList

                    End Select


                Case 15
                    ImportSpec = myImportSpec.StaffUserImportColumnList
                Case 16
                    ImportSpec = myImportSpec.StudentUserImportColumnList

                Case 18
                    ImportSpec = myImportSpec.EngMatStaffTeachingGroupImportColumnList

                Case 20
                    ImportSpec = myImportSpec.EngMatPersonalTargetGradeImportColumnList

            End Select

            lblEnrolmentImportMessage.Visible = False
            Dim strImportSource As String = ""
            Dim strSourceFileNameOrDetails As String = ""
            ' For example, a specification with 8 entries expects 7 columns in the source file or
            ' table.
            Dim intNumColumns As Integer = ImportSpec.Count - 1 ' Allow for ID column (at end) which is not in source 

            ' Clears the grid before any stage can fill it, so results from an earlier run never
            ' linger.
            DataGridView1.DataSource = Nothing
            DataGridView1.Rows.Clear()
            DataGridView1.RowHeadersWidth = 25
            DataGridView1.RowsDefaultCellStyle.BackColor = Color.White
            DataGridView1.AlternatingRowsDefaultCellStyle.BackColor = Color.Azure
            DataGridView1.GridColor = Color.LightGray
            UpdateRowcount()

            ProgressBar1.Value = 0
            ProgressBar1.Visible = True

            Dim blnCancelled As Boolean = False

            Dim mydtSource As DataTable = Nothing
            Dim CheckNumColumnsDT As DataTable = Nothing
            Dim blnErrorNumColumns As Boolean = False
            If rbCSV.Checked = True Then
                Dim strExtraName As String = ""

                If ImportID = 13 Then

                    strExtraName = " for " & CStr(cboAcademicYearIDcsv.SelectedValue)

                End If
                If MsgBox("You are about to import data from " & txtFilePathplusFile.Text & strExtraName & ".  Continue?", MsgBoxStyle.Question + MsgBoxStyle.OkCancel, "Confirm Import") = MsgBoxResult.Ok Then

                    ' For import 13 the file is read first and its column count checked afterwards
                    ' on the loaded table. The other CSV imports check the raw file first and read
                    ' it only if the check passes.
                    If ImportID = 13 Then

                        mydtSource = ReadCSVFile_KS5Pup(txtFilePathplusFile.Text, CStr(cboAcademicYearIDcsv.SelectedValue), ImportSpec)
                        strSourceFileNameOrDetails = txtFilePathplusFile.Text
                        strImportSource = "CSV"
                        CheckNumColumnsDT = CheckNumColumnsCSV_KS5Pup(mydtSource, ImportSpec)

                        ' A non-empty check table lists the problem rows. It is shown in place of
                        ' the data and halts the import through blnErrorNumColumns.
                        If CheckNumColumnsDT.Rows.Count > 0 Then
                            blnErrorNumColumns = True
                            DataGridView1.DataSource = CheckNumColumnsDT
                            DataGridView1.Visible = True
                            UpdateRowcount()
                            lblImportInformation.Visible = True
                            lblImportInformation.Text = "The number of Columns in the selected datasource is incorrect or the datasource rows are not correct.  Please see below for details."
                            lblImportInformation.ForeColor = Color.DarkRed
                        End If

                    Else


                        CheckNumColumnsDT = CheckNumColumnsCSV(txtFilePathplusFile.Text, intNumColumns)

                        If CheckNumColumnsDT.Rows.Count > 0 Then
                            blnErrorNumColumns = True
                            DataGridView1.DataSource = CheckNumColumnsDT
                            DataGridView1.Visible = True
                            UpdateRowcount()
                            lblImportInformation.Visible = True
                            lblImportInformation.Text = "The number of Columns in the selected datasource is incorrect or the datasource rows are not correct.  Please see below for details."
                            lblImportInformation.ForeColor = Color.DarkRed
                        Else
                            mydtSource = ReadCSVFile(txtFilePathplusFile.Text, CStr(cboAcademicYearIDcsv.SelectedValue), ImportSpec)
                            strSourceFileNameOrDetails = txtFilePathplusFile.Text
                            strImportSource = "CSV"
                        End If
                    End If
                Else
                    ' Declining the prompt sets blnCancelled, which skips everything below without
                    ' a message.
                    blnCancelled = True
                End If
            End If
            If rbSQLServer.Checked = True Then
                If MsgBox("You are about to import data from " & txtDataSource.Text & " from Database " & txtDatabase.Text & " on Server " & txtServer.Text & ".  Continue?", MsgBoxStyle.Question + MsgBoxStyle.OkCancel, "Confirm Import") = MsgBoxResult.Ok Then

                    CheckNumColumnsDT = CheckNumColumnsSQL(SQLConnectionString(), txtDataSource.Text, intNumColumns)

                    If CheckNumColumnsDT.Rows.Count > 0 Then
                        blnErrorNumColumns = True
                        DataGridView1.DataSource = CheckNumColumnsDT
                        DataGridView1.Visible = True
                        UpdateRowcount()
                        lblImportInformation.Visible = True
                        lblImportInformation.Text = "The number of Columns in the selected datasource is incorrect or the datasource rows are not correct.  Please see below for details."
                        lblImportInformation.ForeColor = Color.DarkRed
                    Else
                        'CheckNumColumns returned no rows, therefore safe to proceed.
                        mydtSource = ReadSQLDataSource(SQLConnectionString(), txtDataSource.Text, ImportSpec)
                        strSourceFileNameOrDetails = "Server:" & txtServer.Text & " Database:" & txtDatabase.Text & " DataSource:" & txtDataSource.Text
                        strImportSource = "SQL"
                    End If
                Else
                    blnCancelled = True
                End If
            End If

            If rbXLS.Checked = True Then
                ' Unlike the CSV prompt, this one always names the academic year; it also uses
                ' SelectedValue.ToString, which ValidateImportSettings has required on save.
                If MsgBox("You are about to import data from " & txtXLSFilePathplusFile.Text & " for AcademicYearID " & cboAcademicYearID.SelectedValue.ToString & ".  Continue?", MsgBoxStyle.Question + MsgBoxStyle.OkCancel, "Confirm Import") = MsgBoxResult.Ok Then

                    CheckNumColumnsDT = CheckNumColumnsXLS(txtXLSFilePathplusFile.Text, intNumColumns)

                    If CheckNumColumnsDT.Rows.Count > 0 Then
                        blnErrorNumColumns = True
                        DataGridView1.DataSource = CheckNumColumnsDT
                        DataGridView1.Visible = True
                        UpdateRowcount()
                        lblImportInformation.Visible = True
                        lblImportInformation.Text = "The number of Columns in the selected datasource is incorrect or the datasource rows are not correct.  Please see below for details."
                        lblImportInformation.ForeColor = Color.DarkRed
                    Else
                        mydtSource = ReadXLSFile(txtXLSFilePathplusFile.Text, cboAcademicYearID.SelectedValue.ToString, ImportSpec)
                        strSourceFileNameOrDetails = txtXLSFilePathplusFile.Text
                        strImportSource = "XLS"
                    End If

                Else
                    blnCancelled = True
                End If
            End If


            ' Both the column check and the confirmation must have passed, and a source table must
            ' have been read.
            If blnErrorNumColumns = False And blnCancelled = False Then

                If IsNothing(mydtSource) = False Then

                    ' The checks below inspect mydtSource, while the copy in mdt is what the
                    ' duplicate check, the group check and the preview grid receive.
                    mdt = mydtSource.Copy

                    'check each item in each row for field type and length - do not allow for this on nvarchar(max) (eg UserNotes)
                    Dim dtCheckFields As DataTable = Nothing
                    dtCheckFields = IdentifyDataFieldErrors(mydtSource, ImportSpec)

                    ' Any row in the error table stops the import; the tooltips explain each red
                    ' field.
                    If dtCheckFields.Rows.Count > 0 Then
                        'fields contain errors to be dealt with
                        DataGridView1.DataSource = dtCheckFields
                        DataGridView1.Visible = True
                        UpdateRowcount()
                        SetUpDataGridViewTooltip()
                        lblImportInformation.Visible = True
                        lblImportInformation.Text = "One or more of the data fields holds invalid data or required fields are empty.  These are highlighted in red.  Hover mouse / left click for more information about each field.  Please see below for details."
                        lblImportInformation.ForeColor = Color.DarkRed

                    Else
                        'OK - continue with import
                        RemoveTimeFromDate(ImportSpec)  'remove time from any date fields
                        ReplaceEmptyStringWithNulls(ImportSpec)  'handle empty strings where sql table allows nulls
                        TrimStrings(ImportSpec) ' trim left and right spaces from string in case hidden spaces have come in from importing from a user-created/editable spreadsheet 

                        ' These defaults apply only to import 10, which the code treats as the
                        ' enrolment file.
                        If ImportID = 10 Then ' Enrolment File
                            ReplaceNullCourseCodeWithna(ImportSpec)
                            ReplaceNullCompletionIDWith1(ImportSpec)
                        End If

                        'check for duplicates
                        Dim dtDuplicates As DataTable = GetTableDuplicates(mdt, ImportID)

                        ' VB's And evaluates both sides, so DeDuplicateImportData runs even when
                        ' no duplicates were found. The import stops only when duplicates exist
                        ' and de-duplication reports failure.
                        If dtDuplicates.Rows.Count > 0 And DeDuplicateImportData(dtDuplicates, ImportID) = False Then

                            'duplicates remain
                            DataGridView1.DataSource = dtDuplicates
                            DataGridView1.Visible = True
                            UpdateRowcount()
                            lblImportInformation.Visible = True
                            lblImportInformation.Text = "There are duplicated records in the datasource.  Please see below for details."
                            lblImportInformation.ForeColor = Color.DarkRed
                        Else


                            'the only duplicates left should be TeachingGroupCode which occur in a Multi-course Length (MCL) group
                            If ImportID = 10 Then
                                CheckTGDoesNotBelongtoMoreThanOneCourse(mdt)
                            End If
                            ' Import 10 pauses here when CheckTGDoesNotBelongtoMoreThanOneCourse
                            ' found groups spanning several courses and set the stop flag. The
                            ' grid lists those groups sorted by code, and the continue button
                            ' replaces Import.
                            If m_dt_CheckGroups_GroupsWithMorethanOneCourse.Rows.Count > 0 And m_bln_CheckGroups_StopImport = True And ImportID = 10 Then
                                DataGridView1.DataSource = m_dt_CheckGroups_GroupsWithMorethanOneCourse
                                DataGridView1.Sort(DataGridView1.Columns("TeachingGroupCode"), System.ComponentModel.ListSortDirection.Ascending)
                                DataGridView1.Visible = True
                                UpdateRowcount()
                                SetUpDataGridViewTooltip()
                                lblImportInformation.Visible = True
                                lblImportInformation.Text = m_str_CheckGroups_ReturnText
                                lblImportInformation.ForeColor = Color.DarkRed
                                btnImportData.Visible = False
                                btnNextAfterMultiCourse.Visible = True
                                btnNextAfterMultiCourse.Location = New System.Drawing.Point(138, 24)
                                ' The specification, source type and source details are kept in
                                ' form fields so the multi-course continuation button can finish
                                ' the import later.
                                m_ImportSpec = ImportSpec
                                m_strImportSource = strImportSource
                                m_strImportDetails = strSourceFileNameOrDetails

                            Else
                                ' Boolean values are converted before the move to the strongly
                                ' typed table, so the preview and the copy both see the converted
                                ' data.
                                ReplaceBooleanValues(ImportSpec)
                                TransferImportDataToStronglyTypedTable(ImportSpec)

                                ' With preview on, the validated mdt is shown and Import is
                                ' swapped for Finish Import; the copy then waits for that button.
                                ' Otherwise the data is copied at once.
                                If ChkShowPreview.Checked = True Then ' pause and ask to finish import
                                    DataGridView1.DataSource = mdt
                                    DataGridView1.Visible = True
                                    UpdateRowcount()
                                    btnImportData.Visible = False
                                    btnContinueImport.Visible = True
                                    btnContinueImport.Location = New System.Drawing.Point(138, 24)
                                    ChkShowPreview.Enabled = False
                                    lblImportInformation.Visible = True
                                    lblImportInformation.Text = "The data has been validated successfully.  Please press the 'Finish Import' button to complete the Import."
                                    lblImportInformation.ForeColor = Color.Blue
                                    lblProgressBar.Text = ""


                                Else
                                    'Copy data to table Import and Summarise afterwards (for enrolment data)
                                    CopyVerifiedImportDatatoTempTable(strImportSource, strSourceFileNameOrDetails, GlobalVariables.SystemUserName)

                                    ' Returns the form to step 1 once the copy has run.
                                    ShowStep1HideStep2()

                                End If


                            End If 'Is TeachingGroupCode in a multi Course Length Group in more than one course?

                        End If ' are there duplicates?

                    End If ' are there invalid data fields?

                End If

            End If


        Catch ex As Exception
            ' Any failure in the pipeline is reported here. The Finally block resets the cursor on
            ' every path, including cancellation and validation failures.
            ErrMsgbox.Show("There was a problem Importing the Data." + vbNewLine & ex.Message, ex.StackTrace)
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub

End Class
