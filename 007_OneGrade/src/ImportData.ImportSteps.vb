Imports System.Data.SqlClient
Imports System.IO
Imports System.ComponentModel


Partial Public Class ImportData
    Inherits System.Windows.Forms.Form

#Region "Variables"

#End Region

#Region " BUTTONS"
    ''' <summary>
    ''' Validates the chosen source in stages and stops at the first stage that finds problems,
    ''' showing them in the grid. The stages are column count, field values, duplicates, and then
    ''' groups under several courses for enrolments. Only data that passes every stage is previewed
    ''' or loaded.
    ''' </summary>
    Private Sub btnImportData_Click(sender As System.Object, e As System.EventArgs) Handles btnImportData.Click
        Try
            Cursor.Current = Cursors.WaitCursor
            Dim ImportLib As ImportSpecification = New ImportSpecification
            Dim ImportSpec As List(Of List(Of String)) = Nothing
            'Get the Import Specification from the Import Library
            Select Case ImportID
                Case 1 'Student
                    ImportSpec = ImportLib.StudentImportColumnList
                Case 2 'Enrolment
                    ImportSpec = ImportLib.EnrolmentImportColumnList
                Case 3 'Quals on Entry
                    ImportSpec = ImportLib.QOEImportColumnList
                Case 4 'Course
                    ImportSpec = ImportLib.CourseImportColumnList
                Case 5 'L3VAStudent
                    'Different import spec for 2017/18 and 2018/19:
                    If rbXLS.Checked = True Then
                        ImportSpec = ImportLib.L3VAStudentColumnList
                    Else
                        ImportSpec = ImportLib.L3VAStudentColumnListfrom1718
                    End If
                Case 6 'In Year Grades
                    ImportSpec = ImportLib.InYearGradeImportColumnList
                Case 7 'Vocational Aims
                    'Different import specification after 2017-18
                    If cboAcademicYearIDcsv.SelectedValue = "15/16" Or cboAcademicYearIDcsv.SelectedValue = "16/17" Or cboAcademicYearIDcsv.SelectedValue = "17/18" Then
                        ImportSpec = ImportLib.KS5AimImportColumnList
                    Else
                        ImportSpec = ImportLib.KS5AimImportColumnListFrom1819
                    End If
                Case 8 'KS5 Pupil Premium
                    ImportSpec = ImportLib.KS5PupImportColumnList
                Case 14 'QOEs and Points on Entry
                    ImportSpec = ImportLib.QOEPointsImportColumnList
                Case 15 'Staff User
                    ImportSpec = ImportLib.StaffUserImportColumnList
                Case 16 'Student User
                    ImportSpec = ImportLib.StudentUserImportColumnList
                Case 17 'Staff Teaching Group
                    ImportSpec = ImportLib.StaffTeachingGroupImportColumnList
                Case 19 'Personal Target Grades
                    ImportSpec = ImportLib.PersonalTargetGradeImportColumnList
                Case 31 'Unit Data
                    ImportSpec = ImportLib.UnitImportColumnList
                Case 32 'QualificationUnit Data
                    ImportSpec = ImportLib.QualificationUnitImportColumnList
                Case 33 'QualificationExpiry Data
                    ImportSpec = ImportLib.QualificationExpiryImportColumnList

            End Select
            lblEnrolmentImportMessage.Visible = False
            Dim strSourceType As String = ""
            Dim strSourceDetails As String = ""
            Dim numImportColumns As Integer
            ' The column checks are given one less than the number of spec entries, or two less
            ' for Vocational Aims. E.g. a spec of 10 entries gives 9, or 8 for ImportID 7.
            numImportColumns = ImportSpec.Count - 1
            If ImportID = 7 Then 'Vocational Aims
                numImportColumns = ImportSpec.Count - 2
            End If
            'Reset Datagrid
            DataGridView1.DataSource = Nothing
            ' Rows.Clear throws on a data-bound grid, so DataSource must be set to Nothing first.
            DataGridView1.Rows.Clear()
            DataGridView1.RowHeadersWidth = 25
            DataGridView1.RowsDefaultCellStyle.BackColor = Color.White
            DataGridView1.AlternatingRowsDefaultCellStyle.BackColor = Color.Azure
            DataGridView1.GridColor = Color.LightGray
            UpdateRowcount()
            ProgressBar1.Value = 0
            ProgressBar1.Visible = True
            Dim blnCancel As Boolean = False
            Dim dtImportData As DataTable = Nothing
            Dim dtExcelError As DataTable = Nothing
            Dim bln_Excel_Import_Error As Boolean = False
            'Read Data and Populate Data Table using Generic Import Functions
            If rbCSV.Checked Then
                Dim AcademicYearPlusDatasource As String = ""
                ' Only Vocational Aims and L3VA CSV imports name the year in the prompt.
                If ImportID = 7 Or ImportID = 5 Then
                    AcademicYearPlusDatasource = " for " & CStr(cboAcademicYearIDcsv.SelectedValue)
                End If

                Dim strMsg As String = "You are about to import data from " & txtFilePathplusFile.Text & AcademicYearPlusDatasource & ".  Continue?"
                Dim strTitle As String = "Confirm Import"
                If MsgBox(strMsg, MsgBoxStyle.OkCancel + MsgBoxStyle.Question, strTitle) = MsgBoxResult.Ok Then
                    'Perform bespoke checks on KS5Pup import data.
                    If ImportID = 8 Then
                        'Get the contents of the csv file:
                        dtImportData = ReadCSVFile_KS5Pup(txtFilePathplusFile.Text, CStr(cboAcademicYearIDcsv.SelectedValue), ImportSpec)
                        'Used later in the Track trail for the import
                        strSourceDetails = txtFilePathplusFile.Text
                        'Track Details the Source type was a csv file
                        strSourceType = "CSV"


                        'Check the number and order of column  names of the selected datasource meet the requirements of the ImportSpec
                        dtExcelError = CheckNumColumnsCSV_KS5Pup(dtImportData, ImportSpec)

                        If dtExcelError.Rows.Count > 0 Then
                            'Pass on to Update results
                            bln_Excel_Import_Error = True
                            DataGridView1.DataSource = dtExcelError
                            DataGridView1.Visible = True
                            UpdateRowcount()
                            lblImportInformation.Visible = True
                            lblImportInformation.Text = "The number of Columns in the selected datasource is incorrect or the datasource rows are not correct.  Please see below for details."
                            lblImportInformation.ForeColor = Color.DarkRed
                        End If
                    Else


                        ' These CSV imports check the columns first and read the file only if that
                        ' passes. KS5Pup above reads first, with its own read and check methods.
                        If ImportID = 5 Then
                            'Check the number and order of column  names of the selected datasource meet the requirements of the ImportSpec
                            'In the csv file for the ETC dataset is no AcademicYear column in the CSV it is included manually into the holding stable and thus should not be counted
                            'Change L3VANumCols to numImportColumns - 1 to deduct that AcademicYear
                            Dim L3VANumCols = numImportColumns - 1
                            dtExcelError = CheckNumColumnsCSV(txtFilePathplusFile.Text, L3VANumCols)

                        Else

                            'Check the number and order of column  names of the selected datasource meet the requirements of the ImportSpec
                            dtExcelError = CheckNumColumnsCSV(txtFilePathplusFile.Text, numImportColumns)
                        End If

                        If dtExcelError.Rows.Count > 0 Then
                            'Pass on to Update results
                            bln_Excel_Import_Error = True
                            DataGridView1.DataSource = dtExcelError
                            DataGridView1.Visible = True
                            UpdateRowcount()
                            lblImportInformation.Visible = True
                            lblImportInformation.Text = "The number of Columns in the selected datasource is incorrect or the datasource rows are not correct.  Please see below for details."
                            lblImportInformation.ForeColor = Color.DarkRed
                        Else
                            'Get the contents of the csv file:
                            dtImportData = ReadCSVFile(txtFilePathplusFile.Text, CStr(cboAcademicYearIDcsv.SelectedValue), ImportSpec)
                            'Used later in the Track trail for the import
                            strSourceDetails = txtFilePathplusFile.Text
                            'Track Details the Source type was a csv file
                            strSourceType = "CSV"
                        End If
                    End If
                Else
                    blnCancel = True
                End If
            End If
            If rbSQLServer.Checked Then
                Dim strMsg As String = "You are about to import data from " & txtDataSource.Text & " from Database " & txtDatabase.Text & " on Server " & txtServer.Text & ".  Continue?"
                Dim strTitle As String = "Confirm Import"
                If MsgBox(strMsg, MsgBoxStyle.OkCancel + MsgBoxStyle.Question, strTitle) = MsgBoxResult.Ok Then
                    ''Check the number of columns in the SQL data source 
                    dtExcelError = CheckNumColumnsSQL(SQLConnectionString, txtDataSource.Text, numImportColumns)


                    If dtExcelError.Rows.Count > 0 Then
                        'Pass on to Update results
                        bln_Excel_Import_Error = True
                        DataGridView1.DataSource = dtExcelError
                        DataGridView1.Visible = True
                        UpdateRowcount()
                        lblImportInformation.Visible = True
                        lblImportInformation.Text = "The number of Columns in the selected datasource is incorrect or the datasource rows are not correct.  Please see below for details."
                        lblImportInformation.ForeColor = Color.DarkRed
                    Else
                        'Get the Import data from the DB table.
                        dtImportData = ReadSQLDataSource(SQLConnectionString, txtDataSource.Text, ImportSpec)
                        'Used later in the Track trail for the import
                        strSourceDetails = "Server:" & txtServer.Text & " Database:" & txtDatabase.Text & " DataSource:" & txtDataSource.Text
                        'Track Details the Source type was a generic SQL datasource (such as a table or view)
                        strSourceType = "SQL"
                    End If
                Else
                    blnCancel = True
                End If
            End If
            If rbXLS.Checked Then
                ' SelectedValue.ToString throws when no year is selected, and the outer Catch
                ' reports it.
                Dim strMsg As String = "You are about to import data from " & txtXLSFilePathplusFile.Text & " for AcademicYearID " & cboAcademicYearID.SelectedValue.ToString() & ".  Continue?"
                Dim strTitle As String = "Confirm Import"
                If MsgBox(strMsg, MsgBoxStyle.OkCancel + MsgBoxStyle.Question, strTitle) = MsgBoxResult.Ok Then
                    'Check the number and order of column  names of the selected datasource meet the requirements of the ImportSpec
                    dtExcelError = CheckNumColumnsXLS(txtXLSFilePathplusFile.Text, numImportColumns)


                    If dtExcelError.Rows.Count > 0 Then
                        'Pass on to Update results
                        bln_Excel_Import_Error = True
                        DataGridView1.DataSource = dtExcelError
                        DataGridView1.Visible = True
                        UpdateRowcount()
                        lblImportInformation.Visible = True
                        lblImportInformation.Text = "The number of Columns in the selected datasource is incorrect or the datasource rows are not correct.  Please see below for details."
                        lblImportInformation.ForeColor = Color.DarkRed
                    Else
                        'Get the Import data from spreadsheet 
                        dtImportData = ReadXLSFile(txtXLSFilePathplusFile.Text, cboAcademicYearID.SelectedValue.ToString(), ImportSpec)
                        'Used later in the Track trail for the import
                        strSourceDetails = txtXLSFilePathplusFile.Text

                        'Track Details the Source type was an Excel spreadsheet
                        strSourceType = "XLS"
                    End If
                Else
                    blnCancel = True
                End If
            End If


            ' The import goes on only when the column check passed, the user confirmed and data
            ' was read. mdt is the working copy that ReplaceBooleanValues and the preview use,
            ' while the field check below looks at dtImportData.
            If bln_Excel_Import_Error = False And blnCancel = False And IsNothing(dtImportData) = False Then
                mdt = dtImportData.Copy()


                'Identify and Deal with any data issues and display in DataGrid
                Dim DataFieldErrors As DataTable = IdentifyDataFieldErrors(dtImportData, ImportSpec)
                If DataFieldErrors.Rows.Count > 0 Then
                    DataGridView1.DataSource = DataFieldErrors
                    DataGridView1.Visible = True
                    UpdateRowcount()
                    SetUpDataGridViewTooltip()
                    lblImportInformation.Visible = True
                    lblImportInformation.Text = "One or more of the data fields holds invalid data or required fields are empty.  These are highlighted in red.  Hover mouse / left click for more information about each field.  Please see below for details."
                    lblImportInformation.ForeColor = Color.DarkRed

                Else

                    'Remove Date and Time (This is not stored in the DB) Don't want redundant columns in the Live Tables
                    RemoveTimeFromDate(ImportSpec)
                    'Replace Empty Strings with Nulls
                    ReplaceEmptyStringWithNulls(ImportSpec)
                    'Trim Strings
                    TrimStrings(ImportSpec)
                    'Enrolment Import Changes
                    If ImportID = 2 Then 'Enrolment
                        ReplaceNullCourseCodeWithna(ImportSpec)
                        ReplaceNullCompletionIDWith1(ImportSpec)
                    End If
                    ''Dedupe the Import data
                    'Check for Duplicates
                    Dim dt_Duplicate_Table As DataTable = GetTableDuplicates(mdt, ImportID)
                    ' VB's And evaluates both sides, so DeDuplicateImportData runs even when
                    ' dt_Duplicate_Table is empty. The duplicate table is shown only when
                    ' duplicates were found and DeDuplicateImportData returned False. Otherwise
                    ' the import goes on.
                    If dt_Duplicate_Table.Rows.Count > 0 And DeDuplicateImportData(dt_Duplicate_Table, ImportID) = False Then


                        DataGridView1.DataSource = dt_Duplicate_Table
                        DataGridView1.Visible = True
                        UpdateRowcount()
                        lblImportInformation.Visible = True
                        lblImportInformation.Text = "There are duplicated records in the datasource.  Please see below for details."
                        lblImportInformation.ForeColor = Color.DarkRed

                    Else
                        'Preform additional checks on Enrolments
                        'Does Group appear under More than 1 Course
                        If ImportID = 2 Then 'Enrolment
                            CheckTGDoesNotBelongtoMoreThanOneCourse(mdt)
                        End If

                        'Some courses are Groups are related to more than on Course
                        If m_dt_CheckGroups_GroupsWithMorethanOneCourse.Rows.Count > 0 And m_bln_CheckGroups_StopImport = True And ImportID = 2 Then

                            'Warn the User 
                            DataGridView1.DataSource = m_dt_CheckGroups_GroupsWithMorethanOneCourse
                            ' The warning table must have a TeachingGroupCode column or this Sort
                            ' throws.
                            DataGridView1.Sort(DataGridView1.Columns("TeachingGroupCode"), ListSortDirection.Ascending)
                            DataGridView1.Visible = True
                            UpdateRowcount()
                            SetUpDataGridViewTooltip()
                            lblImportInformation.Visible = True
                            lblImportInformation.Text = m_str_CheckGroups_ReturnText
                            lblImportInformation.ForeColor = Color.DarkRed
                            btnImportData.Visible = False
                            btnNextAfterMultiCourse.Visible = True
                            ' This is the same spot btnContinueImport takes in the preview path.
                            btnNextAfterMultiCourse.Location = New Point(138, 24)
                            'Note: this should be set back to invisible in the "Next" button and the ShowStep1HideStep2()
                            'Setup variables for the "Next" button
                            m_ImportSpec = ImportSpec
                            m_strImportSource = strSourceType
                            m_strImportDetails = strSourceDetails

                        Else
                            ' These are the same steps, in the same order, as in
                            ' btnNextAfterMultiCourse_Click, so keep the two in step.
                            ReplaceBooleanValues(ImportSpec)
                            TransferImportDataToStronglyTypedTable(ImportSpec)

                            If ChkShowPreview.Checked = True Then
                                'Only show the data, allow then to verify and press the confirm button to add to DB
                                DataGridView1.DataSource = mdt
                                DataGridView1.Visible = True
                                UpdateRowcount()
                                btnImportData.Visible = False
                                btnContinueImport.Visible = True
                                btnContinueImport.Location = New Point(138, 24)
                                ChkShowPreview.Enabled = False
                                lblImportInformation.Visible = True
                                lblImportInformation.Text = "The data has been validated successfully.  Please press the 'Finish Import' button to complete the Import."
                                lblImportInformation.ForeColor = Color.Blue
                                lblProgressBar.Text = ""
                            Else
                                'simply go ahead with inserting data into the live tables
                                'Clear table in SQL Server.
                                'BulkTransfer into Database Holding Table.
                                CopyVerifiedImportDatatoTempTable(strSourceType, strSourceDetails, GlobalVariables.SystemUserName)
                                ShowStep1HideStep2()
                            End If
                        End If

                    End If
                End If
            End If
        Catch ex As Exception
            ErrMsgbox.Show("There was a problem Importing the Data." & vbNewLine & ex.Message, ex.StackTrace)
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Finishes an enrolment import after the multi-course warning, using the spec and source saved
    ''' by btnImportData_Click. It has no Try, so errors here are not shown through ErrMsgbox. On
    ''' Cancel nothing is imported, and the warning and this button stay visible.
    ''' </summary>
    Private Sub btnNextAfterMultiCourse_Click(sender As System.Object, e As System.EventArgs) Handles btnNextAfterMultiCourse.Click
        Dim strMsg As String = "Some Enrolments are in Groups that are related to multiple Course Codes.  A Group should only belong to a single Course Code.  These enrolments may not be shown in OneGradePlus.  We recommend that your DataSource is adapted to avoid this issue." & vbNewLine & "Continue Importing?"
        If MsgBox(strMsg, MsgBoxStyle.OkCancel + MsgBoxStyle.Question) = MsgBoxResult.Ok Then
            ReplaceBooleanValues(m_ImportSpec)
            TransferImportDataToStronglyTypedTable(m_ImportSpec)

            If ChkShowPreview.Checked = True Then
                'Only show the data, allow then to verify and press the confirm button to add to DB
                DataGridView1.DataSource = mdt
                DataGridView1.Visible = True
                UpdateRowcount()
                btnImportData.Visible = False
                btnContinueImport.Visible = True
                btnContinueImport.Location = New Point(138, 24)
                ChkShowPreview.Enabled = False
                lblImportInformation.Visible = True
                lblImportInformation.Text = "The data has been validated successfully.  Please press the 'Finish Import' button to complete the Import."
                lblImportInformation.ForeColor = Color.Blue
                lblProgressBar.Text = ""
            Else
                'simply go ahead with inserting data into the live tables
                'Clear table in SQL Server.
                'BulkTransfer into Database Holding Table.
                CopyVerifiedImportDatatoTempTable(m_strImportSource, m_strImportDetails, GlobalVariables.SystemUserName)
                ShowStep1HideStep2()
            End If
            btnNextAfterMultiCourse.Visible = False
        End If
    End Sub

    Private Sub btnReturntoStep1_Click(sender As System.Object, e As System.EventArgs) Handles btnReturntoStep1.Click
        Try
            ShowStep1HideStep2()
            lblEnrolmentImportMessage.Visible = False
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Resets the form for a new import. ChkShowPreview is checked again, so each import defaults
    ''' to preview. Errors here are swallowed.
    ''' </summary>
    Private Sub ShowStep1HideStep2()
        Try
            pnlStep1.Enabled = True
            pnlStep2.Visible = False
            DataGridView1.DataSource = Nothing
            DataGridView1.Visible = False
            UpdateRowcount()
            lblImportInformation.Text = ""
            btnContinueImport.Visible = False
            btnImportData.Visible = True
            ChkShowPreview.Enabled = True
            ChkShowPreview.Checked = True
            ProgressBar1.Value = 0
            ProgressBar1.Visible = False
            lblProgressBar.Text = ""
            btnNextAfterMultiCourse.Visible = False

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Writes the previewed data. Source type and details are rebuilt from the current controls
    ''' rather than saved at validation. With no option checked, both are empty.
    ''' </summary>
    Private Sub btnContinueImport_Click(sender As System.Object, e As System.EventArgs) Handles btnContinueImport.Click
        Try
            Cursor.Current = Cursors.WaitCursor
            Dim strSourceType As String = ""
            Dim strSourceDetails As String = ""
            If rbCSV.Checked Then
                strSourceDetails = txtFilePathplusFile.Text
                strSourceType = "CSV"
            End If
            If rbSQLServer.Checked Then
                strSourceDetails = "Server:" & txtServer.Text & " Database:" & txtDatabase.Text & " DataSource:" & txtDataSource.Text
                strSourceType = "SQL"
            End If
            If rbXLS.Checked Then
                strSourceDetails = txtXLSFilePathplusFile.Text
                strSourceType = "XLS"
            End If
            CopyVerifiedImportDatatoTempTable(strSourceType, strSourceDetails, GlobalVariables.SystemUserName)
            ShowStep1HideStep2()
        Catch ex As Exception
            ErrMsgbox.Show("There was a problem Importing the Data." & vbNewLine & ex.Message, ex.StackTrace)
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub
#End Region

#Region "SHARED"
    Private Sub UpdateRowcount()
        Dim strRowCount As String = ""
        Try
            Dim intRowCount As Integer = DataGridView1.RowCount
            ' A grid with no rows leaves the label empty rather than showing "0 rows".
            If intRowCount = 1 Then
                strRowCount = intRowCount & " row"
            ElseIf intRowCount = 0 Then
                strRowCount = ""
            Else
                strRowCount = intRowCount & " rows"
            End If

        Catch ex As Exception
            strRowCount = ""
        Finally
            lblRowCount.Text = strRowCount

        End Try
    End Sub

    ''' <summary>
    ''' Copy the verified data to the Database Holding table in SQL.  
    ''' Execute SP to move the data to live tables
    ''' </summary>
    ''' <param name="strImportSource"></param>
    ''' <param name="strImportDetails">E.g filename</param>
    ''' <param name="strUserName"></param>
    ''' <remarks></remarks>
    Private Sub CopyVerifiedImportDatatoTempTable(ByVal strImportSource As String, ByVal strImportDetails As String, ByVal strUserName As String)
        'Copy the verified data to the Database Holding table in SQL.  
        'Execute SP to move the data to live tables
        Dim strTempTableName As String = ""
        Dim strDBTableName As String = ""
        ' There is no Case Else. An ImportID not listed leaves both names empty, the DELETE below
        ' then fails, and the Catch reports it, so nothing is written.
        Select Case ImportID
            Case 1 'Student
                strTempTableName = "ImportHoldingTable_Student"
                strDBTableName = "Student"
            Case 2 'Enrolment
                strTempTableName = "ImportHoldingTable_Enrolment"
                strDBTableName = "Enrolment"
            Case 3 'Quals on Entry
                strTempTableName = "ImportHoldingTable_QOE"
                strDBTableName = "Quals On Entry"
            Case 4 'Course
                strTempTableName = "ImportHoldingTable_Course"
                strDBTableName = "Course"
            Case 5 'LCVAStudent
                strTempTableName = "ImportHoldingTable_L3VAStudent"
                strDBTableName = "L3VAStudent"
            Case 6 'In Year Grades
                strTempTableName = "ImportHoldingTable_InYearGrade"
                strDBTableName = "InYearGrade"
            Case 7 'Vocational Aims
                strTempTableName = "ImportHoldingTable_KS5Aim"
                strDBTableName = "KS5Aim"
            Case 8 'KS5 Pupil Premium
                strTempTableName = "ImportHoldingTable_KS5Pup"
                strDBTableName = "KS5Pup"
            Case 14 'QOEs and Points on Entry 
                strTempTableName = "ImportHoldingTable_QOEPoints"
                strDBTableName = "Points On Entry"
            Case 15 'Staff User 
                strTempTableName = "ImportHoldingTable_StaffUser"
                strDBTableName = "Staff User"
            Case 16 'Student User 
                strTempTableName = "ImportHoldingTable_StudentUser"
                strDBTableName = "Student User"
            Case 17 'Staff Teaching Group 
                strTempTableName = "ImportHoldingTable_StaffTeachingGroup"
                strDBTableName = "StaffTeaching Group"
            Case 19 'Personal Target Grades
                strTempTableName = "ImportHoldingTable_InYearGrade_PersonalTargetGrade"
                strDBTableName = "Psnl Target Grade"
            Case 31 'Unit Data
                strTempTableName = "ImportHoldingTable_Unit"
                strDBTableName = "Unit"
            Case 32 'QualificationUnit Data
                strTempTableName = "ImportHoldingTable_QualificationUnit"
                strDBTableName = "QualificationUnit"
            Case 33 'QualificationExpiry Data
                strTempTableName = "ImportHoldingTable_ofqualCertificationEndDate"
                strDBTableName = "ofqualCertificationEndDate"
        End Select
        Try
            'Create instance of configuration database holder and attain string
            Dim newDBConfigInstance As New DBConnectionString
            Dim strDBConnectionString As String = newDBConfigInstance.DatabaseConnectionString
            Using conn As SqlConnection = New SqlConnection(strDBConnectionString)
                conn.Open()


                'Clear the Temp table 
                ProgressBar1.Value = 80
                lblProgressBar.Text = "Clearing Database Holding table for use."

                ' The holding table is emptied first so it holds only this import. Its name comes
                ' only from the fixed list above. No transaction spans this DELETE, the bulk copy
                ' and the procedure. A failure after the DELETE leaves the holding table cleared
                ' or partly filled, and the procedure is then not run.
                Using cmdClearTable As SqlCommand = New SqlCommand("DELETE FROM " & strTempTableName, conn)
                    cmdClearTable.CommandType = CommandType.Text
                    cmdClearTable.CommandTimeout = CInt(newDBConfigInstance.Timeout)
                    cmdClearTable.ExecuteNonQuery()
                End Using
                'Create a bulk copy of the data from the gridview into the Temp table
                ProgressBar1.Value = 85
                lblProgressBar.Text = "Transferring data to Database Holding table."
                ' With no column mappings, SqlBulkCopy matches columns by position. The column
                ' order of mdt_StronglyTyped must therefore match the holding table.
                Using bulkcopy As System.Data.SqlClient.SqlBulkCopy = New SqlBulkCopy(conn)
                    bulkcopy.DestinationTableName = strTempTableName
                    ProgressBar1.Value = 95
                    bulkcopy.WriteToServer(mdt_StronglyTyped)
                    ProgressBar1.Value = 95
                    lblProgressBar.Text = "Transferring Holding Table data to live tables."

                    ' The procedure name is built from the holding table. E.g. Course (ImportID 4)
                    ' runs sp_ImportHoldingTable_Course_MakeLive. MakeSQLTempDataLive opens its
                    ' own connection and reports its own errors, so they never reach the Catch
                    ' below.
                    MakeSQLTempDataLive("sp_" & strTempTableName & "_MakeLive", strImportSource, strDBTableName, strImportDetails, strUserName)
                End Using
            End Using
        Catch ex As Exception
            ErrMsgbox.Show("There was a problem Copying the Verified Data into the SQL Server holding table (" & strTempTableName & ")." & vbNewLine & ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Execute the Stored procedure in SQL Server
    ''' </summary>
    ''' <param name="spName"></param>
    ''' <remarks></remarks>
    Private Sub MakeSQLTempDataLive(ByVal spName As String, ByVal strImportSource As String, ByVal strImportName As String, ByVal strImportDetails As String, ByVal strUserName As String)
        Dim newDBConfigInstance As New DBConnectionString
        Dim strDBConnectionString As String = newDBConfigInstance.DatabaseConnectionString
        Using conn As SqlConnection = New SqlConnection(strDBConnectionString)
            conn.Open()
            Try
                'Run the SP to update the live tables.
                Using cmd As SqlCommand = New SqlCommand("EXEC " & spName & " @ImportSource, @ImportName, @ImportDetails, @UserName", conn)
                    cmd.Parameters.Add("@ImportSource", SqlDbType.VarChar)
                    cmd.Parameters("@ImportSource").Value = strImportSource
                    cmd.Parameters.Add("@ImportName", SqlDbType.VarChar)
                    cmd.Parameters("@ImportName").Value = strImportName
                    cmd.Parameters.Add("@ImportDetails", SqlDbType.VarChar)
                    cmd.Parameters("@ImportDetails").Value = strImportDetails
                    cmd.Parameters.Add("@UserName", SqlDbType.VarChar)
                    cmd.Parameters("@UserName").Value = strUserName

                    cmd.CommandType = CommandType.Text
                    cmd.CommandTimeout = CInt(newDBConfigInstance.Timeout)
                    cmd.ExecuteNonQuery()
                    ProgressBar1.Value = 100
                    lblProgressBar.Text = "Import Complete."
                    'Purpose is to get the AcademicYrIDs from mdt_Stronglytyped and use it to qualify 
                    'any of the below tables in a summary data procedure.
                    Dim lstAcYrIDs As List(Of String) = Nothing
                    ' Every later use of lstAcYrIDs is for an ID in this list: the OGP
                    ' repopulation for 1, 2 and 17, and the summary for enrolments. For any other
                    ' ImportID the list stays Nothing, so a new use for another ID needs that ID
                    ' added here.
                    If ImportID = 1 Or _
                        ImportID = 2 Or _
                        ImportID = 3 Or _
                        ImportID = 4 Or _
                        ImportID = 6 Or _
                        ImportID = 14 Or _
                        ImportID = 16 Or _
                        ImportID = 17 Or _
                        ImportID = 19 Then
                        lstAcYrIDs = GetAcademicYears()
                        'Insert comma separated list of Distinct AcademicYearIDs into Import Table
                        UpdateImportTableAcYearIDs(String.Join(",", lstAcYrIDs.ToArray()), ImportID)
                    End If
                    ' OGP tables are rebuilt once per academic year found in the import. This
                    ' happens only for these IDs and only with the licence flag set.
                    If GlobalVariables.OPLicenceOK = True Then
                        If ImportID = 1 Or _
                           ImportID = 2 Or _
                           ImportID = 17 Then
                            ' It should not even be an issue as with a file in the new reporting period, then we should only need to recreate/populate tables 
                            ' for that Academic Year, as none of the other AYids should have been affected.  
                            ' The only reason we might need to worry about other AY ids is if we had imported a past file, 
                            ' or if we had a new dataset which had updated data from previous AYs....
                            For Each strAYID In lstAcYrIDs
                                PopulateOGPTables(strAYID)
                            Next
                        End If
                    End If
                    ' This is keyed on the display name set in CopyVerifiedImportDatatoTempTable,
                    ' which only ImportID 2 gives as "Enrolment".
                    If strImportName = "Enrolment" Then
                        'If Enrolment and Current AY Boolean is true then summarise data
                        Dim int_SummaryDataBool As Integer = SQLData.GetSingleSQLIntegerValue("SELECT [VALUE] FROM SystemSettingFlag WHERE SystemSettingFlag.ID = 27")

                        ' A non-zero flag 27 means the data is summarised after an enrolment
                        ' import.
                        If int_SummaryDataBool <> 0 Then
                            lblProgressBar.Text = "Summarising Data."
                            MsgBox("The Data has been successfully transferred to the database tables." & vbNewLine & "The Imported data will be now be summarised.  This may take a few minutes.", MsgBoxStyle.Information, "Import Successful")
                            'Summarise the data from the current enrolment
                            Dim blnSuccessfulPopulation As Boolean = SummariseData(lstAcYrIDs)
                            ' On failure SummariseData has already shown its error, so only the
                            ' success message depends on the result. The latest imports are shown
                            ' either way.
                            If blnSuccessfulPopulation Then
                                MsgBox("Data Summary has completed sucessfully." & vbNewLine & "To ensure good database performance, reindex the database periodically (Home screen)", MsgBoxStyle.Information, "Summary Complete")
                            End If
                            ShowLatestImports()
                        Else
                            MsgBox("The Data has been successfully transferred to the database tables." & vbNewLine & "To ensure good database performance, reindex the database periodically (Home screen)", MsgBoxStyle.Information, "Import Successful")
                            ShowLatestImports()
                        End If

                    Else
                        MsgBox("The Data has been successfully transferred to the database tables." & vbNewLine & "To ensure good database performance, reindex the database periodically (Home screen)", MsgBoxStyle.Information, "Import Successful")
                        ShowLatestImports()
                    End If

                End Using

            Catch ex As Exception
                ErrMsgbox.Show("There was a problem executing the procedure (" & spName & ")" & vbNewLine & ex.Message, ex.StackTrace)

            End Try
        End Using

    End Sub

    ''' <summary>
    ''' Get a list of AcademicYearIDs for each row in the strongly-typed datatable
    ''' </summary>
    ''' <remarks></remarks>
    Private Function GetAcademicYears() As List(Of String)
        Dim ds As DataSet = New DataSet()
        ' A DataTable can belong to only one DataSet, so a copy is added instead of
        ' mdt_StronglyTyped itself.
        Dim dt As DataTable = mdt_StronglyTyped.Copy


        ds.Tables.Add(dt)
        ' Field(Of String) needs an AcademicYearID column of type String in mdt_StronglyTyped, and
        ' any other type throws. A null AcademicYearID appears as Nothing in the list.
        Dim AcademcYearList = (From r In ds.Tables(0) Select r.Field(Of String)("AcademicYearID")).Distinct().ToList()
        dt = Nothing
        Return AcademcYearList
    End Function

    ''' <summary>
    '''  Insert comma separated list of Distinct AcademicYearIDs into Import Table
    ''' </summary>
    ''' <param name="strAcYrs"></param>
    ''' <remarks></remarks>
    Private Sub UpdateImportTableAcYearIDs(ByVal strAcYrs As String, ByVal intImportID As Integer)
        ' Insert comma separated list of Distinct AcademicYearIDs into Import Table.
        Dim newDBConfigInstance As New DBConnectionString
        Dim strDBConnectionString As String = newDBConfigInstance.DatabaseConnectionString
        Using conn As SqlConnection = New SqlConnection(strDBConnectionString)
            conn.Open()
            ' Errors are swallowed: a failure leaves LastImportedAcYrIDs as it was, with no
            ' message.
            Try
                Using cmd As SqlCommand = New SqlCommand("UPDATE Import" & _
                                                         " SET LastImportedAcYrIDs = @AcYrs" & _
                                                         " WHERE ID = @ImportID", conn)
                    cmd.Parameters.Add("@AcYrs", SqlDbType.VarChar)
                    cmd.Parameters("@AcYrs").Value = strAcYrs
                    cmd.Parameters.Add("@ImportID", SqlDbType.Int)
                    cmd.Parameters("@ImportID").Value = intImportID
                    cmd.CommandTimeout = CInt(newDBConfigInstance.Timeout)
                    cmd.CommandType = CommandType.Text
                    cmd.ExecuteNonQuery()
                End Using

            Catch ex As Exception
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Runs sp_populate_EstActVA once per academic year on one connection. The first failure shows
    ''' an error, stops the loop so later years are not summarised, and returns False. An empty list
    ''' returns True with no call, and a Nothing list throws inside the Try and returns False.
    ''' </summary>
    Private Function SummariseData(ByVal strListAcYrIDs As List(Of String)) As Boolean
        Dim blnSuccessfulPopulation As Boolean = True
        Dim strAcYrID As String = ""
        Dim newDBConfigInstance As New DBConnectionString
        Dim strDBConnectionString As String = newDBConfigInstance.DatabaseConnectionString
        Using conn As SqlConnection = New SqlConnection(strDBConnectionString)
            conn.Open()
            Try
                Cursor.Current = Cursors.WaitCursor
                For Each strAcYrID In strListAcYrIDs
                    Using cmd As SqlCommand = New SqlCommand("EXEC sp_populate_EstActVA @AcYrID", conn)
                        cmd.Parameters.Add("@AcYrID", SqlDbType.VarChar)
                        cmd.Parameters("@AcYrID").Value = strAcYrID
                        cmd.CommandTimeout = CInt(newDBConfigInstance.Timeout)
                        cmd.CommandType = CommandType.Text
                        cmd.ExecuteNonQuery()
                    End Using
                Next
            Catch ex As Exception
                ErrMsgbox.Show("There was a problem Populating the Summary data table" & vbNewLine & ex.Message, ex.StackTrace)
                blnSuccessfulPopulation = False
            Finally
                Cursor.Current = Cursors.Default
            End Try


        End Using
        Return blnSuccessfulPopulation
    End Function

    Private Sub ReplaceBooleanValues(ByVal ImportSpec As List(Of List(Of String)))
        For col As Integer = 0 To mdt.Columns.Count - 1
            ' Columns of mdt are matched to ImportSpec entries by position, and entry (1) holds
            ' the .NET type name. ImportSpec needs at least as many entries as mdt has columns.
            If ImportSpec(col)(1) = "System.Boolean" Then
                mdt.Columns(col).ReadOnly = False
                For row As Integer = 0 To mdt.Rows.Count - 1
                    ' Blank, whitespace-only and DBNull cells (DBNull.ToString is empty) become 0
                    ' and so fall into the "0" case below. E.g. a null value ends up as "False".
                    If Len(LTrim(mdt.Rows(row)(col).ToString)) = 0 Then
                        mdt.Rows(row)(col) = 0
                    End If
                    ' Only these exact, case-sensitive values are mapped: "Y", "1" and "2" give
                    ' "True", and "N" and "0" give "False". Any other text, e.g. "y" or "Yes", is
                    ' left as it is.
                    Select Case mdt.Rows(row)(col).ToString
                        Case "Y", "1", "2"
                            mdt.Rows(row)(col) = "True"

                        Case "N", "0"
                            mdt.Rows(row)(col) = "False"

                    End Select
                Next
                ' This leaves every Boolean column read-only, whatever its setting was before.
                mdt.Columns(col).ReadOnly = True

            End If


        Next
    End Sub
#End Region
End Class
