' Drives the settings step of the Delta import form: the user picks an import type and a data
' source (CSV file or SQL Server), the matching row of the Import table is loaded into the
' controls, and the edits are written back to that row after validation. Choosing an import type
' runs GetImport to map the checked radio to an ImportTypes ID, then ReadImportSettings to fill
' the form; choosing a source repeats that read but leaves the source radios alone.
' SQLConnectionString builds the external connection used both by the 'choose data source' test
' and by ValidateImportSettings, and a save runs only when ValidateImportSettings returns an empty
' string. A successful save disables pnlStep1 and shows pnlStep2, so the settings must be saved
' before the second step can be used.
Imports System.Globalization
Imports System.Windows.Forms
Imports System.Data
Imports System.Data.SqlClient

Imports ValnoRa
Partial Public Class DeltaImportData
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills lblImportDetails with a one-line summary of the most recent Delta student values
    ''' import, then refreshes the summary time. Any exception is swallowed, so on failure the label
    ''' keeps its previous text and LoadSummaryTime is not called.
    ''' </summary>
    Private Sub ShowLatestImports()
        Try
            Dim strImportDetails As String = ""

            ' ROW_NUMBER partitioned by ImportName and ordered by ImportDate descending keeps only
            ' the latest history row per name. The Import row's name is rewritten to 'Delta St
            ' Value' so it matches the history name in the RIGHT JOIN, which keeps the Import row
            ' even when there is no history. Each line is the name padded to 15 characters by
            ' CHAR(15), the day count since the import, the source in brackets and
            ' LastImportedAcYrIDs. FOR XML PATH('') concatenates the lines, and STUFF(...,1,1,'')
            ' removes the leading CHAR(10).
            strImportDetails = SQLData.GetSingleSQLStringValue("SELECT
			STUFF(
			(SELECT DISTINCT
				CHAR(10) + 
				CAST(ImportMain.ImportName AS CHAR(15)) + ' ' + 
				CASE WHEN ImportDetails.ImportDate IS NULL THEN '' ELSE CAST(DATEDIFF(d,ImportDetails.ImportDate,GetDate()) AS VARCHAR(4)) + ' days ago ' END +
				CASE WHEN ImportDetails.ImportSource IS NULL THEN '' ELSE '(' + ISNULL(ImportSource,'') +')' + ' ' END +
				ISNULL(ImportMain.LastImportedAcYrIDs,'')
			FROM
				(SELECT 
					ImportName, ImportDate, ImportBy, ImportSource
				FROM
					(SELECT ROW_NUMBER() OVER(PARTITION BY ImportName ORDER BY ImportDate DESC) AS rownum, ImportName, ImportDate, ImportBy, ImportSource
					FROM ImportHistory )  t
				WHERE 
					t.rownum = 1
					AND t.ImportName IN ('Delta St Value')
				) ImportDetails

				RIGHT JOIN 
				    (SELECT REPLACE(ImportName, 'DeltaStudentValues', 'Delta St Value') AS ImportName, ISNULL(LastImportedAcYrIDs,'') AS LastImportedAcYrIDs 
				    FROM Import WHERE ImportName IN ('DeltaStudentValues') ) ImportMain

					ON ImportDetails.ImportName = ImportMain.ImportName
			FOR XML PATH('')
			) 
			,1,1,'')
		    AS ImportInformation")

            lblImportDetails.Text = strImportDetails
            LoadSummaryTime()
        Catch excErr As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Binds cboAcademicYearIDcsv to the visible academic years in their [Order] sequence, using
    ''' AcademicYearID as both the shown text and the SelectedValue. Nothing is loaded when
    ''' DBConnectionString reports the application connection as not OK.
    ''' </summary>
    Private Sub Load_cboAcademicYearID()
        Dim DBConStrBuilder As New DBConnectionString
        Dim strConnection As String
        Dim strSQL As String
        strConnection = DBConStrBuilder.DatabaseConnectionString

        If DBConStrBuilder.ConnectionOK Then
            Try
                strSQL = "Select AcademicYearID FROM AcademicYear WHERE Visible = 1 ORDER BY [Order] "
                Using sqlConn As New SqlClient.SqlConnection(strConnection)
                    sqlConn.Open()
                    Using sqlComm As New SqlClient.SqlCommand(strSQL, sqlConn)
                        Dim reader As SqlDataReader = sqlComm.ExecuteReader()

                        Dim dt As New DataTable
                        ' DataTable.Load reads every row from the reader, so the combo is bound to
                        ' an in-memory copy that stays usable after the connection closes.
                        dt.Load(reader)

                        cboAcademicYearIDcsv.ValueMember = "AcademicYearID"
                        cboAcademicYearIDcsv.DisplayMember = "AcademicYearID"
                        cboAcademicYearIDcsv.DataSource = dt
                    End Using
                End Using

            Catch ex As Exception
                ErrMsgbox.Show("There was a problem connecting To the SQL Server Database." & ControlChars.NewLine & ex.Message, ex.StackTrace)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Copies the chosen CSV path into txtFilePathplusFile; if the dialog is cancelled, the
    ''' existing path is kept.
    ''' </summary>
    Private Sub btnSelectFile_Click(sender As Object, e As EventArgs) Handles btnSelectFile.Click
        Try
            Dim strFilePath As String = ""
            Dim FileDialog As New OpenFileDialog
            FileDialog.Filter = "CSV|*.csv"
            If FileDialog.ShowDialog = DialogResult.OK Then
                strFilePath = FileDialog.FileName
                txtFilePathplusFile.Text = strFilePath
            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub
    ''' <summary>
    ''' CheckedChanged fires for the button being unchecked as well as the one being checked, so
    ''' only the newly checked sender reloads settings. The visibility changes further down run for
    ''' both events.
    ''' </summary>
    Private Sub rb_ImportCheckChanged(ByVal sender As Object, e As EventArgs)
        Try
            If DirectCast(sender, RadioButton).Checked = True Then
                Dim intImportTypeID As Integer
                intImportTypeID = GetImport()
                gbDataSource.Visible = True
                ' Passing True lets ReadImportSettings also set the CSV or SQL radio from the
                ' stored ImportSource. Setting those radios raises their own CheckedChanged
                ' events.
                ReadImportSettings(intImportTypeID, True)
                EnableDisableSaveSettingsBtn()

                rbSQLServer.Enabled = True

                ' This runs after ReadImportSettings, so it overrides any academic-year combo
                ' visibility that call set while an import type is checked.
                If rbEnrolmentInformation.Checked Or
                   rbStudentValues.Checked Or
                   rbStudentInterventions.Checked Or
                   rbStudentInformationFlags.Checked Then
                    cboAcademicYearIDcsv.Visible = False
                    lblAcYrIDcsv.Visible = False
                End If
            End If

            btnSystemSettings.Visible = False
            lblSystemSettingInfo.Location = New Point(349, 160)
            lblSystemSettingInfo.Visible = False

            ' The date picker and its derived academic year and week number are shown only for the
            ' Student Values import.
            If rbStudentValues.Checked = True Then
                txtDate.Visible = True
                txtImportDateAcYr.Visible = True
                lblWeekNo.Visible = True
                txtImportDateWeekNo.Visible = True
            Else
                txtDate.Visible = False
                txtImportDateAcYr.Visible = False
                lblWeekNo.Visible = False
                txtImportDateWeekNo.Visible = False
            End If

        Catch excError As Exception
            ErrMsgbox.Show(excError.Message, excError.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Any change of date, including ticking or unticking the picker's check box, recalculates the
    ''' academic year and week number.
    ''' </summary>
    Private Sub txtDate_ValueChanged(sender As Object, e As EventArgs) Handles txtDate.ValueChanged
        GetValue_AcYrWeekNum()
    End Sub

    ''' <summary>
    ''' Looks up the academic year and week number for the picked date with
    ''' tfn_GetAcYrWeekNumfromDate and shows them in two text boxes. The boxes are assigned after
    ''' the Try, so a failed query, an unavailable connection or an empty result leaves both boxes
    ''' blank.
    ''' </summary>
    Private Sub GetValue_AcYrWeekNum()
        Dim ImportAcadYr As String = ""
        Dim ImportWeekNum As String = ""

        Dim DBConStrBuilder As New DBConnectionString
        Dim strConnection As String
        strConnection = DBConStrBuilder.DatabaseConnectionString

        If DBConStrBuilder.ConnectionOK Then
            Try
                Using sqlConn As New SqlClient.SqlConnection(strConnection)
                    Using sqlComm As New SqlClient.SqlCommand("Select AcademicYearID, WeekNum FROM tfn_GetAcYrWeekNumfromDate(@ValueDate)", sqlConn)
                        sqlComm.Parameters.Add("@ValueDate", SqlDbType.DateTime)
                        ' When the picker is unticked, DBNull is passed, and the function's result
                        ' for a null date decides what is shown.
                        sqlComm.Parameters("@ValueDate").Value = IIf(txtDate.Checked, txtDate.Value.Date, DBNull.Value)

                        sqlComm.CommandType = System.Data.CommandType.Text
                        sqlConn.Open()
                        Dim reader As SqlDataReader = sqlComm.ExecuteReader()

                        ' If the function returns more than one row, the last row read wins.
                        While reader.Read()
                            ImportAcadYr = reader("AcademicYearID").ToString
                            ImportWeekNum = reader("WeekNum").ToString
                        End While
                        sqlConn.Close()
                    End Using
                End Using

            Catch ex As Exception
                ErrMsgbox.Show("The AcademicYear And Week Num could Not be read from the database." & ControlChars.NewLine & ex.Message, ex.StackTrace)
            Finally

            End Try
        End If
        txtImportDateAcYr.Text = ImportAcadYr
        txtImportDateWeekNo.Text = ImportWeekNum
    End Sub

    ''' <summary>
    ''' Maps the checked radio in gbImport to its ImportFiles.ImportTypes ID, and returns 0 for any
    ''' other radio name. If no radio in the group is checked, FirstOrDefault returns Nothing and
    ''' reading .Name throws; the calling handlers' Catch blocks then show that error.
    ''' </summary>
    Private Function GetImport() As Integer
        Dim intImportTypeId As Integer = 0
        Dim strRBName As String
        strRBName = gbImport.Controls.OfType(Of RadioButton)().FirstOrDefault(Function(r) r.Checked).Name
        Select Case strRBName
            Case "rbStudentValues"
                intImportTypeId = ImportFiles.ImportTypes.ImportCurriculumDelta
            Case "rbEnrolmentInformation"
                intImportTypeId = ImportFiles.ImportTypes.ImportCurriculumDeltaCourses
            Case "rbStudentInterventions"
                intImportTypeId = ImportFiles.ImportTypes.ImportCurriculumDeltaInterventions
            Case "rbStudentInformationFlags"
                intImportTypeId = ImportFiles.ImportTypes.ImportCurriculumDeltaLearning
        End Select

        Return intImportTypeId
    End Function

    ''' <summary>
    ''' Reloads the stored settings when CSV or SQL Server is chosen and shows the settings group
    ''' for that source.
    ''' </summary>
    Private Sub rb_DataSourceCheckChanged(ByVal sender As Object, e As EventArgs)
        Try
            If DirectCast(sender, RadioButton).Checked = True Then
                Dim intImportTypeId As Integer

                intImportTypeId = GetImport()

                ' False keeps ReadImportSettings from setting the source radios again, since this
                ' handler runs in response to one of them changing.
                ReadImportSettings(intImportTypeId, False)

                gbCSV_Settings.Visible = rbCSV.Checked
                gb_SQLSettings.Visible = rbSQLServer.Checked

                ' The save button is enabled here without the import-type check that
                ' EnableDisableSaveSettingsBtn applies.
                btnSaveSettings.Enabled = True

                rbCSV.Enabled = True
                rbSQLServer.Enabled = True

            End If
        Catch excError As Exception
            ErrMsgbox.Show(excError.Message, excError.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' The save button is enabled only when one of the four import types and one of the two sources
    ''' are both checked.
    ''' </summary>
    Private Sub EnableDisableSaveSettingsBtn()
        If rbStudentValues.Checked Or
           rbEnrolmentInformation.Checked Or
           rbStudentInterventions.Checked Or
           rbStudentInformationFlags.Checked Then
            If rbSQLServer.Checked Or rbCSV.Checked Then
                btnSaveSettings.Enabled = True
            Else
                btnSaveSettings.Enabled = False
            End If
        Else
            btnSaveSettings.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' With Windows authentication the user name and password are not used by SQLConnectionString,
    ''' so their fields and labels are disabled.
    ''' </summary>
    Private Sub chkWinAuth_CheckedChanged(ByVal sender As Object, e As EventArgs) Handles chkWinAuth.CheckedChanged
        Try
            txtUserName.Enabled = Not chkWinAuth.Checked
            txtPassword.Enabled = Not chkWinAuth.Checked
            lblUserName.Enabled = Not chkWinAuth.Checked
            lblPassword.Enabled = Not chkWinAuth.Checked
        Catch excError As Exception
            ErrMsgbox.Show(excError.Message, excError.StackTrace)
        End Try
    End Sub
    Private Function SQLConnectionString() As String
        Dim blnBooleanError As Boolean = True
        Dim strServerName As String
        Dim strDatabase As String
        Dim blnWinAuth As Boolean
        Dim strUserName As String
        Dim strPassword As String
        Dim strTimeout As String
        Dim strConString As String = ""

        strServerName = txtServer.Text
        strDatabase = txtDatabase.Text
        blnWinAuth = chkWinAuth.Checked
        strUserName = txtUserName.Text
        strPassword = txtPassword.Text
        ' The timeout comes from SQLConnectionStringTimeout, so an invalid entry becomes 10
        ' instead of failing here.
        strTimeout = SQLConnectionStringTimeout().ToString

        Select Case blnWinAuth
            Case True
                If blnWinAuth = blnBooleanError Then
                    If (strServerName.Split("."c).Length - 1) >= 3 Then
                        strConString = "Data Source = " & QuoteConnValue(strServerName) & ";Network Library=DBMSSOCN;Initial Catalog = " & strDatabase & ";Trusted_Connection=True;Connect Timeout=" & strTimeout & ""
                    Else
                        strConString = "Server=" & QuoteConnValue(strServerName) & ";Database=" & strDatabase & ";Trusted_Connection=True;Connect Timeout=" & strTimeout & ""
                    End If
                End If
            Case False
                If (strServerName.Split("."c).Length - 1) >= 3 Then
                    strConString = "Data Source = " & QuoteConnValue(strServerName) & ";Network Library=DBMSSOCN;Initial Catalog = " & strDatabase & ";User ID=" & QuoteConnValue(strUserName) & ";Password=" & QuoteConnValue(strPassword) & ";Connect Timeout=" & strTimeout & ""
                Else
                    strConString = "Server=" & QuoteConnValue(strServerName) & ";Database=" & strDatabase & ";User Id=" & QuoteConnValue(strUserName) & ";Password=" & QuoteConnValue(strPassword) & ";Connect Timeout=" & strTimeout & ""
                End If
        End Select

        Return strConString
    End Function

    ''' <summary>
    ''' Wraps a connection-string value in double quotes and doubles any embedded quote, so
    ''' semicolons or quotes in a name or password stay inside the value. For example, ab"c becomes
    ''' "ab""c".
    ''' </summary>
    Private Function QuoteConnValue(value As String) As String
        Return """" & value.Replace("""", """""") & """"
    End Function
    ''' <summary>
    ''' Turns txttimeout into a connection timeout of at least 10 seconds. Blank, non-numeric and
    ''' under-10 entries all give 10; for example, "7" gives 10 and "30" gives 30. Fractions are
    ''' rounded by CInt, so "12.6" gives 13.
    ''' </summary>
    Private Function SQLConnectionStringTimeout() As Integer
        Dim strTimeout As String
        Dim intTimeout As Integer

        strTimeout = txttimeout.Text

        If String.IsNullOrWhiteSpace(strTimeout) Then
            intTimeout = 10
        Else
            If Not IsNumeric(strTimeout) Then
                intTimeout = 10
            Else
                If CDbl(strTimeout) < 10 Then
                    intTimeout = 10
                Else
                    intTimeout = CInt(strTimeout)
                End If
            End If
        End If

        Return intTimeout
    End Function

    ''' <summary>
    ''' Loads the Import row whose ID is ImportTypeID and copies its values into the controls for
    ''' the currently checked source. When SetDataSource is True, it also selects the source radio
    ''' stored in ImportSource.
    ''' </summary>
    Private Sub ReadImportSettings(ImportTypeID As Integer, SetDataSource As Boolean)
        Dim strImportName As String = ""
        Dim strDataSource As String = ""
        Dim strCSVFilePath As String = ""
        Dim strDatabaseName As String = ""
        Dim strServerName As String = ""
        Dim blnWinAuth As Boolean = True
        Dim strUserName As String = ""
        Dim strPassword As String = ""
        Dim strTimeout As String = ""
        Dim strSQLDataSource As String = ""
        Dim strXLSFilePath As String = ""
        Dim strAcademicYear As String = ""
        Dim intImportID As Integer = 0

        Dim DBConStrBuilder As New DBConnectionString
        Dim strConnection As String
        strConnection = DBConStrBuilder.DatabaseConnectionString

        If DBConStrBuilder.ConnectionOK Then
            Try
                Using sqlConn As New SqlClient.SqlConnection(strConnection)
                    Using sqlComm As New SqlClient.SqlCommand("Select * FROM Import WHERE ID = @ID", sqlConn)
                        sqlComm.Parameters.Add("@ID", SqlDbType.Int)
                        sqlComm.Parameters("@ID").Value = ImportTypeID

                        sqlComm.CommandType = System.Data.CommandType.Text
                        sqlConn.Open()
                        Dim reader As SqlDataReader = sqlComm.ExecuteReader()

                        While reader.Read()
                            strImportName = reader("ImportName").ToString
                            strDataSource = reader("ImportSource").ToString
                            strCSVFilePath = reader("CSVFilePath").ToString
                            strDatabaseName = reader("DatabaseName").ToString
                            strServerName = reader("ServerName").ToString
                            ' CBool throws on a NULL WinAuth column; the Catch below reports it.
                            ' Because intImportID is read last, it stays 0 in that case and the
                            ' form is left unchanged.
                            blnWinAuth = CBool(reader("WinAuth"))
                            strUserName = reader("UserName").ToString
                            strPassword = reader("Password").ToString
                            strTimeout = reader("Timeout").ToString
                            strSQLDataSource = reader("DataSource").ToString
                            strXLSFilePath = reader("XLSFilePath").ToString
                            strAcademicYear = reader("AcademicYearID").ToString
                            intImportID = CInt(reader("ID"))
                        End While
                        sqlConn.Close()
                    End Using
                End Using

            Catch ex As Exception
                ErrMsgbox.Show("The settings could Not be read from the database." & ControlChars.NewLine & ex.Message, ex.StackTrace)
            Finally
            End Try
        End If

        ' intImportID stays 0 when no row matched or the read failed, so nothing on the form is
        ' touched in those cases.
        If intImportID > 0 Then

            'set form values
            If rbCSV.Checked Then
                ' The CSV fields are filled only if rbCSV is already checked. On a first read with
                ' SetDataSource True, they are filled by the later read that the source radio's
                ' change triggers.
                txtFilePathplusFile.Text = CStr(IIf(String.IsNullOrWhiteSpace(strCSVFilePath), "", strCSVFilePath))
                'if weekly file (academic year id), set control accordingly:
                If intImportID = 13 Then
                    cboAcademicYearIDcsv.Visible = True
                    lblAcYrIDcsv.Visible = True
                    ' Both branches set the stored academic year; they differ only in whether the
                    ' combo and its label are visible.
                    cboAcademicYearIDcsv.SelectedValue = IIf(String.IsNullOrWhiteSpace(strAcademicYear), "", strAcademicYear)
                Else
                    cboAcademicYearIDcsv.Visible = False
                    lblAcYrIDcsv.Visible = False
                    cboAcademicYearIDcsv.SelectedValue = IIf(String.IsNullOrWhiteSpace(strAcademicYear), "", strAcademicYear)
                End If
            End If

            If rbSQLServer.Checked Then
                txtServer.Text = CStr(IIf(String.IsNullOrWhiteSpace(strServerName), "", strServerName))
                txtDatabase.Text = CStr(IIf(String.IsNullOrWhiteSpace(strDatabaseName), "", strDatabaseName))
                chkWinAuth.Checked = blnWinAuth
                txtUserName.Text = CStr(IIf(String.IsNullOrWhiteSpace(strUserName), "", strUserName))
                ' The stored password is decrypted before it is shown. If decryption fails, the
                ' error is reported and the box is cleared instead of showing the stored text.
                If String.IsNullOrWhiteSpace(strPassword) Then
                    txtPassword.Text = ""
                Else
                    Try
                        txtPassword.Text = EncryptDecrypt.Decrypt(strPassword, "DECRYPTION_KEY_PLACEHOLDER")
                    Catch ex As Exception
                        ErrMsgbox.Show("The password could Not be retrived And decrypted from the database." & ControlChars.NewLine & ex.Message, ex.StackTrace)
                        txtPassword.Text = ""
                    End Try
                End If
                ' An empty stored timeout is shown as the default of 10 seconds.
                txttimeout.Text = CStr(IIf(String.IsNullOrWhiteSpace(strTimeout), "10", strTimeout))
                txtDataSource.Text = CStr(IIf(String.IsNullOrWhiteSpace(strSQLDataSource), "", strSQLDataSource))
            End If


            ' Only the values "CSV" and "SQL" select a source radio; any other non-empty value
            ' leaves both radios as they are.
            If SetDataSource = True Then
                If Not String.IsNullOrWhiteSpace(strDataSource) Then
                    Select Case strDataSource
                        Case "CSV"
                            rbCSV.Checked = True
                            EnableDisableSaveSettingsBtn()
                        Case "SQL"
                            rbSQLServer.Checked = True
                            EnableDisableSaveSettingsBtn()
                    End Select
                Else
                    'current import has no data source selected, so ensure none selected here too:
                    rbCSV.Checked = False
                    rbSQLServer.Checked = False
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Checks the SQL Server fields, then tries to open a connection with them. Only if that
    ''' succeeds does it open the DeltaImportData_Details form. All missing-field messages are
    ''' collected and shown together in one box.
    ''' </summary>
    Private Sub btnChooseDataSource_Click(sender As Object, e As EventArgs) Handles btnChooseDataSource.Click
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        'Check that all ConnectionString component parts have been provided:
        Dim strError As String = ""

        'Check Server Name has been provided:
        If String.IsNullOrWhiteSpace(txtServer.Text) Then
            strError = strError & "Please complete the Server Name." & ControlChars.NewLine
        End If

        'Check Database has been selected:
        If String.IsNullOrWhiteSpace(txtDatabase.Text) Then
            strError = strError & "Please complete the Database Name." & ControlChars.NewLine
        End If

        'If not windows authentication then check SQL credentials have been provided:
        If chkWinAuth.Checked = False Then
            If String.IsNullOrWhiteSpace(txtUserName.Text) Then
                strError = strError & "Please complete the UserName." & ControlChars.NewLine
            End If

            If String.IsNullOrWhiteSpace(txtPassword.Text) Then
                strError = strError & "Please complete the Password." & ControlChars.NewLine
            End If
        End If

        'Check Timeout Value has been specified:
        If String.IsNullOrWhiteSpace(txttimeout.Text) Then
            strError = strError & "Please complete the Timeout value In seconds (Default Is 10)." & ControlChars.NewLine
        Else
            If Not IsNumeric(txttimeout.Text) Then
                strError = strError & "Please enter a number For the Timeout value In seconds (Default Is 10)." & ControlChars.NewLine
            Else
                If CDbl(txttimeout.Text) < 10 Then
                    strError = strError & "Please enter a numeric Timeout value Of 10 Or more (Default Is 10) seconds." & ControlChars.NewLine
                End If
            End If
        End If

        ' Any validation message stops the connection attempt, so SQLConnectionString only runs on
        ' fields that passed these checks.
        If Len(strError) > 0 Then
            MsgBox(strError, MsgBoxStyle.Information, "SQL Connection")
        Else
            'Test that database is available:
            Dim objSQLConnection As SqlConnection
            objSQLConnection = New SqlConnection()
            With objSQLConnection
                If (objSQLConnection.State = ConnectionState.Closed) Then
                    .ConnectionString = SQLConnectionString()
                    Try
                        'Connect To the database:
                        .Open()

                        ' This is reached only after Open succeeds, so the details form opens only
                        ' for a reachable server.
                        Call FormHandler.OpenForm(Me, "DeltaImportData_Details")
                    Catch ex As Exception
                        ErrMsgbox.Show("There was a problem connecting To the SQL Server." & ControlChars.NewLine & ex.Message, ex.StackTrace)
                    Finally
                        ' The connection is disposed whether or not it opened, so the test holds
                        ' no connection open while the details form is in use.
                        objSQLConnection.Dispose()
                        objSQLConnection = Nothing

                        'Return databasecursor to default
                        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                    End Try
                End If
            End With
        End If
        'Return databasecursor to default
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub
    ''' <summary>
    ''' Returns True only if a connection with the given string opens. Any exception gives False,
    ''' and its message is discarded.
    ''' </summary>
    Private Function IsConnectionOK(strConnection) As Boolean
        IsConnectionOK = False
        'Test that database is available:
        Dim objSQLConnection As SqlConnection
        objSQLConnection = New SqlConnection()
        With objSQLConnection
            If (objSQLConnection.State = ConnectionState.Closed) Then
                .ConnectionString = strConnection
                Try
                    'Connect To the database:
                    .Open()
                    IsConnectionOK = True
                Catch ex As Exception
                    IsConnectionOK = False
                Finally
                    objSQLConnection.Dispose()
                End Try
            End If
        End With
    End Function

    ''' <summary>
    ''' Returns every problem with the current source's settings as one string; an empty string
    ''' means the settings can be saved. If neither source is checked, no checks run and the result
    ''' is empty.
    ''' </summary>
    Private Function ValidateImportSettings() As String
        Dim strError As String = ""

        'Validate CSV Settings
        If rbCSV.Checked Then
            ' The CSV messages are appended without line breaks between them.
            If String.IsNullOrWhiteSpace(txtFilePathplusFile.Text) Then
                strError = strError & "Please Select the file And path."
            Else
                If Not IO.File.Exists(txtFilePathplusFile.Text) Then
                    strError = strError & "The file does Not exist."
                End If
            End If
            ' An academic year is required for every CSV import, whether or not the combo is
            ' visible.
            If IsNothing(cboAcademicYearIDcsv.SelectedValue) Then
                strError = strError & "Please Select an Academic Year from the list."
            Else
                If String.IsNullOrWhiteSpace(cboAcademicYearIDcsv.SelectedValue.ToString) Then
                    strError = strError & "Please Select an Academic Year from the list."
                End If
            End If
        End If

        'Validate SQL Server Settings
        If rbSQLServer.Checked Then

            'Check Timeout Value has been specified:
            If String.IsNullOrWhiteSpace(txttimeout.Text) Then
                strError = strError & "Please complete the Timeout value In seconds (Default Is 10)." & ControlChars.NewLine
            Else
                If Not IsNumeric(txttimeout.Text) Then
                    strError = strError & "Please enter a number For the Timeout value In seconds (Default Is 10)." & ControlChars.NewLine
                Else
                    If CDbl(txttimeout.Text) < 10 Then
                        strError = strError & "Please enter a numeric Timeout value Of 10 Or more (Default Is 10) seconds." & ControlChars.NewLine
                    End If
                End If
            End If

            ' The data source and live connection checks run only after the timeout passes, so a
            ' bad timeout never leads to a slow connection attempt.
            If Len(strError) = 0 Then
                If String.IsNullOrWhiteSpace(txtDataSource.Text) Then
                    strError = strError & "Please Select a datasource."
                Else
                    ' This opens a real connection, so validation can wait up to the connection
                    ' timeout.
                    If Not IsConnectionOK(SQLConnectionString) Then
                        strError = strError & "The database connection settings are incorrect.  Please check And test by pressing the 'Select DataSource' button."
                    End If
                End If
            End If
        End If
        Return strError
    End Function
    ''' <summary>
    ''' Validates the settings and, if they pass, writes them to the Import row identified by
    ''' ImportID, then moves the form to step 2. When validation fails, ValidateImportSettings is
    ''' called a second time to build the message, which repeats any SQL connection test.
    ''' </summary>
    Private Sub btnSaveSettings_Click(sender As Object, e As EventArgs) Handles btnSaveSettings.Click
        Try
            If Len(ValidateImportSettings()) = 0 Then
                Dim DBConStrBuilder As New DBConnectionString
                Dim strConnection As String
                strConnection = DBConStrBuilder.DatabaseConnectionString
                Dim intCurrentlySelectedImportID As Integer
                intCurrentlySelectedImportID = ImportID

                If DBConStrBuilder.ConnectionOK Then
                    Try
                        Using sqlConn As New SqlClient.SqlConnection(strConnection)
                            ' Only the columns for the chosen source are updated, so the stored
                            ' settings for the other source are kept.
                            If rbCSV.Checked Then
                                Using sqlCsvComm As New SqlClient.SqlCommand("UPDATE Import SET ImportSource = @ImportSource, CSVFilePath = @CSVFilePath, AcademicYearID = @AcademicYearID WHERE Import.ID = @ID", sqlConn)
                                    sqlCsvComm.Parameters.Add("@ID", SqlDbType.Int)
                                    sqlCsvComm.Parameters("@ID").Value = intCurrentlySelectedImportID

                                    sqlCsvComm.Parameters.Add("@ImportSource", SqlDbType.VarChar)
                                    sqlCsvComm.Parameters("@ImportSource").Value = "CSV"

                                    sqlCsvComm.Parameters.Add("@CSVFilePath", SqlDbType.VarChar)
                                    sqlCsvComm.Parameters("@CSVFilePath").Value = txtFilePathplusFile.Text

                                    sqlCsvComm.Parameters.Add("@AcademicYearID", SqlDbType.VarChar)
                                    ' Validation has already confirmed that SelectedValue is set,
                                    ' so ToString here does not see Nothing.
                                    sqlCsvComm.Parameters("@AcademicYearID").Value = cboAcademicYearIDcsv.SelectedValue.ToString

                                    sqlCsvComm.CommandType = System.Data.CommandType.Text
                                    sqlConn.Open()
                                    sqlCsvComm.ExecuteNonQuery()
                                    sqlConn.Close()
                                End Using
                            End If

                            If rbSQLServer.Checked Then
                                Using sqlServerComm As New SqlClient.SqlCommand("UPDATE Import SET ImportSource = @ImportSource, ServerName = @ServerName, DatabaseName = @DatabaseName, WinAuth = @WinAuth, UserName = @UserName, Password = @Password, Timeout = @Timeout WHERE Import.ID = @ID", sqlConn)
                                    sqlServerComm.Parameters.Add("@ID", SqlDbType.Int)
                                    sqlServerComm.Parameters("@ID").Value = intCurrentlySelectedImportID

                                    sqlServerComm.Parameters.Add("@ImportSource", SqlDbType.VarChar)
                                    sqlServerComm.Parameters("@ImportSource").Value = "SQL"

                                    sqlServerComm.Parameters.Add("@ServerName", SqlDbType.VarChar)
                                    sqlServerComm.Parameters("@ServerName").Value = txtServer.Text

                                    sqlServerComm.Parameters.Add("@DatabaseName", SqlDbType.VarChar)
                                    sqlServerComm.Parameters("@DatabaseName").Value = txtDatabase.Text

                                    sqlServerComm.Parameters.Add("@WinAuth", SqlDbType.Bit)
                                    sqlServerComm.Parameters("@WinAuth").Value = chkWinAuth.Checked

                                    sqlServerComm.Parameters.Add("@UserName", SqlDbType.VarChar)
                                    sqlServerComm.Parameters("@UserName").Value = txtUserName.Text

                                    sqlServerComm.Parameters.Add("@Password", SqlDbType.VarChar)
                                    Try
                                        ' A non-blank password is stored as "ENCRYPTED:" followed
                                        ' by the Encrypt output, and a blank one as an empty
                                        ' string. If encryption fails, the user is told and an
                                        ' empty password is saved.
                                        sqlServerComm.Parameters("@Password").Value = IIf(String.IsNullOrWhiteSpace(txtPassword.Text), "", "ENCRYPTED:" & EncryptDecrypt.Encrypt(txtPassword.Text))
                                    Catch excErr As Exception
                                        MsgBox("The password could not be saved." & ControlChars.NewLine & excErr.Message, MsgBoxStyle.Information, Title:="Problem Saving Password")
                                        sqlServerComm.Parameters("@Password").Value = ""
                                    End Try

                                    ' The timeout is saved exactly as typed, which validation has
                                    ' confirmed is numeric and at least 10.
                                    sqlServerComm.Parameters.Add("@Timeout", SqlDbType.VarChar)
                                    sqlServerComm.Parameters("@Timeout").Value = txttimeout.Text

                                    sqlServerComm.CommandType = System.Data.CommandType.Text
                                    sqlConn.Open()
                                    sqlServerComm.ExecuteNonQuery()
                                    sqlConn.Close()
                                End Using
                            End If
                        End Using
                        ' This is reached only if both updates finished without an exception. If
                        ' the application connection is not OK, neither panel changes.
                        pnlStep1.Enabled = False
                        pnlStep2.Visible = True

                    Catch ex As Exception
                        ErrMsgbox.Show("There was a problem saving the settings to the database." & ControlChars.NewLine & ex.Message, ex.StackTrace)
                    End Try
                End If
            Else
                MsgBox(ValidateImportSettings(), MsgBoxStyle.Exclamation, Title:="DataSource Details Incomplete")
            End If
        Catch excError As Exception
            ErrMsgbox.Show(excError.Message, excError.StackTrace)
        End Try
    End Sub
End Class
