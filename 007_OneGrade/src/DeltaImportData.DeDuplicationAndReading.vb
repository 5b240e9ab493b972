' Loads the rows of an import into DataTables of string columns from a CSV file, a SQL Server
' table or view, or the Student worksheet of an Excel workbook. Each reader puts a sequential ID
' column first and names the columns after the first entry of each ImportSpec item, while
' advancing the form's progress bar and label. Two checkers compare the expected column count with
' each CSV line or with the SQL object's columns, and return a table with one row for each
' mismatch. For four curriculum delta import types, the de-duplication routine deletes repeated
' rows from the form-level table mdt, which it expects to hold ID in column 0 and the key fields
' from column 1 on. It also uses the form's ImportID, SQLConnectionString and on-screen controls.
Imports System.Data.OleDb
Imports System.IO
Imports Microsoft.VisualBasic.FileIO
Imports System.Data.SqlClient

Partial Public Class DeltaImportData
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns True only when the user agreed and at least one de-duplication pass ran. dupdt holds
    ''' one row per duplicated key, with the key fields starting at column 0. Each pass keeps the
    ''' first matching row of mdt and deletes the later ones. The pass then repeats until
    ''' GetTableDuplicates reports no duplicates.
    ''' </summary>
    Public Function DeDuplicateImportData(ByVal dupdt As DataTable, ByVal ImportID As Integer) As Boolean
        ' Stays False for other import types, for an empty dupdt, or when the user presses Cancel,
        ' so the caller gets False in every case where nothing was removed.
        Dim bln As Boolean = False
        Try
            ' Only these four import types have key layouts below. Any other ImportID falls
            ' through and returns False without touching mdt or the screen.
            If ImportID = ImportFiles.ImportTypes.ImportCurriculumDelta Or ImportID = ImportFiles.ImportTypes.ImportCurriculumDeltaCourses Or ImportID = ImportFiles.ImportTypes.ImportCurriculumDeltaInterventions Or ImportID = ImportFiles.ImportTypes.ImportCurriculumDeltaLearning Then
                If dupdt.Rows.Count > 0 Then
                    ' Binds the duplicate list to the grid and refreshes the row count so the user
                    ' can see the keys before deciding. The grid stays bound to this table while
                    ' the loop below clears and replaces dupdt.
                    DataGridView1.DataSource = dupdt
                    DataGridView1.Visible = True
                    UpdateRowcount()
                    lblImportInformation.Visible = True
                    lblImportInformation.Text = "There are duplicated records in the datasource.  Please see below for details."
                    lblImportInformation.ForeColor = Color.DarkRed
                    Dim FirstNonMatchRow As Integer = 0
                    ' OK starts the removal, which changes mdt in place. Cancel leaves mdt
                    ' unchanged and returns False.
                    If MsgBox("The import found some duplicated records.  To remove the duplicated records (where a record has a duplicate, the first record will be kept) and continue, press OK, else press Cancel.", MsgBoxStyle.OkCancel + MsgBoxStyle.Information) = MsgBoxResult.Ok Then
                        lblImportInformation.Text = "De-duplicating.  This may take a few minutes"
                        lblImportInformation.ForeColor = Color.DarkGreen
                        Cursor.Current = Cursors.WaitCursor
                        Dim complete As Boolean = False
                        ' Runs one removal pass per iteration and then asks GetTableDuplicates
                        ' again. The loop ends only when that call returns an empty table, so any
                        ' keys the previous pass left duplicated get another pass.
                        While complete = False
                            Select Case ImportID
                                Case ImportFiles.ImportTypes.ImportCurriculumDelta
                                    Dim flag As String = ""
                                    Dim SchoolYear As String = ""
                                    Dim InstitutionNumber As String = ""
                                    Dim mdtRow As Integer = 0
                                    Dim FlagAlreadyFound As Boolean = False
                                    FirstNonMatchRow = 0
                                    ' Checks every duplicated key against the whole of mdt. Each
                                    ' key restarts FlagAlreadyFound, so the first row of mdt with
                                    ' that key is always the one kept.
                                    For dupdtrow As Integer = 0 To dupdt.Rows.Count - 1

                                        ' dupdt columns 0, 1 and 2 line up with mdt columns 1, 2
                                        ' and 3, because mdt carries an ID column at index 0. The
                                        ' flag is compared case-sensitively, and the other keys
                                        ' are compared after ToUpper.
                                        flag = dupdt.Rows(dupdtrow)(0).ToString
                                        SchoolYear = dupdt.Rows(dupdtrow)(1).ToString
                                        InstitutionNumber = dupdt.Rows(dupdtrow)(2).ToString
                                        FlagAlreadyFound = False
                                        ' A VB For loop fixes its upper bound when the loop
                                        ' starts. Because rows are removed while the loop runs,
                                        ' the Exit For below is what stops it from reading past
                                        ' the shortened table.
                                        For mdtRow = 0 To mdt.Rows.Count - 1
                                            ' The first row matching all key fields only sets the
                                            ' flag, which is how the earliest occurrence survives.
                                            If mdt.Rows(mdtRow)(1).ToString = flag And mdt.Rows(mdtRow)(2).ToString.ToUpper = SchoolYear.ToUpper And mdt.Rows(mdtRow)(3).ToString.ToUpper = InstitutionNumber.ToUpper And FlagAlreadyFound = False Then
                                                FlagAlreadyFound = True
                                            Else
                                                ' Later matches are removed. The index steps back
                                                ' one place so that the row that slides into this
                                                ' position is examined on the next iteration.
                                                If mdt.Rows(mdtRow)(1).ToString = flag And mdt.Rows(mdtRow)(2).ToString.ToUpper = SchoolYear.ToUpper And mdt.Rows(mdtRow)(3).ToString.ToUpper = InstitutionNumber.ToUpper And FlagAlreadyFound = True Then
                                                    mdt.Rows.RemoveAt(mdtRow)
                                                    mdtRow = mdtRow - 1
                                                End If
                                                ' Leaves the scan once the current index is the last
                                                ' row. For example, with keys A,B,A,A and key A: row
                                                ' 0 is kept, row 1 is skipped, row 2 is removed
                                                ' (index back to 1, count 3), then the new row 2 is
                                                ' removed (index 1, count 2). Because 1 is now the
                                                ' last index, the loop exits and A,B remain.
                                                If mdtRow <> mdt.Rows.Count - 1 Then
                                                Else
                                                    Exit For
                                                End If
                                            End If
                                        Next
                                    Next
                                    bln = True

                                ' Same scheme, with the formal class code (dupdt column 3, mdt
                                ' column 4) added to the key.
                                Case ImportFiles.ImportTypes.ImportCurriculumDeltaCourses
                                    Dim flag As String = ""
                                    Dim SchoolYear As String = ""
                                    Dim InstitutionNumber As String = ""
                                    Dim FormalClassCode As String = ""
                                    Dim mdtRow As Integer = 0
                                    Dim FlagAlreadyFound As Boolean = False
                                    FirstNonMatchRow = 0
                                    For dupdtrow As Integer = 0 To dupdt.Rows.Count - 1

                                        flag = dupdt.Rows(dupdtrow)(0).ToString
                                        SchoolYear = dupdt.Rows(dupdtrow)(1).ToString
                                        InstitutionNumber = dupdt.Rows(dupdtrow)(2).ToString
                                        FormalClassCode = dupdt.Rows(dupdtrow)(3).ToString
                                        FlagAlreadyFound = False
                                        For mdtRow = 0 To mdt.Rows.Count - 1
                                            If mdt.Rows(mdtRow)(1).ToString = flag And mdt.Rows(mdtRow)(2).ToString.ToUpper = SchoolYear.ToUpper And mdt.Rows(mdtRow)(3).ToString.ToUpper = InstitutionNumber.ToUpper And mdt.Rows(mdtRow)(4).ToString.ToUpper = FormalClassCode.ToUpper And FlagAlreadyFound = False Then
                                                FlagAlreadyFound = True
                                            Else
                                                If mdt.Rows(mdtRow)(1).ToString = flag And mdt.Rows(mdtRow)(2).ToString.ToUpper = SchoolYear.ToUpper And mdt.Rows(mdtRow)(3).ToString.ToUpper = InstitutionNumber.ToUpper And mdt.Rows(mdtRow)(4).ToString.ToUpper = FormalClassCode.ToUpper And FlagAlreadyFound = True Then
                                                    mdt.Rows.RemoveAt(mdtRow)
                                                    mdtRow = mdtRow - 1
                                                End If
                                                If mdtRow <> mdt.Rows.Count - 1 Then
                                                Else
                                                    Exit For
                                                End If
                                            End If
                                        Next
                                    Next
                                    bln = True

                                ' The key here has five fields: flag, school year, institution,
                                ' candidate number and subject code. In mdt they sit at columns 1
                                ' to 5.
                                Case ImportFiles.ImportTypes.ImportCurriculumDeltaInterventions
                                    Dim flag As String = ""
                                    Dim SchoolYear As String = ""
                                    Dim InstitutionNumber As String = ""
                                    Dim CandidateNumber As String = ""
                                    Dim SubjectCode As String = ""
                                    Dim mdtRow As Integer = 0
                                    Dim FlagAlreadyFound As Boolean = False
                                    FirstNonMatchRow = 0
                                    For dupdtrow As Integer = 0 To dupdt.Rows.Count - 1

                                        flag = dupdt.Rows(dupdtrow)(0).ToString
                                        SchoolYear = dupdt.Rows(dupdtrow)(1).ToString
                                        InstitutionNumber = dupdt.Rows(dupdtrow)(2).ToString
                                        ' Strips a " 00:00:00" time suffix from the candidate
                                        ' number on both sides. A value rendered as a date with a
                                        ' midnight time then compares equal to the same value
                                        ' without it.
                                        CandidateNumber = Replace(dupdt.Rows(dupdtrow)(3).ToString, " 00:00:00", "")
                                        SubjectCode = dupdt.Rows(dupdtrow)(4).ToString
                                        FlagAlreadyFound = False
                                        For mdtRow = 0 To mdt.Rows.Count - 1
                                            If mdt.Rows(mdtRow)(1).ToString = flag And mdt.Rows(mdtRow)(2).ToString.ToUpper = SchoolYear.ToUpper And mdt.Rows(mdtRow)(3).ToString.ToUpper = InstitutionNumber.ToUpper And Replace(mdt.Rows(mdtRow)(4).ToString, " 00:00:00", "") = CandidateNumber And mdt.Rows(mdtRow)(5).ToString.ToUpper = SubjectCode.ToUpper And FlagAlreadyFound = False Then
                                                FlagAlreadyFound = True
                                            Else
                                                If mdt.Rows(mdtRow)(1).ToString = flag And mdt.Rows(mdtRow)(2).ToString.ToUpper = SchoolYear.ToUpper And mdt.Rows(mdtRow)(3).ToString.ToUpper = InstitutionNumber.ToUpper And Replace(mdt.Rows(mdtRow)(4).ToString, " 00:00:00", "") = CandidateNumber And mdt.Rows(mdtRow)(5).ToString.ToUpper = SubjectCode.ToUpper And FlagAlreadyFound = True Then
                                                    mdt.Rows.RemoveAt(mdtRow)
                                                    mdtRow = mdtRow - 1
                                                End If
                                                If mdtRow <> mdt.Rows.Count - 1 Then
                                                Else
                                                    Exit For
                                                End If
                                            End If
                                        Next
                                    Next
                                    bln = True

                                ' The key here is only the flag and the school year, so rows that
                                ' differ in any other field still count as duplicates.
                                Case ImportFiles.ImportTypes.ImportCurriculumDeltaLearning
                                    Dim flag As String = ""
                                    Dim SchoolYear As String = ""
                                    Dim mdtRow As Integer = 0
                                    Dim FlagAlreadyFound As Boolean = False
                                    FirstNonMatchRow = 0
                                    For dupdtrow As Integer = 0 To dupdt.Rows.Count - 1

                                        flag = dupdt.Rows(dupdtrow)(0).ToString
                                        SchoolYear = dupdt.Rows(dupdtrow)(1).ToString
                                        FlagAlreadyFound = False
                                        For mdtRow = 0 To mdt.Rows.Count - 1
                                            If mdt.Rows(mdtRow)(1).ToString = flag And mdt.Rows(mdtRow)(2).ToString.ToUpper = SchoolYear.ToUpper And FlagAlreadyFound = False Then
                                                FlagAlreadyFound = True
                                            Else
                                                If mdt.Rows(mdtRow)(1).ToString = flag And mdt.Rows(mdtRow)(2).ToString.ToUpper = SchoolYear.ToUpper And FlagAlreadyFound = True Then
                                                    mdt.Rows.RemoveAt(mdtRow)
                                                    mdtRow = mdtRow - 1
                                                End If
                                                If mdtRow <> mdt.Rows.Count - 1 Then
                                                Else
                                                    Exit For
                                                End If
                                            End If
                                        Next
                                    Next
                                    bln = True

                            End Select
                            ' Replaces the duplicate list with a fresh check of the trimmed mdt.
                            ' That fresh check is what decides whether the While loop runs another
                            ' pass.
                            dupdt.Rows.Clear()
                            dupdt = GetTableDuplicates(mdt, ImportID)
                            If dupdt.Rows.Count > 0 Then
                                complete = False
                            Else
                                complete = True
                            End If
                        End While
                        ' Restores the normal cursor once no duplicates remain. The Catch below
                        ' does the same if a pass throws.
                        Cursor.Current = Cursors.Default
                    Else
                        ' The user declined, so mdt keeps its duplicates and the caller is told
                        ' nothing was removed.
                        bln = False
                    End If


                Else

                End If
            Else

            End If
        Catch ex As Exception
            ' Any error ends the de-duplication silently. The function then returns whatever bln
            ' held when the error occurred, and mdt may be partly trimmed.
            Cursor.Current = Cursors.Default
        End Try
        Return bln
    End Function

    ''' <summary>
    ''' Builds its columns from the first parsed line. It returns Nothing when the file yields no
    ''' fields. Parse or row-fill errors are rethrown after the parser is disposed.
    ''' </summary>
    Private Function ReadCSVFile(ByVal strFilePathandName As String, ByVal AcademicYearIDcsv As String, ImportSpec As List(Of List(Of String))) As DataTable
        Dim MaxProgressBar As Integer = 20
        Dim ProgressBarValue As Integer = 0
        Dim RowCount As Integer = 0
        Try
            ' The line count exists only to scale the progress bar. If the file cannot be read
            ' here, 20000 is used instead.
            RowCount = File.ReadAllLines(strFilePathandName).Length
        Catch ex As Exception
            RowCount = 20000
        End Try
        lblProgressBar.Text = "Reading File."
        ' This starting value is replaced by the first line's field count before it is used.
        Dim numberOfColumns As Integer = ImportSpec.Count - 1
        Dim intCounter As Integer = 1
        ' Create new TextFieldParser.
        Dim dtParser As New TextFieldParser(strFilePathandName)
        dtParser.TextFieldType = FieldType.Delimited
        dtParser.SetDelimiters(",")
        Dim dt As DataTable = Nothing
        While Not dtParser.EndOfData
            ' A line that fails to parse or to fill its row closes the file and goes on to the
            ' caller, which shows it. CheckNumColumnsCSV is where malformed lines are reported.
            Try
                ' Read current line fields, pointer moves to the next line.
                Dim dtFields As String() = dtParser.ReadFields()
                If Not dtFields Is Nothing Then
                    ' The schema is built once, from the first line: an ID column, then one string
                    ' column per field of that line, named by ImportSpec entries 1 onward.
                    ' ImportSpec(0) is skipped because ID fills that slot.
                    If dt Is Nothing Then
                        dt = New DataTable("TextFileTable")
                        Dim col As New DataColumn
                        col.DataType = Type.GetType("System.String")
                        col.ColumnName = "ID"
                        col.Caption = "ID"
                        col.ReadOnly = True
                        col.Unique = False
                        dt.Columns.Add(col)
                        numberOfColumns = dtFields.GetUpperBound(0)
                        ' Import types 7 and 5 get one extra column. Their fields start at
                        ' ImportSpec(2), so the spec names at indexes 1 to n+2 are all created,
                        ' and the AcademicYearID column set below must be one of them.
                        If ImportID = 7 Or ImportID = 5 Then
                            numberOfColumns = numberOfColumns + 1
                        End If
                        For I = 0 To numberOfColumns
                            col = New DataColumn
                            col.DataType = Type.GetType("System.String")
                            ' Throws if ImportSpec has fewer entries than the first line has
                            ' fields plus one (plus two for types 7 and 5).
                            col.ColumnName = ImportSpec(I + 1)(0)
                            col.Caption = ImportSpec(I + 1)(0)
                            col.MaxLength = 5000
                            col.ReadOnly = False
                            col.Unique = False
                            dt.Columns.Add(col)
                        Next
                    End If
                    Dim dr As DataRow
                    dr = dt.NewRow
                    ' The ID is the 1-based line counter. For types 7 and 5 the skipped heading
                    ' line uses ID 1, so the first stored row has ID 2.
                    dr("ID") = intCounter
                    ' Every row of types 7 and 5 gets the academic year passed in, since the file
                    ' itself does not provide that column.
                    If ImportID = 7 Or ImportID = 5 Then
                        dr("AcademicYearID") = AcademicYearIDcsv
                    End If
                    ' Each line uses its own field count. A line with more fields than the first
                    ' line names a column that does not exist, so it fails and the outer Catch
                    ' passes that on.
                    numberOfColumns = dtFields.GetUpperBound(0)
                    For I = 0 To numberOfColumns
                        If ImportID = 7 Or ImportID = 5 Then
                            dr(ImportSpec(I + 2)(0)) = dtFields(I).ToString
                        Else
                            dr(ImportSpec(I + 1)(0)) = dtFields(I).ToString
                        End If
                    Next
                    'The headings row is not added to the table
                    If (ImportID = 7 Or ImportID = 5) And intCounter = 1 Then
                    Else
                        dt.Rows.Add(dr)
                    End If
                    intCounter = intCounter + 1
                    Try
                        ProgressBarValue = CInt(20 + MaxProgressBar / RowCount * intCounter)
                        ProgressBar1.Value = ProgressBarValue
                    Catch ex As Exception

                    End Try
                End If
            Catch ex As Exception
                ' Releases the file handle before the error goes up, since the Dispose after the
                ' loop is skipped on that path.
                dtParser.Dispose()
                Throw
            End Try
        End While
        dtParser.Dispose()
        dtParser = Nothing
        ' For type 5, these two columns are read, then dropped from the result. Remove throws if
        ' either name was not among the spec names that became columns.
        If ImportID = 5 AndAlso dt IsNot Nothing Then
            dt.Columns.Remove("FORVUSID")
            dt.Columns.Remove("Laestab")
        End If
        Return dt
    End Function

    ''' <summary>
    ''' On success it returns a table whose columns are all strings and whose ID runs 1 to n. On any
    ''' error it shows ErrMsgbox and returns Nothing. The connection used is the form's
    ''' SQLConnectionString.
    ''' </summary>
    Private Function ReadSQLDataSource(ByVal strConnectionString As String, ByVal strDataSource As String, ImportSpec As List(Of List(Of String))) As DataTable
        Try
            Dim ProgressBarValue As Integer = 0
            lblProgressBar.Text = "Reading Data from SQL Server."
            Dim dt As New DataTable
            ' If the connection check fails, dt stays empty with no columns. The renaming loop
            ' below then throws for a non-empty ImportSpec, so the error message is shown.
            If IsConnectionOK(SQLConnectionString) = True Then
                Using conn As New SqlConnection(SQLConnectionString)
                    Dim sourceName As String = Nothing
                    conn.Open()
                    ' Resolves the requested object to a bracket-quoted schema.name through
                    ' OBJECT_ID and QUOTENAME. Only that resolved name is concatenated into the
                    ' query below.
                    Using nameCmd As New SqlCommand("SELECT QUOTENAME(OBJECT_SCHEMA_NAME(OBJECT_ID(@DataSource))) + '.' + QUOTENAME(OBJECT_NAME(OBJECT_ID(@DataSource)))", conn)
                        nameCmd.CommandType = CommandType.Text
                        nameCmd.CommandTimeout = SQLConnectionStringTimeout()
                        nameCmd.Parameters.AddWithValue("@DataSource", If(strDataSource, ""))
                        Dim resolvedName As Object = nameCmd.ExecuteScalar()
                        If resolvedName IsNot Nothing AndAlso Not IsDBNull(resolvedName) Then
                            sourceName = resolvedName.ToString
                        End If
                    End Using
                    ' OBJECT_ID yields NULL for an unknown object, so the lookup returns DBNull
                    ' and the read stops here with an invalid-name error.
                    If sourceName Is Nothing Then
                        Throw New InvalidOperationException("Invalid object name '" & strDataSource & "'.")
                    End If
                    ' Prepends an ID column holding 0 to every source column, so the table layout
                    ' matches the other readers. Real IDs are written afterwards.
                    Using cmd As New SqlCommand("Select ID = 0, * FROM " & sourceName, conn)
                        cmd.CommandType = CommandType.Text
                        cmd.CommandTimeout = SQLConnectionStringTimeout()
                        Using sda As SqlDataAdapter = New SqlDataAdapter(cmd)
                            Using dt
                                ' Loads the column schema first, then retypes every column as a
                                ' writable string of up to 5000 characters before Fill. This way
                                ' numbers and dates arrive as text and the later ID writes are
                                ' allowed.
                                sda.FillSchema(dt, SchemaType.Source)
                                Dim col As New DataColumn
                                For Each col In dt.Columns
                                    col.DataType = Type.GetType("System.String")
                                    col.MaxLength = 5000
                                    col.ReadOnly = False
                                Next
                                sda.Fill(dt)
                            End Using
                        End Using
                    End Using
                End Using
            End If
            ' Numbers the rows 1 to n in the order the server returned them.
            Dim rowcount As Integer = 1
            For I = 0 To dt.Rows.Count - 1
                dt.Rows(I)("ID") = rowcount
                rowcount = rowcount + 1
            Next
            ' Renames the first ImportSpec.Count columns in two passes. The first pass gives them
            ' unique temporary names, so the second can reuse a name another column still holds
            ' without a duplicate-name error. For example, with source columns B,A and spec names
            ' A,B, renaming column 0 straight to A would clash. Source columns past the spec count
            ' keep their own names.
            Dim cols As Integer = ImportSpec.Count
            For I = 0 To cols - 1
                dt.Columns(I).ColumnName = "kwnclpag" & I.ToString
                dt.Columns(I).Caption = "kwnclpag" & I.ToString
            Next
            ' Throws if the source has fewer columns than ImportSpec has entries, which ends in
            ' the error message below.
            For I = 0 To cols - 1
                dt.Columns(I).ColumnName = ImportSpec(I)(0)
                dt.Columns(I).Caption = ImportSpec(I)(0)
            Next
            ' Sets the bar to 20, where the CSV reader starts its own range.
            ProgressBarValue = 20
            ProgressBar1.Value = ProgressBarValue
            Return dt
        Catch ex As Exception
            ' The function has no Return on this path, so the caller receives Nothing after the
            ' message.
            ErrMsgbox.Show("Error reading data.  Check that the SQL datasource is correctly returning data and no leading or training spaces exist for each field." & vbNewLine & ex.Message, ex.StackTrace)
        End Try
    End Function

    ''' <summary>
    ''' Returns Nothing when none of the OLE DB providers below can read the Student worksheet.
    ''' Otherwise it returns the worksheet rows with IDs 1 to n and columns trimmed to ImportSpec.
    ''' </summary>
    Private Function ReadXLSFile(ByVal strFilePathandName As String, ByVal AcademicYearID As String, ImportSpec As List(Of List(Of String))) As DataTable
        Dim ProgressBarValue As Integer = 0
        lblProgressBar.Text = "Reading Data from xls spreadsheet (Student worksheet)."
        ' This local table is separate from the form-level mdt that the de-duplication edits.
        Dim mdt As New DataTable
        ' Doubles any apostrophes so the academic year stays inside the quoted literal of the
        ' query.
        Dim safeAcademicYearID As String = Replace(AcademicYearID, "'", "''")
        Try
            Dim objConn As OleDbConnection
            ' Tries the Jet 4.0 provider for the older Excel 8.0 format first. Each Catch below
            ' moves on to a newer ACE provider (12.0, 15.0, then 16.0) with the same query.
            objConn = New OleDbConnection("provider=Microsoft.Jet.OLEDB.4.0;Data Source='" & strFilePathandName & "';Extended Properties=Excel 8.0;")
            ' Reads every column of the Student sheet, preceded by a constant ID of 0 and the
            ' academic year literal. This gives the same two leading columns that the CSV reader
            ' builds for types 7 and 5.
            Dim dataAdapter As New OleDbDataAdapter("select 0 AS ID, '" & safeAcademicYearID & "' AS AcademicYearID, * from [Student$]", objConn)
            dataAdapter.TableMappings.Add("Table", "TestTable")
            dataAdapter.Fill(mdt)
            objConn.Close()
        Catch ex As Exception
            Try
                Dim objConn As OleDbConnection
                objConn = New OleDbConnection("provider=Microsoft.ACE.OLEDB.12.0;Data Source='" & strFilePathandName & "';Extended Properties=Excel 12.0;")
                Dim dataAdapter As New OleDbDataAdapter("select 0 AS ID, '" & safeAcademicYearID & "' AS AcademicYearID, * from [Student$]", objConn)
                dataAdapter.TableMappings.Add("Table", "TestTable")
                dataAdapter.Fill(mdt)
                objConn.Close()
            Catch ex2 As Exception
                Try
                    Dim objConn As OleDbConnection
                    objConn = New OleDbConnection("provider=Microsoft.ACE.OLEDB.15.0;Data Source='" & strFilePathandName & "';Extended Properties=Excel 15.0;")
                    Dim dataAdapter As New OleDbDataAdapter("select 0 AS ID, '" & safeAcademicYearID & "' AS AcademicYearID, * from [Student$]", objConn)
                    dataAdapter.TableMappings.Add("Table", "TestTable")
                    dataAdapter.Fill(mdt)
                    objConn.Close()
                Catch ex3 As Exception
                    Try
                        Dim objConn As OleDbConnection
                        objConn = New OleDbConnection("provider=Microsoft.ACE.OLEDB.16.0;Data Source='" & strFilePathandName & "';Extended Properties=Excel 16.0;")
                        Dim dataAdapter As New OleDbDataAdapter("select 0 AS ID, '" & safeAcademicYearID & "' AS AcademicYearID, * from [Student$]", objConn)
                        dataAdapter.TableMappings.Add("Table", "TestTable")
                        dataAdapter.Fill(mdt)
                        objConn.Close()
                    Catch ex4 As Exception
                        ' Only after all four providers fail is anything shown: all four messages
                        ' and stack traces together, in the order the providers were tried.
                        ErrMsgbox.Show("There was a problem connecting to and reading from the Excel spreadsheet" & vbNewLine & ex.Message & vbNewLine & ex2.Message & vbNewLine & ex3.Message & vbNewLine & ex4.Message, ex.StackTrace & vbNewLine & ex2.StackTrace & vbNewLine & ex3.StackTrace & vbNewLine & ex4.StackTrace)
                        Return Nothing
                    End Try

                End Try

            End Try

        End Try
        ' Replaces the constant 0 IDs with 1-based row numbers.
        Dim rowcount As Integer = 1
        For I = 0 To mdt.Rows.Count - 1
            mdt.Rows(I)("ID") = rowcount
            rowcount = rowcount + 1
        Next
        ' Two-pass renaming through unique temporary names, as in the SQL reader, so a spec name
        ' already held by a later column does not collide.
        Dim cols As Integer = ImportSpec.Count
        For I = 0 To cols - 1
            mdt.Columns(I).ColumnName = "kwnclpag" & I.ToString
            mdt.Columns(I).Caption = "kwnclpag" & I.ToString
        Next
        For I = 0 To cols - 1
            mdt.Columns(I).ColumnName = ImportSpec(I)(0)
            mdt.Columns(I).Caption = ImportSpec(I)(0)
        Next
        'remove extra columns.
        Do While mdt.Columns.Count > ImportSpec.Count

            ' Drops trailing sheet columns beyond the spec. For example, 10 spec entries against
            ' ID, AcademicYearID and 12 sheet columns (14 in all) removes the last 4.
            mdt.Columns.RemoveAt(mdt.Columns.Count - 1)

        Loop
        ' Leaves the bar at 20, the same end point as the SQL reader.
        ProgressBarValue = 20
        ProgressBar1.Value = ProgressBarValue
        Return mdt
    End Function

    ''' <summary>
    ''' Returns one row for each parsed line whose field count differs from NumCols, plus one row
    ''' for each line the parser rejects. The header line is counted as row 1. If every line
    ''' matches, the result is an empty table. If the file yields no fields, the result is one row
    ''' of 0 columns.
    ''' </summary>
    Private Function CheckNumColumnsCSV(ByVal strFilePathandName As String, ByVal NumCols As Integer) As DataTable
        ' This check fills the bar from 0 to 20, the range just below the one the CSV reader uses.
        ' The line count only scales the bar and falls back to 20000 if the file cannot be read.
        Dim MaxProgressBar As Integer = 20
        Dim ProgressBarValue As Integer = 0
        Dim RowCount As Integer = 0
        Try
            RowCount = File.ReadAllLines(strFilePathandName).Length
        Catch ex As Exception
            RowCount = 20000
        End Try
        lblProgressBar.Text = "Checking the number Of columns In the datasource."

        ' Create new TextFieldParser.
        Dim dtParser As New TextFieldParser(strFilePathandName)
        ' Counts only lines that parsed. A rejected line does not advance it, so the next parsed
        ' line is reported with the same number as the rejected line.
        Dim intCounter As Integer = 0
        Dim dt As DataTable = Nothing
        dtParser.TextFieldType = FieldType.Delimited
        dtParser.SetDelimiters(",")
        Try
        While Not dtParser.EndOfData
            Try
                ' Read current line fields, pointer moves to the next line.
                Dim dtFields As String() = dtParser.ReadFields()
                If Not dtFields Is Nothing Then
                    If dt Is Nothing Then
                        dt = New DataTable("dt_ColCount")
                        Dim col As New DataColumn
                        col.DataType = Type.GetType("System.String")
                        col.ColumnName = "RowNumber"
                        col.Caption = "RowNumber"
                        col.ReadOnly = True
                        col.Unique = False
                        dt.Columns.Add(col)

                        col = New DataColumn
                        col.DataType = Type.GetType("System.String")
                        col.ColumnName = "ExpectedColumns"
                        col.Caption = "Expected Columns"
                        col.ReadOnly = True
                        col.Unique = False
                        dt.Columns.Add(col)

                        col = New DataColumn
                        col.DataType = Type.GetType("System.String")
                        col.ColumnName = "ActualColumns"
                        col.Caption = "Actual Columns"
                        col.ReadOnly = True
                        col.Unique = False
                        dt.Columns.Add(col)
                    End If
                    ' GetUpperBound is one less than the field count. For example, with NumCols
                    ' 12, a line of 11 fields gives 10 + 1 = 11 and adds a row reading expected
                    ' 12, actual 11.
                    Dim numberOfColumns = dtFields.GetUpperBound(0)
                    If numberOfColumns + 1 <> NumCols Then
                        Dim dr As DataRow
                        dr = dt.NewRow
                        dr("RowNumber") = intCounter + 1
                        dr("ExpectedColumns") = NumCols
                        dr("ActualColumns") = numberOfColumns + 1
                        dt.Rows.Add(dr)
                    End If
                    ' Counts the line whether or not it matched, so RowNumber follows the
                    ' parsed-line position.
                    intCounter = intCounter + 1
                    Try
                        ProgressBarValue = CInt(MaxProgressBar / RowCount * intCounter)
                        ProgressBar1.Value = ProgressBarValue
                    Catch ex As Exception

                    End Try


                End If
            Catch ex As MalformedLineException
                ' A file whose first line is rejected has no table yet, so the same three columns
                ' are created here before the error row is added.
                If dt Is Nothing Then
                    dt = New DataTable("dt_ColCount")
                    dt.Columns.Add("RowNumber", GetType(String)).ReadOnly = True
                    dt.Columns.Add("ExpectedColumns", GetType(String)).Caption = "Expected Columns"
                    dt.Columns("ExpectedColumns").ReadOnly = True
                    dt.Columns.Add("ActualColumns", GetType(String)).Caption = "Actual Columns"
                    dt.Columns("ActualColumns").ReadOnly = True
                End If
                Dim dr As DataRow
                dr = dt.NewRow
                ' Records the rejection in place of the counts: the text "Malformed Row" and the
                ' parser's message. Reading then continues with the next line.
                dr("RowNumber") = intCounter + 1
                dr("ExpectedColumns") = "Malformed Row"
                dr("ActualColumns") = ex.Message
                dt.Rows.Add(dr)
            End Try

        End While
        Finally
            ' Disposes the parser even when an error other than a malformed line escapes the loop.
            dtParser.Dispose()
            dtParser = Nothing
        End Try
        If dt Is Nothing Then
            dt = New DataTable("dt_ColCount")
            dt.Columns.Add("RowNumber", GetType(String)).ReadOnly = True
            dt.Columns.Add("ExpectedColumns", GetType(String)).Caption = "Expected Columns"
            dt.Columns("ExpectedColumns").ReadOnly = True
            dt.Columns.Add("ActualColumns", GetType(String)).Caption = "Actual Columns"
            dt.Columns("ActualColumns").ReadOnly = True
            ' For example, NumCols 12 gives the single row ("1", "12", "0"), so an empty file
            ' never returns an empty, matching result.
            dt.Rows.Add("1", NumCols, 0)
        End If
        Return dt
    End Function

    ''' <summary>
    ''' Returns Nothing when the connection check fails or when the error path cannot build its row.
    ''' Otherwise it returns an empty table when the counts match, or one row with the expected and
    ''' actual counts or the error text.
    ''' </summary>
    Private Function CheckNumColumnsSQL(ByVal strConnectionString As String, ByVal strDataSource As String, ByVal NumCols As Integer) As DataTable
        lblProgressBar.Text = "Checking the number Of columns In the datasource."
        Dim dt As DataTable = Nothing
        Dim dt_Cols As New DataTable
        Dim col As DataColumn
        Dim dr As DataRow
        Dim numberOfColumns As Integer = 0
        Dim cs As New DBConnectionString
        Dim connection As String = cs.DatabaseConnectionString

        ' Uses the form's SQLConnectionString for both the check and the query.
        If IsConnectionOK(SQLConnectionString) = True Then
            Try
                Using conn As New SqlConnection(SQLConnectionString)
                    ' Counts the object's columns in sys.columns. An unknown name makes OBJECT_ID
                    ' NULL, so the count is 0 and is reported as a mismatch for any non-zero
                    ' NumCols.
                    Using cmd As New SqlCommand("SELECT COUNT(*) FROM sys.columns WHERE OBJECT_ID = OBJECT_ID(@DataSource) ", conn)
                        cmd.CommandType = CommandType.Text
                        cmd.CommandTimeout = SQLConnectionStringTimeout()
                        cmd.Parameters.AddWithValue("@DataSource", If(strDataSource, ""))
                        Using sda As SqlDataAdapter = New SqlDataAdapter(cmd)
                            Using dt_Cols
                                sda.Fill(dt_Cols)
                            End Using
                        End Using
                    End Using
                End Using
                ' Falls back to 0 when the result has no rows, is blank, or is not numeric, so the
                ' comparison below always has a number to use.
                If dt_Cols.Rows.Count > 0 Then
                    If String.IsNullOrWhiteSpace(dt_Cols.Rows(0).ItemArray(0).ToString) = True Then
                        numberOfColumns = 0
                    ElseIf IsNumeric(dt_Cols.Rows(0).ItemArray(0)) = True Then
                        numberOfColumns = CInt(dt_Cols.Rows(0).ItemArray(0))
                    Else
                        numberOfColumns = 0
                    End If
                Else
                    numberOfColumns = 0
                End If

                ' dt is still Nothing here on every path, so the table is always built with the
                ' same three columns the CSV check returns.
                If dt Is Nothing Then
                    dt = New DataTable("dt_ColCount")
                    col = New DataColumn
                    col.DataType = Type.GetType("System.String")
                    col.ColumnName = "RowNumber"
                    col.Caption = "RowNumber"
                    col.ReadOnly = True
                    col.Unique = False
                    dt.Columns.Add(col)

                    col = New DataColumn
                    col.DataType = Type.GetType("System.String")
                    col.ColumnName = "ExpectedColumns"
                    col.Caption = "Expected Columns"
                    col.ReadOnly = True
                    col.Unique = False
                    dt.Columns.Add(col)

                    col = New DataColumn
                    col.DataType = Type.GetType("System.String")
                    col.ColumnName = "ActualColumns"
                    col.Caption = "Actual Columns"
                    col.ReadOnly = True
                    col.Unique = False
                    dt.Columns.Add(col)
                    ' Compared against the object's own columns only. The ID column that the SQL
                    ' reader prepends is not part of this count.
                    If NumCols <> numberOfColumns Then
                        dr = dt.NewRow
                        dr("RowNumber") = "1"
                        dr("ExpectedColumns") = NumCols
                        dr("ActualColumns") = numberOfColumns
                        dt.Rows.Add(dr)
                    End If
                End If

            Catch ex As Exception
                ' If the error happened before dt existed, NewRow fails. The message box is then
                ' shown instead, and the function returns Nothing.
                Try
                    dr = dt.NewRow
                    dr("RowNumber") = "1"
                    dr("ExpectedColumns") = "Malformed Row"
                    dr("ActualColumns") = ex.Message
                    dt.Rows.Add(dr)
                Catch ex2 As Exception
                    ErrMsgbox.Show("There was an Error returning data from the Table / View. " & vbNewLine & "Please verify that the Table / View can Return data correctly in the format required." & vbNewLine & ex.Message, ex.StackTrace)
                End Try

            End Try

        End If
        ' The caller can tell success from failure by checking for Nothing and for an empty table.
        Return dt
    End Function

End Class
