' Moves imported rows from the untyped table mdt into SQL Server as the second step of an import
' form. The rows first get cell clean-ups and are rebuilt into mdt_StronglyTyped, whose column
' types come from the import spec. That table is either previewed in DataGridView1 until
' btnContinueImport is pressed, or sent on at once. CopyVerifiedImportDatatoTempTable picks a
' holding table from ImportID, empties it and bulk-copies the rows into it. MakeSQLTempDataLive
' then runs the matching stored procedure, records the academic years and may populate further
' tables or run the summary. Grid helpers show "(!)" cell alerts as tooltips and offer a
' right-click Copy.
Imports System.ComponentModel
Imports System.Data.SqlClient
Partial Public Class EngMatImportData
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs only after the user accepts the multiple-course warning; Cancel leaves the form
    ''' unchanged and the button still visible.
    ''' </summary>
    Private Sub btnNextAfterMultiCourse_Click(sender As Object, e As EventArgs) Handles btnNextAfterMultiCourse.Click
        If MsgBox("Some Enrolments are in Groups that are related to multiple Course Codes.  A Group should only belong to a single Course Code.  These enrolments may not be shown in OneGradePlus.  We recommend that your DataSource is adapted to avoid this issue." & vbNewLine & "Continue Importing?", MsgBoxStyle.Question + MsgBoxStyle.OkCancel) = MsgBoxResult.Ok Then
            ' Boolean cleanup must come before the typed copy, because Rows.Add converts each cell
            ' to the spec type, and text such as "Y" cannot become a Boolean.
            ReplaceBooleanValues(m_ImportSpec)
            TransferImportDataToStronglyTypedTable(m_ImportSpec)
            ' With preview on, the typed table is only built here, and nothing reaches SQL Server
            ' until btnContinueImport is pressed. The grid shows mdt, the cleaned untyped rows,
            ' and not mdt_StronglyTyped.
            If ChkShowPreview.Checked Then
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
                ' Without preview, the source and details come from the m_strImportSource and
                ' m_strImportDetails fields. btnContinueImport rebuilds the same values from the
                ' radio buttons instead.
                CopyVerifiedImportDatatoTempTable(m_strImportSource, m_strImportDetails, SystemUserName)
                ShowStep1HideStep2()
            End If
            btnNextAfterMultiCourse.Visible = False
        End If
    End Sub


#Region "1. Close form"


    ''' <summary>
    ''' Drops the current grid data and state, so the user must run validation again before anything
    ''' can be imported.
    ''' </summary>
    Private Sub btnReturntoStep1_Click(sender As Object, e As EventArgs) Handles btnReturntoStep1.Click
        Try
            ShowStep1HideStep2()
            lblEnrolmentImportMessage.Visible = False
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the form to its first-step layout: grid cleared, preview re-enabled and defaulted to
    ''' checked, progress bar reset to 0. Errors from any control update are ignored, so the
    ''' remaining steps after a failing line are skipped silently.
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
            ' Forces preview back on, whatever the user chose for the last run.
            ChkShowPreview.Checked = True
            ProgressBar1.Value = 0
            ProgressBar1.Visible = False
            lblProgressBar.Text = ""
            btnNextAfterMultiCourse.Visible = False
        Catch : End Try
    End Sub

    Private Sub btnContinueImport_Click(sender As Object, e As EventArgs) Handles btnContinueImport.Click
        Try
            Cursor.Current = Cursors.WaitCursor
            Dim strImportDetails As String = ""
            Dim strImportSource As String = ""

            ' Each radio button overwrites the pair in turn. If more than one were checked, the
            ' XLS test, as the last, would win. For SQL the details read as "Server:x Database:y
            ' DataSource:z", built from the three text boxes.
            If rbCSV.Checked = True Then
                strImportDetails = txtFilePathplusFile.Text
                strImportSource = "CSV"
            End If
            If rbSQLServer.Checked = True Then
                strImportDetails = "Server:" & txtServer.Text & " Database:" & txtDatabase.Text & " DataSource:" & txtDataSource.Text
                strImportSource = "SQL"
            End If
            If rbXLS.Checked = True Then
                strImportDetails = txtXLSFilePathplusFile.Text
                strImportSource = "XLS"
            End If

            ' The form returns to step 1 even when the copy fails, because
            ' CopyVerifiedImportDatatoTempTable reports its own errors and does not rethrow.
            CopyVerifiedImportDatatoTempTable(strImportSource, strImportDetails, SystemUserName)
            ShowStep1HideStep2()
        Catch ex As Exception
            ErrMsgbox.Show("There was a problem Importing the Data." & vbNewLine & ex.Message, ex.StackTrace)
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Grid row count as label text: 1 gives "1 row", 3 gives "3 rows", and 0 or any exception
    ''' gives an empty label. Finally writes the label in every case.
    ''' </summary>
    Private Sub UpdateRowcount()
        Dim strRowcount As String = ""
        Try
            Dim i = DataGridView1.RowCount
            If i = 1 Then
                strRowcount = i & " row"
            ElseIf i = 0 Then
                strRowcount = ""
            Else
                strRowcount = i & " rows"
            End If
        Catch ex As Exception
            strRowcount = ""
        Finally
            lblRowCount.Text = strRowcount
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Maps ImportID to a holding table and a display name, empties that table, bulk-copies
    ''' mdt_StronglyTyped into it and hands over to the make-live procedure. The progress bar moves
    ''' 80, 85, 95, and MakeSQLTempDataLive takes it to 100.
    ''' </summary>
    Private Sub CopyVerifiedImportDatatoTempTable(strImportSource As String, strImportDetails As String, strUserName As String)
        Dim strHoldingTableName As String = ""
        Dim strImportName As String = ""
        Select Case ImportID
            Case ImportTypes.EngMatStudent
                strHoldingTableName = "ImportHoldingTable_EngMatStudent"
                strImportName = "Eng/Mat Student"
            Case ImportTypes.EngMatEnrolment
                strHoldingTableName = "ImportHoldingTable_EngMatEnrolment"
                strImportName = "Eng/Mat Enrolment"
            Case ImportTypes.EngMatQOE
                strHoldingTableName = "ImportHoldingTable_EngMatQOE"
                strImportName = "Eng/Mat Quals On Entry"
            Case ImportTypes.Course
                strHoldingTableName = "ImportHoldingTable_Course"
                strImportName = "Course"
            Case ImportTypes.EngMatInYearGrade
                strHoldingTableName = "ImportHoldingTable_EngMatInYearGrade"
                strImportName = "Eng/Mat InYearGrade"

            ' Uses one of two KS5 holding tables, chosen by the academic year selected in
            ' cboAcademicYearIDcsv. Only "16/17" uses the table without the StartEnd suffix.
            ' SelectedValue must not be Nothing here, or ToString throws before the Try block.
            Case ImportTypes.EngMatKS5Pupil
                Select Case cboAcademicYearIDcsv.SelectedValue.ToString
                    Case "16/17"
                        strHoldingTableName = "ImportHoldingTable_EngMatKS5Pup"
                        strImportName = "Eng/Mat KS5Pup"
                    Case Else
                        strHoldingTableName = "ImportHoldingTable_EngMatKS5PupWithStartEnd"
                        strImportName = "Eng/Mat KS5Pup"
                End Select

            Case ImportTypes.StaffUser
                strHoldingTableName = "ImportHoldingTable_StaffUser"
                strImportName = "Staff User"
            Case ImportTypes.StudentUser
                strHoldingTableName = "ImportHoldingTable_StudentUser"
                strImportName = "Student User"
            Case ImportTypes.EngMatStaffTeachingGroup
                strHoldingTableName = "ImportHoldingTable_EngMatStaffTeachingGroup"
                strImportName = "EM StaffTeaching Grp"
            Case ImportTypes.EngMatInYearGrade_PersonalTargetGrade
                strHoldingTableName = "ImportHoldingTable_EngMatInYearGrade_PersonalTargetGrade"
                strImportName = "EM Psnl Target Grade"
        End Select

        Try
            Dim connectionsetting As New DBConnectionString
            Dim connstr = connectionsetting.DatabaseConnectionString
            Using conn As New SqlConnection(connstr)
                conn.Open()
                ProgressBar1.Value = 80
                lblProgressBar.Text = "Clearing Database Holding table for use."
                ' Clearing first means the holding table holds only this run's rows when the
                ' make-live procedure reads it.
                Using cmdinsert As New SqlCommand("DELETE FROM " & strHoldingTableName, conn)
                    cmdinsert.CommandType = CommandType.Text
                    cmdinsert.CommandTimeout = connectionsetting.Timeout
                    cmdinsert.ExecuteNonQuery()
                End Using

                ProgressBar1.Value = 85
                lblProgressBar.Text = "Transferring data to Database Holding table."
                ' SqlBulkCopy with no column mappings matches columns by ordinal. The holding
                ' table's column order must therefore follow the import spec order, plus any
                ' column appended later, such as InYearPoint.
                Using sbc = New SqlBulkCopy(conn)
                    sbc.DestinationTableName = strHoldingTableName

                    ProgressBar1.Value = 95
                    sbc.WriteToServer(mdt_StronglyTyped) ' #Use writetoserver to avoid datatable restrictions
                    ProgressBar1.Value = 95
                    lblProgressBar.Text = "Transferring Holding Table data to live tables."
                    ' The procedure name is built from the table name. For example,
                    ' ImportHoldingTable_Course becomes sp_ImportHoldingTable_Course_MakeLive. It
                    ' runs inside the open Using blocks but on its own new connection.
                    MakeSQLTempDataLive("sp_" & strHoldingTableName & "_MakeLive", strImportSource, strImportName, strImportDetails, strUserName)
                End Using
            End Using
        Catch ex As Exception
            ' Catches errors from the delete and the bulk copy, and a failure to open the second
            ' connection. Errors inside the procedure call are reported by MakeSQLTempDataLive
            ' itself.
            ErrMsgbox.Show("There was a problem Copying the Verified Data into the SQL Server holding table (" & strHoldingTableName & ")." & vbNewLine & ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Runs the make-live procedure with four positional varchar parameters, then does the
    ''' post-import work: it records years, may populate more tables, and either summarises or just
    ''' reports success. Any failure after the connection opens is shown with the procedure name and
    ''' not rethrown.
    ''' </summary>
    Private Sub MakeSQLTempDataLive(ByVal spName As String, strImportSource As String, strImportName As String, strImportDetails As String, strUserName As String)
        Dim connectionsetting As New DBConnectionString
        Dim connstr = connectionsetting.DatabaseConnectionString
        Using conn As New SqlConnection(connstr)
            conn.Open()
            Try
                ' The procedure receives the arguments in the order they are listed in the EXEC
                ' text, so that order must match the procedure's own parameter order. The names
                ' added below only bind the values.
                Using cmd1 As New SqlCommand("EXEC " & spName & " @ImportSource, @ImportName, @ImportDetails, @UserName", conn)
                    cmd1.Parameters.Add("@ImportSource", SqlDbType.VarChar)
                    cmd1.Parameters("@ImportSource").Value = strImportSource
                    cmd1.Parameters.Add("@ImportName", SqlDbType.VarChar)
                    cmd1.Parameters("@ImportName").Value = strImportName
                    cmd1.Parameters.Add("@ImportDetails", SqlDbType.VarChar)
                    cmd1.Parameters("@ImportDetails").Value = strImportDetails
                    cmd1.Parameters.Add("@UserName", SqlDbType.VarChar)
                    cmd1.Parameters("@UserName").Value = strUserName

                    cmd1.CommandType = CommandType.Text
                    cmd1.CommandTimeout = connectionsetting.Timeout
                    cmd1.ExecuteNonQuery()
                    ProgressBar1.Value = 100
                    lblProgressBar.Text = "Import Complete."

                    Dim lstAcadYears As List(Of String) = Nothing
                    ' For the listed import types, the distinct AcademicYearID values in the typed
                    ' table are stored against the Import row as one comma-joined string. Two
                    ' years "A" and "B" are saved as "A,B".
                    If ImportID = ImportTypes.EngMatStudent Or ImportID = ImportTypes.EngMatEnrolment Or ImportID = ImportTypes.EngMatQOE Or ImportID = ImportTypes.Course Or ImportID = ImportTypes.EngMatInYearGrade Or ImportID = ImportTypes.StudentUser Or ImportID = ImportTypes.EngMatStaffTeachingGroup Or ImportID = ImportTypes.EngMatInYearGrade_PersonalTargetGrade Then ' For these Imports get the year(s) imported and save the Academic Year ID in a a field in the Import table
                        lstAcadYears = GetAcademicYears()
                        UpdateImportTableAcYearIDs(String.Join(",", lstAcadYears.ToArray), ImportID)
                    End If

                    ' lstAcadYears is always filled here, because every type in this test also
                    ' appears in the previous list. PopulateOGPTables then runs once for each
                    ' distinct year.
                    If OPLicenceOK = True AndAlso (ImportID = ImportTypes.EngMatStudent Or ImportID = ImportTypes.EngMatEnrolment Or ImportID = ImportTypes.EngMatStaffTeachingGroup) Then 'populate OGP tables if required.  
                        For Each Year As String In lstAcadYears
                            PopulateOGPTables(Year)
                        Next
                    End If
                    ' The full summary runs only for the enrolment import and only when
                    ' SystemSettingFlag row 27 holds a nonzero value. ShowLatestImports runs on
                    ' both branches, even if the summary fails.
                    If strImportName = "Eng/Mat Enrolment" AndAlso GetSingleSQLIntegerValue("SELECT [VALUE] FROM SystemSettingFlag WHERE SystemSettingFlag.ID = 27") <> 0 Then 'If doing a Eng/Mat enrolment import, could be ALL data, so run full summary table populating
                        lblProgressBar.Text = "Summarising Data."
                        MsgBox("The Data has been successfully transferred to the database tables." & vbNewLine & "The Imported data will be now be summarised.  This may take a few minutes.", MsgBoxStyle.Information, "Import Successful")
                        If SummariseData() Then
                            MsgBox("Data Summary has completed sucessfully." & vbNewLine & "To ensure good database performance, reindex the database periodically (Home screen)", MsgBoxStyle.Information, "Summary Complete")
                        End If
                        ShowLatestImports()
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
    ''' Copies the typed table into a new DataSet and projects its AcademicYearID column as strings.
    ''' Distinct keeps one of each value in order of first appearance. The table must have an
    ''' AcademicYearID column.
    ''' </summary>
    Private Function GetAcademicYears() As List(Of String)   ' Get the year(s) imported

        Dim distinctacadyears As List(Of String)
        Dim dtCopy As DataTable = mdt_StronglyTyped.Copy()
        Dim ds As New DataSet
        ds.Tables.Add(dtCopy)

        distinctacadyears = ((From row In ds.Tables(0) Select row.Field(Of String)("AcademicYearID")).Distinct).ToList

        dtCopy = Nothing
        Return distinctacadyears
    End Function

    ''' <summary>
    ''' intImportID is the ImportTypes value, used as the ID of the Import row to update. Errors
    ''' from the update are swallowed so they cannot undo a successful import, but a failed
    ''' connection open is still thrown to the caller.
    ''' </summary>
    Private Sub UpdateImportTableAcYearIDs(ByVal strAcYrs As String, ByVal intImportID As Integer) 'Save the Academic Year(s) imported
        Dim connectionsetting As New DBConnectionString
        Dim connstr = connectionsetting.DatabaseConnectionString
        Using conn As New SqlConnection(connstr)
            conn.Open()
            Try
                Using cmd As New SqlCommand("UPDATE Import SET LastImportedAcYrIDs = @AcYrs WHERE ID = " & intImportID, conn)
                    cmd.Parameters.AddWithValue("@AcYrs", strAcYrs)
                    cmd.CommandTimeout = connectionsetting.Timeout
                    cmd.CommandType = CommandType.Text
                    cmd.ExecuteNonQuery()

                End Using
            Catch ex As Exception ' do nothing if this fails
            End Try
        End Using
    End Sub


    ''' <summary>
    ''' Returns False only when the summary procedure itself throws, after showing the error. A
    ''' failure to open the connection is thrown to the caller instead of returning False.
    ''' </summary>
    Private Function SummariseData() As Boolean
        Dim blnResult As Boolean = True
        Dim connectionsetting As New DBConnectionString
        Dim connstr = connectionsetting.DatabaseConnectionString
        Using conn As New SqlConnection(connstr)
            conn.Open()
            Try
                Cursor.Current = Cursors.WaitCursor
                Using cmd As New SqlCommand("EXEC sp_EngMat_Run_Populate_Summary_Tables", conn)
                    cmd.CommandTimeout = connectionsetting.Timeout
                    cmd.CommandType = CommandType.Text
                    cmd.ExecuteNonQuery()
                End Using
            Catch ex As Exception
                ErrMsgbox.Show("There was a problem Populating the Summary data table" & vbNewLine & ex.Message, ex.StackTrace)
                blnResult = False
            Finally
                Cursor.Current = Cursors.Default
            End Try
        End Using
        Return blnResult
    End Function

    ''' <summary>
    ''' Works on mdt in place. Column i is matched to ImportSpec(i), so the spec needs at least one
    ''' entry per mdt column. A blank cell becomes 0, which the Select then turns into "False". "Y",
    ''' "1" and "2" become "True", and any other text is left unchanged.
    ''' </summary>
    Private Sub ReplaceBooleanValues(ByVal ImportSpec As List(Of List(Of String)))
        ' Replace blank boolean values with 0,i.e. false
        For i As Integer = 0 To mdt.Columns.Count - 1 ' loop E/M student fields
            If ImportSpec(i)(1) = "System.Boolean" Then
                ' Each clean-up routine unlocks the column, edits every row, then locks it again,
                ' so the columns stay read-only between steps.
                mdt.Columns(i).ReadOnly = False
                For j As Integer = 0 To mdt.Rows.Count - 1
                    If Len(LTrim(mdt.Rows(j)(i).ToString)) = 0 Then ' Replace blank booleans with 0
                        mdt.Rows(j)(i) = 0
                    End If
                    Select Case mdt.Rows(j)(i).ToString
                        Case "Y", "1", "2"
                            mdt.Rows(j)(i) = "True"
                        Case "N", "0"
                            mdt.Rows(j)(i) = "False"
                    End Select
                Next j
                mdt.Columns(i).ReadOnly = True
            End If
        Next
    End Sub

    ''' <summary>
    ''' Keeps the text before the first space of each DateTime cell, then turns blank cells into
    ''' DBNull. If the first space is at position 11, Substring(0, 11) keeps the ten leading
    ''' characters plus the space, and Trim removes the space.
    ''' </summary>
    Private Sub RemoveTimeFromDate(ByVal ImportSpec As List(Of List(Of String)))
        ' remove the time from the date fields 
        For i As Integer = 0 To mdt.Columns.Count - 1 ' loop E/M student fields
            If ImportSpec(i)(1) = "System.DateTime" Then
                mdt.Columns(i).ReadOnly = False
                For j As Integer = 0 To mdt.Rows.Count - 1
                    Dim strDate As String = ""
                    If InStr(Trim(mdt.Rows(j)(i).ToString), " ") > 0 Then
                        strDate = Trim(mdt.Rows(j)(i).ToString).Substring(0, InStr(Trim(mdt.Rows(j)(i).ToString), " "))
                        mdt.Rows(j)(i) = Trim(strDate)
                    End If

                    If Len(LTrim(mdt.Rows(j)(i).ToString)) = 0 Then
                        ' AllowDBNull is switched on only for columns that actually contain a
                        ' blank, just before the DBNull is stored.
                        mdt.Columns(i).AllowDBNull = True
                        mdt.Rows(j)(i) = DBNull.Value
                    End If
                Next j
                mdt.Columns(i).ReadOnly = True
            End If
        Next
    End Sub

    ''' <summary>
    ''' Every column whose spec type is not System.String gets DBNull for blank or whitespace-only
    ''' cells. Text columns keep their empty strings.
    ''' </summary>
    Private Sub ReplaceEmptyStringWithNulls(ByVal ImportSpec As List(Of List(Of String)))
        ' replace empty strings with nulls or 0
        For i As Integer = 0 To mdt.Columns.Count - 1 ' loop E/M student fields
            If ImportSpec(i)(1) <> "System.String" Then
                mdt.Columns(i).ReadOnly = False
                For j As Integer = 0 To mdt.Rows.Count - 1
                    If Len(LTrim(mdt.Rows(j)(i).ToString)) = 0 Then
                        mdt.Columns(i).AllowDBNull = True
                        mdt.Rows(j)(i) = DBNull.Value
                    End If
                Next j
                mdt.Columns(i).ReadOnly = True
            End If
        Next
    End Sub

    ''' <summary>
    ''' Matches on the spec field name, not the type, so every column named CourseCode gets "n/a"
    ''' for blank cells.
    ''' </summary>
    Private Sub ReplaceNullCourseCodeWithna(ByVal ImportSpec As List(Of List(Of String)))
        ' Replace blank course codes with 'n/a'
        For i As Integer = 0 To mdt.Columns.Count - 1 ' loop E/M student fields
            If ImportSpec(i)(0) = "CourseCode" Then
                mdt.Columns(i).ReadOnly = False
                For j As Integer = 0 To mdt.Rows.Count - 1
                    If Len(LTrim(mdt.Rows(j)(i).ToString)) = 0 Then
                        mdt.Rows(j)(i) = "n/a"
                    End If
                Next j
                mdt.Columns(i).ReadOnly = True
            End If
        Next
    End Sub


    ''' <summary>
    ''' Rewrites every System.String cell with its trimmed ToString text, so a DBNull cell in such a
    ''' column becomes an empty string.
    ''' </summary>
    Private Sub TrimStrings(ByVal ImportSpec As List(Of List(Of String)))
        ' Trim the string values
        For i As Integer = 0 To mdt.Columns.Count - 1 ' loop E/M student fields
            If ImportSpec(i)(1) = "System.String" Then
                mdt.Columns(i).ReadOnly = False
                For j As Integer = 0 To mdt.Rows.Count - 1
                    Dim val1 As String = mdt.Rows(j)(i).ToString
                    mdt.Rows(j)(i) = Trim(val1)
                Next j
                mdt.Columns(i).ReadOnly = True
            End If
        Next
    End Sub

    ''' <summary>
    ''' Blank CompletionID cells get the integer 1; cells holding any other value stay unchanged.
    ''' </summary>
    Private Sub ReplaceNullCompletionIDWith1(ByVal ImportSpec As List(Of List(Of String)))
        ' Replace blank CompletionID values with 1
        For i As Integer = 0 To mdt.Columns.Count - 1 ' loop E/M student fields
            If ImportSpec(i)(0) = "CompletionID" Then
                mdt.Columns(i).ReadOnly = False
                For j As Integer = 0 To mdt.Rows.Count - 1
                    If Len(LTrim(mdt.Rows(j)(i).ToString)) = 0 Then ' Replace 0/null with 1 = engage
                        mdt.Rows(j)(i) = 1
                    End If
                Next j
                mdt.Columns(i).ReadOnly = True
            End If
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds mdt_StronglyTyped with one column per mdt column, named and typed from the spec,
    ''' then adds each mdt row through ItemArray. A cell that cannot convert to its column type
    ''' throws out of this method.
    ''' </summary>
    Private Sub TransferImportDataToStronglyTypedTable(ByVal ImportSpec As List(Of List(Of String)))
        If mdt_StronglyTyped IsNot Nothing Then
            ' Reset removes the columns as well as the rows, so the loop below can add the spec
            ' columns without a duplicate-name error.
            mdt_StronglyTyped.Reset() ' make sure no rows exist
        Else
            mdt_StronglyTyped = New DataTable("mdt_StronglyTyped")
        End If
        Dim mdtRow As DataRow
        'Create a table with the correct datatypes and field lengths
        For j As Integer = 0 To mdt.Columns.Count - 1
            Dim dc As New DataColumn ' create a datacolumn
            ' Type.GetType needs a full type name such as "System.Int32". A name it cannot resolve
            ' gives Nothing and leaves the column's default type unset.
            dc.DataType = System.Type.GetType(ImportSpec(j)(1).ToString) 'ImportSpec j=1 contains the datatype
            dc.ColumnName = ImportSpec(j)(0).ToString 'ImportSpec j=0 contains the datafield
            dc.Caption = ImportSpec(j)(0).ToString 'ImportSpec j=0 contains the datafield
            dc.ReadOnly = False
            mdt_StronglyTyped.Columns.Add(dc) ' add column to the strongly typed table
        Next

        ' copy values from mdt to strongly typed datatable
        For Each mdtRow In mdt.Rows
            mdt_StronglyTyped.Rows.Add(mdtRow.ItemArray)
        Next


        ' In-year grade imports get one extra Int32 column, InYearPoint, added after all spec
        ' columns. Every row is filled with the assessment point chosen in CboInYearGradePoint.
        If ImportID = ImportTypes.EngMatInYearGrade Then
            If mdt_StronglyTyped IsNot Nothing Then
                'get the User selected in-year assessment point and set the InYearPoint value in mdt_Stronglytyped
                Dim colInYearPoint As DataColumn
                colInYearPoint = New DataColumn
                colInYearPoint.DataType = System.Type.GetType("System.Int32")
                colInYearPoint.ColumnName = "InYearPoint"
                colInYearPoint.Caption = "InYearPoint"
                colInYearPoint.ReadOnly = False
                colInYearPoint.Unique = False
                mdt_StronglyTyped.Columns.Add(colInYearPoint)

            End If
            If mdt_StronglyTyped.Rows.Count > 0 Then
                For Each row As DataRow In mdt_StronglyTyped.Rows
                    row.Item("InYearPoint") = CboInYearGradePoint.SelectedValue
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Finds cells whose text contains "(!)", colours them red, and splits each one: the text after
    ''' the marker becomes the tooltip and the text before it becomes the value. For "ABC (!) Too
    ''' long", InStr gives 5 and adding 3 gives 8. The tooltip is Mid from 8, " Too long", and the
    ''' value is Mid(1, 4) trimmed, "ABC".
    ''' </summary>
    Private Sub SetUpDataGridViewTooltip()
        For Each r As DataGridViewRow In DataGridView1.Rows
            For i As Integer = 0 To DataGridView1.ColumnCount - 1
                ' A Nothing cell value would throw on ToString here, so every cell must hold a
                ' value, even an empty one.
                If (IIf(String.IsNullOrWhiteSpace(r.Cells(i).Value.ToString), "", Trim(r.Cells(i).Value.ToString))).Contains("(!)") = True Then
                    r.Cells(i).Style.BackColor = Color.Red
                    r.Cells(i).Style.ForeColor = Color.White
                    Dim alertsubstringStartPos As Integer = InStr(1, Trim(Trim(r.Cells(i).Value)).ToUpper, "(!)", CompareMethod.Text) + 3
                    Dim strTooltip = Mid(Trim(r.Cells(i).Value).ToString, alertsubstringStartPos)
                    Dim strValue = Trim(Mid(Trim(r.Cells(i).Value).ToString, 1, alertsubstringStartPos - 4))
                    r.Cells(i).ToolTipText = strTooltip
                    r.Cells(i).Value = strValue
                End If
            Next
        Next
    End Sub
#Region "Rclick filter and copy"
    ''' <summary>
    ''' Show filters
    ''' </summary>
    Private Sub datagridview1_CellMouseDown(sender As Object, e As DataGridViewCellMouseEventArgs) Handles DataGridView1.CellMouseDown
        ' Exceptions from either click path are ignored, so a failed selection or tooltip does
        ' nothing visible.
        Try
            ' A right-click stores the clicked cell in dgviewcell for CopyText to read later, and
            ' adds the Copy item to the context menu. Clicks on header cells, with index -1, are
            ' skipped.
            If e.Button = Windows.Forms.MouseButtons.Right AndAlso (e.ColumnIndex >= 0 And e.RowIndex >= 0) Then
                DataGridView1.ClearSelection()
                DataGridView1.CurrentCell = DataGridView1.Rows(e.RowIndex).Cells(e.ColumnIndex)
                dgviewcell = DataGridView1.CurrentCell
                DataGridView1.Rows(e.RowIndex).Cells(e.ColumnIndex).Selected = True
                SetUpCopyRClickMenu()
            End If
            ' A left-click shows the cell's tooltip text, as set by SetUpDataGridViewTooltip, in
            ' the shared problem tooltip.
            If e.Button = Windows.Forms.MouseButtons.Left AndAlso (e.ColumnIndex >= 0 And e.RowIndex >= 0) Then
                ViewFilter(DataGridView1.Rows(e.RowIndex).Cells(e.ColumnIndex).ToolTipText)
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Created on first use and disposed with the form through the Disposed handler added in
    ''' ViewFilter.
    ''' </summary>
    Private m_FieldProblemToolTip As ToolTip

    Private Sub ViewFilter(strTooltiptext)
        If m_FieldProblemToolTip Is Nothing Then
            m_FieldProblemToolTip = New ToolTip() With {
                    .ToolTipTitle = "Field Problem:",
                    .UseFading = True,
                    .UseAnimation = True,
                    .IsBalloon = False
                }
            ' The handler is added only once, in the same branch that creates the tooltip, so
            ' disposal cannot run twice from here.
            AddHandler Me.Disposed, Sub(s As Object, ev As EventArgs) m_FieldProblemToolTip.Dispose()
        End If
        ' Shown for 5000 ms. The same ToolTip is reused on every left-click.
        m_FieldProblemToolTip.Show(strTooltiptext, DataGridView1, 5000)
    End Sub
    ''' <summary>
    ''' Adds a new Copy button on every right-click. Close_ContextmenuStrip clears the items when
    ''' the menu closes, so each opening shows a single Copy entry.
    ''' </summary>
    Private Sub SetUpCopyRClickMenu()  ' only allow copy in the R-click menu
        Dim newItemtb As New ToolStripButton()
        newItemtb.Text = "Copy"
        newItemtb.AutoSize = False
        newItemtb.Width = 50
        newItemtb.TextAlign = ContentAlignment.MiddleLeft

        ContextMenuStrip1.Items.Add(newItemtb)
        AddHandler newItemtb.Click, Sub(Sendertb As Object, eventargstb As EventArgs) CopyText()
    End Sub

    ''' <summary>
    ''' Reads dgviewcell, the cell stored by the last right-click, rather than the grid's current
    ''' selection. Any failure, including a Nothing value, is reported through ErrMsgbox.
    ''' </summary>
    Private Sub CopyText()
        ' copy current Event to the clipboard
        Try
            ' Copies the cell stored at the last right-click.
            Clipboard.SetText(dgviewcell.Value.ToString)
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Clearing on Closing keeps the menu empty until the next right-click adds its own Copy
    ''' button.
    ''' </summary>
    Private Sub Close_ContextmenuStrip(sender As Object, e As ToolStripDropDownClosingEventArgs) Handles ContextMenuStrip1.Closing
        Try
            ContextMenuStrip1.Items.Clear()
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub
#End Region
    ''' <summary>
    ''' Compared against ImportID to choose the holding table and the post-import steps. Each
    ''' member's number is also the Import row ID updated by UpdateImportTableAcYearIDs, so values
    ''' must not be renumbered.
    ''' </summary>
    Private Enum ImportTypes
        Course = 4
        EngMatStudent = 9
        EngMatEnrolment = 10
        EngMatQOE = 11
        EngMatInYearGrade = 12
        EngMatKS5Pupil = 13
        StaffUser = 15
        StudentUser = 16
        EngMatStaffTeachingGroup = 18
        EngMatInYearGrade_PersonalTargetGrade = 20
    End Enum
End Class
