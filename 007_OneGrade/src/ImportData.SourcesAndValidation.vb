' Reads student import data into DataTables, either from a SQL Server table or view or from the
' "Student" worksheet of an Excel file, and checks that data against an import specification. Each
' ImportSpec entry is a list whose item 0 is the column name, item 1 a .NET type name such as
' "System.Int32", item 2 a maximum text length, and item 3 "True" when the field is required. The
' CheckNumColumns functions return a RowNumber / ExpectedColumns / ActualColumns table, where an
' empty table means no mismatch. IdentifyDataFieldErrors takes a loaded table and keeps only the
' rows that have a bad field, with each bad cell replaced by an error text. All of these functions
' share lblProgressBar and ProgressBar1: the read and count steps move the bar within 0 to 20, and
' field validation moves it within 40 to 60.
Imports System.IO
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.ComponentModel
Imports System.Globalization
Imports ValnoRa
Imports Microsoft.VisualBasic


Partial Public Class ImportData
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns the source as an all-text table whose first column is a 1-based row number, with the
    ''' first ImportSpec.Count columns renamed to the spec names. On any exception it shows the
    ''' error and returns Nothing.
    ''' </summary>
    Private Function ReadSQLDataSource(ByVal strConnectionString As String, ByVal strDataSource As String, ByVal ImportSpec As List(Of List(Of String))) As DataTable
        Try
            Dim SettingProgressBarValue As Integer = 0
            Me.lblProgressBar.Text = "Reading Data from SQL Server."
            Dim dt_Data_Temp As New DataTable
            ' If IsConnectionOK fails, the table is left with no columns, so the renaming below
            ' throws (when ImportSpec has entries) and the Catch reports it.
            If IsConnectionOK(SQLConnectionString) Then
                Using connection As New System.Data.SqlClient.SqlConnection(SQLConnectionString)
                    connection.Open()
                    ' "ID = 0" is T-SQL alias syntax, so it adds a leading column named ID ahead
                    ' of the source columns. The object name is quoted by QuotedSqlObjectName and
                    ' never concatenated raw.
                    Using command As New System.Data.SqlClient.SqlCommand("Select ID = 0, * FROM " & QuotedSqlObjectName(connection, strDataSource), connection)
                        command.CommandType = System.Data.CommandType.Text
                        command.CommandTimeout = SQLConnectionStringTimeout()
                        Using adapter As New System.Data.SqlClient.SqlDataAdapter(command)
                            Using dt_Data_Temp
                                ' The schema is loaded before any rows so that the column types
                                ' can still be changed; a DataColumn's type cannot change once it
                                ' holds data.
                                adapter.FillSchema(dt_Data_Temp, SchemaType.Source)
                                Dim tmpColumn As New DataColumn
                                For Each tmpColumn In dt_Data_Temp.Columns
                                    ' Every column becomes String, so Fill converts each value to
                                    ' text and no type error can occur before validation. Clearing
                                    ' ReadOnly lets computed columns such as ID be overwritten
                                    ' below.
                                    tmpColumn.DataType = System.Type.GetType("System.String")
                                    tmpColumn.MaxLength = 5000
                                    tmpColumn.ReadOnly = False
                                Next
                                adapter.Fill(dt_Data_Temp)
                            End Using
                        End Using
                    End Using
                End Using
            End If

            ' Replaces the constant 0 in ID with 1, 2, 3, and so on in row order.
            ' IdentifyDataFieldErrors skips this column, and its error rows keep this number.
            Dim ID As Integer = 1
            For i = 0 To dt_Data_Temp.Rows.Count - 1
                dt_Data_Temp.Rows(i).Item("ID") = ID
                ID += 1
            Next

            ' Columns are renamed in two passes. Renaming column 0 straight to a spec name that
            ' another column still holds would raise a duplicate-name error, so every column first
            ' gets a unique "kwnclpag" + index name. The table must have at least ImportSpec.Count
            ' columns.
            Dim Cols_this_ImportType As Integer = ImportSpec.Count
            For i = 0 To Cols_this_ImportType - 1
                dt_Data_Temp.Columns.Item(i).ColumnName = "kwnclpag" & i.ToString
                dt_Data_Temp.Columns.Item(i).Caption = "kwnclpag" & i.ToString
            Next
            ' After the first pass no early column holds a spec name, so each rename can only
            ' clash with a column beyond ImportSpec.Count.
            For i = 0 To Cols_this_ImportType - 1
                dt_Data_Temp.Columns.Item(i).ColumnName = ImportSpec(i)(0)
                dt_Data_Temp.Columns.Item(i).Caption = ImportSpec(i)(0)
            Next

            ' Reading fills the first 20 steps of the bar, and the function always finishes at 20.
            SettingProgressBarValue = 20
            Me.ProgressBar1.Value = SettingProgressBarValue

            Return dt_Data_Temp
        Catch ex As Exception
            ' The function then returns Nothing, because VB gives a Function with no Return its
            ' default value.
            ErrMsgbox.Show("Error reading data.  Check that the SQL datasource is correctly returning data and no leading or training spaces exist for each field." & vbNewLine & ex.Message, ex.StackTrace)
        End Try
    End Function

    ''' <summary>
    ''' Splits a possibly qualified name with SQL Server PARSENAME and rebuilds it as bracketed
    ''' parts. For example, "dbo.Students" gives NULL, NULL, dbo, Students and becomes
    ''' "[dbo].[Students]", and a part "a]b" becomes "[a]]b]".
    ''' </summary>
    Private Function QuotedSqlObjectName(ByVal connection As System.Data.SqlClient.SqlConnection, ByVal strDataSource As String) As String
        Dim parts As New List(Of String)
        Using command As New System.Data.SqlClient.SqlCommand("SELECT PARSENAME(@DataSource, 4), PARSENAME(@DataSource, 3), PARSENAME(@DataSource, 2), PARSENAME(@DataSource, 1)", connection)
            command.CommandType = System.Data.CommandType.Text
            command.CommandTimeout = SQLConnectionStringTimeout()
            ' Nothing is sent as an empty string, because AddWithValue with Nothing would leave
            ' the parameter without a value.
            command.Parameters.AddWithValue("@DataSource", If(strDataSource, String.Empty))
            Using reader As System.Data.SqlClient.SqlDataReader = command.ExecuteReader()
                If reader.Read() Then
                    ' Columns come back from server part to object part. Leading NULLs, meaning
                    ' unqualified parts, are dropped. A NULL after a present part keeps its place
                    ' as an empty string, so "db..T" gives "[db]..[T]".
                    For i As Integer = 0 To reader.FieldCount - 1
                        If Not reader.IsDBNull(i) Then
                            parts.Add("[" & reader.GetString(i).Replace("]", "]]") & "]")
                        ElseIf parts.Count > 0 Then
                            parts.Add(String.Empty)
                        End If
                    Next
                End If
            End Using
        End Using
        ' The last element is the object name itself. A name PARSENAME cannot split yields no
        ' parts, and a missing object part leaves an empty last element; both throw
        ' ArgumentException, which the caller's Catch reports.
        If parts.Count = 0 OrElse String.IsNullOrEmpty(parts(parts.Count - 1)) Then
            Throw New ArgumentException("The Table / View name is not valid: " & strDataSource)
        End If
        Return String.Join(".", parts)
    End Function

    ''' <summary>
    ''' Builds the query that ReadXLSFile uses on every provider attempt. OLE DB parameters are
    ''' positional, so the single ? takes AcademicYearID and every row gets it as a constant second
    ''' column after the 0 ID column.
    ''' </summary>
    Private Function CreateStudentSheetAdapter(ByVal oleDBConnection As OleDb.OleDbConnection, ByVal AcademicYearID As String) As OleDb.OleDbDataAdapter
        Dim adapter As New OleDb.OleDbDataAdapter("select 0 AS ID, ? AS AcademicYearID, * from [Student$]", oleDBConnection)
        adapter.SelectCommand.Parameters.AddWithValue("AcademicYearID", If(AcademicYearID, String.Empty))
        Return adapter
    End Function

    ''' <summary>
    ''' Returns the Student worksheet as a table with renumbered IDs and spec names, cut to
    ''' ImportSpec.Count columns, or Nothing when no provider can read the file.
    ''' </summary>
    Private Function ReadXLSFile(ByVal strFilePathandName As String, ByVal AcademicYearID As String, ByVal ImportSpec As List(Of List(Of String))) As DataTable
        Dim SettingProgressBarValue As Integer = 0
        Me.lblProgressBar.Text = "Reading Data from xls spreadsheet (Student worksheet)."
        Dim dt_Uncategorised_Data As New DataTable
        Dim oleDBConnection As OleDb.OleDbConnection
        Dim adapter As OleDb.OleDbDataAdapter

        ' Providers are tried in order: Jet 4.0 (Excel 8.0), then ACE 12.0, 15.0 and 16.0. The
        ' first successful Fill wins, so a file only needs one installed provider that can open
        ' it.
        Try
            oleDBConnection = New OleDb.OleDbConnection("provider=Microsoft.Jet.OLEDB.4.0;Data Source='" & strFilePathandName & "';Extended Properties=Excel 8.0;")
            adapter = CreateStudentSheetAdapter(oleDBConnection, AcademicYearID)
            adapter.TableMappings.Add("Table", "TestTable")
            adapter.Fill(dt_Uncategorised_Data)
            oleDBConnection.Close()
        Catch ex8 As Exception
            Try
                oleDBConnection = New OleDb.OleDbConnection("provider=Microsoft.ACE.OLEDB.12.0;Data Source='" & strFilePathandName & "';Extended Properties=Excel 12.0;")
                adapter = CreateStudentSheetAdapter(oleDBConnection, AcademicYearID)
                adapter.TableMappings.Add("Table", "TestTable")
                adapter.Fill(dt_Uncategorised_Data)
                oleDBConnection.Close()
            Catch ex12 As Exception
                Try
                    oleDBConnection = New OleDb.OleDbConnection("provider=Microsoft.ACE.OLEDB.15.0;Data Source='" & strFilePathandName & "';Extended Properties=Excel 15.0;")
                    adapter = CreateStudentSheetAdapter(oleDBConnection, AcademicYearID)
                    adapter.TableMappings.Add("Table", "TestTable")
                    adapter.Fill(dt_Uncategorised_Data)
                    oleDBConnection.Close()
                Catch ex16 As Exception
                    Try
                        oleDBConnection = New OleDb.OleDbConnection("provider=Microsoft.ACE.OLEDB.16.0;Data Source='" & strFilePathandName & "';Extended Properties=Excel 16.0;")
                        adapter = CreateStudentSheetAdapter(oleDBConnection, AcademicYearID)
                        adapter.TableMappings.Add("Table", "TestTable")
                        adapter.Fill(dt_Uncategorised_Data)
                        oleDBConnection.Close()
                    Catch ex16_1 As Exception
                        ' The message and stack trace join all four failures in the order the
                        ' providers were tried.
                        ErrMsgbox.Show("There was a problem connecting to and reading from the Excel spreadsheet" & vbNewLine & ex8.Message & vbNewLine & ex12.Message & vbNewLine & ex16.Message & vbNewLine & ex16_1.Message, ex8.StackTrace & vbNewLine & ex12.StackTrace & vbNewLine & ex16.StackTrace & vbNewLine & ex16_1.StackTrace)
                        Return Nothing
                    End Try
                End Try
            End Try
        End Try


        ' Same 1-based renumbering of ID as the SQL read.
        Dim ID As Integer = 1
        For i = 0 To dt_Uncategorised_Data.Rows.Count - 1
            dt_Uncategorised_Data.Rows(i).Item("ID") = ID
            ID += 1
        Next

        ' Two-pass renaming through unique "kwnclpag" names avoids duplicate-name errors when a
        ' spec name already belongs to another column.
        Dim Cols_this_ImportType As Integer = ImportSpec.Count
        For i = 0 To Cols_this_ImportType - 1
            dt_Uncategorised_Data.Columns.Item(i).ColumnName = "kwnclpag" & i.ToString
            dt_Uncategorised_Data.Columns.Item(i).Caption = "kwnclpag" & i.ToString
        Next
        For i = 0 To Cols_this_ImportType - 1
            dt_Uncategorised_Data.Columns.Item(i).ColumnName = ImportSpec(i)(0)
            dt_Uncategorised_Data.Columns.Item(i).Caption = ImportSpec(i)(0)
        Next
        ' Trailing columns beyond the spec are dropped. For example, with 10 spec entries and a
        ' sheet of 12 columns, the table holds 14 columns (ID, AcademicYearID and the sheet
        ' columns), so the last 4 are removed.
        Do Until dt_Uncategorised_Data.Columns.Count <= ImportSpec.Count
            dt_Uncategorised_Data.Columns.RemoveAt(dt_Uncategorised_Data.Columns.Count - 1)
        Loop

        SettingProgressBarValue = 20
        Me.ProgressBar1.Value = SettingProgressBarValue

        Return dt_Uncategorised_Data
    End Function


    ''' <summary>
    ''' Returns a table listing only rows whose field count differs from NumCols or that fail to
    ''' parse, or one row of 0 columns when the file yields no rows. An empty table means every row
    ''' matched.
    ''' </summary>
    Private Function CheckNumColumnsCSV(ByVal strFilePathandName As String, ByVal NumCols As Integer) As DataTable
        'Return value if no issues with number of columns.
        'when used in Else of (InputName = "Student" Then), 20 is the max ProgressBar value.
        Dim SettingProgressBarMaxValue As Integer = 20
        ' The bar moves from 0 to 20 in proportion to records read out of the file's physical line
        ' count.
        Dim SettingProgressBarValue As Integer = 0
        Dim cnt_TotalLoops As Integer
        Try
            ' If the file cannot be read here, 20000 is used as a line count so the division below
            ' still has a nonzero divisor.
            cnt_TotalLoops = File.ReadAllLines(strFilePathandName).Length
        Catch
            cnt_TotalLoops = 20000
        End Try

        Me.lblProgressBar.Text = "Checking the number Of columns In the datasource."

        ' Parses the file as comma-delimited, so quoted fields may contain commas and a quoted
        ' field can span lines. That makes cnt_RowID count records, which can be fewer than the
        ' lines counted above.
        Dim tfp As New Microsoft.VisualBasic.FileIO.TextFieldParser(strFilePathandName)
        Dim cnt_RowID As Integer = 0
        Dim dt As DataTable = Nothing
        tfp.TextFieldType = Microsoft.VisualBasic.FileIO.FieldType.Delimited
        tfp.SetDelimiters(",")

        Dim currentRow As String()
        'Loop Through all fields in the file. 
        'If any lines are corrupt, report an error and continue.
        Do While Not tfp.EndOfData
            Try
                'Read the fields for the current row.
                currentRow = tfp.ReadFields()
                ' A Nothing result is skipped without advancing the row count. The result table is
                ' only created once the first record is read, so an empty file still has dt as
                ' Nothing afterwards.
                If Not currentRow Is Nothing Then
                    If dt Is Nothing Then
                        dt = New DataTable("dt_ColCount")
                        Dim dcErrors As New DataColumn
                        dcErrors.DataType = System.Type.GetType("System.String")
                        dcErrors.ColumnName = "RowNumber"
                        dcErrors.Caption = "RowNumber"
                        dcErrors.ReadOnly = True
                        dcErrors.Unique = False
                        dt.Columns.Add(dcErrors)
                        dcErrors = New DataColumn
                        dcErrors.DataType = System.Type.GetType("System.String")
                        dcErrors.ColumnName = "ExpectedColumns"
                        dcErrors.Caption = "Expected Columns"
                        dcErrors.ReadOnly = True
                        dcErrors.Unique = False
                        dt.Columns.Add(dcErrors)
                        dcErrors = New DataColumn
                        dcErrors.DataType = System.Type.GetType("System.String")
                        dcErrors.ColumnName = "ActualColumns"
                        dcErrors.Caption = "Actual Columns"
                        dcErrors.ReadOnly = True
                        dcErrors.Unique = False
                        dt.Columns.Add(dcErrors)
                    End If
                    ' GetUpperBound(0) is the last index, so the field count is intx + 1. For
                    ' example, NumCols = 5 and a third record with 4 fields adds the row ("3",
                    ' "5", "4").
                    Dim intx = currentRow.GetUpperBound(0)
                    If (intx + 1) <> NumCols Then
                        Dim drErrors As DataRow = dt.NewRow
                        drErrors("RowNumber") = cnt_RowID + 1
                        drErrors("ExpectedColumns") = NumCols
                        drErrors("ActualColumns") = intx + 1
                        dt.Rows.Add(drErrors)
                    End If
                    cnt_RowID = cnt_RowID + 1
                    Try
                        ' VB "/" is floating-point division. For example, with 200 lines at record
                        ' 50, 20 / 200 * 50 = 5. Any ProgressBar error, such as a value past
                        ' Maximum when records outnumber the estimate, is swallowed so it cannot
                        ' stop the check.
                        SettingProgressBarValue = SettingProgressBarMaxValue / cnt_TotalLoops * cnt_RowID
                        Me.ProgressBar1.Value = SettingProgressBarValue
                    Catch ex As Exception

                    End Try
                End If
            Catch ex As Microsoft.VisualBasic.FileIO.MalformedLineException
                ' The parser moves past the bad line, so the loop carries on. The record is still
                ' counted, so later row numbers stay aligned with records read.
                If dt Is Nothing Then dt = NewColumnCountTable()
                Dim drErrors As DataRow = dt.NewRow
                drErrors("RowNumber") = cnt_RowID + 1
                drErrors("ExpectedColumns") = "Malformed Row"
                drErrors("ActualColumns") = ex.Message
                dt.Rows.Add(drErrors)
                cnt_RowID = cnt_RowID + 1
            End Try
        Loop
        ' No records at all gives one row that expects NumCols and finds 0, so the caller sees a
        ' mismatch instead of an empty, all-clear table.
        If dt Is Nothing Then
            dt = NewColumnCountTable()
            dt.Rows.Add("1", NumCols, 0)
        End If

        tfp.Dispose()
        Return dt
    End Function

    ''' <summary>
    ''' Builds the empty three-column string table that every column check returns: RowNumber,
    ''' ExpectedColumns and ActualColumns. All three columns are read-only, which only blocks edits
    ''' once rows exist.
    ''' </summary>
    Private Function NewColumnCountTable() As DataTable
        Dim dtNew As New DataTable("dt_ColCount")
        For Each colNames As String() In {New String() {"RowNumber", "RowNumber"}, New String() {"ExpectedColumns", "Expected Columns"}, New String() {"ActualColumns", "Actual Columns"}}
            Dim dcErrors As New DataColumn(colNames(0), System.Type.GetType("System.String"))
            dcErrors.Caption = colNames(1)
            dcErrors.ReadOnly = True
            dcErrors.Unique = False
            dtNew.Columns.Add(dcErrors)
        Next
        Return dtNew
    End Function

    ''' <summary>
    ''' Compares NumCols with the number of columns SQL Server lists for the object and returns an
    ''' empty table on a match, a one-row table on a mismatch or error, or Nothing when
    ''' IsConnectionOK fails.
    ''' </summary>
    Private Function CheckNumColumnsSQL(ByVal strConnectionString As String, ByVal strDataSource As String, ByVal NumCols As Integer) As DataTable
        'Return value if no issues with number of columns.
        Me.lblProgressBar.Text = "Checking the number Of columns In the datasource."
        Dim NumColsDataSource As Integer = 0
        Dim dt As DataTable = Nothing
        Dim dt_Temp As New DataTable
        Dim objDataAccessLayer As New DBConnectionString
        Dim DBConnection As String = objDataAccessLayer.DatabaseConnectionString
        If IsConnectionOK(SQLConnectionString) Then
            Try
                Using connection As New System.Data.SqlClient.SqlConnection(SQLConnectionString)
                    ' OBJECT_ID of an unknown name is NULL, so COUNT(*) is 0 and a missing table
                    ' or view shows up as a count mismatch rather than an error. The count covers
                    ' only the object's own columns, not the ID column that ReadSQLDataSource
                    ' adds.
                    Using command As New System.Data.SqlClient.SqlCommand("SELECT COUNT(*) FROM sys.columns WHERE OBJECT_ID = OBJECT_ID(@DataSource) ",
                                                      connection)
                        command.CommandType = System.Data.CommandType.Text
                        command.CommandTimeout = SQLConnectionStringTimeout()
                        command.Parameters.AddWithValue("@DataSource", strDataSource)
                        Using adapter As New System.Data.SqlClient.SqlDataAdapter(command)
                            Using dt_Temp
                                adapter.Fill(dt_Temp)
                            End Using
                        End Using
                    End Using
                End Using
                ' The count is taken as 0 whenever the result is empty, blank or not numeric, so
                ' an unreadable count also reports as a mismatch.
                If dt_Temp.Rows.Count > 0 Then
                    'CInt("""") fails
                    'IsNumeric(Nothing) returns false. 
                    'So check that items is not nothing, not blank string, is numeric and convert to integer.
                    If String.IsNullOrWhiteSpace(dt_Temp.Rows(0).ItemArray(0).ToString) Then
                        NumColsDataSource = 0
                    Else
                        If IsNumeric(dt_Temp.Rows(0).ItemArray(0)) Then
                            NumColsDataSource = dt_Temp.Rows(0).ItemArray(0)
                        Else
                            NumColsDataSource = 0
                        End If
                    End If
                Else
                    NumColsDataSource = 0
                End If

                ' dt is always Nothing at this point, so the result table is built on every
                ' successful query.
                If dt Is Nothing Then
                    dt = New DataTable("dt_ColCount")
                    Dim dcErrors As New DataColumn
                    dcErrors.DataType = System.Type.GetType("System.String")
                    dcErrors.ColumnName = "RowNumber"
                    dcErrors.Caption = "RowNumber"
                    dcErrors.ReadOnly = True
                    dcErrors.Unique = False
                    dt.Columns.Add(dcErrors)
                    dcErrors = New DataColumn
                    dcErrors.DataType = System.Type.GetType("System.String")
                    dcErrors.ColumnName = "ExpectedColumns"
                    dcErrors.Caption = "Expected Columns"
                    dcErrors.ReadOnly = True
                    dcErrors.Unique = False
                    dt.Columns.Add(dcErrors)
                    dcErrors = New DataColumn
                    dcErrors.DataType = System.Type.GetType("System.String")
                    dcErrors.ColumnName = "ActualColumns"
                    dcErrors.Caption = "Actual Columns"
                    dcErrors.ReadOnly = True
                    dcErrors.Unique = False
                    dt.Columns.Add(dcErrors)

                    ' For example, NumCols = 12 with 11 columns found adds ("1", "12", "11"). When
                    ' the counts match, the table is returned empty.
                    If NumCols <> NumColsDataSource Then
                        Dim drErrors As DataRow = dt.NewRow
                        drErrors("RowNumber") = "1"
                        drErrors("ExpectedColumns") = NumCols
                        drErrors("ActualColumns") = NumColsDataSource
                        dt.Rows.Add(drErrors)
                    End If
                End If

            Catch ex As Exception
                ' If the failure happened before dt was built, dt.NewRow throws, and the inner
                ' handler shows the message instead; dt then stays Nothing and Nothing is
                ' returned.
                Try
                    Dim drErrors As DataRow = dt.NewRow
                    drErrors("RowNumber") = "1"
                    drErrors("ExpectedColumns") = "Malformed Row"
                    drErrors("ActualColumns") = ex.Message
                    dt.Rows.Add(drErrors)
                Catch ex1 As Exception
                    ErrMsgbox.Show("There was an Error returning data from the Table / View. " & vbNewLine & "Please verify that the Table / View can Return data correctly in the format required." & vbNewLine & ex.Message, ex.StackTrace)
                End Try
            End Try
        End If

        Return dt
    End Function

    ''' <summary>
    ''' Reads at most one row of the Student worksheet to confirm the file opens. It returns an
    ''' empty table when either provider reads it, or one "Malformed Row" entry carrying the last
    ''' provider's error.
    ''' </summary>
    Private Function CheckNumColumnsXLS(ByVal strFilePathandName As String, ByVal NumCols As Integer) As DataTable
        'Return value if no issues with number of columns.

        Me.lblProgressBar.Text = "Checking the number Of columns In the xls File (Student worksheet)."
        Dim dt As DataTable = Nothing
        Dim dt_Uncategorised_Data As New DataTable
        Dim strReadError As String = Nothing
        Try
            Dim oledbconn As OleDb.OleDbConnection
            Dim adapter As OleDb.OleDbDataAdapter

            ' Only Jet 4.0 and then ACE 12.0 are tried here; the ACE 12.0 failure message is kept
            ' for the result row.
            Try
                oledbconn = New OleDb.OleDbConnection("provider= Microsoft.Jet.OLEDB.4.0;Data Source='" & strFilePathandName & "';Extended Properties=Excel 8.0;")
                adapter = New OleDb.OleDbDataAdapter("select TOP 1 * from [Student$]", oledbconn)
                adapter.TableMappings.Add("Table", "TestTable")
                adapter.Fill(dt_Uncategorised_Data)
                oledbconn.Close()
            Catch ex8 As Exception
                Try
                    oledbconn = New OleDb.OleDbConnection("provider=Microsoft.ACE.OLEDB.12.0;Data Source='" & strFilePathandName & "';Extended Properties=Excel 12.0;")
                    adapter = New OleDb.OleDbDataAdapter("select TOP 1 * from [Student$]", oledbconn)
                    adapter.TableMappings.Add("Table", "TestTable")
                    adapter.Fill(dt_Uncategorised_Data)
                    oledbconn.Close()
                Catch ex12 As Exception
                    ErrMsgbox.Show("There was a problem connecting to and reading from the Excel spreadsheet" & vbNewLine & ex8.Message & vbNewLine & ex12.Message, ex8.StackTrace & vbNewLine & ex12.StackTrace)
                    ' The message box has already shown both failures; strReadError only drives
                    ' the row added below.
                    strReadError = ex12.Message
                End Try
            End Try

            If dt Is Nothing Then
                dt = New DataTable("dt_ColCount")
                Dim dcErrors As New DataColumn
                dcErrors.DataType = System.Type.GetType("System.String")
                dcErrors.ColumnName = "RowNumber"
                dcErrors.Caption = "RowNumber"
                dcErrors.ReadOnly = True
                dcErrors.Unique = False
                dt.Columns.Add(dcErrors)

                dcErrors = New DataColumn
                dcErrors.DataType = System.Type.GetType("System.String")
                dcErrors.ColumnName = "ExpectedColumns"
                dcErrors.Caption = "Expected Columns"
                dcErrors.ReadOnly = True
                dcErrors.Unique = False
                dt.Columns.Add(dcErrors)

                dcErrors = New DataColumn
                dcErrors.DataType = System.Type.GetType("System.String")
                dcErrors.ColumnName = "ActualColumns"
                dcErrors.Caption = "Actual Columns"
                dcErrors.ReadOnly = True
                dcErrors.Unique = False
                dt.Columns.Add(dcErrors)
            End If
            ' strReadError is set only when both providers failed.
            If strReadError IsNot Nothing Then
                Dim drErrors As DataRow = dt.NewRow
                drErrors("RowNumber") = "1"
                drErrors("ExpectedColumns") = "Malformed Row"
                drErrors("ActualColumns") = strReadError
                dt.Rows.Add(drErrors)
            End If
        Catch ex As Exception
            ' Handles failures outside the provider attempts, such as building the table, using
            ' the same "Malformed Row" layout.
            Dim drErrors As DataRow = dt.NewRow
            drErrors("RowNumber") = "1"
            drErrors("ExpectedColumns") = "Malformed Row"
            drErrors("ActualColumns") = ex.Message
            dt.Rows.Add(drErrors)
        End Try

        Return dt
    End Function

    ''' <summary>
    ''' Returns a copy of dt that keeps only the rows with at least one invalid field. Each invalid
    ''' cell is replaced by its first 400 characters plus an error note, and valid cells in those
    ''' rows are left as they were.
    ''' </summary>
    Private Function IdentifyDataFieldErrors(ByVal dt As DataTable, ByVal ImportSpec As List(Of List(Of String))) As DataTable
        'Set Progress Bar values to start at 40, max at 60

        Dim SettingProgressBarMaxValue As Integer = 20
        Dim SettingProgressBarValue As Integer = 0

        Dim RowID As Integer = 0
        Dim TotalRows As Integer
        Try
            TotalRows = dt.Rows.Count
        Catch
            TotalRows = 20000
        End Try

        Me.lblProgressBar.Text = "Checking that each field has valid data."

        Dim DataOK As Boolean = False
        Dim strError As String = ""
        ' Clone copies the structure without rows, so the column types can still be set to String.
        ' Imported rows then hold text, and the error notes can replace values of any original
        ' type. MaxLength 5000 bounds each cell.
        Dim dt2 As DataTable = dt.Clone
        Dim Columnscnt As Integer = 0
        For Columnscnt = 0 To dt2.Columns.Count - 1
            dt2.Columns(Columnscnt).DataType = GetType(String)
            dt2.Columns(Columnscnt).MaxLength = 5000
        Next
        ' AcceptChanges marks the imported rows Unchanged. Delete inside the For Each then only
        ' flags a row as Deleted instead of removing it from the collection being enumerated, and
        ' the closing AcceptChanges removes the flagged rows.
        For Each dRow In dt.Rows
            dt2.ImportRow(dRow)
        Next
        dt2.AcceptChanges()
        If dt2.Rows.Count > 0 Then
            For Each dRow As DataRow In dt2.Rows
                DataOK = False
                ' Column 0 is the ID and is never checked. The column index also indexes
                ' ImportSpec, so ImportSpec needs at least as many entries as the table has
                ' columns.
                For i As Integer = 1 To dRow.ItemArray.Count - 1
                    If Not String.IsNullOrEmpty(Trim(dRow.ItemArray(i).ToString)) Then
                        ' Type names not listed here pass any non-blank value.
                        Select Case ImportSpec(i)(1)
                            Case "System.String"
                                ' The limit is ImportSpec(i)(2), converted from text to Integer
                                ' implicitly. Length is measured after trimming, so surrounding
                                ' spaces do not count.
                                If Not IsValidString(dRow.ItemArray(i).ToString, ImportSpec(i)(2)) Then
                                    strError = dRow.ItemArray(i).ToString.Substring(0, Math.Min(dRow.ItemArray(i).ToString.Length, 400)) & " (!)Text Field" & vbNewLine & "Text exceeds " & ImportSpec(i)(2).ToString & " character(s)"
                                    dRow.Item(i) = strError.Substring(0, Math.Min(strError.Length, 499))
                                    DataOK = True
                                End If
                            Case "System.Boolean"
                                If Not IsValidBoolean(dRow.ItemArray(i).ToString) Then
                                    strError = dRow.ItemArray(i).ToString.Substring(0, Math.Min(dRow.ItemArray(i).ToString.Length, 400)) & " (!)Boolean Field" & vbNewLine & "Allowed values are Y, N, 1, 0, True, False"
                                    dRow.Item(i) = strError.Substring(0, Math.Min(strError.Length, 499))
                                    DataOK = True
                                End If
                            Case "System.DateTime"
                                Dim strDate1 As String = ""
                                ' When the trimmed value contains a space, only the text before
                                ' the first space is tested. InStr is 1-based, so Substring(0,
                                ' position) ends at the space, and IsValidDate trims it off; a
                                ' value with a time part is judged on its date alone.
                                If InStr(Trim(dRow.ItemArray(i)), " ") > 0 Then
                                    strDate1 = LTrim(Trim(dRow.ItemArray(i).ToString).Substring(0, InStr(Trim(dRow.ItemArray(i)), " ")))
                                Else
                                    strDate1 = dRow.ItemArray(i).ToString
                                End If
                                If Not IsValidDate(strDate1) Then
                                    strError = dRow.ItemArray(i).ToString.Substring(0, Math.Min(dRow.ItemArray(i).ToString.Length, 400)) & " (!)Date Field" & vbNewLine & "Date Format must be dd/mm/yyyy"
                                    dRow.Item(i) = strError.Substring(0, Math.Min(strError.Length, 499))
                                    DataOK = True
                                End If
                            Case "System.Int32", "System.Decimal"
                                If Not IsValidNumeric(dRow.ItemArray(i).ToString) Then
                                    strError = dRow.ItemArray(i).ToString.Substring(0, Math.Min(dRow.ItemArray(i).ToString.Length, 400)) & " (!)Numeric Field" & vbNewLine & "Must be a number"
                                    dRow.Item(i) = strError.Substring(0, Math.Min(strError.Length, 499))
                                    DataOK = True
                                End If
                        End Select
                    Else
                        ' A blank value is only an error when item 3 of the spec is exactly
                        ' "True". The note names the type with "System." removed, for example
                        ' "Int32", and the cell is capped at 99 characters.
                        If ImportSpec(i)(3) = "True" Then
                            strError = dRow.ItemArray(i).ToString.Substring(0, Math.Min(dRow.ItemArray(i).ToString.Length, 50)) & " (!)Required Field (" & Replace(ImportSpec(i)(1).ToString, "System.", "") & " field)"
                            dRow.Item(i) = strError.Substring(0, Math.Min(strError.Length, 99))
                            DataOK = True
                        End If
                    End If
                Next
                ' DataOK is True when this row has an error. Rows without one are flagged for
                ' removal, so only rows with errors survive.
                If Not DataOK Then dRow.Delete()
                RowID = RowID + 1
                Try
                    ' The bar runs from 40 to 60. For example, with 100 rows, after 25 rows it
                    ' shows 40 + 20 / 100 * 25 = 45. Errors from setting the bar are ignored.
                    SettingProgressBarValue = 40 + (SettingProgressBarMaxValue / TotalRows * RowID)
                    Me.ProgressBar1.Value = SettingProgressBarValue
                Catch ex As Exception

                End Try
            Next
        End If

        'remove remaining records without change.  Can cause an error.

        dt2.AcceptChanges()

        Return dt2
    End Function

    ''' <summary>
    ''' Compares case-insensitively after trimming, so " y " and "True" pass while "Yes" does not.
    ''' </summary>
    Private Function IsValidBoolean(ByVal str As String) As Boolean
        IsValidBoolean = False
        Select Case Trim(str).ToUpper
            Case "1", "0", "TRUE", "FALSE", "Y", "N", "2"
                IsValidBoolean = True
            Case Else
                IsValidBoolean = False
        End Select
    End Function

    ''' <summary>
    ''' Passes when the trimmed text has no more than len characters; for example, len 3 accepts
    ''' "abc " but rejects "abcd".
    ''' </summary>
    Private Function IsValidString(ByVal str As String, ByVal len As Integer) As Boolean
        IsValidString = False
        If Trim(str).ToUpper.Length <= len Then
            IsValidString = True
        End If
    End Function

    ''' <summary>
    ''' Accepts a one- or two-digit day, a one- or two-digit month and a four-digit year separated
    ''' by "/". It uses the invariant culture, so the PC's regional settings do not change the
    ''' result; a two-digit year or any time part fails.
    ''' </summary>
    Private Function IsValidDate(ByVal str As String) As Boolean
        'Validate against separate Excel Import requirement that no time given.
        Dim dateFormats() As String = {"d/MM/yyyy", "dd/MM/yyyy", "dd/M/yyyy", "d/M/yyyy"}
        Dim parseDate As DateTime
        IsValidDate = False
        If (DateTime.TryParseExact(Trim(str), dateFormats, CultureInfo.InvariantCulture, DateTimeStyles.None, parseDate)) Then
            IsValidDate = True
        End If
    End Function

    ''' <summary>
    ''' Uses VB IsNumeric on the trimmed text, which follows the current culture's number format, so
    ''' what passes can depend on regional settings.
    ''' </summary>
    Private Function IsValidNumeric(ByVal str As String) As Boolean
        IsValidNumeric = False
        If IsNumeric(Trim(str)) Then IsValidNumeric = True
    End Function

End Class
