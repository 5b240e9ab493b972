Imports System.IO
Imports System.Data.SqlClient

Imports System.Data.OleDb

Partial Public Class DeltaImportData
    Inherits System.Windows.Forms.Form

#Region "Support Functions for Importing Data"

    Private Function CheckNumColumnsXLS(ByVal strFilePathandName As String, ByVal NumCols As Integer) As DataTable
        '20 If the number of columns in the file does not match the expected then abort the delta import
        lblProgressBar.Text = "Checking the number Of columns In the xls File (Student worksheet)."

        CheckNumColumnsXLS = Nothing
        '*************************************************************
        Dim Conn As OleDbConnection          '---used to connect to the spreadsheet file
        Dim cmd As String                    '---used to read each Excel line (row)
        Dim da As OleDbDataAdapter           '---used to read each Excel line (row)

        Dim dt As New DataTable
        '*************************************************************
        Dim col As DataColumn
        Dim row As DataRow
        '---
        Try
            '---if using an Excel 2000 or 2003 file
            Try
                ' Jet 4.0 reads only the older .xls format. The ACE provider below is tried when
                ' it fails. TOP 1 means only the first row of the Student sheet is read.
                Conn = New OleDbConnection("provider= Microsoft.Jet.OLEDB.4.0;Data Source='" & strFilePathandName & "';Extended Properties=Excel 8.0;")
                cmd = "select TOP 1 * from [Student$]"
                da = New OleDbDataAdapter(cmd, Conn)
                da.TableMappings.Add("Table", "TestTable")
                da.Fill(dt)
                Conn.Close()
            Catch ex As Exception
                '---if using an Excel 2007-2013 file
                '*** NOTE: Need to install Microsoft Access database engine
                '*** Make sure you install the same version as EXCEL
                '*** e.g. EXCEL 32 bit = Access Database Engine 2010 32 bit
                '*** EXCEL 64 bit = Access Database Engine 2010 64 bit
                Try
                    Conn = New OleDbConnection("provider=Microsoft.ACE.OLEDB.12.0;Data Source='" & strFilePathandName & "';Extended Properties=Excel 12.0;")
                    cmd = "select TOP 1 * from [Student$]"
                    da = New OleDbDataAdapter(cmd, Conn)
                    da.TableMappings.Add("Table", "TestTable")
                    da.Fill(dt)
                    Conn.Close()
                Catch ex2 As Exception
                    ErrMsgbox.Show("There was a problem connecting to and reading from the Excel spreadsheet" & vbNewLine & ex.Message & vbNewLine & ex2.Message, ex.StackTrace & vbNewLine & ex2.StackTrace)
                Finally

                End Try

            End Try
            ' Reached whether or not a provider read the sheet. Read failures are shown through
            ' ErrMsgbox and then reported as a column count mismatch.
            If CheckNumColumnsXLS Is Nothing Then
                CheckNumColumnsXLS = New DataTable("dt_ColCount")
                col = New DataColumn
                col.DataType = System.Type.GetType("System.String")
                col.ColumnName = "RowNumber"
                col.Caption = "RowNumber"
                col.ReadOnly = True
                col.Unique = False

                ' Add the Column to the DataColumnCollection.
                CheckNumColumnsXLS.Columns.Add(col)

                col = New DataColumn
                col.DataType = System.Type.GetType("System.String")
                col.ColumnName = "ExpectedColumns"
                col.Caption = "Expected Columns"
                col.ReadOnly = True
                col.Unique = False

                ' Add the Column to the DataColumnCollection.
                CheckNumColumnsXLS.Columns.Add(col)

                col = New DataColumn
                col.DataType = System.Type.GetType("System.String")
                col.ColumnName = "ActualColumns"
                col.Caption = "Actual Columns"
                col.ReadOnly = True
                col.Unique = False

                ' Add the Column to the DataColumnCollection.
                CheckNumColumnsXLS.Columns.Add(col)
            End If
            If dt.Columns.Count = 0 Then
                row = CheckNumColumnsXLS.NewRow
                row("RowNumber") = "1"
                row("ExpectedColumns") = NumCols.ToString
                row("ActualColumns") = dt.Columns.Count.ToString
                CheckNumColumnsXLS.Rows.Add(row)
            End If
        Catch ex As Exception
            ' Only an error while building the table lands here. Its single row puts "Malformed
            ' Row" under ExpectedColumns and the exception text under ActualColumns.
            row = CheckNumColumnsXLS.NewRow
            '---assign values to the row based on the corresponding
            '---Column in the dt_ColCount DataTable.
            row("RowNumber") = "1"
            row("ExpectedColumns") = "Malformed Row"
            row("ActualColumns") = ex.Message
            CheckNumColumnsXLS.Rows.Add(row)
        End Try

    End Function

    Private Function IdentifyDataFieldErrors(ByVal dt As DataTable, ImportSpec As List(Of List(Of String))) As DataTable
        '40 everything below will be between the progress bar 40->so the last thing shown will be 60%
        'so use something like ( 40 + a /b * i )
        'and surround with a Try...Catch Exception as ex so any error doesn't step the progress bar
        Dim ctmax As Integer = 20
        Dim current As Integer = 0
        Dim currentcount As Integer = 0
        Dim RowCount As Integer
        Try
            RowCount = dt.Rows.Count
        Catch ex As Exception
            RowCount = 20000
        End Try

        '---Check that each field has valid data.
        lblProgressBar.Text = "Checking that each field has valid data."

        Dim InvalidField As Boolean = False
        Dim RowReason As String = ""
        '
        Dim filteredTable As DataTable = dt.Clone
        Dim loopCtr As Integer = 0
        '
        For loopCtr = 0 To filteredTable.Columns.Count - 1
            ' Retyping is done on the empty clone because a column's DataType cannot be changed
            ' once it holds data. Every column becomes String so reason text can be written into
            ' cells of numeric or date fields.
            filteredTable.Columns(loopCtr).DataType = GetType(String)
            filteredTable.Columns(loopCtr).MaxLength = 5000
        Next
        '	
        For Each row As Object In dt.Rows
            filteredTable.ImportRow(row)
        Next
        '
        filteredTable.AcceptChanges()
        '
        If filteredTable.Rows.Count > 0 Then
            ' The AcceptChanges above leaves every row Unchanged, so Delete inside this For Each
            ' only marks a row as Deleted. On an Added row it would remove the row from the
            ' collection being enumerated. The AcceptChanges after the loop then drops the marked
            ' rows.
            For Each row As DataRow In filteredTable.Rows
                ' ImportSpec is matched to columns by position. ImportSpec(ix) must describe
                ' column ix: (0) is the name, (1) the .NET type name, (2) the maximum text length
                ' and (3) "True" when the field is required. Column 0 is never checked.
                InvalidField = False
                '---skipping i=0 as it is the ID
                For ix As Integer = 1 To row.ItemArray.Count - 1
                    '
                    '---First check that any data entered in the Import is valid for the field (if Not blank)
                    '
                    If String.IsNullOrEmpty(Trim(row.ItemArray(ix).ToString)) = False Then
                        '
                        '----Text Field - varying lengths
                        If ImportSpec(ix)(1) = "System.String" Then
                            If IsValidString(row.ItemArray(ix).ToString, ImportSpec(ix)(2)) = False Then
                                'Set InvalidField = True
                                RowReason = row.ItemArray(ix).ToString.Substring(0, Math.Min(row.ItemArray(ix).ToString.Length, 400)) &
                                " (!)Text Field" & vbNewLine &
                                "Text exceeds " & ImportSpec(ix)(2).ToString & " character(s)"
                                ' The value is cut to 400 characters before the reason is added,
                                ' and the whole cell to 499. E.g. a 600-character value with limit
                                ' 50 becomes 400 characters, " (!)Text Field", a new line and
                                ' "Text exceeds 50 character(s)".
                                row(ix) = RowReason.Substring(0, Math.Min(RowReason.Length, 499))
                                InvalidField = True
                            End If
                            '
                            '----Boolean Field (1 or 0, Y or N)
                        ElseIf ImportSpec(ix)(1) = "System.Boolean" Then
                            If IsValidBoolean(row.ItemArray(ix).ToString) = False Then
                                'Set InvalidField = True
                                RowReason = row.ItemArray(ix).ToString.Substring(0, Math.Min(row.ItemArray(ix).ToString.Length, 400)) &
                                " (!)Boolean Field" & vbNewLine &
                                "Allowed values are Y, N, 1, 0, True, False"
                                row(ix) = RowReason.Substring(0, Math.Min(RowReason.Length, 499))
                                InvalidField = True
                            End If
                            '
                            '----Date Field - must be dd/mm/yyyy
                        ElseIf ImportSpec(ix)(1) = "System.DateTime" Then
                            '---need to watch for dates with time so split date and time using space 
                            Dim dateonly As String = ""
                            ' TryParseExact below rejects a time part, so only the text up to the
                            ' first space is kept. E.g. "5/09/2023 10:15" has its space at InStr
                            ' 10, Substring(0, 10) gives "5/09/2023 ", and IsValidDate trims it.
                            If InStr(Trim(row.ItemArray(ix)), " ") > 0 Then
                                dateonly = Trim(row.ItemArray(ix).ToString).Substring(0, InStr(Trim(row.ItemArray(ix).ToString), " "))
                            Else
                                dateonly = row.ItemArray(ix).ToString
                            End If
                            If IsValidDate(dateonly) = False Then
                                'Set InvalidField = True
                                RowReason = row.ItemArray(ix).ToString.Substring(0, Math.Min(row.ItemArray(ix).ToString.Length, 400)) &
                                " (!)Date Field" & vbNewLine &
                                "Date Format must be dd/mm/yyyy"
                                row(ix) = RowReason.Substring(0, Math.Min(RowReason.Length, 499))
                                InvalidField = True
                            End If
                            '
                            '----Numeric Field
                        ElseIf ImportSpec(ix)(1) = "System.Int32" Or ImportSpec(ix)(1) = "System.Decimal" Then
                            If IsValidNumeric(row.ItemArray(ix).ToString) = False Then
                                'Set InvalidField = True
                                RowReason = row.ItemArray(ix).ToString.Substring(0, Math.Min(row.ItemArray(ix).ToString.Length, 400)) &
                                " (!)Numeric Field" & vbNewLine &
                                "Must be a number"
                                row(ix) = RowReason.Substring(0, Math.Min(RowReason.Length, 499))
                                InvalidField = True
                            End If
                        End If
                        '
                    ElseIf ImportSpec(ix)(3) = "True" Then
                        '
                        '---secondly check that data has been entered in any other "Required" fields
                        '
                        RowReason = row.ItemArray(ix).ToString.Substring(0, Math.Min(row.ItemArray(ix).ToString.Length, 50)) &
                        " (!)Required Field (" & Replace(ImportSpec(ix)(1).ToString, "System.", "") & " field)"
                        ' Reached only when the trimmed value is empty. The reason is the type
                        ' name without "System.", e.g. " (!)Required Field (DateTime field)", and
                        ' the cell is kept under 100 characters.
                        row(ix) = RowReason.Substring(0, Math.Min(RowReason.Length, 99))
                        InvalidField = True
                    End If
                    '
                Next
                '
                If InvalidField = False Then
                    ' Only rows with at least one failing field survive. The result holds just the
                    ' rejects, each bad cell replaced by its reason and good cells unchanged. An
                    ' empty result means every row passed.
                    row.Delete()
                End If
                '
            currentcount += 1

            ' A Value outside the bar's Minimum..Maximum throws. The Catch stops a progress
            ' failure from aborting the field checks.
            Try
                current = CInt(40 + ((ctmax / RowCount) * currentcount))
                ProgressBar1.Value = current
            Catch ex As Exception

            End Try
            Next
        End If
        '
        filteredTable.AcceptChanges()
        '
        Return filteredTable
    End Function

    Private Function IsValidBoolean(ByVal str As String) As Boolean
        Dim poss_boolean As String = ""
        IsValidBoolean = False
        '
        poss_boolean = Trim(str).ToUpper
        '
        Select Case poss_boolean
            ' Compared after trimming and upper-casing, so "y", " True " and "false" pass. "2" is
            ' accepted as well.
            Case "1", "0", "TRUE", "FALSE", "Y", "N", "2"
                IsValidBoolean = True
            Case Else
                IsValidBoolean = False
        End Select
    End Function

    Private Function IsValidString(ByVal str As String, ByVal len As Integer) As Boolean
        Dim poss_string As String = ""
        ' Length is measured after trimming, so surrounding spaces do not count. len comes from
        ' ImportSpec(ix)(2) as text and must convert to a whole number.
        IsValidString = False
        '
        poss_string = Trim(str).ToUpper
        '
        If poss_string.Length <= len Then
            IsValidString = True
        End If
        '
    End Function

    Private Function IsValidDate(ByVal str As String) As Boolean
        ' Day first with a four-digit year under the invariant culture. "5/9/2023" and
        ' "05/09/2023" pass, while "2023-09-05" and "9/5/23" fail.
        IsValidDate = False
        '
        Dim acceptedformats() As String = {"d/MM/yyyy", "dd/MM/yyyy", "dd/M/yyyy", "d/M/yyyy"}
        Dim ConfirmDate As Date
        If Date.TryParseExact(Trim(str), acceptedformats, System.Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, ConfirmDate) Then
            IsValidDate = True
        End If

    End Function

    Private Function IsValidNumeric(ByVal str As String) As Boolean
        ' IsNumeric follows the current culture, so group separators and signs accepted there pass
        ' too.
        IsValidNumeric = False
        '
        If IsNumeric(Trim(str)) Then
            IsValidNumeric = True
        End If
        '
    End Function

#End Region

#Region "Class for the KS5 Pupil Data Import"

    Private Function ReadCSVFile_KS5Pup(ByVal strFilePathandName As String, AcYr As String,
                    ImportSpec As List(Of List(Of String))) As DataTable
        '20 everything below will be between the progress bar 20->so the last thing shown will be 40%
        'so use something like ( 20 + a /b * i )
        'and surround with a Try...Catch Exception as ex so any error doesn't step the progress bar
        Dim ctmax As Integer = 20
        Dim current As Integer = 0
        Dim RowCount As Integer
        Try
            ' The line count includes the header and is only used to scale the progress bar. 20000
            ' stands in when the file cannot be read for counting.
            RowCount = File.ReadAllLines(strFilePathandName).Length
        Catch ex As Exception
            RowCount = 20000
        End Try

        '---Actually Reading File.
        lblProgressBar.Text = "Reading File."

        Dim curCountCols As Integer = 0
        Dim curRowCount As Integer = 1

        '---Use the Textfield parser to read from text file.
        Dim MyReader As New Microsoft.VisualBasic.FileIO.TextFieldParser(strFilePathandName)

        '---Initialse the TextFieldParser
        MyReader.TextFieldType = Microsoft.VisualBasic.FileIO.FieldType.Delimited

        MyReader.SetDelimiters(",")
        '
        Dim dt As DataTable = Nothing
        Dim row As DataRow
        Dim col As DataColumn
        Dim ColCt As Integer

        Dim FieldValue As String()
        '
        Dim skipFirstRow As Boolean = True
        '
        While Not (MyReader.EndOfData)
            ' Any read or parse error for a record, such as a malformed line, closes the file and
            ' goes on to the caller.
            Try
                Dim currentField As String
                '
                FieldValue = MyReader.ReadFields
                '
                If FieldValue IsNot Nothing Then
                    curCountCols = FieldValue.Length
                    If dt Is Nothing Then
                        '---create a new datatable with the ID & other columns
                        ' Create a DataTable.
                        dt = New DataTable("TextFileTable")
                        '
                        ' Create Column 1
                        col = New DataColumn
                        col.DataType = System.Type.GetType("System.String")
                        col.ColumnName = "ID"
                        col.Caption = "ID"
                        col.ReadOnly = True
                        col.Unique = False
                        '
                        ' Add the Column to the DataColumnCollection.
                        dt.Columns.Add(col)
                        '
                        ' Create Column 2 - AcademicYearID
                        col = New DataColumn
                        col.DataType = System.Type.GetType("System.String")
                        col.ColumnName = "AcademicYearID"
                        col.Caption = "AcademicYearID"
                        col.ReadOnly = True
                        col.Unique = False
                        '
                        ' Add the Column to the DataColumnCollection.
                        dt.Columns.Add(col)

                        ColCt = FieldValue.GetUpperBound(0) + 2
                        '
                        For x = 0 To curCountCols - 1
                            ' Create new Column
                            col = New DataColumn
                            col.DataType = System.Type.GetType("System.String")
                            col.ColumnName = FieldValue(x)
                            col.Caption = FieldValue(x)
                            col.MaxLength = 5000
                            col.ReadOnly = False
                            col.Unique = False

                            ' Add the Column to the DataColumnCollection.
                            dt.Columns.Add(col)
                        Next

                    End If
                    '
                    ' Create a new Row
                    row = dt.NewRow

                    ' The header record takes ID 1 and then resets the count to 0, so the first
                    ' data row also gets ID 1, e.g. header, A, B give A = 1, B = 2.
                    row("ID") = curRowCount
                    row("AcademicYearID") = AcYr
                    '
                    ColCt = FieldValue.GetUpperBound(0)
                    For x = 0 To ColCt
                        '
                        currentField = FieldValue(x).ToString
                        ' Fields fill from column 2 onward after ID and AcademicYearID. A record
                        ' with more fields than the header throws here and the Catch passes it
                        ' on. A record with fewer fields leaves the remaining columns DBNull.
                        row(x + 2) = currentField
                    Next
                    If curRowCount = 1 And skipFirstRow = True Then
                        'skip row = column headings
                        curRowCount = 0
                        skipFirstRow = False
                    Else
                        ' Add the row to the datatable
                        dt.Rows.Add(row)
                    End If


                    curRowCount = curRowCount + 1

                    Try
                        ' Progress runs from 20 to 40 across the file, e.g. with 100 lines and 50
                        ' rows read, 20 + 20/100 * 50 = 30.
                        current = CInt(20 + ((ctmax / RowCount) * curRowCount))
                        ProgressBar1.Value = current
                    Catch ex As Exception

                    End Try

                End If

            Catch ex As Exception
                MyReader.Dispose()
                Throw
            End Try
        End While

        ' The rename must run before the ImportSpec filter below, or the column would be dropped
        ' as unknown. ImportSpec therefore names it "Forvus index".
        If dt Is Nothing Then
            MyReader.Dispose()
            Return New DataTable("TextFileTable")
        End If
        ColCt = dt.Columns.Count
        Dim j As Integer
        For j = 0 To ColCt - 1
            If dt.Columns(j).ColumnName = "Forvus index - Current" Then
                dt.Columns(j).ColumnName = "Forvus index"
                Exit For
            End If
        Next
        For j = 0 To ColCt - 1
            If dt.Columns(j).ColumnName = "Forvus index - Predecessor" Then
                dt.Columns.Remove(dt.Columns.Item(j).ColumnName)
                Exit For
            End If
        Next

        Dim FieldCount As Integer = ImportSpec.Count
        '
        Dim FoundCol As Boolean = False
        '
        ColCt = dt.Columns.Count
        ' Keeps only columns named in ImportSpec, so ImportSpec must list "ID" and
        ' "AcademicYearID" too. Survivors keep the file's order, and IdentifyDataFieldErrors pairs
        ' by position, so the file's column order must follow ImportSpec. The For bound is fixed
        ' at the start, so i is stepped back after a removal to revisit the vacated index, and the
        ' check below ends the loop at the last column.
        For i = 0 To ColCt
            FoundCol = False
            For t = 0 To FieldCount - 1
                If dt.Columns(i).ColumnName = ImportSpec.Item(t)(0) And i <= dt.Columns.Count - 1 Then
                    FoundCol = True
                End If
            Next
            If FoundCol = False Then
                dt.Columns.Remove(dt.Columns.Item(i).ColumnName)
                i = i - 1
                ColCt = ColCt - 1
            End If
            FoundCol = False

            If i >= dt.Columns.Count - 1 Then
                Exit For
            End If
        Next

        MyReader.Dispose()
        '
        Return dt
    End Function

    Private Function CheckNumColumnsCSV_KS5Pup(ByVal dt As DataTable, ImportSpec As List(Of List(Of String))) As DataTable
        Dim ActualColCount As Integer = dt.Columns.Count
        Dim ExpectedColCount As Integer = ImportSpec.Count

        CheckNumColumnsCSV_KS5Pup = Nothing
        If CheckNumColumnsCSV_KS5Pup Is Nothing Then
            CheckNumColumnsCSV_KS5Pup = New DataTable("dt_ColCount")

            Dim col As DataColumn
            col = New DataColumn
            col.DataType = System.Type.GetType("System.String")
            col.ColumnName = "RowNumber"
            col.Caption = "RowNumber"
            col.ReadOnly = True
            col.Unique = False

            ' Add the Column to the DataColumnCollection.
            CheckNumColumnsCSV_KS5Pup.Columns.Add(col)

            col = New DataColumn
            col.DataType = System.Type.GetType("System.String")
            col.ColumnName = "ExpectedColumns"
            col.Caption = "Expected Columns"
            col.ReadOnly = True
            col.Unique = False

            ' Add the Column to the DataColumnCollection.
            CheckNumColumnsCSV_KS5Pup.Columns.Add(col)

            col = New DataColumn
            col.DataType = System.Type.GetType("System.String")
            col.ColumnName = "ActualColumns"
            col.Caption = "Actual Columns"
            col.ReadOnly = True
            col.Unique = False

            ' Add the Column to the DataColumnCollection.
            CheckNumColumnsCSV_KS5Pup.Columns.Add(col)
        End If

        ' When dt comes from ReadCSVFile_KS5Pup, unknown columns are already removed, so a
        ' difference means spec fields are missing from the file. An empty returned table means
        ' the counts match.
        If ActualColCount <> ExpectedColCount Then
            Dim row = CheckNumColumnsCSV_KS5Pup.NewRow
            '---assign values to the row based on the corresponding
            '---Column in the dt_ColCount DataTable.
            row("RowNumber") = 1
            row("ExpectedColumns") = ExpectedColCount.ToString
            row("ActualColumns") = ActualColCount.ToString
            CheckNumColumnsCSV_KS5Pup.Rows.Add(row)
        End If
    End Function

#End Region

    Private Sub ImgInformation_Click(sender As Object, e As EventArgs) Handles ImgInformation.Click
        Dim e_Message As String = ""
        Dim e_stacktrace As String = ""
        '
        e_Message = "If the importer reports any errors with the number of " & vbNewLine &
                    "columns, open the csv file in Notepad and remove any " & vbNewLine &
                    "extra characters from the end of the file " & vbNewLine &
                    "(e.g. hard return, spaces)." & vbNewLine &
                    "Then save the file and attempt the import again."
        '
        MsgBox(e_stacktrace & e_Message, MsgBoxStyle.Information, GlobalVariables.ApplicationName)
    End Sub

    Private Sub btnSystemSettings_Click(sender As Object, e As EventArgs) Handles btnSystemSettings.Click
        Dim tmpForm As New Form

        tmpForm = SystemSettingFlag
        OneGrade.Main.OpenFormInTab(tmpForm, "System Settings - Flags")

        tmpForm = Nothing
    End Sub


#Region "Delta Summarise Code"
    Private Sub LoadSummaryTime()

        Dim sql As String = ""
        Dim tmpTime As String = ""

        sql = "SELECT CAST(DELTA AS VARCHAR(25)) FROM SummaryTablePopulateTime"
        tmpTime = SQLData.GetSingleSQLStringValue(sql)

        ' Len gives 0 for Nothing as well as for an empty string, so a missing row or NULL value
        ' both show the "no summary" text.
        If Len(tmpTime) < 1 Then
            tmpTime = "(No summary created yet)"
        Else
            tmpTime = "Last Updated:" & tmpTime
        End If

        LblSummariseData.Text = tmpTime

    End Sub
#End Region

    Private Sub btnDetails_Click(sender As Object, e As EventArgs) Handles btnDetails.Click
        Try
            Dim tmpform As New Form

            tmpform = ImportLatestInformation
            OneGrade.Main.OpenFormInTab(tmpform, "Import Latest Information")


            Dim filtercriteria As New ArrayList
            filtercriteria.Add("ImportType = 'DL'")

            ImportLatestInformation.ApplyDefaultFiltertoGrid(filtercriteria)

            ImportLatestInformation.ShowInformation("Delta Import")

            tmpform = Nothing
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Async Sub btnSummarise_Click(sender As Object, e As EventArgs) Handles btnSummarise.Click
        Dim DeltaMessage As String = ""
        Dim DeltaDelay As Integer = 0

        ' Setting 75 supplies the tooltip text and 76 its duration in seconds. A stored NULL falls
        ' back to DefaultValue.
        DeltaMessage = SQLData.GetSingleSQLStringValue("SELECT COALESCE(SystemSettingValue, DefaultValue) FROM SystemSettingValue WHERE SystemSettingID = 75")
        DeltaDelay = SQLData.GetSingleSQLIntegerValue("SELECT COALESCE(SystemSettingValue, DefaultValue) FROM SystemSettingValue WHERE SystemSettingID = 76")

        If DeltaDelay > 0 Then
            ' The tooltip sits above the button, e.g. a button 30 high gives a y offset of -45.
            ' The duration is in milliseconds, hence * 1000.
            ToolTipSummarise.Show(DeltaMessage, btnSummarise, 0, btnSummarise.Height * -1.5, DeltaDelay * 1000)
        End If

        ' Yields to the message loop for 50 ms so the tooltip can paint. The code after the Await
        ' resumes on the UI thread.
        Await Task.Delay(50)

        '	this was added to code but is so deep within I'm not going to try to modify
        'and am just going to retrieve the Delta Student Values Academic Year(s) and use those
        Try
            Dim sql As String = ""
            ' Joins LastImportedAcYrIDs from every DeltaStudentValues row, skipping the comma for
            ' empty ones. STUFF then strips the leading comma, e.g. "12", "" and "13,14" give
            ' ",12,13,14" and then "12,13,14".
            sql = "SELECT
			STUFF(
			(SELECT 
				CASE WHEN LEN(AcYrs) = 0 THEN '' ELSE ',' END + AcYrs  
			FROM
				(
				SELECT 
					ISNULL(LastImportedAcYrIDs,'') AS AcYrs
				FROM Import
				WHERE ImportName IN ('DeltaStudentValues')
				) ImportAcYrs
			FOR XML PATH('')
			) 
			,1,1,'')
		AS ListOfAcYrs"
            Dim tmpCurrAcYr As String = ""
            tmpCurrAcYr = SQLData.GetSingleSQLStringValue(sql)

            If Len(tmpCurrAcYr) > 0 Then
                Dim strDeltaArr() As String
                strDeltaArr = tmpCurrAcYr.Split(",")

                Dim DeltaAcYrList As New List(Of String)
                Dim dtxt As String = ""

                For Each dtxt In strDeltaArr
                    DeltaAcYrList.Add(dtxt)
                Next

                If DeltaAcYrList.Count > 0 Then
                    ' Years listed by more than one import row are summarised once, e.g.
                    ' "12,13,12" gives 12 and 13 in first-seen order.
                    Dim DeltaUniqueAcYrList = DeltaAcYrList.Distinct.ToList
                    'call summariseDelta sub and load the datetime of the summarise into the label
                    SummariseDelta(DeltaUniqueAcYrList)
                    LoadSummaryTime()
                Else
                    MsgBox("Cannot Summarise Data until a Student Values Import has been successful", vbInformation, "OneGrade")
                End If
            Else
                MsgBox("Cannot Summarise Data until a Student Values Import has been successful", vbInformation, "OneGrade")
            End If
        Catch ex As Exception
            ErrMsgbox.Show("There was a problem determining the Academic Years to Summarise." & vbNewLine & ex.Message, ex.StackTrace)
        End Try

    End Sub

End Class
