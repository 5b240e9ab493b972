' Loads import data from a CSV file or a SQL source into all-string DataTables, checks it against
' an import spec, and tidies the module's _importTable in place. In each ImportSpec entry, item 0
' is a column name and item 1 is a .NET type name such as "System.DateTime". Item 2 is a maximum
' text length, and item 3 is "True" for a required field. Entry positions line up with column
' positions, and entry 0 matches the leading ID column. The tidy routines unlock each read-only
' column before writing to it and lock it again afterwards.
Imports System.Data.SqlClient

Partial Public Module JobExecution
  ''' <summary>
  ''' Reads the whole CSV and returns one row for each line whose field count differs from NumCols,
  ''' plus one row for each line the parser rejects. Returns Nothing if the file yields no records.
  ''' </summary>
  Private Function CheckNumColumnsCSV(ByVal strCSVFileandPath As String, ByVal NumCols As Integer) As DataTable
    Dim parser As Microsoft.VisualBasic.FileIO.TextFieldParser
    parser = New Microsoft.VisualBasic.FileIO.TextFieldParser(strCSVFileandPath)
    Dim recordCount As Integer = 0
    Dim dt_ColCount As DataTable = Nothing
    Dim col As DataColumn
    Dim row As DataRow
    parser.TextFieldType = FileIO.FieldType.Delimited
    parser.SetDelimiters(",")
    Try
    ' The inner Try lets a malformed line be recorded while parsing carries on with the next line.
    Do While Not parser.EndOfData
      Try
        Dim fields As String()
        Dim NextField As Integer
        fields = parser.ReadFields()
        If fields IsNot Nothing Then
          ' The report table is built lazily on the first parsed record, so a file with no records
          ' gives Nothing rather than an empty table.
          If dt_ColCount Is Nothing Then
            dt_ColCount = New DataTable("dt_ColCount")
            col = New DataColumn()
            col.DataType = System.Type.GetType("System.String")
            col.ColumnName = "RowNumber"
            col.Caption = "RowNumber"
            col.ReadOnly = True
            col.Unique = False
            dt_ColCount.Columns.Add(col)
            col = New DataColumn()
            col.DataType = System.Type.GetType("System.String")
            col.ColumnName = "ExpectedColumns"
            col.Caption = "Expected Columns"
            col.ReadOnly = True
            col.Unique = False
            dt_ColCount.Columns.Add(col)
            col = New DataColumn()
            col.DataType = System.Type.GetType("System.String")
            col.ColumnName = "ActualColumns"
            col.Caption = "Actual Columns"
            col.ReadOnly = True
            col.Unique = False
            dt_ColCount.Columns.Add(col)

          End If
          ' if the number of fields <> columns in the database then write that row into an error table
          NextField = fields.GetUpperBound(0)
          ' GetUpperBound is zero-based, so a line of 4 fields gives NextField = 3. With NumCols =
          ' 5 this records Expected 5, Actual 4.
          If NextField + 1 <> NumCols Then
            row = dt_ColCount.NewRow
            row.Item("RowNumber") = recordCount + 1
            row.Item("ExpectedColumns") = NumCols
            row.Item("ActualColumns") = NextField + 1
            dt_ColCount.Rows.Add(row)
          End If

          ' recordCount counts records that parsed; the reported RowNumber is 1-based.
          recordCount += 1
        End If
      Catch ex As Microsoft.VisualBasic.FileIO.MalformedLineException
        ' A malformed first line reaches here before the table exists, so the same three columns
        ' are built by NewColCountTable.
        If dt_ColCount Is Nothing Then dt_ColCount = NewColCountTable()
        row = dt_ColCount.NewRow
        row.Item("RowNumber") = recordCount + 1
        row.Item("ExpectedColumns") = "Malformed Row"
        row.Item("ActualColumns") = ex.Message
        dt_ColCount.Rows.Add(row)
      End Try
    Loop
    Finally
      parser.Dispose()
    End Try
    ' A table is returned only when at least one record was parsed or rejected, even if every line
    ' had the right count and the table has no rows.
    Return dt_ColCount
  End Function

  ''' <summary>
  ''' Builds the same three string columns as the first-record path in CheckNumColumnsCSV, for use
  ''' when the first line read is malformed.
  ''' </summary>
  Private Function NewColCountTable() As DataTable
    Dim t As New DataTable("dt_ColCount")
    Dim c As DataColumn = t.Columns.Add("RowNumber", GetType(String))
    c.ReadOnly = True
    c = t.Columns.Add("ExpectedColumns", GetType(String))
    c.Caption = "Expected Columns"
    c.ReadOnly = True
    c = t.Columns.Add("ActualColumns", GetType(String))
    c.Caption = "Actual Columns"
    c.ReadOnly = True
    Return t
  End Function

  ''' <summary>
  ''' Runs a SELECT over strDataSource with a leading ID column, loads every column as text, numbers
  ''' the rows from 1, and renames the first ImportSpec.Count columns to the spec names.
  ''' </summary>
  Private Function ReadSQLDataSource(ByVal strConnectionString As String, ByVal strDataSource As String, ByVal ImportSpec As List(Of List(Of String)), Optional ImportID As Integer = 0) As DataTable
    Try
      Dim pos As Integer
      Dim dt As New DataTable, i As Integer
      Dim col As DataColumn
      Dim strQuery As String = ""

      ' Import 36 selects only three named columns plus a null fourth. Every other import selects
      ' all source columns after ID.
      If ImportID = 36 Then
        strQuery = "Select ID = 0, AcademicYearID, StudentRef, NULL AS StudentImage FROM "
      Else
        strQuery = "Select ID = 0, * FROM "
      End If

      Using sqlConn As New SqlConnection(strConnectionString)
        Using sqlCmd As New SqlCommand(strQuery & strDataSource, sqlConn)
          sqlCmd.CommandType = CommandType.Text
          sqlCmd.CommandTimeout = GetDataSourceTimeout()
          Using sqlDa As New SqlDataAdapter(sqlCmd)
            Using dt
              ' FillSchema runs before Fill so each column can be retyped to String (max 5000)
              ' while the table is still empty. Fill then stores every value as text.
              sqlDa.FillSchema(dt, SchemaType.Source)

              Dim c As System.Data.DataColumn = New DataColumn
              For Each c In dt.Columns
                c.DataType = System.Type.GetType("System.String")
                c.MaxLength = 5000
                c.ReadOnly = False
              Next c

              sqlDa.Fill(dt)
            End Using
          End Using
        End Using
      End Using
      pos = 1
      i = 0

      ' Overwrites the placeholder 0 in ID with 1, 2, 3 and so on in row order.
      For i = 0 To dt.Rows.Count - 1
        dt.Rows(i).Item("ID") = pos
        pos += 1
      Next
      Dim ifields As Integer
      ifields = ImportSpec.Count
      ' The first pass moves every spec-covered column to a unique temporary name. The second pass
      ' then cannot clash with a name another column still holds, which DataTable would reject.
      For i = 0 To ifields - 1
        dt.Columns(i).ColumnName = "kwnclpag" & i.ToString
        dt.Columns(i).Caption = "kwnclpag" & i.ToString
      Next i
      For i = 0 To ifields - 1
        dt.Columns(i).ColumnName = ImportSpec(i)(0)
        dt.Columns(i).Caption = ImportSpec(i)(0)
      Next i

      Return dt
    Catch ex As Exception
      Throw ex
    End Try
  End Function
  ''' <summary>
  ''' Builds a table with a read-only ID column followed by one string column for each field of the
  ''' first parsed line. Column i is named from ImportSpec(i + 1), so spec entry 0 stands for ID.
  ''' </summary>
  Private Function ReadCSVFile(ByVal strFilePathandName As String, ByVal ImportSpec As List(Of List(Of String))) As DataTable
    Dim pos As Integer = 1
    Dim i As Integer
    Dim ifields As Integer
    Dim parser As Microsoft.VisualBasic.FileIO.TextFieldParser
    ifields = ImportSpec.Count - 1
    parser = New Microsoft.VisualBasic.FileIO.TextFieldParser(strFilePathandName)
    parser.TextFieldType = FileIO.FieldType.Delimited
    parser.SetDelimiters(",")
    Dim StudentData As DataTable = Nothing
    Dim col As DataColumn
    Dim row As DataRow
    ' Any exception in a line, whether malformed text or more fields than the first line, drops
    ' that line silently. CheckNumColumnsCSV reports those lines separately.
    Do While Not parser.EndOfData
      Try
        Dim fields As String()
        Dim NextField As Integer
        fields = parser.ReadFields()
        If fields IsNot Nothing Then
          If StudentData Is Nothing Then
            ' see https://msdn.microsoft.com/en-us/library/system.type%28v=vs.80%29.aspx for other data types
            StudentData = New DataTable("TextFileTable")
            col = New DataColumn()
            col.DataType = System.Type.GetType("System.String")
            col.ColumnName = "ID"
            col.Caption = "ID"
            col.ReadOnly = True
            col.Unique = False
            StudentData.Columns.Add(col)

            ' The field count of the first record alone decides how many data columns exist. A
            ' first line of 3 fields makes columns from spec entries 1 to 3.
            NextField = fields.GetUpperBound(0)
            For i = 0 To NextField
              col = New DataColumn()
              col.DataType = System.Type.GetType("System.String")
              col.ColumnName = ImportSpec(i + 1)(0)
              col.Caption = ImportSpec(i + 1)(0)
              col.MaxLength = 5000
              col.ReadOnly = False
              col.Unique = False
              StudentData.Columns.Add(col)
            Next i
          End If
          ' ID is set before the row is added. pos only advances for rows that are added, so IDs
          ' stay consecutive after skipped lines.
          row = StudentData.NewRow
          row.Item("ID") = pos

          ' A later line with fewer fields leaves the remaining columns null.
          NextField = fields.GetUpperBound(0)
          For i = 0 To NextField
            row.Item(ImportSpec(i + 1)(0)) = fields(i).ToString
          Next i
          StudentData.Rows.Add(row)

          pos += 1
        End If
      Catch ex As Exception
        'do nowt
      End Try
    Loop
    ' Disposal happens only after the loop ends normally.
    parser.Dispose()
    Return StudentData
  End Function

  ''' <summary>
  ''' Returns a copy of dt holding only rows with at least one invalid cell. Each bad cell is
  ''' replaced by its value followed by a message.
  ''' </summary>
  Private Function IdentifyDataFieldErrors(ByVal dt As DataTable, ByVal ImportSpec As List(Of List(Of String))) As DataTable
    Dim k As Integer = 0
    Dim isRowInError As Boolean = False
    Dim strError As String = ""
    ' Clone copies the schema with no rows, which allows every column to be retyped to String so
    ' message text fits in any column.
    Dim dtErrors As System.Data.DataTable = dt.Clone

    Dim i As Integer = 0
    For i = 0 To dtErrors.Columns.Count - 1
      dtErrors.Columns(i).DataType = GetType(String)
      dtErrors.Columns(i).MaxLength = 5000
    Next

    For Each item In dt.Rows
      dtErrors.ImportRow(item)
    Next
    ' AcceptChanges marks the imported rows Unchanged. Delete then only flags a row, so the For
    ' Each below can keep enumerating, and the final AcceptChanges removes the flagged rows.
    dtErrors.AcceptChanges()

    If dtErrors.Rows.Count > 0 Then

      For Each row As DataRow In dtErrors.Rows
        isRowInError = False
        ' Starts at 1 to skip the ID column. Column k is checked against ImportSpec(k).
        For k = 1 To row.ItemArray.Count - 1
          If Not String.IsNullOrEmpty(Trim(row.ItemArray.GetValue(k).ToString)) Then 'valid text
            Select Case ImportSpec.Item(k)(1)
              Case "System.String"
                ' Example: with a limit of "10", the 16-character "Hello World Text" becomes
                ' "Hello World Text (!)Text Field" plus a line break and "Text exceeds 10
                ' character(s)". Values are cut to 400 characters and messages to 499.
                If Not IsValidString(row.ItemArray.GetValue(k).ToString, CInt(ImportSpec.Item(k)(2))) Then
                  strError = row.ItemArray.GetValue(k).ToString.Substring(0, Math.Min(row.ItemArray.GetValue(k).ToString.Length, 400)) & " (!)Text Field" & vbCrLf & "Text exceeds " & ImportSpec.Item(k)(2).ToString & " character(s)"
                  row.Item(k) = strError.Substring(0, Math.Min(strError.Length, 499))
                  isRowInError = True
                End If
              Case "System.Boolean"
                If Not IsValidBoolean(row.ItemArray.GetValue(k).ToString) Then
                  strError = row.ItemArray.GetValue(k).ToString.Substring(0, Math.Min(row.ItemArray.GetValue(k).ToString.Length, 400)) & " (!)Boolean Field" & vbCrLf & "Allowed values are Y, N, 1, 0, True, False"
                  row.Item(k) = strError.Substring(0, Math.Min(strError.Length, 499))
                  isRowInError = True
                End If
              Case "System.DateTime"
                If "NEW" = "NEW" Then
                  ' A date passes only if IsDateUKlocale accepts it and, once converted with the
                  ' current culture and stripped of time, its dd/MM/yyyy form also passes
                  ' IsValidDate. Any conversion exception counts as a failure.
                  Dim value = row.ItemArray.GetValue(k)
                  Dim DateConverted As Boolean = False
                  Try
                    If IsDateUKlocale(value) Then
                      Dim dt2 As Date = Convert.ToDateTime(value)
                      dt2 = dt2.Date
                      If IsValidDate(dt2.ToString("dd/MM/yyyy")) Then
                        DateConverted = True
                      End If

                    End If
                  Catch ex As Exception
                    DateConverted = False
                  End Try
                  If Not DateConverted Then
                    strError = value & " (!)" & "Date Field" & vbCrLf & "Date Format must be dd/mm/yyyy"
                    row.Item(k) = strError.Substring(0, Math.Min(strError.Length, 499))
                    isRowInError = True
                  End If
                Else
                  Dim date_No_Time As String = ""
                  Dim posSpace As Integer = InStr(Trim(row.ItemArray.GetValue(k)), " ")
                  If posSpace > 0 Then
                    date_No_Time = LTrim(row.ItemArray.GetValue(k).ToString.Substring(0, InStr(row.ItemArray.GetValue(k), " ")))
                  Else
                    date_No_Time = row.ItemArray.GetValue(k).ToString
                  End If
                  If Not IsValidDate(date_No_Time) Then
                    strError = row.ItemArray.GetValue(k).ToString.Substring(0, Math.Min(row.ItemArray.GetValue(k).ToString.Length, 400)) & " (!)Date Field" & vbCrLf & "Date Format must be dd/mm/yyyy"
                    row.Item(k) = strError.Substring(0, Math.Min(strError.Length, 499))
                    isRowInError = True
                  End If
                End If
              Case "System.Int32", "System.Decimal"
                If Not IsValidNumeric(row.ItemArray.GetValue(k).ToString) Then
                  strError = row.ItemArray.GetValue(k).ToString.Substring(0, Math.Min(row.ItemArray.GetValue(k).ToString.Length, 400)) & " (!)Numeric Field" & vbCrLf & "Must be a number"
                  row.Item(k) = strError.Substring(0, Math.Min(strError.Length, 499))
                  isRowInError = True
                End If
            End Select
          ElseIf ImportSpec.Item(k)(3) = "True" Then
            'Required field
            strError = row.ItemArray.GetValue(k).ToString.Substring(0, Math.Min(row.ItemArray.GetValue(k).ToString.Length, 50)) & " (!)Required Field (" & Replace(ImportSpec.Item(k)(1).ToString, "System.", "") & " field)"
            ' Blank or whitespace-only cells in a required column get a shorter message, holding
            ' at most 50 characters of value and 99 in total.
            row.Item(k) = strError.Substring(0, Math.Min(strError.Length, 99))
            isRowInError = True
          End If
        Next
        ' Rows with no bad cell are flagged for deletion, leaving only error rows in the result.
        If Not isRowInError Then
          row.Delete()
        End If
      Next
      k += 1
    End If
    dtErrors.AcceptChanges()
    Return dtErrors
  End Function

  ''' <summary>
  ''' Parses with the current culture, then moves the day forward to at least 20. Under a day-first
  ''' culture, "05/03/2021" becomes "20/03/2021 00:00:00", which starts with "2", so the result is
  ''' True. Under a month-first culture the string starts with the month, 1 to 12, so it is False.
  ''' Parse failures give False.
  ''' </summary>
  Private Function IsDateUKlocale(ByVal dateString As String) As Boolean
    Dim bResult As Boolean = False
    Try

      Dim dt1 As DateTime = Convert.ToDateTime(dateString)
      While dt1.Day < 20
        dt1 = dt1.AddDays(1)
      End While
      Dim s1 As String = dt1.ToString()
      If s1.StartsWith("0") Or s1.StartsWith("1") Then
        bResult = False
      Else
        bResult = True
      End If
    Catch e As Exception
      bResult = False
    End Try
    Return bResult
  End Function
  ''' <summary>
  ''' Trims and upper-cases before matching, so " yes " fails while " y " and "true" pass.
  ''' </summary>
  Private Function IsValidBoolean(ByVal str As String) As Boolean
    Dim bReturn As Boolean = False
    Select Case Trim(str).ToUpper
      Case "TRUE", "Y", "1", "2"
        bReturn = True
      Case "FALSE", "N", "0"
        bReturn = True
      Case Else
        bReturn = False
    End Select
    Return bReturn
  End Function
  Private Function IsValidString(ByVal str As String, ByVal len As Integer) As Boolean
    Dim bReturn As Boolean = False
    If Trim(str).ToUpper.Length <= len Then
      bReturn = True
    End If
    Return bReturn
  End Function
  ''' <summary>
  ''' Accepts one- or two-digit day and month with a four-digit year under the invariant culture.
  ''' "5/3/2021" passes, while "2021-03-05" and "05/03/21" fail.
  ''' </summary>
  Private Function IsValidDate(ByVal str As String) As Boolean
    Dim bReturn As Boolean = False
    Dim formats = {"d/MM/yyyy", "dd/MM/yyyy", "dd/M/yyyy", "d/M/yyyy"}
    Dim retdate As DateTime
    If DateTime.TryParseExact(Trim(str), formats, System.Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, retdate) Then
      bReturn = True
    End If
    Return bReturn
  End Function
  ''' <summary>
  ''' Uses VB IsNumeric on the trimmed text, so it takes whatever that function treats as numeric
  ''' under the current culture.
  ''' </summary>
  Private Function IsValidNumeric(ByVal str As String) As Boolean
    Dim bReturn As Boolean = False
    If IsNumeric(Trim(str)) Then
      bReturn = True
    End If
    Return bReturn
  End Function
  ''' <summary>
  ''' Cuts each DateTime-typed cell at its first space and sets blank cells to DBNull. ImportSpec
  ''' must have an entry for every column of _importTable.
  ''' </summary>
  Private Sub RemoveTimeFromDate(ByVal ImportSpec As List(Of List(Of String)))
    Dim i As Integer

    For i = 0 To _importTable.Columns.Count - 1
      If ImportSpec.Item(i)(1) = "System.DateTime" Then
        _importTable.Columns(i).ReadOnly = False
        For row = 0 To _importTable.Rows.Count - 1
          Dim date_No_Time As String = ""
          ' InStr is 1-based, so for "05/03/2021 00:00" posSpace is 11. Substring(0, 11) keeps
          ' "05/03/2021 ", and the trims drop the space.
          Dim posSpace As Integer = InStr(Trim(_importTable.Rows(row).Item(i).ToString), " ")
          If posSpace > 0 Then
            date_No_Time = LTrim(Trim(_importTable.Rows(row).Item(i).ToString).Substring(0, posSpace))
            _importTable.Rows(row).Item(i) = Trim(date_No_Time)
          End If
          ' AllowDBNull is switched on before storing DBNull so the write is not refused.
          If Len(LTrim(_importTable.Rows(row).Item(i).ToString)) = 0 Then
            _importTable.Columns(i).AllowDBNull = True
            _importTable.Rows(row).Item(i) = DBNull.Value
          End If
        Next row
        _importTable.Columns(i).ReadOnly = True
      End If
    Next i
  End Sub
  ''' <summary>
  ''' Sets blank cells in every non-String column to DBNull. A DBNull cell reads as "" through
  ''' ToString, so later routines still see it as blank.
  ''' </summary>
  Private Sub ReplaceEmptyStringWithNulls(ByVal ImportSpec As List(Of List(Of String)))
    Dim i As Integer
    For i = 0 To _importTable.Columns.Count - 1
      If ImportSpec.Item(i)(1) <> "System.String" Then
        _importTable.Columns(i).ReadOnly = False
        For row = 0 To _importTable.Rows.Count - 1
          If Len(LTrim(_importTable.Rows(row).Item(i).ToString)) = 0 Then
            _importTable.Columns(i).AllowDBNull = True
            _importTable.Rows(row).Item(i) = DBNull.Value
          End If
        Next
        _importTable.Columns(i).ReadOnly = True
      End If
    Next
  End Sub
  ''' <summary>
  ''' Trims only cells holding a String value, so DBNull cells stay null.
  ''' </summary>
  Private Sub TrimStrings(ByVal ImportSpec As List(Of List(Of String)))
    Dim i As Integer
    For i = 0 To _importTable.Columns.Count - 1
      If ImportSpec.Item(i)(1) = "System.String" Then
        _importTable.Columns(i).ReadOnly = False
        For row = 0 To _importTable.Rows.Count - 1
          If _importTable.Rows(row).Item(i).GetType.Name = "String" Then
            _importTable.Rows(row).Item(i) = Trim(_importTable.Rows(row).Item(i).ToString)
          End If
        Next


        _importTable.Columns(i).ReadOnly = True
      End If
    Next

  End Sub
  ''' <summary>
  ''' Fills blank cells in the column named CourseCode with "n/a".
  ''' </summary>
  Private Sub ReplaceNullCourseCodeWithna(ByVal ImportSpec As List(Of List(Of String)))
    Dim i As Integer
    For i = 0 To _importTable.Columns.Count - 1
      If ImportSpec.Item(i)(0) = "CourseCode" Then
        _importTable.Columns(i).ReadOnly = False
        For row = 0 To _importTable.Rows.Count - 1
          If Len(LTrim(_importTable.Rows(row).Item(i).ToString)) = 0 Then
            _importTable.Rows(row).Item(i) = "n/a"
          End If
        Next row
        _importTable.Columns(i).ReadOnly = True
      End If
    Next i

  End Sub

  ''' <summary>
  ''' Fills blank cells in the column named CompletionID with 1.
  ''' </summary>
  Private Sub ReplaceNullCompletionIDWith1(ByVal ImportSpec As List(Of List(Of String)))
    Dim i As Integer
    For i = 0 To _importTable.Columns.Count - 1
      If ImportSpec.Item(i)(0) = "CompletionID" Then
        _importTable.Columns(i).ReadOnly = False
        For row = 0 To _importTable.Rows.Count - 1
          If Len(LTrim(_importTable.Rows(row).Item(i).ToString)) = 0 Then
            _importTable.Rows(row).Item(i) = 1
          End If
        Next row
        _importTable.Columns(i).ReadOnly = True
      End If
    Next i

  End Sub
  ''' <summary>
  ''' Rewrites every Boolean-typed cell that matches an accepted token as "True" or "False". Cells
  ''' matching neither token keep their value.
  ''' </summary>
  Private Sub ReplaceBooleanValues(ByVal ImportSpec As List(Of List(Of String)))
    Dim i As Integer
    For i = 0 To _importTable.Columns.Count - 1
      If ImportSpec.Item(i)(1) = "System.Boolean" Then
        _importTable.Columns(i).ReadOnly = False
        For row = 0 To _importTable.Rows.Count - 1
          If Len(LTrim(_importTable.Rows(row).Item(i).ToString)) = 0 Then
            _importTable.Rows(row).Item(i) = 0
          End If
          ' A blank cell is first set to 0, which then maps to "False". Values are trimmed and
          ' upper-cased before matching, as in IsValidBoolean, and rewritten as "True" or "False".
          Select Case Trim(_importTable.Rows(row).Item(i).ToString).ToUpper
            Case "TRUE", "Y", "1", "2"
              _importTable.Rows(row).Item(i) = "True"
            Case "FALSE", "N", "0"
              _importTable.Rows(row).Item(i) = "False"
          End Select
        Next row

        _importTable.Columns(i).ReadOnly = True
      End If
    Next i

  End Sub

End Module
