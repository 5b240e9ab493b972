' Walks the user through a combined import on this form. Step 1 checks and saves the chosen data
' source (CSV file, SQL Server, XLS file or folder) to the row of the Import table for ImportID.
' Step 2 runs the data through the P_ helper functions in a fixed order: column count, field
' errors, tidy-up, groups with more than one course, academic year, and the split into VA and EM
' parts. It then handles duplicates and transfers the data. The parts share DataGridView1,
' lblImportInformation, the progress bar, the fields m_VAdtDataSource and m_EMdtDataSource, and a
' set of buttons placed at (138, 24), whose visibility controls which step the user can take next.
Imports System.Data.SqlClient
Imports System.IO
Imports ValnoRa.JobExecution

Partial Public Class CombinedImportData
    Inherits System.Windows.Forms.Form

#Region "Save Settings"
    ''' <summary>
    ''' Builds one string of all problems for the selected source and returns an empty string when
    ''' the settings are usable. Callers test for success with Len(...) = 0. Checks run for each
    ''' checked radio button and their messages are appended.
    ''' </summary>
    Private Function ValidateImportSettings() As String
        Dim lsError As String = ""

        ' CSV messages are joined with no line break, so a missing file and a missing academic
        ' year appear run together in the one message box.
        If Me.rbCSV.Checked Then
            If String.IsNullOrWhiteSpace(txtFilePathplusFile.Text) Then
                lsError = lsError & "Please Select the file And path."
            Else
                If Not IO.File.Exists(txtFilePathplusFile.Text) Then
                    lsError = lsError & "The file does Not exist."
                End If
            End If
            ' SelectedValue is tested for Nothing first, because calling ToString on Nothing would
            ' throw before the blank test could run.
            If IsNothing(cboAcademicYearIDcsv.SelectedValue) Then
                lsError = lsError & "Please Select an Academic Year from the list."
            ElseIf String.IsNullOrWhiteSpace(cboAcademicYearIDcsv.SelectedValue.ToString()) Then
                lsError = lsError & "Please Select an Academic Year from the list."
            End If
        End If
        ' The SQL Server checks end each timeout message with a line break, unlike the CSV checks.
        If Me.rbSQLServer.Checked Then

            ' These branches are checked in order, so only the first failing timeout rule adds a
            ' message. For example, "abc" fails IsNumeric and is never compared with 10.
            If String.IsNullOrWhiteSpace(txttimeout.Text) Then
                lsError = lsError & "Please complete the Timeout value In seconds (Default Is 10)." & vbCrLf
            ElseIf Not IsNumeric(txttimeout.Text) Then
                lsError = lsError & "Please enter a number For the Timeout value In seconds (Default Is 10)." & vbCrLf
            ElseIf txttimeout.Text < 10 Then
                lsError = lsError & "Please enter a numeric Timeout value Of 10 Or more (Default Is 10) seconds." & vbCrLf
            End If

            ' The connection test runs only when no message has been recorded so far. A bad
            ' timeout therefore skips the slower attempt to connect to the server.
            If Len(lsError) = 0 Then
                If String.IsNullOrWhiteSpace(txtDataSource.Text) Then
                    lsError = lsError & "Please Select a datasource."
                Else
                    ' Opens a trial connection using the connection string built from the form
                    ' fields. A failure here is reported as wrong settings, not as an exception.
                    If Not IsConnectionOK(SQLConnectionString()) Then
                        lsError = lsError & "The database connection settings are incorrect.  Please check And test by pressing the 'Select DataSource' button."
                    End If
                End If
            End If

        End If
        ' The XLS check only requires a path, with no test that the file exists. Its path message
        ' starts with a line break so it sits below an academic-year message.
        If Me.rbXLS.Checked Then
            If IsNothing(cboAcademicYearID.SelectedValue) Then
                lsError = lsError & "Please select an Academic Year from the list."
            ElseIf String.IsNullOrWhiteSpace(cboAcademicYearID.SelectedValue.ToString()) Then
                lsError = lsError & "Please select an Academic Year from the list."
            End If
            If String.IsNullOrWhiteSpace(txtXLSFilePathplusFile.Text) Then
                lsError = lsError & vbCrLf & "Please select a suitable .xls file."
            End If
        End If
        ' The folder source only requires a non-blank path.
        If Me.rbFolder.Checked Then
            If String.IsNullOrWhiteSpace(txtFolderLocation.Text) Then
                lsError = lsError & "Please Select the folder path."
            End If
        End If

        ' An empty result means every check for the checked source passed.
        Return lsError
    End Function

    ''' <summary>
    ''' Saves the step 1 settings to the Import row identified by ImportID, then opens step 2. When
    ''' validation fails, only the message box is shown and nothing is written.
    ''' </summary>
    Private Sub btnSaveSettings_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSaveSettings.Click
        Try
            ' Validation runs here and, on failure, runs again in the Else branch to get the text
            ' for the message box. It therefore repeats the file check and any SQL connection
            ' test.
            If Len(ValidateImportSettings()) = 0 Then
                Dim dbConnectionstring As New DBConnectionString
                Dim DatabaseConnectionString As String = dbConnectionstring.DatabaseConnectionString
                ' If the application database cannot be reached, this If is skipped. In that case
                ' nothing is saved, no message is shown, and step 1 stays enabled.
                If dbConnectionstring.ConnectionOK Then
                    Try
                        ' One connection is shared by all the source blocks. Each block opens and
                        ' closes it around its own command, so a later block can call Open again
                        ' without an "already open" error.
                        Using Cn As New SqlConnection(DatabaseConnectionString)
                            ' Each source writes only its own columns plus ImportSource. Columns
                            ' written earlier for other sources keep their old values in the row.
                            If Me.rbCSV.Checked Then
                                Using Cm As New SqlCommand("UPDATE Import SET " _
                                        & "ImportSource = @ImportSource, " _
                                        & "CSVFilePath = @CSVFilePath, " _
                                        & "AcademicYearID = @AcademicYearID " _
                                        & "WHERE Import.ID = @ID", Cn)
                                    ' Parameters are added by name and type, then given values.
                                    ' The statement text never contains user input, so paths and
                                    ' names with quotes are stored as typed.
                                    Cm.Parameters.Add("@ID", SqlDbType.Int)
                                    Cm.Parameters("@ID").Value = Me.ImportID
                                    Cm.Parameters.Add("@ImportSource", SqlDbType.VarChar)
                                    Cm.Parameters("@ImportSource").Value = "CSV"
                                    Cm.Parameters.Add("@CSVFilePath", SqlDbType.VarChar)
                                    Cm.Parameters("@CSVFilePath").Value = txtFilePathplusFile.Text
                                    Cm.Parameters.Add("@AcademicYearID", SqlDbType.VarChar)
                                    ' Sent as text, whatever type the combo box value has.
                                    ' Validation has already rejected a missing value for CSV.
                                    Cm.Parameters("@AcademicYearID").Value = cboAcademicYearIDcsv.SelectedValue.ToString()

                                    Cm.CommandType = CommandType.Text
                                    Cn.Open()
                                    Cm.ExecuteNonQuery()
                                    Cn.Close()
                                End Using
                            End If
                            If Me.rbSQLServer.Checked Then
                                Using Cm As New SqlCommand("UPDATE Import SET " _
                                        & "ImportSource = @ImportSource, " _
                                        & "ServerName = @ServerName, " _
                                        & "DatabaseName = @DatabaseName, " _
                                        & "WinAuth = @WinAuth, " _
                                        & "UserName = @UserName, " _
                                        & "Password = @Password, " _
                                        & "Timeout = @Timeout " _
                                        & "WHERE Import.ID = @ID", Cn)
                                    Cm.Parameters.Add("@ID", SqlDbType.Int)
                                    Cm.Parameters("@ID").Value = Me.ImportID
                                    Cm.Parameters.Add("@ImportSource", SqlDbType.VarChar)
                                    ' ImportSource holds a short code per source: "CSV", "SQL",
                                    ' "XLS" or "PTH".
                                    Cm.Parameters("@ImportSource").Value = "SQL"
                                    Cm.Parameters.Add("@ServerName", SqlDbType.VarChar)
                                    Cm.Parameters("@ServerName").Value = txtServer.Text
                                    Cm.Parameters.Add("@DatabaseName", SqlDbType.VarChar)
                                    Cm.Parameters("@DatabaseName").Value = Me.txtDatabase.Text
                                    ' A Bit column, so the check box state is stored as 1 or 0.
                                    Cm.Parameters.Add("@WinAuth", SqlDbType.Bit)
                                    Cm.Parameters("@WinAuth").Value = Me.chkWinAuth.Checked
                                    Cm.Parameters.Add("@UserName", SqlDbType.VarChar)
                                    Cm.Parameters("@UserName").Value = txtUserName.Text
                                    Cm.Parameters.Add("@Password", SqlDbType.VarChar)
                                    Try
                                        ' IIf evaluates both branches, so Encrypt runs even for a
                                        ' blank password. Any exception it raises falls to the
                                        ' Catch below, which stores an empty string after telling
                                        ' the user. The "ENCRYPTED:" prefix is added in front of
                                        ' the encrypted text that is stored.
                                        Cm.Parameters("@Password").Value = IIf(String.IsNullOrWhiteSpace(txtPassword.Text),
                                                                               "",
                                                                               "ENCRYPTED:" & EncryptDecrypt.Encrypt(txtPassword.Text))
                                    Catch ex As Exception
                                        MsgBox("The password could not be saved." & vbCrLf & ex.Message, MsgBoxStyle.Information, "Problem Saving Password")
                                        Cm.Parameters("@Password").Value = ""
                                    End Try
                                    ' The timeout is stored as the text typed by the user.
                                    ' Validation has already checked it is numeric and at least
                                    ' 10.
                                    Cm.Parameters.Add("@Timeout", SqlDbType.VarChar)
                                    Cm.Parameters("@Timeout").Value = txttimeout.Text
                                    Cm.CommandType = CommandType.Text
                                    Cn.Open()
                                    Cm.ExecuteNonQuery()
                                    Cn.Close()
                                End Using

                            End If

                            ' Mirrors the CSV update but writes XLSFilePath and reads
                            ' cboAcademicYearID, not the CSV combo box.
                            If Me.rbXLS.Checked Then
                                Using Cm As New SqlCommand("UPDATE Import SET " _
                                        & "ImportSource = @ImportSource, " _
                                        & "XLSFilePath = @XLSFilePath, " _
                                        & "AcademicYearID = @AcademicYearID " _
                                        & "WHERE Import.ID = @ID", Cn)
                                    Cm.Parameters.Add("@ID", SqlDbType.Int)
                                    Cm.Parameters("@ID").Value = Me.ImportID
                                    Cm.Parameters.Add("@ImportSource", SqlDbType.VarChar)
                                    Cm.Parameters("@ImportSource").Value = "XLS"
                                    Cm.Parameters.Add("@XLSFilePath", SqlDbType.VarChar)
                                    Cm.Parameters("@XLSFilePath").Value = txtXLSFilePathplusFile.Text
                                    Cm.Parameters.Add("@AcademicYearID", SqlDbType.VarChar)
                                    ' Not Nothing here, because the validation above rejects a
                                    ' missing academic year for XLS.
                                    Cm.Parameters("@AcademicYearID").Value = cboAcademicYearID.SelectedValue.ToString()

                                    Cm.CommandType = CommandType.Text
                                    Cn.Open()
                                    Cm.ExecuteNonQuery()
                                    Cn.Close()
                                End Using
                            End If

                            ' The folder source writes only the path and the "PTH" code. It stores
                            ' no academic year.
                            If Me.rbFolder.Checked Then
                                Using Cm As New SqlCommand("UPDATE Import SET " _
                                        & "ImportSource = @ImportSource, " _
                                        & "FolderPath = @FolderPath " _
                                        & "WHERE Import.ID = @ID", Cn)
                                    Cm.Parameters.Add("@ID", SqlDbType.Int)
                                    Cm.Parameters("@ID").Value = Me.ImportID
                                    Cm.Parameters.Add("@ImportSource", SqlDbType.VarChar)
                                    Cm.Parameters("@ImportSource").Value = "PTH"
                                    Cm.Parameters.Add("@FolderPath", SqlDbType.VarChar)
                                    Cm.Parameters("@FolderPath").Value = txtFolderLocation.Text

                                    Cm.CommandType = CommandType.Text
                                    Cn.Open()
                                    Cm.ExecuteNonQuery()
                                    Cn.Close()
                                End Using
                            End If

                        End Using
                        ' Step 1 is locked while step 2 is shown, so the saved settings cannot
                        ' change under a running import. ShowStep1HideStep2 reverses this.
                        Me.pnlStep1.Enabled = False
                        Me.pnlStep2.Visible = True
                        Dim lbEM As Boolean = False
                        ' The query returns 1 when SystemLicenceKey has an 'EM' row with a
                        ' non-empty ProductCode and 0 otherwise. ISNULL turns the no-row case into
                        ' 0. The integer converts to a Boolean, with nonzero becoming True.
                        lbEM = SQLData.GetSingleSQLIntegerValue("SELECT ISNULL( (SELECT CASE LEN(ProductCode) WHEN 0 THEN 0 ELSE 1 END AS [Value] FROM SystemLicenceKey WHERE ProductCode = 'EM') ,0)")
                        Me.lblEnrolmentImportMessage.Text = ""
                        ' The enrolment-order sentence is added only for the EM product. The
                        ' sentence about manual summarising below is always appended.
                        If lbEM Then
                            Me.lblEnrolmentImportMessage.Text = "The Enrolment Import should be run before the Student and QOE Imports." & vbCrLf _
                                & "This is so that Students enrolled on English and Maths can be identified." & vbCrLf
                        End If
                        Me.lblEnrolmentImportMessage.Text = Me.lblEnrolmentImportMessage.Text & vbCrLf & "This Combined Import will not Summarise automatically after an import." & vbCrLf & "After a successful import, use the Summarise button(s) above to do this manually."
                        ' The message is built for every import but shown only for these three
                        ' ImportIDs.
                        Select Case Me.ImportID
                            Case 21, 22, 23 'Student, QOE EM files
                                Me.lblEnrolmentImportMessage.Visible = True
                            Case Else
                                Me.lblEnrolmentImportMessage.Visible = False
                        End Select
                    Catch ex As Exception
                        ' Database errors from the updates are reported here. Step 2 is then not
                        ' opened, because the panel changes above come after the Using block.
                        ErrMsgbox.Show("There was a problem saving the settings to the database." & vbCrLf & ex.Message, ex.StackTrace)
                    End Try
                End If
            Else
                ' Validation runs a second time to get the message text, with the same result as
                ' the check above.
                MsgBox(ValidateImportSettings(), MsgBoxStyle.Exclamation, "DataSource Details Incomplete")
            End If

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

#End Region

#Region "Import Data"
    ''' <summary>
    ''' Runs the first part of step 2 as a chain of checks. Each check runs only if the one before
    ''' found nothing, and the first problem found is shown in the grid. Success passes control to
    ''' ContinueAfterMultiCourseCheck, either at once or after the user accepts the multi-course
    ''' warning.
    ''' </summary>
    Private Sub btnImportData_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnImportData.Click

        Try
            Cursor.Current = Cursors.WaitCursor
            Me.lblEnrolmentImportMessage.Visible = False

            'Set Variables
            GetImport()
            ' GetImport has just reloaded the import settings. The connection used here is the
            ' application's own database, not the import source.
            Dim dbConnectionstring As New DBConnectionString
            Dim DatabaseConnectionString As String = dbConnectionstring.DatabaseConnectionString

            If dbConnectionstring.ConnectionOK Then
                ' When initialisation fails, the handler ends with no message of its own.
                If ImportLib_InitialseAllrequiredVariables(Me.ImportID, DatabaseConnectionString) Then

                    Dim dtError_ColumnCount As DataTable
                    dtError_ColumnCount = Nothing
                    ' A column-count table with no rows means the source has the expected number
                    ' of columns.
                    dtError_ColumnCount = P_dtError_ColumnCount()

                    If dtError_ColumnCount.Rows.Count = 0 Then
                        ProgressBar1.Value = 10
                        lblProgressBar.Text = "Looking for Column Errors."
                        'Column Count is correct - read data
                        Dim dt_DataSource As DataTable
                        dt_DataSource = Nothing
                        ' The whole source is read into a DataTable, which feeds the field and
                        ' multi-course checks below.
                        dt_DataSource = P_ReadDataSource()

                        ProgressBar1.Value = 15
                        lblProgressBar.Text = "Reading DataSource."

                        If dt_DataSource.Rows.Count >= 0 Then
                            'Data source has at least the header - continue

                            Dim dtError_fields As DataTable
                            ' Returns one row per record with a bad or missing field. Zero rows
                            ' lets the import go on.
                            dtError_fields = P_IdentifyErrorFields(dt_DataSource)
                            If dtError_fields.Rows.Count = 0 Then

                                'Tidy Data to ensure consistency ONLY if required
                                If Len(P_TidyUpData(Me.ImportID)) = 0 Then

                                    'Identify Groups in Combined Import which are related to more than one Course code
                                    Dim dt_GroupsWithMultipleCourses As DataTable
                                    ' Returns groups linked to more than one course code. A
                                    ' non-empty result stops here until the user presses
                                    ' btnNextAfterMultiCourse.
                                    dt_GroupsWithMultipleCourses = P_IdentifyTGDoesNotBelongtoMoreThanOneCourse(dt_DataSource, Me.ImportID)
                                    ProgressBar1.Value = 17
                                    lblProgressBar.Text = "Checking Courses and Groups."
                                    If dt_GroupsWithMultipleCourses.Rows.Count = 0 Then
                                        Call ContinueAfterMultiCourseCheck(Me.ImportID)
                                    Else
                                        Call ShowGridView_GroupsWithMultipleCourses(dt_GroupsWithMultipleCourses)
                                    End If
                                Else
                                    MsgBox("Problem tidying up data.")
                                End If

                            Else
                                Call ShowGridView_IdentifyErrorFields(dtError_fields)
                            End If
                        Else
                            MsgBox("There isn't any data to import.")
                        End If

                    Else
                        ' A "0" in the third column of the first error row is treated as an empty
                        ' or missing source. It gets an extra message box before the error grid is
                        ' shown.
                        If dtError_ColumnCount.Rows(0).Item(2).ToString = "0" Then
                            MsgBox("The datasource either has no records or does not exist.")
                        End If
                        Call ShowGridView_ColumnErrors(dtError_ColumnCount)
                    End If
                End If
            End If
            Cursor.Current = Cursors.Default

        Catch ex As Exception
            ErrMsgbox.Show("There was a problem Importing the Data." & vbCrLf & ex.Message, ex.StackTrace)
        Finally
            Cursor.Current = Cursors.Default
        End Try

    End Sub


#Region "Show DataGridView"
    ''' <summary>
    ''' Binds the column-count error table to the shared grid and shows a red explanation above it.
    ''' </summary>
    Private Sub ShowGridView_ColumnErrors(dtError_ColumnCount As DataTable)
        Me.DataGridView1.DataSource = dtError_ColumnCount
        Me.DataGridView1.Visible = True
        UpdateRowcount()
        Me.lblImportInformation.Visible = True
        Me.lblImportInformation.Text = "The number of Columns in the selected datasource is incorrect or the datasource rows are not correct.  Please see below for details."
        Me.lblImportInformation.ForeColor = Drawing.Color.DarkRed
    End Sub

    ''' <summary>
    ''' Shows a data table in the grid with plain and alternating row colours, and resets the
    ''' progress bar to 0 while leaving it visible.
    ''' </summary>
    Private Sub ShowGridView_DataSource(dt_DataSource As DataTable)
        ' The grid is unbound before Rows.Clear, because a DataGridView throws when Rows.Clear is
        ' called while a DataSource is set.
        Me.DataGridView1.DataSource = Nothing
        Me.DataGridView1.Rows.Clear()

        'Set the row header cell and alternating column and cell colors
        Me.DataGridView1.RowHeadersWidth = 25
        Me.DataGridView1.RowsDefaultCellStyle.BackColor = Color.White
        Me.DataGridView1.AlternatingRowsDefaultCellStyle.BackColor = Color.Azure
        Me.DataGridView1.GridColor = Color.LightGray

        Me.DataGridView1.DataSource = dt_DataSource
        Me.DataGridView1.Visible = True
        UpdateRowcount()
        Me.ProgressBar1.Value = 0
        Me.ProgressBar1.Visible = True
    End Sub

    ''' <summary>
    ''' Shows the groups that link to several courses and swaps the visible button, so the only way
    ''' forward is btnNextAfterMultiCourse.
    ''' </summary>
    Private Sub ShowGridView_GroupsWithMultipleCourses(dt_GroupsWithMultipleCourses As DataTable)

        Me.DataGridView1.DataSource = dt_GroupsWithMultipleCourses
        Me.DataGridView1.Visible = True
        UpdateRowcount()

        Me.lblImportInformation.Visible = True
        Me.lblImportInformation.Text = "There was a problem with the data being imported.  Some Groups belong to multiple course codes.  Please see below for details."
        Me.lblImportInformation.ForeColor = Drawing.Color.DarkRed
        Me.btnImportData.Visible = False
        Me.btnContinueImport.Visible = False
        Me.btnNextAfterMultiCourse.Visible = True
        ' Every step button is placed at (138, 24), so whichever one is visible takes the same
        ' spot.
        Me.btnNextAfterMultiCourse.Location = New Point(138, 24)
    End Sub

    Private Sub ShowGridView_IdentifyErrorFields(dtError_Fields As DataTable)
        Me.DataGridView1.DataSource = dtError_Fields
        Me.DataGridView1.Visible = True
        UpdateRowcount()
        SetUpDataGridViewTooltip()
        Me.lblImportInformation.Visible = True
        Me.lblImportInformation.Text = "One or more of the data fields holds invalid data or required fields are empty.  These are highlighted in red.  Hover mouse / left click for more information about each field.  Please see below for details."
        Me.lblImportInformation.ForeColor = Drawing.Color.DarkRed
    End Sub

    ''' <summary>
    ''' Shows the duplicate rows in the grid. For the listed ImportIDs, a VAType of "VA" is dropped
    ''' from the label, so it reads "duplicated  records".
    ''' </summary>
    Private Sub ShowGridView_Duplicates(dtError_duplicates As DataTable, VAType As String)
        Me.DataGridView1.DataSource = dtError_duplicates
        Me.DataGridView1.Visible = True
        UpdateRowcount()
        If (Me.ImportID = 27) Or
                        (Me.ImportID = 28) Or
                        (Me.ImportID = 29) Or
                        (Me.ImportID = 30) Or
                        (Me.ImportID = 34) Or
                        (Me.ImportID = 35) Then
            If VAType = "VA" Then
                VAType = ""
            End If
        End If
        Me.lblImportInformation.Visible = True
        Me.lblImportInformation.Text = "There are duplicated " & VAType & " records in the datasource.  Please see below for details."
        Me.lblImportInformation.ForeColor = Drawing.Color.DarkRed
    End Sub
#End Region

    ''' <summary>
    ''' Runs the duplicate stage for one half of the split data: "VA" or "EM". It shows duplicates
    ''' and lets the user deduplicate or stop. It then sets the buttons and label for the next step.
    ''' Two flags record a Cancel: StopImportVA for the VA half and StopImportEM for the EM half. A
    ''' Cancel brings back btnImportData so the user can start again after fixing the source.
    ''' </summary>
    Private Sub IdentifyAndShowAnyDuplicates(VAType As String)
        Dim Deduplicated As Boolean = False
        Dim DeduppedDT As DataTable = Nothing
        Dim duplicateDT As DataTable = Nothing
        Dim StopImportVA As Boolean = False
        Dim StopImportEM As Boolean = False
        Dim VATypeForMsgBox As String = ""

        ' VATypeForMsgBox is the word used in the messages. VAType itself still decides which
        ' helper functions run.
        VATypeForMsgBox = VAType.ToString()
        ' For these ImportIDs the "VA" wording is left out of the messages, e.g. "The  datasource
        ' has been deduplicated".
        If (Me.ImportID = 27) Or
                        (Me.ImportID = 28) Or
                        (Me.ImportID = 29) Or
                        (Me.ImportID = 30) Or
                        (Me.ImportID = 34) Or
                        (Me.ImportID = 35) Or
                        (Me.ImportID = 36) Then
            If VAType = "VA" Then
                VATypeForMsgBox = ""
            End If
        End If

        ' Any value other than "VA" is treated as EM here.
        If VAType = "VA" Then
            duplicateDT = P_GetVADuplicates()
        Else
            duplicateDT = P_GetEMDuplicates()
        End If


        ' With no duplicates, no dialog appears. Deduplicated stays False and the label falls
        ' through to showing the plain source data.
        If duplicateDT.Rows.Count > 0 Then
            Call ShowGridView_Duplicates(duplicateDT, VAType)
            ' Only OK deduplicates. Cancel sets the stop flag for this half, which keeps the Next
            ' and Finish buttons hidden.
            If (MsgBox("The import found some duplicated " & VATypeForMsgBox.ToString & " records.  To remove " & vbCrLf _
                       & "the duplicated records (where a record has a duplicate, the" & vbCrLf _
                       & "first record will be kept) and continue, press OK." & vbCrLf _
                       & "Else press Cancel to stop the import.", MsgBoxStyle.Information + MsgBoxStyle.OkCancel,
                       "Import") = MsgBoxResult.Ok) Then

                'Deduplicate the datatable
                If VAType = "VA" Then
                    ' The duplicate table is passed in and the deduplicated result comes back. The
                    ' message tells the user the first of each duplicate set is kept.
                    DeduppedDT = P_VA_DeDuplicate(duplicateDT)
                Else
                    DeduppedDT = P_EM_DeDuplicate(duplicateDT)
                End If


                ' A failed (Nothing) or empty result after deduplicating counts as a failure.
                ' Deduplicated stays False, so the label further down reports that the data has
                ' not been deduplicated.
                If DeduppedDT IsNot Nothing AndAlso DeduppedDT.Rows.Count > 0 Then
                    'Show deduplicated table
                    Deduplicated = True
                Else
                    ' No space comes before "records", so the message reads, for example,
                    ' "deduplicating VArecords".
                    MsgBox("There was a problem deduplicating " & VATypeForMsgBox.ToString & "records.", MsgBoxStyle.Critical,
                           "OneGrade")
                End If

            Else
                If VAType = "VA" Then
                    StopImportVA = True
                Else
                    StopImportEM = True
                End If
            End If
        End If

        ' VA branch. For the listed ImportIDs there is no EM step, so Finish Import is offered at
        ' once. For other imports, Next>> is offered when EM duplicates or EM rows exist, and
        ' Finish Import when there is no EM data.
        If VAType = "VA" Then
            Me.btnImportData.Visible = False

            'Buttons
            If (Me.ImportID = 4) Or
            (Me.ImportID = 15) Or
            (Me.ImportID = 16) Or
            (Me.ImportID = 27) Or
            (Me.ImportID = 28) Or
            (Me.ImportID = 29) Or
            (Me.ImportID = 30) Or
            (Me.ImportID = 34) Or
            (Me.ImportID = 35) Or
            (Me.ImportID = 36) _
            Then
                ' btnNext is hidden, so only Finish Import can follow for these imports.
                Me.btnNext.Visible = False
                If Not StopImportVA Then
                    Me.btnContinueImport.Visible = True
                    Me.btnContinueImport.Location = New Point(138, 24)
                End If
            Else
                'Check whether there is any EM data,
                If (P_GetEMDuplicates.Rows.Count > 0) Or (m_EMdtDataSource.Rows.Count > 0) Then
                    ' P_GetEMDuplicates runs again in the condition above, only to count rows. The
                    ' EM duplicates are shown later by btnNext_Click.
                    If Not StopImportVA Then
                        'There may or may not be duplicates, 
                        Me.btnNext.Visible = True
                        Me.btnNext.Location = New Point(138, 24)
                    End If
                Else
                    Me.btnNext.Visible = False
                    If Not StopImportVA Then
                        Me.btnContinueImport.Visible = True
                        Me.btnContinueImport.Location = New Point(138, 24)
                    End If
                End If
            End If
            ' After a Cancel, Import Data is shown again so the whole check chain can be rerun.
            If StopImportVA Then
                Me.btnImportData.Visible = True
            End If

            'VALabels
            Dim ContinueMessage As String = ""
            ' If both buttons were visible, the Finish Import text wins because it is assigned
            ' last.
            If Me.btnNext.Visible Then
                ContinueMessage = "Press Next>> to continue."
            End If
            If Me.btnContinueImport.Visible Then
                ContinueMessage = "Press Finish Import to continue."
            End If
            ' Example: ImportID 21 with VA duplicates, OK pressed, and EM rows present. The
            ' deduplicated table is shown with "The VA datasource has been deduplicated.  Press
            ' Next>> to continue."
            If Deduplicated Then
                Call ShowGridView_DataSource(DeduppedDT)
                Me.lblImportInformation.Visible = True
                Me.lblImportInformation.Text = "The " & VATypeForMsgBox & " datasource has been deduplicated.  " & ContinueMessage
                Me.lblImportInformation.ForeColor = Drawing.Color.DarkGreen
            Else
                Me.lblImportInformation.Visible = True
                ' Duplicates were found but not removed, by Cancel or by a failed deduplication.
                ' The duplicate grid from ShowGridView_Duplicates stays on screen.
                If duplicateDT.Rows.Count > 0 Then
                    Me.lblImportInformation.Text = "The " & VATypeForMsgBox & " datasource has not been deduplicated.  Please see below for details."
                    Me.lblImportInformation.ForeColor = Drawing.Color.DarkRed
                Else
                    ' With no duplicates, the VA rows set by ContinueAfterMultiCourseCheck are
                    ' shown. If there are none, the user is pointed to the EM step.
                    If m_VAdtDataSource.Rows.Count > 0 Then
                        Call ShowGridView_DataSource(m_VAdtDataSource)
                        Me.lblImportInformation.Text = "This is the " & VATypeForMsgBox & " datasource.  " & ContinueMessage
                        Me.lblImportInformation.ForeColor = Drawing.Color.DarkGreen
                    Else
                        Me.lblImportInformation.Text = "There is no " & VATypeForMsgBox & " data to import.  Click Next>> to import English / Maths data."
                        Me.lblImportInformation.ForeColor = Drawing.Color.DarkGreen
                    End If
                End If
            End If
        End If

        ' EM branch, reached from btnNext_Click. EM is always the last half, so Finish Import is
        ' offered unless the user cancelled.
        If VAType = "EM" Then
            'EM Buttons
            Me.btnNext.Visible = False
            If Not StopImportEM Then
                Me.btnContinueImport.Visible = True
                Me.btnContinueImport.Location = New Point(138, 24)
            End If


            ' The EM messages always name EM, with no per-ImportID change of wording.
            If Deduplicated Then
                Call ShowGridView_DataSource(DeduppedDT)
                Me.lblImportInformation.Visible = True
                Me.lblImportInformation.Text = "The EM datasource has been deduplicated.  Press Finish Import to continue."
                Me.lblImportInformation.ForeColor = Drawing.Color.DarkGreen
            Else
                Me.lblImportInformation.Visible = True
                If duplicateDT.Rows.Count > 0 Then
                    Me.lblImportInformation.Text = "The EM datasource has not been deduplicated.  Please see below for details."
                    Me.lblImportInformation.ForeColor = Drawing.Color.DarkRed
                Else
                    ' When there are no duplicates and no EM rows, the label keeps its earlier
                    ' text and the grid keeps its earlier content.
                    If m_EMdtDataSource.Rows.Count > 0 Then
                        Call ShowGridView_DataSource(m_EMdtDataSource)
                        Me.lblImportInformation.Text = "This is the EM datasource.  Press Finish Import to continue."
                        Me.lblImportInformation.ForeColor = Drawing.Color.DarkGreen
                    End If
                End If
            End If
        End If

        ' This sits outside the EM block, but StopImportEM can only be set when VAType is not
        ' "VA".
        If StopImportEM Then
            Me.btnImportData.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Runs the EM duplicate stage after the VA stage has shown btnNext. Any exception is reported
    ''' and the cursor is reset.
    ''' </summary>
    Private Sub btnNext_Click(sender As Object, e As EventArgs) Handles btnNext.Click
        Try
            Cursor.Current = Cursors.WaitCursor
            Me.ProgressBar1.Value = 25
            Me.lblProgressBar.Text = "Identify Duplicates."

            IdentifyAndShowAnyDuplicates("EM")

            Me.ProgressBar1.Value = 30
            Me.lblProgressBar.Text = "Display Data."
        Catch ex As Exception
            ErrMsgbox.Show("There was a problem Importing the Data." & vbCrLf & ex.Message, ex.StackTrace)
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Second part of step 2. It checks academic years, splits the combined data into VA and EM
    ''' parts, stores them in the two shared fields, and starts the VA duplicate stage.
    ''' </summary>
    Private Sub ContinueAfterMultiCourseCheck(ImportID As Integer)

        ' The multi-course button is hidden first, because this method is reached both directly
        ' and from that button.
        Me.btnNextAfterMultiCourse.Visible = False
        'Carry on with import

        If Len(P_CheckDeltaStudentValuesImportAcYrValidity(ImportID)) = 0 Then
            ' Reached when the academic-year check returns an empty string. On failure the check
            ' is called again to get its message text.
            ProgressBar1.Value = 20
            Me.lblProgressBar.Text = "Splitting Data."
            ' The split must succeed before P_GetVAData and P_GetEMData can return the parts read
            ' below.
            If Len(P_SplitCombinedImportsintoEM_VA(ImportID)) = 0 Then
                'Set datatables
                m_VAdtDataSource = P_GetVAData()
                ' These fields are read by IdentifyAndShowAnyDuplicates to choose buttons and
                ' labels. ShowStep1HideStep2 empties them.
                m_EMdtDataSource = P_GetEMData()

                Me.ProgressBar1.Value = 25
                Me.lblProgressBar.Text = "Identify Duplicates."
                ' Duplicates are always checked for VA first. The EM check follows only through
                ' btnNext.
                IdentifyAndShowAnyDuplicates("VA")
                Me.ProgressBar1.Value = 30
                Me.lblProgressBar.Text = "Display Data."

            Else
                ' When the split fails, no duplicate stage runs and the user stays on step 2.
                MsgBox("Problem splitting up data.")
            End If
        Else
            'Problem with Academic Year in Delta Student Values datasource 
            MsgBox("Problem with Academic Year in Delta Student Values datasource." & vbCrLf _
                   & P_CheckDeltaStudentValuesImportAcYrValidity(ImportID))
        End If
    End Sub

    ''' <summary>
    ''' Lets the user continue past the multi-course warning after confirming. Cancel leaves the
    ''' warning grid and button in place.
    ''' </summary>
    Private Sub btnNextAfterMultiCourse_Click(sender As Object, e As EventArgs) Handles btnNextAfterMultiCourse.Click
        'carry on with import
        If MsgBox("Some Enrolments are in Groups that are related to multiple Course Codes.  A Group should only belong to a single Course Code.  These enrolments may not be shown in OneGradePlus.  We recommend that your DataSource is adapted to avoid this issue." & vbCrLf & "Continue Importing?", MsgBoxStyle.Question + MsgBoxStyle.OkCancel) = MsgBoxResult.Ok Then
            Call ContinueAfterMultiCourseCheck(Me.ImportID)
        End If
    End Sub

    ''' <summary>
    ''' Final step. It moves the checked data into the database through three P_ functions in order,
    ''' where each runs only if the one before returned an empty string. It then runs an extra stage
    ''' for certain ImportIDs.
    ''' </summary>
    Private Sub btnContinueImport_Click(sender As Object, e As EventArgs) Handles btnContinueImport.Click
        'carry on with import after EM or EM and VA duplicates have either been manually removed or deduplicated

        Try
            Cursor.Current = Cursors.WaitCursor
            ProgressBar1.Value = 35
            lblProgressBar.Text = "Transfer Data to Database."
            Dim ErrorMessage As String = ""

            ' Each P_ function returns an error text, with an empty string meaning success.
            ' ErrorMessage carries the first failure past the remaining steps.
            ErrorMessage = P_TransfertoStronglyTypedTable()
            If Len(ErrorMessage) = 0 Then
                'Move the verified data to temp table
                ErrorMessage = P_CopyVerifiedDatatoTempTable()

                If Len(ErrorMessage) = 0 Then
                    'Update Import table
                    ErrorMessage = P_UpdateImportTableWithLastImportedAcYrIDs()
                End If
            End If

            ' After a transfer failure, the code below is skipped, but the latest imports are
            ' still refreshed and the form returns to step 1.
            If Len(ErrorMessage) > 0 Then
                ErrMsgbox.Show("There was a problem Importing the Data." & vbCrLf & "CombinedImportData.btnContinueImport_Click", ErrorMessage)
            Else
                ' These ImportIDs also fill the OneGradePlus tables for the latest academic years
                ' before success is reported.
                If (Me.ImportID = 21) Or (Me.ImportID = 22) Or (Me.ImportID = 25) Then
                    ProgressBar1.Value = 75
                    lblProgressBar.Text = "Populate OneGradePlus tables."

                    'Transfer data to OneGradePlus database
                    lblProgressBar.Text = "Populating OneGradePlus Data."
                    ErrorMessage = P_PopulateOGPforLatestAcademicYears()

                    If Len(ErrorMessage) > 0 Then
                        ErrMsgbox.Show("There was a problem Populating the OGP table Data." & vbCrLf & "CombinedImportData.btnContinueImport_Click", ErrorMessage)
                    Else
                        MsgBox("The Data has been successfully transferred to the database tables.", MsgBoxStyle.Information, "Import Successful")
                        ProgressBar1.Value = 100
                        lblProgressBar.Text = "Import Complete."
                    End If
                Else
                    ' ImportID 27 is summarised here. A failed summary is reported as imported but
                    ' not summarised, since the transfer has already finished.
                    If (Me.ImportID = 27) Then
                        ErrorMessage = P_SummariseDelta()
                        If Len(ErrorMessage) = 0 Then
                            MsgBox("The Data has been successfully transferred to the database tables.", MsgBoxStyle.Information, "Import Successful")
                            ProgressBar1.Value = 100
                            lblProgressBar.Text = "Import Complete."
                        Else
                            ErrMsgbox.Show("The Data was imported but not summarised." & vbCrLf & "CombinedImportData.btnContinueImport_Click", ErrorMessage)
                        End If
                    Else
                        MsgBox("The Data has been successfully transferred to the database tables.", MsgBoxStyle.Information, "Import Successful")
                        ProgressBar1.Value = 100
                        lblProgressBar.Text = "Import Complete."
                    End If
                End If

            End If
            ' Runs after both success and error-message paths, but not after an exception, which
            ' jumps to the Catch.
            Call ShowLatestImports()
            ShowStep1HideStep2()


        Catch ex As Exception
            ErrMsgbox.Show("There was a problem Importing the Data." & vbCrLf & "CombinedImportData.btnContinueImport_Click" & vbCrLf & ex.Message, ex.StackTrace)
        Finally
            Cursor.Current = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' Abandons step 2 and resets the form to step 1, including hiding the enrolment message that
    ''' only step 2 shows.
    ''' </summary>
    Private Sub btnReturntoStep1_Click(sender As Object, e As EventArgs) Handles btnReturntoStep1.Click
        Try
            ShowStep1HideStep2()
            Me.lblEnrolmentImportMessage.Visible = False
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

#Region "Reset"
    ''' <summary>
    ''' Puts every step 2 control back to its starting state and empties the shared VA and EM
    ''' tables. Exceptions are swallowed, so a reset never shows an error.
    ''' </summary>
    Private Sub ShowStep1HideStep2()
        Try
            Me.pnlStep1.Enabled = True
            Me.pnlStep2.Visible = False
            Me.DataGridView1.DataSource = Nothing
            Me.DataGridView1.Visible = False
            UpdateRowcount()
            Me.lblImportInformation.Text = ""
            ' Only btnImportData is left visible, so a new run must start from the column checks
            ' again.
            Me.btnContinueImport.Visible = False
            Me.btnImportData.Visible = True
            Me.ProgressBar1.Value = 0
            Me.ProgressBar1.Visible = False
            Me.lblProgressBar.Text = ""
            Me.btnNext.Visible = False
            Me.btnNextAfterMultiCourse.Visible = False
            ' The Clear calls come last. If either table is Nothing, the exception is swallowed
            ' only after all the controls above have been reset.
            Me.m_VAdtDataSource.Clear()
            Me.m_EMdtDataSource.Clear()

        Catch ex As Exception
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Shows the grid's row count in lblRowCount. For example, 0 gives an empty label, 1 gives "1
    ''' row" and 12 gives "12 rows". The Finally block sets the label even if reading the count
    ''' throws, in which case the label is blank.
    ''' </summary>
    Private Sub UpdateRowcount()
        Dim msgtext As String = ""
        Try
            Dim RowCount As Integer = Me.DataGridView1.RowCount
            If RowCount = 1 Then
                msgtext = RowCount & " row"
            ElseIf RowCount = 0 Then
                msgtext = ""
            Else
                msgtext = RowCount & " rows"
            End If
        Catch ex As Exception
            msgtext = ""
        Finally
            Me.lblRowCount.Text = msgtext
        End Try
    End Sub

#End Region

End Class
