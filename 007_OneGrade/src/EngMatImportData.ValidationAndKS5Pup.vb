' Validates and loads student import data for a form. It reads an Excel Student worksheet or a
' comma-delimited file into a DataTable: leading ID and AcademicYearID columns come first,
' followed by columns named from an ImportSpec. It checks the column counts of CSV, Excel and SQL
' sources, then flags field values that break the spec. ImportSpec is a list of per-column string
' lists: item 0 is the column name, item 1 a .NET type name, item 2 a maximum length and item 3
' "True" for a required field; ReadXLSFile and IdentifyDataFieldErrors pair these entries with
' table columns by position. The column checks share a RowNumber/ExpectedColumns/ActualColumns
' table in which each row records one mismatch or read error. Each step writes lblProgressBar and
' moves ProgressBar1 through its own band: 0 to 20 for reading and counting, 20 to 40 for the
' CSV_KS5Pup reader, and 40 to 60 for field validation.
Imports System.Data.SqlClient
Imports System.IO

Partial Public Class EngMatImportData
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads the Student worksheet, trying the Jet 4.0 provider and then ACE 12.0, 15.0 and 16.0.
    ''' The first one that fills the table is used, and a message box shows all four errors only
    ''' when every one fails, and Nothing is then returned. The result has the ID and AcademicYearID columns first, then the
    ''' sheet's columns renamed to the ImportSpec names, with any columns beyond the spec count
    ''' dropped.
    ''' </summary>
    Private Function ReadXLSFile(ByVal strFilePathandName As String, ByVal AcademicYearID As String, ByVal ImportSpec As List(Of List(Of String))) As System.Data.DataTable

        Dim PercentComplete As Integer = 0

        lblProgressBar.Text = "Reading Data from xls spreadsheet (Student worksheet)."

        Dim dt As New System.Data.DataTable
        Dim numberOfColumns As Integer

        Dim connXLS As System.Data.OleDb.OleDbConnection
        Try
            ' Each provider attempt builds its own connection and adapter, and a failed Fill drops
            ' into the next nested Catch, so dt is filled by the first provider that can open the
            ' file. Jet uses the Excel 8.0 property, while each ACE attempt uses the Excel 12.0 or
            ' later property.
            connXLS = New System.Data.OleDb.OleDbConnection("provider=Microsoft.Jet.OLEDB.4.0;Data Source='" & strFilePathandName & "';Extended Properties=Excel 8.0;")
            ' The academic year is written into the query as a string literal with each apostrophe
            ' doubled, so ab'c becomes 'ab''c' and cannot end the literal early. The constant 0
            ' only reserves the ID column; the real IDs are set after the fill.
            Dim daXLS As New System.Data.OleDb.OleDbDataAdapter("select 0 AS ID, '" & Replace(AcademicYearID, "'", "''") & "' AS AcademicYearID, * from [Student$]", connXLS)
            daXLS.TableMappings.Add("Table", "TestTable")
            daXLS.Fill(dt)
            connXLS.Close()
        Catch ex_1 As Exception
            Try
                connXLS = New System.Data.OleDb.OleDbConnection("provider=Microsoft.ACE.OLEDB.12.0;Data Source='" & strFilePathandName & "';Extended Properties=Excel 12.0;")
                Dim daXLS As New System.Data.OleDb.OleDbDataAdapter("select 0 AS ID, '" & Replace(AcademicYearID, "'", "''") & "' AS AcademicYearID, * from [Student$]", connXLS)
                daXLS.TableMappings.Add("Table", "TestTable")
                daXLS.Fill(dt)
                connXLS.Close()
            Catch ex_2 As Exception
                Try
                    connXLS = New System.Data.OleDb.OleDbConnection("provider=Microsoft.ACE.OLEDB.15.0;Data Source='" & strFilePathandName & "';Extended Properties=Excel 15.0;")
                    Dim daXLS As New System.Data.OleDb.OleDbDataAdapter("select 0 AS ID, '" & Replace(AcademicYearID, "'", "''") & "' AS AcademicYearID, * from [Student$]", connXLS)
                    daXLS.TableMappings.Add("Table", "TestTable")
                    daXLS.Fill(dt)
                    connXLS.Close()
                Catch ex_2a As Exception
                    Try
                        connXLS = New System.Data.OleDb.OleDbConnection("provider=Microsoft.ACE.OLEDB.16.0;Data Source='" & strFilePathandName & "';Extended Properties=Excel 16.0;")
                        Dim daXLS As New System.Data.OleDb.OleDbDataAdapter("select 0 AS ID, '" & Replace(AcademicYearID, "'", "''") & "' AS AcademicYearID, * from [Student$]", connXLS)
                        daXLS.TableMappings.Add("Table", "TestTable")
                        daXLS.Fill(dt)
                        connXLS.Close()
                    Catch ex_2b As Exception
                        ' The four messages are shown together, with the four stack traces as the
                        ' detail text. Returning Nothing here means the caller receives no table
                        ' at all.
                        ErrMsgbox.Show("There was a problem connecting to and reading from the Excel spreadsheet" & vbCrLf & _
                           ex_1.Message & vbCrLf & _
                           ex_2.Message & vbCrLf & _
                           ex_2a.Message & vbCrLf & _
                           ex_2b.Message, _
                           ex_1.StackTrace & vbCrLf & _
                           ex_2.StackTrace & vbCrLf & _
                           ex_2a.StackTrace & vbCrLf & _
                           ex_2b.StackTrace)
                        Return Nothing
                    End Try
                End Try
            End Try
        End Try


        ' Numbers the rows 1, 2, 3 and so on in sheet order, replacing the 0 that the query put in
        ' every row. A sheet with no data rows is left unchanged.
        Dim nextID As Integer = 1
        Dim CC As Integer = 0

        For CC = 0 To dt.Rows.Count - 1
            dt.Rows(CC).Item("ID") = nextID
            nextID = nextID + 1
        Next

        numberOfColumns = ImportSpec.Count ' number of columns that I want
        ' Renaming columns straight to the spec names could clash with a name still held by a
        ' later sheet column, and DataColumnCollection throws on duplicate names. Giving every
        ' spec-covered column a unique interim name first clears the way for the second pass.
        For colRP = 0 To numberOfColumns - 1
            dt.Columns(colRP).ColumnName = "kwnclpag" & colRP.ToString
            dt.Columns(colRP).Caption = "kwnclpag" & colRP.ToString
        Next
        For colRP = 0 To numberOfColumns - 1 ' ID / AcademicYearID included in import spec so table will have 1 extra column to rename
            dt.Columns(colRP).ColumnName = ImportSpec.Item(colRP).Item(0)
            dt.Columns(colRP).Caption = ImportSpec.Item(colRP).Item(0)
        Next

        ' Drops columns from the right until there is one column per spec entry. For example, ID
        ' and AcademicYearID plus 30 sheet columns against a 25-entry spec lose the last 7.
        Do While dt.Columns.Count > ImportSpec.Count ' Delete any additional columns
            dt.Columns.RemoveAt(dt.Columns.Count - 1)
        Loop

        ' Reading the sheet counts as the first 20 percent of the progress bar.
        PercentComplete = 20
        ProgressBar1.Value = PercentComplete

        Return dt

    End Function

    ''' <summary>
    ''' Returns one row for each CSV record whose field count differs from NumCols or which the
    ''' parser reports as malformed. The header record is counted too. A file that yields no records
    ''' gives one row of 0 columns.
    ''' </summary>
    Private Function CheckNumColumnsCSV(ByVal strFilePathandName As String, ByVal NumCols As Integer) As System.Data.DataTable

        Dim PercentComplete As Integer = 20
        Dim intPercentageComplete As Integer = 0

        ' NumLines is only the divisor for the progress bar, so a rough figure is enough when the
        ' whole file cannot be read.
        Dim NumLines As Integer
        Try
            NumLines = File.ReadAllLines(strFilePathandName).Length
        Catch ex_0 As Exception ' file is probably in use (being shown in Excel)
            NumLines = 20000 ' so assume 20000 lines - this will be corrected later on in the code
        End Try

        lblProgressBar.Text = "Checking the number Of columns In the datasource."

        Dim fileReader As Microsoft.VisualBasic.FileIO.TextFieldParser = _
            New Microsoft.VisualBasic.FileIO.TextFieldParser(strFilePathandName)
        Dim currentRow As Integer = 0
        Dim dt_ColCount As System.Data.DataTable = Nothing

        fileReader.TextFieldType = Microsoft.VisualBasic.FileIO.FieldType.Delimited
        ' Fields are split on commas. A line the parser cannot split raises
        ' MalformedLineException, which is caught below and recorded instead of ending the check.
        fileReader.SetDelimiters(",")

        ' The Finally releases the file even when an exception other than a malformed line leaves
        ' the loop.
        Try
        Do While Not fileReader.EndOfData
            Try

                    ' The result table is created on the first pass through the loop, so it
                    ' already exists before any row is recorded, including a malformed first line.
                    ' An empty file leaves it Nothing for the fallback after the loop.
                    If dt_ColCount Is Nothing Then
                        dt_ColCount = New System.Data.DataTable("dt_ColCount")
                        Dim col_ColCount As System.Data.DataColumn

                        col_ColCount = New System.Data.DataColumn
                        col_ColCount.DataType = System.Type.GetType("System.String")
                        col_ColCount.ColumnName = "RowNumber"
                        col_ColCount.Caption = "RowNumber"
                        col_ColCount.ReadOnly = True
                        col_ColCount.Unique = False
                        dt_ColCount.Columns.Add(col_ColCount)

                        col_ColCount = New System.Data.DataColumn
                        col_ColCount.DataType = System.Type.GetType("System.String")
                        col_ColCount.ColumnName = "ExpectedColumns"
                        col_ColCount.Caption = "Expected Columns"
                        col_ColCount.ReadOnly = True
                        col_ColCount.Unique = False
                        dt_ColCount.Columns.Add(col_ColCount)

                        col_ColCount = New System.Data.DataColumn
                        col_ColCount.DataType = System.Type.GetType("System.String")
                        col_ColCount.ColumnName = "ActualColumns"
                        col_ColCount.Caption = "Actual Columns"
                        col_ColCount.ReadOnly = True
                        col_ColCount.Unique = False
                        dt_ColCount.Columns.Add(col_ColCount)
                    End If

                Dim currentField As String()
                currentField = fileReader.ReadFields()
                If currentField IsNot Nothing Then

                    ' The field count is the upper bound plus 1. For example, with NumCols 12, a
                    ' record of 11 fields adds RowNumber n, Expected 12, Actual 11, and records
                    ' that match add nothing.
                    Dim LastColumn As Integer = currentField.GetUpperBound(0)

                    If LastColumn + 1 <> NumCols Then ' each import type will only succeed if the file has a specific number of columns

                        Dim dr_ColCount As System.Data.DataRow
                        dr_ColCount = dt_ColCount.NewRow()
                        ' RowNumber is 1-based over the records the parser returned, with the
                        ' header counted. A malformed line does not advance currentRow, so the
                        ' record after it shares its number.
                        dr_ColCount("RowNumber") = currentRow + 1
                        dr_ColCount("ExpectedColumns") = NumCols
                        dr_ColCount("ActualColumns") = LastColumn + 1
                        dt_ColCount.Rows.Add(dr_ColCount)
                    End If

                    currentRow = currentRow + 1

                    Try
                        ' Maps progress onto 0 to 20: with 200 lines, record 100 gives 20 / 200 *
                        ' 100 = 10. Any error from setting the bar is swallowed, so progress
                        ' display never stops the check.
                        intPercentageComplete = (PercentComplete / NumLines) * currentRow
                        ProgressBar1.Value = intPercentageComplete
                    Catch exProgressBar As Exception
                    End Try

                End If
            Catch ex As Microsoft.VisualBasic.FileIO.MalformedLineException
                ' The malformed line's position and the parser's message fill the text columns,
                ' and reading carries on with the next line.
                Dim dr_ColCount As System.Data.DataRow
                dr_ColCount = dt_ColCount.NewRow()
                dr_ColCount("RowNumber") = currentRow + 1
                dr_ColCount("ExpectedColumns") = "Malformed Row"
                dr_ColCount("ActualColumns") = ex.Message
                dt_ColCount.Rows.Add(dr_ColCount)
            End Try

        Loop

        Finally
            fileReader.Dispose()
        End Try
        ' With no records read, one row reporting 0 actual columns against NumCols is returned. It
        ' has the same three columns as the table built inside the loop.
        If dt_ColCount Is Nothing Then
            dt_ColCount = New System.Data.DataTable("dt_ColCount")
            dt_ColCount.Columns.Add("RowNumber", GetType(String)).ReadOnly = True
            dt_ColCount.Columns.Add("ExpectedColumns", GetType(String)).Caption = "Expected Columns"
            dt_ColCount.Columns("ExpectedColumns").ReadOnly = True
            dt_ColCount.Columns.Add("ActualColumns", GetType(String)).Caption = "Actual Columns"
            dt_ColCount.Columns("ActualColumns").ReadOnly = True
            dt_ColCount.Rows.Add("1", NumCols, 0)
        End If

        Return dt_ColCount

    End Function

    ''' <summary>
    ''' Counts the columns of the table or view named by strDataSource from sys.columns and returns
    ''' the same three-column table as the file checks: empty when the count equals NumCols,
    ''' otherwise one row for RowNumber 1. The connection comes from SQLConnectionString(), and when
    ''' IsConnectionOK rejects it no query runs and Nothing is returned. A name that OBJECT_ID
    ''' cannot resolve gives NULL, so COUNT(*) yields 0. For example, NumCols 15 against a view of
    ''' 14 columns gives Expected 15, Actual 14.
    ''' </summary>
    Private Function CheckNumColumnsSQL(ByVal strConnectionString As String, ByVal strDataSource As String, ByVal NumCols As Integer) As System.Data.DataTable

        lblProgressBar.Text = "Checking the number Of columns In the datasource."
        Dim dt_ColCount As System.Data.DataTable = Nothing

        Dim dt_Col_Count As New System.Data.DataTable
        Dim col_ColCount As System.Data.DataColumn
        Dim dr_ColCount As System.Data.DataRow
        Dim Number_Columns As Integer = 0

        Dim ConnStr As New DBConnectionString
        Dim strDBConnection = ConnStr.DatabaseConnectionString

        If (IsConnectionOK(SQLConnectionString())) Then

            Try
                Using sqlConExtract As SqlConnection = New SqlConnection(SQLConnectionString())
                    ' The object name is passed as a parameter, so a schema-qualified name such as
                    ' dbo.SomeView reaches OBJECT_ID as plain text.
                    Using myExtractCMD As New SqlCommand("SELECT COUNT(*) FROM sys.columns WHERE OBJECT_ID = OBJECT_ID(@DataSource) ", sqlConExtract)
                        myExtractCMD.CommandType = CommandType.Text
                        myExtractCMD.CommandTimeout = SQLConnectionStringTimeout()
                        myExtractCMD.Parameters.AddWithValue("@DataSource", strDataSource)

                        Using myExtractDA As New SqlDataAdapter(myExtractCMD)

                            Using dt_Col_Count
                                myExtractDA.Fill(dt_Col_Count)
                            End Using

                        End Using

                    End Using
                End Using

                ' COUNT(*) returns a single row. An empty result, a blank cell or a non-numeric
                ' value are all treated here as 0 columns.
                If dt_Col_Count.Rows.Count > 0 Then
                    If String.IsNullOrWhiteSpace(dt_Col_Count.Rows(0).ItemArray(0).ToString()) Then
                        Number_Columns = 0
                    Else
                        If IsNumeric(dt_Col_Count.Rows(0).ItemArray(0)) Then
                            Number_Columns = CInt(dt_Col_Count.Rows(0).ItemArray(0))
                        Else
                            Number_Columns = 0
                        End If
                    End If
                Else
                    Number_Columns = 0
                End If

                If dt_ColCount Is Nothing Then
                    dt_ColCount = New System.Data.DataTable("dt_ColCount")

                    col_ColCount = New System.Data.DataColumn
                    col_ColCount.DataType = System.Type.GetType("System.String")
                    col_ColCount.ColumnName = "RowNumber"
                    col_ColCount.Caption = "RowNumber"
                    col_ColCount.ReadOnly = True
                    col_ColCount.Unique = False
                    dt_ColCount.Columns.Add(col_ColCount)

                    col_ColCount = New System.Data.DataColumn
                    col_ColCount.DataType = System.Type.GetType("System.String")
                    col_ColCount.ColumnName = "ExpectedColumns"
                    col_ColCount.Caption = "Expected Columns"
                    col_ColCount.ReadOnly = True
                    col_ColCount.Unique = False
                    dt_ColCount.Columns.Add(col_ColCount)

                    col_ColCount = New System.Data.DataColumn
                    col_ColCount.DataType = System.Type.GetType("System.String")
                    col_ColCount.ColumnName = "ActualColumns"
                    col_ColCount.Caption = "Actual Columns"
                    col_ColCount.ReadOnly = True
                    col_ColCount.Unique = False
                    dt_ColCount.Columns.Add(col_ColCount)

                    If NumCols <> Number_Columns Then ' each import type will only succeed if the file has a specific number of columns

                        dr_ColCount = dt_ColCount.NewRow()
                        dr_ColCount("RowNumber") = "1"
                        dr_ColCount("ExpectedColumns") = NumCols
                        dr_ColCount("ActualColumns") = Number_Columns
                        dt_ColCount.Rows.Add(dr_ColCount)
                    End If

                End If

            Catch ex As Exception
                ' If the error came before the result table was built, NewRow fails on Nothing.
                ' The inner Catch then shows the original error with its stack trace, and the
                ' function returns Nothing.
                Try
                    dr_ColCount = dt_ColCount.NewRow()
                    dr_ColCount("RowNumber") = "1"
                    dr_ColCount("ExpectedColumns") = "Malformed Row"
                    dr_ColCount("ActualColumns") = ex.Message
                    dt_ColCount.Rows.Add(dr_ColCount)
                Catch ex_1 As Exception
                    ' Error Returning To MsgBox
                    ErrMsgbox.Show("There was an Error returning data from the Table / View. " & vbCrLf & _
                                  "Please verify that the Table / View can Return data correctly in the format required." & vbCrLf & _
                                  ex.Message, _
                                  ex.StackTrace)
                End Try
            End Try

        End If

        Return dt_ColCount

    End Function

    ''' <summary>
    ''' Checks only that the Student worksheet can be read, fetching its first row through Jet 4.0
    ''' and then ACE 12.0. The returned table stays empty after a successful read. When both
    ''' providers fail, it holds one Malformed Row entry carrying the ACE message.
    ''' </summary>
    Private Function CheckNumColumnsXLS(ByVal strFilePathandName As String, ByVal NumCols As Integer) As System.Data.DataTable

        lblProgressBar.Text = "Checking the number Of columns In the xls File (Student worksheet)."

        Dim dt_ColCount As System.Data.DataTable = Nothing

        Dim dt As New System.Data.DataTable

        Dim col_ColCount As System.Data.DataColumn
        Dim dr_ColCount As System.Data.DataRow
        Dim strReadError As String = Nothing


        Try

            Dim connXLS As System.Data.OleDb.OleDbConnection
            Try
                connXLS = New System.Data.OleDb.OleDbConnection("provider= Microsoft.Jet.OLEDB.4.0;Data Source='" & strFilePathandName & "';Extended Properties=Excel 8.0;")
                ' TOP 1 keeps the read small, since the fetched row is not examined; only whether
                ' the provider can open and query the sheet matters here.
                Dim daXLS As New System.Data.OleDb.OleDbDataAdapter("select TOP 1 * from [Student$]", connXLS)
                daXLS.TableMappings.Add("Table", "TestTable")
                daXLS.Fill(dt)
                connXLS.Close()
            Catch ex_1 As Exception
                Try
                    connXLS = New System.Data.OleDb.OleDbConnection("provider=Microsoft.ACE.OLEDB.12.0;Data Source='" & strFilePathandName & "';Extended Properties=Excel 12.0;")
                    Dim daXLS As New System.Data.OleDb.OleDbDataAdapter("select TOP 1 * from [Student$]", connXLS)
                    daXLS.TableMappings.Add("Table", "TestTable")
                    daXLS.Fill(dt)
                    connXLS.Close()
                Catch ex_2 As Exception
                    ' Both provider errors are shown to the user, and the ACE message is kept in
                    ' strReadError for the returned table.
                    ErrMsgbox.Show("There was a problem connecting to and reading from the Excel spreadsheet" & vbCrLf & _
                                   ex_1.Message & vbCrLf & _
                                   ex_2.Message, _
                                   ex_1.StackTrace & vbCrLf & _
                                   ex_2.StackTrace)
                    strReadError = ex_2.Message
                End Try
            End Try

            ' dropped check for number of columns in excel files as excel columns are created with letters to identify them
            ' eg A, D, etc -  making it hard to map inputs to MIS defined standard column headings
            ' Use of field mapping code on next page (In the schema encoding screen) implies that all excel file have the
            ' required number of columns even if they haven't in the heading.

            If dt_ColCount Is Nothing Then
                dt_ColCount = New System.Data.DataTable("dt_ColCount")

                col_ColCount = New System.Data.DataColumn
                col_ColCount.DataType = System.Type.GetType("System.String")
                col_ColCount.ColumnName = "RowNumber"
                col_ColCount.Caption = "RowNumber"
                col_ColCount.ReadOnly = True
                col_ColCount.Unique = False
                dt_ColCount.Columns.Add(col_ColCount)

                col_ColCount = New System.Data.DataColumn
                col_ColCount.DataType = System.Type.GetType("System.String")
                col_ColCount.ColumnName = "ExpectedColumns"
                col_ColCount.Caption = "Expected Columns"
                col_ColCount.ReadOnly = True
                col_ColCount.Unique = False
                dt_ColCount.Columns.Add(col_ColCount)

                col_ColCount = New System.Data.DataColumn
                col_ColCount.DataType = System.Type.GetType("System.String")
                col_ColCount.ColumnName = "ActualColumns"
                col_ColCount.Caption = "Actual Columns"
                col_ColCount.ReadOnly = True
                col_ColCount.Unique = False
                dt_ColCount.Columns.Add(col_ColCount)

            End If

            ' The read error becomes the table's single row, in the same Malformed Row form that
            ' the CSV check uses.
            If strReadError IsNot Nothing Then
                dr_ColCount = dt_ColCount.NewRow()
                dr_ColCount("RowNumber") = "1"
                dr_ColCount("ExpectedColumns") = "Malformed Row"
                dr_ColCount("ActualColumns") = strReadError
                dt_ColCount.Rows.Add(dr_ColCount)
            End If

        Catch ex As Exception
            dr_ColCount = dt_ColCount.NewRow()
            dr_ColCount("RowNumber") = "1"
            dr_ColCount("ExpectedColumns") = "Malformed Row"
            dr_ColCount("ActualColumns") = ex.Message
            dt_ColCount.Rows.Add(dr_ColCount)
        End Try

        Return dt_ColCount

    End Function

    ''' <summary>
    ''' Column 0 is skipped during checking, so each returned row keeps its original ID and can be
    ''' traced back to its source row. Entry CC of ImportSpec describes column CC, so the spec must
    ''' list the columns in table order.
    ''' </summary>
    Private Function IdentifyDataFieldErrors(ByVal dt As System.Data.DataTable, ByVal ImportSpec As List(Of List(Of String))) As System.Data.DataTable
        ' rejects rows that either have: 
        'field data that is above the max length defined for it in the mis schema
        ' OR
        ' required fields that do not have data in them in which case the data is overwritten with the name of the field that it is missing from  
        ' this is then highlighted to the user at the end as all good data has been moved across into the imported sql table
        Dim PercentComplete As Integer = 20
        Dim intPercentageComplete As Integer = 0
        Dim intProgRow As Integer = 0

        ' NumRows only scales the progress bar.
        Dim NumRows As Integer
        Try
            NumRows = dt.Rows.Count
        Catch ex_0 As Exception
            NumRows = 20000 ' so assume 20000 lines - this will be corrected later on in the code
        End Try

        lblProgressBar.Text = "Checking that each field has valid data."

        Dim blnFieldOK As Boolean = False
        Dim EvidGiven As String = ""

        ' Clone copies the schema without rows, which is why every column can still be retyped
        ' here. Error text has to fit into columns that were numeric, date or boolean, so all
        ' become String with room for 5000 characters.
        Dim dt_errors As System.Data.DataTable = dt.Clone

        Dim c As Integer = 0
        For c = 0 To dt_errors.Columns.Count - 1
            dt_errors.Columns(c).DataType = GetType(System.String)
            dt_errors.Columns(c).MaxLength = 5000
        Next

        ' ImportRow copies each row's values into the string-typed columns and leaves the source
        ' table untouched.
        For Each dr In dt.Rows
            dt_errors.ImportRow(dr)
        Next

        ' Accepting the imported rows makes them Unchanged, so Delete below only marks good rows
        ' as Deleted and the For Each keeps running over the same rows. A row still in the Added
        ' state would instead be removed from the collection at once.
        dt_errors.AcceptChanges()

        If dt_errors.Rows.Count > 0 Then
            For Each dr As DataRow In dt_errors.Rows
                ' blnFieldOK turns True as soon as any field in the row fails, so a True value
                ' marks the row to be kept as an error.
                blnFieldOK = False
                For CC = 1 To dr.ItemArray.Count - 1
                    ' Values are trimmed before the empty test, so a field holding only spaces
                    ' counts as empty.
                    If String.IsNullOrEmpty(Trim(dr.ItemArray(CC).ToString)) = False Then
                        ' check whether entered data type is the same as the defined data type for that field if it has been filled in

                        Select Case ImportSpec(CC)(1) ' Check whether filled in data complies with the required format
                            Case "System.String" ' does it comply with the defined length
                                ' Length is measured after trimming. With a limit of 25, a
                                ' 30-character value becomes the value, then " (!)Text Field", a
                                ' line break and "Text exceeds 25 character(s)". The value is cut
                                ' to 400 characters before the note is added and the whole text to
                                ' 499, so the cell stays bounded.
                                If IsValidString(dr.ItemArray(CC).ToString, ImportSpec(CC)(2)) = False Then
                                    EvidGiven = dr.ItemArray(CC).ToString.Substring(0, Math.Min(dr.ItemArray(CC).ToString.Length, 400)) & " (!)Text Field" & vbCrLf & "Text exceeds " & ImportSpec(CC)(2).ToString & " character(s)"
                                    dr(CC) = EvidGiven.Substring(0, Math.Min(EvidGiven.Length, 499))
                                    blnFieldOK = True
                                End If
                            Case "System.Boolean" ' is it either 1, 0, yes, no, n, y, true, false ( not case sensitive)
                                ' On failure the note lists forms for the user to correct the
                                ' value with; the accepted set itself is decided by
                                ' IsValidBoolean.
                                If IsValidBoolean(dr.ItemArray(CC).ToString) = False Then
                                    EvidGiven = dr.ItemArray(CC).ToString.Substring(0, Math.Min(dr.ItemArray(CC).ToString.Length, 400)) & " (!)Boolean Field" & vbCrLf & "Allowed values are Y, N, 1, 0, True, False"
                                    dr(CC) = EvidGiven.Substring(0, Math.Min(EvidGiven.Length, 499))
                                    blnFieldOK = True
                                End If
                            Case "System.DateTime" ' does it comply with the date format
                                Dim strDate As String = ""
                                ' When the trimmed value contains a space, only the text up to the
                                ' first space is tested, so a time part after the date is ignored.
                                ' Substring takes InStr's 1-based position as its length, which
                                ' keeps the space; IsValidDate trims it off.
                                If InStr(Trim(dr.ItemArray(CC)), " ") > 0 Then
                                    strDate = Trim(dr.ItemArray(CC).ToString).Substring(0, InStr(Trim(dr.ItemArray(CC).ToString), " "))
                                Else
                                    strDate = dr.ItemArray(CC).ToString
                                End If
                                If IsValidDate(strDate) = False Then
                                    EvidGiven = dr.ItemArray(CC).ToString.Substring(0, Math.Min(dr.ItemArray(CC).ToString.Length, 400)) & " (!)Date Field" & vbCrLf & "Date Format must be dd/mm/yyyy"
                                    dr(CC) = EvidGiven.Substring(0, Math.Min(EvidGiven.Length, 499))
                                    blnFieldOK = True
                                End If
                            Case "System.Int32", "System.Decimal"
                                If IsValidNumeric(dr.ItemArray(CC).ToString) = False Then
                                    EvidGiven = dr.ItemArray(CC).ToString.Substring(0, Math.Min(dr.ItemArray(CC).ToString.Length, 400)) & " (!)Numeric Field" & vbCrLf & "Must be a number"
                                    dr(CC) = EvidGiven.Substring(0, Math.Min(EvidGiven.Length, 499))
                                    blnFieldOK = True
                                End If
                        End Select

                    Else
                        ' mark the field as invalid if it is a required field and currently has no data in it
                        If ImportSpec(CC)(3) = "True" Then
                            ' An empty or all-space required field gets a shorter note: up to 50
                            ' characters of the blank value, then the type name without its System
                            ' prefix, such as " (!)Required Field (Int32 field)", all cut to 99
                            ' characters. Optional empty fields pass.
                            EvidGiven = dr.ItemArray(CC).ToString.Substring(0, Math.Min(dr.ItemArray(CC).ToString.Length, 50)) & " (!)Required Field (" & Replace(ImportSpec(CC)(1).ToString, "System.", "") & " field)"
                            dr(CC) = EvidGiven.Substring(0, Math.Min(EvidGiven.Length, 99))
                            blnFieldOK = True
                        End If
                    End If
                Next
                If blnFieldOK = False Then
                    ' all fields are within datatype and length...it is a good record and is applied here 
                    dr.Delete() ' delete good row from the errors dataTable
                    ' move onto next row....
                End If
            intProgRow = intProgRow + 1

            Try
                ' Validation fills the 40 to 60 band: with 500 rows, row 250 gives 40 + 20 / 500 *
                ' 250 = 50.
                intPercentageComplete = (PercentComplete * 2) + ((PercentComplete / NumRows) * intProgRow)
                ProgressBar1.Value = intPercentageComplete
            Catch exProgressBar As Exception
            End Try
            Next

            ' leave in the dt_errors Table all the invalid rows and provide feedback to the user of the missing fields from data which can then be corrected prior to import

        End If
        ' This second AcceptChanges removes the rows marked Deleted, leaving only rows with at
        ' least one flagged field. With no input rows, an empty string-typed table is returned.
        dt_errors.AcceptChanges()
        Return dt_errors
    End Function

    ''' <summary>
    ''' Accepts 1, 0, 2, TRUE, FALSE, Y and N after trimming and upper-casing, so letter case never
    ''' matters. Any other text fails.
    ''' </summary>
    Private Function IsValidBoolean(ByVal str As String) As Boolean
        Dim blnValidData As Boolean = False
        Select Case Trim(str).ToUpper
            Case "1", "0", "TRUE", "FALSE", "Y", "N", "2"
                blnValidData = True
            Case Else
                blnValidData = False
        End Select
        Return blnValidData
    End Function
    ''' <summary>
    ''' True when the trimmed value has at most len characters; for example, "abc  " with len 3
    ''' passes, because leading and trailing spaces never count.
    ''' </summary>
    Private Function IsValidString(ByVal str As String, len As Integer) As Boolean
        Dim blnValidData As Boolean = False
        If Trim(str).ToUpper.Length <= len Then
            blnValidData = True
        End If
        Return blnValidData
    End Function
    ''' <summary>
    ''' Accepts a one- or two-digit day, then a one- or two-digit month and a four-digit year,
    ''' separated by slashes. The invariant culture means the day always comes first, whatever the
    ''' machine's regional settings. Surrounding spaces are trimmed, but any other extra text fails.
    ''' </summary>
    Private Function IsValidDate(ByVal str As String) As Boolean
        Dim blnValidData As Boolean = False
        Dim format() = {"d/MM/yyyy", "dd/MM/yyyy", "dd/M/yyyy", "d/M/yyyy"}
        Dim dateValue As Date
        If Date.TryParseExact(Trim(str), _
                              format, _
                              System.Globalization.CultureInfo.InvariantCulture, _
                              System.Globalization.DateTimeStyles.None, _
                              dateValue) Then
            blnValidData = True
        End If
        Return blnValidData
    End Function
    ''' <summary>
    ''' Acceptance follows the Visual Basic IsNumeric function applied to the trimmed text.
    ''' </summary>
    Private Function IsValidNumeric(ByVal str As String) As Boolean
        Dim blnValidData As Boolean = False
        If IsNumeric(Trim(str)) Then
            blnValidData = True
        End If
        Return blnValidData

    End Function

    ''' <summary>
    ''' Loads a comma-delimited file whose first record is a header. The header fields name the data
    ''' columns, which follow string ID and AcademicYearID columns. Each later record becomes a row
    ''' whose ID counts up from 1 and whose AcademicYearID is AcYr. Afterwards one Forvus index
    ''' column is renamed, another is removed, and columns not named in ImportSpec are dropped; the
    ''' kept columns stay in file order. Any read or parse error disposes the parser and is rethrown
    ''' to the caller.
    ''' </summary>
    Private Function ReadCSVFile_KS5Pup(ByVal strFilePathandName As String, ByVal AcYr As String, ByVal ImportSpec As List(Of List(Of String))) As System.Data.DataTable

        Dim PercentComplete As Integer = 20
        Dim intPercentageComplete As Integer = 0

        Dim NumLines As Integer
        Try
            NumLines = File.ReadAllLines(strFilePathandName).Length
        Catch ex_0 As Exception ' file is probably in use (being shown in Excel)
            NumLines = 20000 ' so assume 20000 lines - this will be corrected later on in the code
        End Try

        lblProgressBar.Text = "Reading File."

        Dim currentFieldCount As Integer = 0
        ' currentRow starts at 1 so that the header record can be recognised; it is reset once the
        ' header has been read.
        Dim currentRow As Integer = 1

        Dim fileReader As Microsoft.VisualBasic.FileIO.TextFieldParser = _
                        New Microsoft.VisualBasic.FileIO.TextFieldParser(strFilePathandName)

        fileReader.TextFieldType = Microsoft.VisualBasic.FileIO.FieldType.Delimited
        fileReader.SetDelimiters(",")
        Dim dt As System.Data.DataTable = Nothing
        Dim col As System.Data.DataColumn
        Dim dr As System.Data.DataRow
        Dim NumCols As Integer
        Dim j As Integer
        Dim blnFirstRow As Boolean = True

        Do While Not fileReader.EndOfData
            Try

                Dim currentField As String()
                currentField = fileReader.ReadFields
                If currentField IsNot Nothing Then
                    currentFieldCount = currentField.Length

                    ' The first record builds the columns. Duplicate header names make Columns.Add
                    ' throw, and that exception reaches the catch that disposes the parser.
                    If dt Is Nothing Then
                        dt = New System.Data.DataTable("TextFileTable")

                        Dim col_ID As New System.Data.DataColumn
                        col_ID.DataType = System.Type.GetType("System.String")
                        col_ID.ColumnName = "ID"
                        col_ID.Caption = "ID"
                        col_ID.ReadOnly = True
                        col_ID.Unique = False
                        dt.Columns.Add(col_ID)

                        Dim col_AcademicYearID As New System.Data.DataColumn
                        col_AcademicYearID.DataType = System.Type.GetType("System.String")
                        col_AcademicYearID.ColumnName = "AcademicYearID"
                        col_AcademicYearID.Caption = "AcademicYearID"
                        col_AcademicYearID.ReadOnly = True
                        col_AcademicYearID.Unique = False
                        dt.Columns.Add(col_AcademicYearID)

                        NumCols = currentField.GetUpperBound(0) + 2

                        For j = 0 To currentFieldCount - 1
                            col = New System.Data.DataColumn
                            col.DataType = System.Type.GetType("System.String")
                            ' Header text becomes the column name and caption, with room for 5000
                            ' characters per value.
                            col.ColumnName = currentField(j)
                            col.Caption = currentField(j)
                            col.MaxLength = 5000
                            col.ReadOnly = False
                            col.Unique = False
                            dt.Columns.Add(col)
                        Next
                    End If

                    dr = dt.NewRow

                    dr.Item("ID") = currentRow
                    dr.Item("AcademicYearID") = AcYr

                    NumCols = currentField.GetUpperBound(0)
                    ' A record with more fields than the header throws here, and the catch below
                    ' closes the file and passes it on to the caller. Fewer fields leave the
                    ' remaining columns empty.
                    For j = 0 To NumCols
                        dr.Item(j + 2) = currentField(j).ToString
                    Next

                    ' The header record still builds a row but it is never added. Resetting
                    ' currentRow to 0 lets the increment below bring it back to 1, so the first
                    ' data record gets ID 1, the next ID 2, and so on. blnFirstRow ensures this
                    ' happens only once.
                    If currentRow = 1 And blnFirstRow = True Then ' remove first row as it is header information
                        currentRow = 0
                        blnFirstRow = False
                    Else
                        dt.Rows.Add(dr)
                    End If

                    currentRow = currentRow + 1

                    Try
                        ' Reading fills the 20 to 40 band: with 1000 lines, record 500 gives 20 +
                        ' 20 / 1000 * 500 = 30.
                        intPercentageComplete = PercentComplete + ((PercentComplete / NumLines) * currentRow)
                        ProgressBar1.Value = intPercentageComplete
                    Catch exProgressBar As Exception
                    End Try
                End If


            Catch ex As Exception
                ' Disposing before the rethrow releases the file, because the Dispose calls after
                ' the loop are never reached on this path.
                fileReader.Dispose()
                Throw
            End Try
        Loop
        ' A file with no records returns a new table with no columns, which a caller can tell
        ' apart by its column count.
        If dt Is Nothing Then
            fileReader.Dispose()
            Return New System.Data.DataTable("TextFileTable")
        End If
        NumCols = dt.Columns.Count
        For j = 0 To NumCols - 1
            ' Each of these two loops acts on the first matching column only, then exits.
            If dt.Columns(j).ColumnName = "Forvus index - Current" Then
                dt.Columns(j).ColumnName = "Forvus index"
                Exit For
            End If
        Next
        For j = 0 To NumCols - 1 ' predecessor not required 
            If dt.Columns(j).ColumnName = "Forvus index - Predecessor" Then
                dt.Columns.Remove(dt.Columns(j).ColumnName)
                Exit For
            End If
        Next
        Dim Num_Cols_Def As Integer = ImportSpec.Count
        Dim Column_Used As Boolean = False
        NumCols = dt.Columns.Count
        ' Removes columns whose names are not item 0 of any spec entry, so ID and AcademicYearID
        ' survive only if the spec lists them. After a removal, j steps back so that the column
        ' which slid into slot j is checked next. The For limit is evaluated once, so the loop
        ' ends through the check below. For example, with columns ID, AcademicYearID, A, X, B and
        ' a spec of ID, AcademicYearID, A, B: X goes at j 3, j returns to 2, B is then checked at
        ' j 3 and kept, and 3 >= 4 - 1 ends the loop.
        For j = 0 To NumCols
            For i As Integer = 0 To Num_Cols_Def - 1
                If dt.Columns(j).ColumnName = ImportSpec(i)(0) And j <= dt.Columns.Count - 1 Then
                    Column_Used = True
                End If
            Next
            If Column_Used = False Then
                dt.Columns.Remove(dt.Columns(j).ColumnName)
                j = j - 1
                NumCols = NumCols - 1

            End If
            Column_Used = False
            If j >= dt.Columns.Count - 1 Then
                Exit For
            End If
        Next
        fileReader.Dispose()

        Return dt
    End Function
    ''' <summary>
    ''' Compares the column count of a table from ReadCSVFile_KS5Pup, taken after its pruning, with
    ''' the number of ImportSpec entries. It returns the same mismatch table as the other checks:
    ''' empty when the counts are equal, otherwise one row for RowNumber 1. For example, a spec of
    ''' 20 entries and 18 surviving columns gives Expected 20, Actual 18. A new table is built on
    ''' every call.
    ''' </summary>
    Private Function CheckNumColumnsCSV_KS5Pup(ByVal dt As System.Data.DataTable, ByVal ImportSpec As List(Of List(Of String))) As System.Data.DataTable
        Dim Cols As Integer = dt.Columns.Count
        Dim Col_Def As Integer = ImportSpec.Count

        Dim dt_ColCount As System.Data.DataTable = Nothing

        Dim col_ColCount As System.Data.DataColumn
        Dim dr_ColCount As System.Data.DataRow

        If dt_ColCount Is Nothing Then
            dt_ColCount = New System.Data.DataTable("dt_ColCount")

            col_ColCount = New System.Data.DataColumn
            col_ColCount.DataType = System.Type.GetType("System.String")
            col_ColCount.ColumnName = "RowNumber"
            col_ColCount.Caption = "RowNumber"
            col_ColCount.ReadOnly = True
            col_ColCount.Unique = False
            dt_ColCount.Columns.Add(col_ColCount)

            col_ColCount = New System.Data.DataColumn
            col_ColCount.DataType = System.Type.GetType("System.String")
            col_ColCount.ColumnName = "ExpectedColumns"
            col_ColCount.Caption = "Expected Columns"
            col_ColCount.ReadOnly = True
            col_ColCount.Unique = False
            dt_ColCount.Columns.Add(col_ColCount)

            col_ColCount = New System.Data.DataColumn
            col_ColCount.DataType = System.Type.GetType("System.String")
            col_ColCount.ColumnName = "ActualColumns"
            col_ColCount.Caption = "Actual Columns"
            col_ColCount.ReadOnly = True
            col_ColCount.Unique = False
            dt_ColCount.Columns.Add(col_ColCount)
        End If
        If Cols <> Col_Def Then ' each import type will only succeed if the file has a specific number of columns

            dr_ColCount = dt_ColCount.NewRow()
            dr_ColCount("RowNumber") = 1
            dr_ColCount("ExpectedColumns") = Col_Def.ToString
            dr_ColCount("ActualColumns") = Cols.ToString

            dt_ColCount.Rows.Add(dr_ColCount)
        End If
        Return dt_ColCount

    End Function
End Class
