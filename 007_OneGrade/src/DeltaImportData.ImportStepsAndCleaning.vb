
Partial Public Class DeltaImportData
    Inherits System.Windows.Forms.Form

#Region "Declarations"

#End Region

#Region "Import Data"
    ''' <summary>
    ''' Validates the chosen source against the spec for ImportID, cleans mdt and removes
    ''' duplicates, then either shows a preview or loads the data straight away. Each failed check
    ''' shows its rows in the grid and stops there.
    ''' </summary>
    Private Sub btnImportData_Click(sender As Object, e As EventArgs) Handles btnImportData.Click

        Try

            Cursor.Current = Cursors.WaitCursor

            Dim objSpec As New ImportSpecification
            Dim ImportSpec As List(Of List(Of String)) = Nothing

            'Get the appropriate Import Spec
            Select Case ImportID
                Case Is = ImportFiles.ImportTypes.ImportCurriculumDelta
                    ImportSpec = objSpec.DeltaStudentValueImportColumnList
                Case Is = ImportFiles.ImportTypes.ImportCurriculumDeltaCourses
                    ImportSpec = objSpec.DeltaEnrolmentInformationImportColumnList
                Case Is = ImportFiles.ImportTypes.ImportCurriculumDeltaInterventions
                    ImportSpec = objSpec.DeltaStudentInterventionImportColumnList
                Case Is = ImportFiles.ImportTypes.ImportCurriculumDeltaLearning
                    ImportSpec = objSpec.DeltaStudentInformationFlagImportColumnList
            End Select

            With Me

                'Student Value Import : The import date must now be entered.
                Select Case ImportID

                    Case Is = ImportFiles.ImportTypes.ImportCurriculumDelta

                        ' Checked reflects the picker's own check box; an unticked box means no
                        ' date was chosen, even though Value always holds a date. Exit Sub still
                        ' runs the Finally, so the cursor is reset.
                        If String.IsNullOrWhiteSpace(.txtDate.Value.ToString) Or .txtDate.Checked = False Then
                            MsgBox("An Import Date must be selected.", MsgBoxStyle.Information, GlobalVariables.ApplicationName)
                            Exit Sub
                        End If

                    Case Else

                End Select


                Dim strImportSource As String = ""
                Dim strImportDetails As String = ""

                ' This is the highest zero-based column index; for example, a 12-entry spec gives
                ' 11. ImportSpec is set only for ImportIDs 27 to 30 above. For any other ID it is
                ' Nothing, and this line throws into the outer Catch.
                Dim intColumnCount As Integer = ImportSpec.Count - 1

                ' DataSource must be cleared before Rows.Clear, which throws on a bound grid.
                .DataGridView1.DataSource = Nothing
                .DataGridView1.Rows.Clear()


                .DataGridView1.RowHeadersWidth = 25
                .DataGridView1.RowsDefaultCellStyle.BackColor = Color.White
                .DataGridView1.AlternatingRowsDefaultCellStyle.BackColor = Color.Azure
                .DataGridView1.GridColor = Color.LightGray

                .UpdateRowcount()

                .ProgressBar1.Value = 0
                .ProgressBar1.Visible = True

                Dim blnDoNotProceed As Boolean = False
                Dim dtImportData As DataTable = Nothing
                Dim dtWrongColumnCount As DataTable = Nothing
                Dim blnWrongColumnCount As Boolean = False

                If .rbCSV.Checked Then
                    Dim strAC As String = ""
                    ' For ImportID 13 the file is read first and its rows are checked against the
                    ' spec afterwards. Every other ID checks the column count before reading. This
                    ' branch sets no import source or details.
                    If ImportID = 13 Then
                        strAC = " for " & CStr(.cboAcademicYearIDcsv.SelectedValue)
                    End If

                    If MsgBox("You are about to import data from " & .txtFilePathplusFile.Text & strAC & ".  Continue?", MsgBoxStyle.OkCancel + MsgBoxStyle.Question, "Confirm Import") = MsgBoxResult.Ok Then

                        'Import Student Data pupil data
                        If ImportID = 13 Then
                            dtImportData = ReadCSVFile_KS5Pup(.txtFilePathplusFile.Text, CStr(.cboAcademicYearIDcsv.SelectedValue), ImportSpec)
                            dtWrongColumnCount = CheckNumColumnsCSV_KS5Pup(dtImportData, ImportSpec)

                            If dtWrongColumnCount.Rows.Count > 0 Then
                                blnWrongColumnCount = True
                                .DataGridView1.DataSource = dtWrongColumnCount
                                .DataGridView1.Visible = True
                                .UpdateRowcount()

                                .lblImportInformation.Visible = True
                                .lblImportInformation.Text = "The number of Columns in the selected datasource is incorrect or the datasource rows are not correct.  Please see below for details."
                                .lblImportInformation.ForeColor = Color.DarkRed

                            End If
                        Else
                            dtWrongColumnCount = CheckNumColumnsCSV(.txtFilePathplusFile.Text, intColumnCount)

                            If dtWrongColumnCount.Rows.Count > 0 Then
                                blnWrongColumnCount = True
                                .DataGridView1.DataSource = dtWrongColumnCount
                                .DataGridView1.Visible = True
                                .UpdateRowcount()

                                .lblImportInformation.Visible = True
                                .lblImportInformation.Text = "The number of Columns in the selected datasource is incorrect or the datasource rows are not correct.  Please see below for details."
                                .lblImportInformation.ForeColor = Color.DarkRed

                            Else

                                dtImportData = ReadCSVFile(.txtFilePathplusFile.Text, CStr(.cboAcademicYearIDcsv.SelectedValue), ImportSpec)

                                strImportDetails = .txtFilePathplusFile.Text
                                strImportSource = "CSV"

                            End If
                        End If
                    Else
                        blnDoNotProceed = True
                    End If

                End If

                If rbSQLServer.Checked Then
                    If MsgBox("You are about to import data from " & .txtDataSource.Text & " from Database " & .txtDatabase.Text & " on Server " & .txtServer.Text & ".  Continue?", MsgBoxStyle.OkCancel + MsgBoxStyle.Question, "Confirm Import") = MsgBoxResult.Ok Then
                        dtWrongColumnCount = CheckNumColumnsSQL(SQLConnectionString, .txtDataSource.Text, intColumnCount)

                        If dtWrongColumnCount.Rows.Count > 0 Then
                            blnWrongColumnCount = True
                            .DataGridView1.DataSource = dtWrongColumnCount
                            .DataGridView1.Visible = True
                            .UpdateRowcount()

                            .lblImportInformation.Visible = True
                            .lblImportInformation.Text = "The number of Columns in the selected datasource is incorrect or the datasource rows are not correct.  Please see below for details."
                            .lblImportInformation.ForeColor = Color.DarkRed

                        Else

                            dtImportData = ReadSQLDataSource(SQLConnectionString, .txtDataSource.Text, ImportSpec)

                            ' This details format must match the one btnContinueImport_Click
                            ' rebuilds from the same controls after a preview.
                            strImportDetails = "Server:" & .txtServer.Text & " Database:" & .txtDatabase.Text & " DataSource:" & .txtDataSource.Text
                            strImportSource = "SQL"
                        End If

                    Else
                        blnDoNotProceed = True
                    End If
                End If

                ' Nothing below runs when the column check failed, the user cancelled, or no
                ' source was read. If neither radio button is checked, dtImportData stays Nothing
                ' and the click does nothing more.
                If blnWrongColumnCount = False And blnDoNotProceed = False And IsNothing(dtImportData) = False Then
                    ' mdt is a separate copy. The field check below reads dtImportData, while
                    ' every cleaning step from here on changes mdt only.
                    mdt = dtImportData.Copy

                    'Identify the fields in the spreadsheet that have Date errors etc.
                    Dim dt As DataTable
                    dt = IdentifyDataFieldErrors(dtImportData, ImportSpec)

                    If dt.Rows.Count > 0 Then 'data errors have been discovered
                        .DataGridView1.DataSource = dt
                        .DataGridView1.Visible = True
                        .UpdateRowcount()
                        'Set the tooltip for the grid
                        SetUpDataGridViewTooltip()

                        .lblImportInformation.Visible = True
                        .lblImportInformation.Text = "One or more of the data fields holds invalid data or required fields are empty.  These are highlighted in red.  Hover mouse / left click for more information about each field.  Please see below for details."
                        .lblImportInformation.ForeColor = Color.DarkRed
                    Else
                        'No errors have been discovered so go to the next stage of data manipulation

                        'Remove the time from dates e.g. 12/05/2013 18:00 becomes 12/05/2013
                        RemoveTimeFromDate(ImportSpec)

                        'Replace empty strings with nulls prior to changing Booleans to Bit values.
                        ReplaceEmptyStringWithNulls(ImportSpec)

                        'Trim all String values to avoid END \t and other formatting issues.
                        TrimStrings(ImportSpec)

                        'EnrolmentRecord Import : ReplaceNullCourseCodeWithna
                        If ImportID = ImportFiles.ImportTypes.ImportCurriculumDeltaCourses Or ImportID = ImportFiles.ImportTypes.ImportCurriculumDeltaInterventions Then
                            ' These two steps run only for ImportIDs 28 and 29. They come after
                            ' the null and trim steps, so blanks already turned into DBNull or ""
                            ' are still caught.
                            ReplaceNullCourseCodeWithna(ImportSpec)
                            ReplaceNullCompletionIDWith1(ImportSpec)
                        End If

                        ' Student Value import only:
                        '   If the number of Academic years is > 1, then throw an error message
                        '   If the AY in the imported data is different to the selected AY in the Form, then throw an error message

                        Dim blnContinue As Boolean = True
                        If ImportID = ImportFiles.ImportTypes.ImportCurriculumDelta Then
                            ' The years are read from mdt after cleaning, so values are trimmed
                            ' before they are compared with txtImportDateAcYr.
                            Dim ayList As List(Of String) = GetEnrolmentAcademicYears()
                            Dim strMsgs As String = ""
                            If ayList.Count > 1 Then
                                blnContinue = False
                                strMsgs = strMsgs & "Data in the Student Values import must be for a single Academic Year." & vbNewLine
                            End If
                            ' Only the first distinct year, in row order, is compared with the
                            ' form's year. This check runs even when the single-year check has
                            ' failed, so both messages can appear together. With no rows the list
                            ' is empty and this index throws; a null first year throws on
                            ' ToString. Either way the outer Catch reports it.
                            If ayList(0).ToString <> .txtImportDateAcYr.Text Then
                                blnContinue = False
                                strMsgs = strMsgs & "The Academic Year in the Import data does not match the Academic Year selected for the Student Values Import."

                            End If

                            If blnContinue = False Then
                                MsgBox(strMsgs, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Delta Student Values Import Problem")
                                ' Exit Sub inside the Try still runs the Finally, which resets the
                                ' cursor.
                                Exit Sub
                            End If
                        End If


                        'Remove duplicates from import datasource. Get the List of duplicated rows
                        Dim dtDuplicates As DataTable = Nothing
                        dtDuplicates = GetTableDuplicates(mdt, ImportID)
                        ' Both operands of And are evaluated, so DeDuplicateImportData runs even
                        ' when no duplicates were found. The duplicate grid is shown only when
                        ' duplicates exist and de-duplication reports False.
                        If dtDuplicates.Rows.Count > 0 And DeDuplicateImportData(dtDuplicates, ImportID) = False Then
                            .DataGridView1.DataSource = dtDuplicates
                            .DataGridView1.Visible = True
                            .UpdateRowcount()

                            .lblImportInformation.Visible = True
                            .lblImportInformation.Text = "There are duplicated records in the datasource.  Please see below for details."
                            .lblImportInformation.ForeColor = Color.DarkRed

                        Else
                            'No duplicates, to proceed

                            'Convert Boolean values to Bit values as these import as string.
                            ReplaceBooleanValues(ImportSpec)

                            'Transfer data from datatable to a strongly typed datatable before going to next stage of data manipulation
                            TransferImportDataToStronglyTypedTable(ImportSpec)

                            ' The preview shows mdt, but the later bulk copy sends
                            ' mdt_StronglyTyped, which is already built at this point. Neither
                            ' table may change before Finish Import is pressed.
                            If .ChkShowPreview.Checked Then   'This is a checkbox to show a preview of the data before the user commits to the data transfer.
                                .DataGridView1.DataSource = mdt
                                .DataGridView1.Visible = True
                                .UpdateRowcount()

                                .btnImportData.Visible = False
                                .btnContinueImport.Visible = True
                                .btnContinueImport.Location = New Point(138, 24)
                                ' The preview choice stays locked until ShowStep1HideStep2
                                ' re-enables the box and ticks it again.
                                .ChkShowPreview.Enabled = False

                                .lblImportInformation.Visible = True
                                .lblImportInformation.Text = "The data has been validated successfully.  Please press the 'Finish Import' button to complete the Import."
                                .lblImportInformation.ForeColor = Color.Blue
                                .lblProgressBar.Text = ""
                            Else
                                'Data correct : Copy the verified import data to a temporary table for manipulation before the final live table is updated.
                                CopyVerifiedImportDatatoTempTable(strImportSource, strImportDetails, GlobalVariables.SystemUserName)

                                'Return to Step One
                                ShowStep1HideStep2()
                            End If


                        End If   'Delta dups
                    End If

                End If    'Standard Import errors and/or exit

            End With

        Catch ex As Exception
            ErrMsgbox.Show("There was a problem Importing the Data." & vbNewLine & ex.Message, ex.StackTrace)
        Finally
            Cursor.Current = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' Returns the distinct AcademicYearID values from mdt in order of first appearance. A null
    ''' value comes back as Nothing and counts as its own year.
    ''' </summary>
    Private Function GetEnrolmentAcademicYears() As List(Of String)
        Dim ds As New DataSet
        ' Copying lets the table be added to the new DataSet whatever DataSet mdt itself belongs
        ' to, since a DataTable can belong to only one.
        Dim dt As DataTable = mdt.Copy
        ds.Tables.Add(dt)

        Dim myEnumerableRowCollection As EnumerableRowCollection(Of DataRow) = ds.Tables(0).AsEnumerable()
        Dim AYs As List(Of String) = (From r In myEnumerableRowCollection
                                      Select r.Field(Of String)("AcademicYearID")).Distinct.ToList

        dt = Nothing
        Return AYs

    End Function

    Private Sub btnReturntoStep1_Click(sender As Object, e As EventArgs) Handles btnReturntoStep1.Click
        Try

            ShowStep1HideStep2()

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Errors here are caught and ignored. Re-ticking the preview box makes preview the default for
    ''' the next import.
    ''' </summary>
    Private Sub ShowStep1HideStep2()
        Try
            With Me
                .pnlStep1.Enabled = True
                .pnlStep2.Visible = False
                .DataGridView1.DataSource = Nothing
                .DataGridView1.Visible = False
                .UpdateRowcount()
                .lblImportInformation.Text = ""
                .btnContinueImport.Visible = False
                .btnImportData.Visible = True
                .ChkShowPreview.Enabled = True
                .ChkShowPreview.Checked = True
                .ProgressBar1.Value = 0
                .ProgressBar1.Visible = False
                .lblProgressBar.Text = ""
            End With
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Source and details are rebuilt from the Step 1 controls at click time, in the same format
    ''' btnImportData_Click uses.
    ''' </summary>
    Private Sub btnContinueImport_Click(sender As Object, e As EventArgs) Handles btnContinueImport.Click

        Try

            Cursor.Current = Cursors.WaitCursor

            Dim strImportSource As String = ""
            Dim strImportDetails As String = ""

            With Me
                If rbCSV.Checked Then
                    strImportDetails = .txtFilePathplusFile.Text
                    strImportSource = "CSV"
                End If

                If rbSQLServer.Checked Then
                    strImportDetails = "Server:" & .txtServer.Text & " Database:" & .txtDatabase.Text & " DataSource:" & .txtDataSource.Text
                    strImportSource = "SQL"
                End If

                'Data correct : Copy the verified import data to a temporary table for manipulation before the final live table is updated.
                CopyVerifiedImportDatatoTempTable(strImportSource, strImportDetails, GlobalVariables.SystemUserName)


                'Return to Step One
                ShowStep1HideStep2()

            End With

        Catch ex As Exception
            ErrMsgbox.Show("There was a problem Importing the Data." & vbNewLine & ex.Message, ex.StackTrace)
        Finally
            Cursor.Current = Cursors.Default
        End Try

    End Sub


    ''' <summary>
    ''' A count of 0 leaves the label blank rather than showing "0 rows".
    ''' </summary>
    Private Sub UpdateRowcount()
        Dim rowCount As Integer
        Dim rowText As String = ""

        Try

            rowCount = DataGridView1.RowCount

            If rowCount = 1 Then
                rowText = rowCount & " row"
            ElseIf rowCount = 0 Then
                rowText = ""
            Else
                rowText = rowCount & " rows"

            End If

        Catch ex As Exception
            rowText = ""
        Finally
            lblRowCount.Text = rowText
        End Try

    End Sub

    ''' <summary>
    ''' Maps ImportIDs 27 to 30 to a holding table and an audit name. The table name goes into the
    ''' DELETE text without parameters, so it must only ever come from this fixed list. For any
    ''' other ID spName stays empty and the DELETE fails into the Catch below. Errors are shown here
    ''' and not rethrown, so callers go on to return to Step 1 either way.
    ''' </summary>
    Private Sub CopyVerifiedImportDatatoTempTable(ByVal strImportSource As String, ByVal strImportDetails As String, ByVal strUserName As String)
        Dim spName As String = ""
        Dim strImportName As String = ""
        Select Case ImportID
            Case Is = ImportFiles.ImportTypes.ImportCurriculumDelta
                spName = "ImportHoldingTable_DeltaStudentValue"
                strImportName = "Delta St Value"
            Case Is = ImportFiles.ImportTypes.ImportCurriculumDeltaCourses
                spName = "ImportHoldingTable_DeltaEnrolmentInformation"
                strImportName = "Delta Enrol Info"
            Case Is = ImportFiles.ImportTypes.ImportCurriculumDeltaInterventions
                spName = "ImportHoldingTable_DeltaStudentIntervention"
                strImportName = "Delta St Interventn"
            Case Is = ImportFiles.ImportTypes.ImportCurriculumDeltaLearning
                spName = "ImportHoldingTable_DeltaStudentInformationFlag"
                strImportName = "Delta St Info Flag"
        End Select

        Try

            'Have to clear the holding table before the copy, else the append in the Import stored procedure does not work.

            Dim dBCS As New DBConnectionString
            Dim conString As String = dBCS.DatabaseConnectionString

            'Using SQL Bulk copy to put the Import data into the SQL Server Holding table (rather than SQL Data Adapter, which is inefficient)
            ' Ref: https://www.mssqltips.com/sqlservertutorial/314/how-to-transfer-large-volumes-of-data-using-sql-server-bulk-copy/
            Using con As SqlClient.SqlConnection = New SqlClient.SqlConnection(conString)

                con.Open()

                ProgressBar1.Value = 80
                lblProgressBar.Text = "Clearing Database Holding table for use."

                ' Create a new instance of the SqlCommand object.
                Using command As New SqlClient.SqlCommand("DELETE FROM " & spName, con)
                    command.CommandType = CommandType.Text
                    command.CommandTimeout = CInt(dBCS.Timeout)

                    ' Execute the command.
                    command.ExecuteNonQuery()

                End Using

                ProgressBar1.Value = 85

                lblProgressBar.Text = "Transferring data to Database Holding table."
                'Transfer the prepared data in the datatable to the SQL Server table (in bulk)
                Using bulk As SqlClient.SqlBulkCopy = New SqlClient.SqlBulkCopy(con)
                    ' With no ColumnMappings, SqlBulkCopy matches columns by position, so
                    ' mdt_StronglyTyped must list its columns in the holding table's order. Its
                    ' BulkCopyTimeout stays at the 30 second default, since dBCS.Timeout is
                    ' applied only to the SqlCommand objects.
                    bulk.DestinationTableName = spName
                    ProgressBar1.Value = 95
                    ' WriteToServer finishes before the make-live procedure runs, so that
                    ' procedure sees every copied row.
                    bulk.WriteToServer(mdt_StronglyTyped)

                    ProgressBar1.Value = 95
                    ' The procedure name is built from the holding table name; for example,
                    ' ImportHoldingTable_DeltaStudentValue gives
                    ' sp_ImportHoldingTable_DeltaStudentValue_MakeLive.
                    lblProgressBar.Text = "Transferring Holding Table data to live tables."

                    'Get the chosen data from the Holding table to the live tables and update the ImportAudit tables.
                    MakeSQLTempDataLive("sp_" & spName & "_MakeLive", strImportSource, strImportName, strImportDetails, strUserName)

                End Using  'SQL Bulk Copy End

            End Using

        Catch ex As Exception
            ErrMsgbox.Show("There was a problem Copying the Verified Data into the SQL Server holding table (" & spName & ")." & vbNewLine & ex.Message, ex.StackTrace)

        End Try
    End Sub

    ''' <summary>
    ''' Runs the make-live procedure on its own connection. Its errors are caught here, so
    ''' CopyVerifiedImportDatatoTempTable's Catch does not see them. A failure to open the
    ''' connection is outside the Try and does propagate to the caller.
    ''' </summary>
    Private Sub MakeSQLTempDataLive(ByVal spName As String, ByVal strImportSource As String, ByVal strImportName As String, ByVal strImportDetails As String, ByVal strUserName As String)


        Dim dBCS As New DBConnectionString
        Dim conString As String = dBCS.DatabaseConnectionString

        Using con As SqlClient.SqlConnection = New SqlClient.SqlConnection(conString)

            con.Open()

            Try

                'Copy the data from the holding table to the Live tables
                Using command As New SqlClient.SqlCommand("EXEC " & spName & " @ImportSource, @ImportName, @ImportDetails, @UserName", con)
                    command.Parameters.Add("@ImportSource", SqlDbType.VarChar)
                    command.Parameters("@ImportSource").Value = strImportSource
                    command.Parameters.Add("@ImportName", SqlDbType.VarChar)
                    command.Parameters("@ImportName").Value = strImportName
                    command.Parameters.Add("@ImportDetails", SqlDbType.VarChar)
                    command.Parameters("@ImportDetails").Value = strImportDetails
                    command.Parameters.Add("@UserName", SqlDbType.VarChar)
                    command.Parameters("@UserName").Value = strUserName
                    command.CommandType = CommandType.Text
                    command.CommandTimeout = CInt(dBCS.Timeout)
                    ' Execute the command.
                    command.ExecuteNonQuery()

                    ProgressBar1.Value = 100
                    lblProgressBar.Text = "Import Complete."

                    ' Only the Student Value import records its academic years and builds
                    ' summaries. Other imports finish after the make-live procedure.
                    If ImportID = ImportFiles.ImportTypes.ImportCurriculumDelta Then
                        'update Import table with the Import AY IDs
                        Dim ImportAcYrIDs As List(Of String) = GetAcademicYears()
                        ' The distinct years from mdt_StronglyTyped are joined with commas; for
                        ' example, years A and B are stored as "A,B".
                        UpdateImportTableAcYearIDs(String.Join(",", ImportAcYrIDs.ToArray), ImportID)

                        lblProgressBar.Text = "Summarising Data."
                        ' The summary procedures take the year and week from the form's text
                        ' boxes, which the earlier check ties to the single year in the data. The
                        ' success message appears only when all summary steps ran; on failure
                        ' SummariseDelta has already shown the error.
                        If SummariseDelta(ImportAcYrIDs) Then
                            MsgBox("The Data has been successfully transferred to the database tables and summarised." & vbNewLine & "To ensure good database performance, reindex the database periodically (Home screen)", MsgBoxStyle.Information, "Summary Complete")
                        End If
                    Else
                        MsgBox("The Data has been successfully transferred to the database table." & vbNewLine & "To ensure good database performance, reindex the database periodically (Home screen)", MsgBoxStyle.Information, "Summary Complete")
                    End If

                    ShowLatestImports()

                End Using

            Catch ex As Exception
                ErrMsgbox.Show("There was a problem executing the procedure (" & spName & ")" & vbNewLine & ex.Message, ex.StackTrace)

            End Try

        End Using
    End Sub

    Private Function GetAcademicYears() As List(Of String)
        Dim ds As New DataSet
        Dim dt As DataTable = mdt_StronglyTyped.Copy
        ds.Tables.Add(dt)

        Dim myEnumerableRowCollection As EnumerableRowCollection(Of DataRow) = ds.Tables(0).AsEnumerable()
        Dim AYs As List(Of String) = (From r In myEnumerableRowCollection
                                      Select r.Field(Of String)("AcademicYearID")).Distinct.ToList

        dt = Nothing
        Return AYs

    End Function

    ''' <summary>
    ''' Any failure of the UPDATE is ignored, so summarising still goes ahead. A failure to open the
    ''' connection is outside the Try and reaches the caller's Catch.
    ''' </summary>
    Private Sub UpdateImportTableAcYearIDs(ByVal strAcYrs As String, ByVal intImportID As Integer)
        Dim dBCS As New DBConnectionString
        Dim conString As String = dBCS.DatabaseConnectionString
        Using con As SqlClient.SqlConnection = New SqlClient.SqlConnection(conString)
            con.Open()

            Try

                Using command As New SqlClient.SqlCommand("UPDATE Import SET LastImportedAcYrIDs = @AcYrs WHERE ID = @ID", con)
                    command.Parameters.Add("@AcYrs", SqlDbType.VarChar)
                    command.Parameters("@AcYrs").Value = strAcYrs
                    command.Parameters.Add("@ID", SqlDbType.Int)
                    command.Parameters("@ID").Value = intImportID
                    command.CommandTimeout = CInt(dBCS.Timeout)
                    command.CommandType = CommandType.Text
                    command.ExecuteNonQuery()
                End Using
            Catch
            End Try
        End Using

    End Sub

    ''' <summary>
    ''' Reindexes, then runs the three summary procedures in order on one connection. A failure
    ''' stops the remaining steps, and nothing here undoes the earlier ones. strProcName names the
    ''' step that failed and is empty if the reindex itself failed. Returns False only when a step
    ''' threw.
    ''' </summary>
    Private Function SummariseDelta(ByVal strListAcYrIDs As List(Of String)) As Boolean

        Dim blnSuccess As Boolean = True
        Dim strProcName As String = ""

        Dim dBCS As New DBConnectionString
        Dim conString As String = dBCS.DatabaseConnectionString

        Using con As SqlClient.SqlConnection = New SqlClient.SqlConnection(conString)
            con.Open()

            Try
                Cursor.Current = Cursors.WaitCursor

                'Re-index the Database for performance
                SQLData.ReIndexDatabase()

                strProcName = "sp_WebPlus_Delta_Student_Stat_Populate"
                Using command As New SqlClient.SqlCommand("EXEC sp_WebPlus_Delta_Student_Stat_Populate @AcYr, @WeekNo", con)
                    command.Parameters.Add("@AcYr", SqlDbType.VarChar)
                    command.Parameters("@AcYr").Value = txtImportDateAcYr.Text
                    command.Parameters.Add("@WeekNo", SqlDbType.VarChar)
                    command.Parameters("@WeekNo").Value = txtImportDateWeekNo.Text
                    command.CommandTimeout = CInt(dBCS.Timeout)
                    command.CommandType = CommandType.Text
                    command.ExecuteNonQuery()
                End Using

                strProcName = "sp_WebPlus_Delta_Student_Stat_Populate_Gaps"
                Using command As New SqlClient.SqlCommand("EXEC sp_WebPlus_Delta_Student_Stat_Populate_Gaps @AcYr", con)
                    command.Parameters.Add("@AcYr", SqlDbType.VarChar)
                    command.Parameters("@AcYr").Value = txtImportDateAcYr.Text
                    command.CommandTimeout = CInt(dBCS.Timeout)
                    command.CommandType = CommandType.Text
                    command.ExecuteNonQuery()
                End Using

                strProcName = "sp_WebPlus_Delta_Student_Score_Populate"
                Using command As New SqlClient.SqlCommand("EXEC sp_WebPlus_Delta_Student_Score_Populate @AcYr, @WeekNo", con)
                    command.Parameters.Add("@AcYr", SqlDbType.VarChar)
                    command.Parameters("@AcYr").Value = txtImportDateAcYr.Text
                    command.Parameters.Add("@WeekNo", SqlDbType.VarChar)
                    command.Parameters("@WeekNo").Value = txtImportDateWeekNo.Text
                    command.CommandTimeout = CInt(dBCS.Timeout)
                    command.CommandType = CommandType.Text
                    command.ExecuteNonQuery()
                End Using


            Catch ex As Exception
                ErrMsgbox.Show("There was a problem Populating the Delta Summary data table" & vbNewLine & strProcName & vbNewLine & ex.Message, ex.StackTrace)
                blnSuccess = False

            Finally
                Cursor.Current = Cursors.Default
            End Try

        End Using

        Return blnSuccess

    End Function

#End Region

#Region "Utilities"
    ''' <summary>
    ''' Like the other utilities below, this matches mdt columns to ImportSpec by position. Entry
    ''' (0) is the column name and entry (1) the .NET type name. The spec must have at least as many
    ''' entries as mdt has columns, in the same order.
    ''' </summary>
    Private Sub ReplaceBooleanValues(ByVal ImportSpec As List(Of List(Of String)))

        'Replace Boolean values with Bit values for the Database (inc. Null values)

        ' Convert any Boolean datatypes from string to Bit values
        For intCol As Integer = 0 To mdt.Columns.Count - 1
            If ImportSpec(intCol)(1) = "System.Boolean" Then
                ' Columns are kept ReadOnly between steps. Each utility unlocks a column only
                ' while writing to it and locks it again afterwards, so any new step that writes
                ' to mdt must do the same.
                mdt.Columns(intCol).ReadOnly = False

                For a = 0 To mdt.Rows.Count - 1
                    ' Ensure that Null Booleans are stored as 0
                    If Len(LTrim(mdt.Rows(a)(intCol).ToString)) = 0 Then
                        mdt.Rows(a)(intCol) = 0
                    End If

                    ' After the blank check, blanks read "0" and so become "False". Only the
                    ' exact, case-sensitive values Y, 1 and 2 become "True", and N and 0 become
                    ' "False". Any other text, such as "y" or "Yes", is left as it is.
                    Select Case mdt.Rows(a)(intCol).ToString
                        Case "Y", "1", "2"
                            mdt.Rows(a)(intCol) = "True"
                        Case "N", "0"  'only false if different from the above
                            mdt.Rows(a)(intCol) = "False"
                    End Select

                Next

                mdt.Columns(intCol).ReadOnly = True

            End If
        Next
    End Sub

    Private Sub RemoveTimeFromDate(ByVal ImportSpec As List(Of List(Of String)))

        'As Microsoft Access saves the Date format as a String e.g. "12/05/2013 18:00", this needs to be converted to Date for SQL Server.
        'Remove the time from dates e.g. 12/05/2013 18:00 becomes 12/05/2013 so that the date is an exact match with the System Date
        'This is to normalise the DateFrom fields for a programatically set start date, using GetDate in the SQL Server database

        For intCol As Integer = 0 To mdt.Columns.Count - 1
            If ImportSpec(intCol)(1) = "System.DateTime" Then
                mdt.Columns(intCol).ReadOnly = False

                For intRow As Integer = 0 To mdt.Rows.Count - 1
                    Dim strTrimmedDate As String = ""

                    'Remove the time from dates e.g. 12/05/2013 18:00 becomes 12/05/2013
                    If InStr(Trim(mdt.Rows(intRow)(intCol).ToString), " ") > 0 Then
                        ' InStr is 1-based, so the length passed to Substring is the space's
                        ' position and keeps the space itself. For example, "12/05/2013 18:00"
                        ' gives InStr 11 and Substring "12/05/2013 ", which becomes "12/05/2013"
                        ' after Trim.
                        strTrimmedDate = LTrim(Trim(mdt.Rows(intRow)(intCol).ToString).Substring(0, InStr(Trim(mdt.Rows(intRow)(intCol).ToString), " ")))

                        mdt.Rows(intRow)(intCol) = Trim(strTrimmedDate)
                    End If

                    ' This runs after the time is cut, so a value left empty by the cut is nulled
                    ' as well. A DBNull already present reads as empty and is simply written
                    ' again.
                    If Len(LTrim(mdt.Rows(intRow)(intCol).ToString)) = 0 Then
                        'convert empty string to null, as empty strings are not valid DateTime (and are also not allowed in the SQL Server).
                        mdt.Columns(intCol).AllowDBNull = True
                        mdt.Rows(intRow)(intCol) = DBNull.Value
                    End If
                Next

                mdt.Columns(intCol).ReadOnly = True

            End If
        Next

    End Sub

    Private Sub ReplaceEmptyStringWithNulls(ByVal ImportSpec As List(Of List(Of String)))

        'Replace empty strings with nulls for the database (excepting NVarchar fields)

        For intCol As Integer = 0 To mdt.Columns.Count - 1
            ' Only non-String columns are nulled; blank String values stay as strings. Blank
            ' includes values made of spaces only, since LTrim strips leading spaces.
            If ImportSpec(intCol)(1) <> "System.String" Then
                mdt.Columns(intCol).ReadOnly = False

                For intRow As Integer = 0 To mdt.Rows.Count - 1
                    'convert empty strings to null, as empty strings are not allowed in the SQL Server database.
                    If Len(LTrim(mdt.Rows(intRow)(intCol).ToString)) = 0 Then
                        mdt.Columns(intCol).AllowDBNull = True
                        mdt.Rows(intRow)(intCol) = DBNull.Value
                    End If
                Next

                mdt.Columns(intCol).ReadOnly = True

            End If
        Next
    End Sub

    Private Sub ReplaceNullCourseCodeWithna(ByVal ImportSpec As List(Of List(Of String)))

        'Replace Null Course Codes with n/a, as the Course Code is not required in the SIMs or PASS exports, but is required as part of the composite key for CTF Courses
        'This is so that CTF Course Candidates are not deleted in the Summary Process as a result of having a null Course Code

        For intCol As Integer = 0 To mdt.Columns.Count - 1
            If ImportSpec(intCol)(0) = "CourseCode" Then
                mdt.Columns(intCol).ReadOnly = False

                For intRow As Integer = 0 To mdt.Rows.Count - 1
                    'convert empty strings to n/a for CourseCode, as empty strings are not allowed in the SQL Server database.
                    If Len(LTrim(mdt.Rows(intRow)(intCol).ToString)) = 0 Then

                        ' Blank, space-only and DBNull values all read as empty here, because this
                        ' runs after ReplaceEmptyStringWithNulls and TrimStrings. The match on
                        ' "CourseCode" above is exact, so a spec entry with different casing is
                        ' not touched.
                        mdt.Rows(intRow)(intCol) = "n/a"
                    End If
                Next

                mdt.Columns(intCol).ReadOnly = True

            End If
        Next
    End Sub

    Private Sub TrimStrings(ByVal ImportSpec As List(Of List(Of String)))

        'Trim all String datatypes to avoid issues with trailing \t etc.

        For intCol As Integer = 0 To mdt.Columns.Count - 1
            If ImportSpec(intCol)(1) = "System.String" Then
                mdt.Columns(intCol).ReadOnly = False

                For intRow As Integer = 0 To mdt.Rows.Count - 1
                    ' DBNull.ToString is empty, so any null in a String column becomes "" here.
                    ' Only nulls in non-String columns survive this step.
                    mdt.Rows(intRow)(intCol) = Trim(mdt.Rows(intRow)(intCol).ToString)
                Next

                mdt.Columns(intCol).ReadOnly = True

            End If
        Next
    End Sub

    Private Sub ReplaceNullCompletionIDWith1(ByVal ImportSpec As List(Of List(Of String)))

        'Replace Null Completion IDs with '1' (not complete), to ensure that there is always a valid Enrolment record.

        For intCol As Integer = 0 To mdt.Columns.Count - 1
            If ImportSpec(intCol)(0) = "CompletionID" Then
                mdt.Columns(intCol).ReadOnly = False

                For intRow As Integer = 0 To mdt.Rows.Count - 1
                    'convert empty strings to 1 for CompletionID.
                    If Len(LTrim(mdt.Rows(intRow)(intCol).ToString)) = 0 Then

                        ' A DBNull left by ReplaceEmptyStringWithNulls also reads as empty, so
                        ' nulled CompletionIDs get 1 as well.
                        mdt.Rows(intRow)(intCol) = 1
                    End If
                Next

                mdt.Columns(intCol).ReadOnly = True

            End If
        Next
    End Sub

#End Region

End Class
