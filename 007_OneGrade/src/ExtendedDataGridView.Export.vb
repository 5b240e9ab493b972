' Export routines for the grid control. The CSV export writes the visible grid columns, and
' optionally the footer text boxes, then opens the file. Another routine turns the grid into a
' table of year, student and learning aim with duplicates removed. A target-grade CSV is padded
' with blank fields and reduced to one row per student and course, and an XML export writes the
' filtered in-memory table. Every routine reads DataGridView1 and skips column index 0. Every
' export gets its path from GetFilePathandName before checking for an empty grid, then opens the
' result in an external program.
#Region "Imports"

Imports System
Imports System.Data.SqlClient
Imports System.Drawing.Printing
Imports System.ComponentModel.TypeConverter
Imports System.ComponentModel
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Web.UI.WebControls
Imports System.Xml
Imports System.Text.RegularExpressions
Imports System.IO

#End Region

Partial Public Class ExtendedDataGridView
    Inherits System.Windows.Forms.UserControl

#Region "Variables"

#End Region



#Region "Private Methods and Functions"


    ''' <summary>
    ''' Builds a quoted, comma-separated header line and then one body line per grid row, using
    ''' visible columns only. It appends them to the chosen file and launches Excel when
    ''' ExportProgram is "Excel", otherwise Notepad.
    ''' </summary>
    Private Sub ExporttoCSV(ExportProgram As String)


        Dim FileName As String

        FileName = GetFilePathandName("csv", True)

        If DataGridView1.RowCount = 0 Then
            MessageBox.Show("The data grid is empty")
            Exit Sub
        End If
        ' The writer opens in append mode, so any text already in the file stays and the new
        ' export follows it.
        Using sw As New System.IO.StreamWriter(FileName, True)
            Dim line As String = ""
            Dim rowNum As Integer = 0
            Dim FooterLine As String = ""
            Dim FooterValue As String = ""

            For Each col As DataGridViewColumn In DataGridView1.Columns
                ' Column 0 is left out here and in every other loop over the grid columns in these
                ' exports.
                If col.Index = 0 Then Continue For
                If col.Visible Then line += """" + Convert.ToString(col.HeaderText) + ""","
            Next
            ' Each field ends with a comma, so Mid drops the last character. When no column is
            ' visible the line stays empty.
            If Len(line) > 0 Then line = Mid(line, 1, Len(line) - 1)

            sw.WriteLine(line)

            line = ""


            ' line is never cleared between rows, so it collects the whole body. A newline goes
            ' between rows but not after the last one (three rows give rows 0 and 1 a newline, row
            ' 2 none), and the body is written once.
            For Each row As DataGridViewRow In DataGridView1.Rows
                For Each col As DataGridViewColumn In DataGridView1.Columns
                    If col.Index = 0 Then Continue For
                    If col.Visible Then line += """" + Convert.ToString(row.Cells(col.Name).Value) + ""","
                Next

                If Len(line) > 0 Then line = Mid(line, 1, Len(line) - 1)

                If rowNum < DataGridView1.Rows.Count - 1 Then
                    line = line & Environment.NewLine
                End If
                rowNum += 1
            Next
            sw.Write(line)

            'Build String for Footer Data

            FooterLine = ""
            FooterValue = ""
            ' The footer row has one field per exported column, filled from the text of a control
            ' whose name minus "tb_" equals the column's DataPropertyName.
            If mShowFooter = True Then

                For Each col As DataGridViewColumn In DataGridView1.Columns
                    If col.Index = 0 Then Continue For
                    If col.Visible Then

                        ' Controls are searched in Panel1 for the "Est_Act_VAAnalysis" parent form
                        ' and in this control's own Controls otherwise. The members are late-bound
                        ' on Object, the last match wins, and a column with no match gets an empty
                        ' quoted field.
                        If mParentGridForm.Name = "Est_Act_VAAnalysis" Then
                            For Each dt As Object In Panel1.Controls
                                If Replace(dt.Name.ToString, "tb_", "") = col.DataPropertyName.ToString Then
                                    FooterValue = Convert.ToString(dt.Text)
                                End If
                            Next
                        Else
                            For Each ctl As Object In Me.Controls
                                If Replace(ctl.Name.ToString, "tb_", "") = col.DataPropertyName.ToString Then
                                    FooterValue = Convert.ToString(ctl.Text)
                                End If
                            Next
                        End If

                        FooterLine += """" + Convert.ToString(FooterValue) + ""","
                        FooterValue = ""

                    End If

                Next

                If Len(FooterLine) > 0 Then FooterLine = Mid(FooterLine, 1, Len(FooterLine) - 1)

                ' The footer is separated from the body by a newline here because the last body
                ' row was written without one.
                sw.Write(Environment.NewLine)
                sw.Write(FooterLine)
            End If

        End Using

        ' Any failure to start the viewer program is swallowed; the file has already been written
        ' and closed by this point.
        Try
            If ExportProgram = "Excel" Then
                System.Diagnostics.Process.Start("Excel.exe", FileName)

            Else
                System.Diagnostics.Process.Start("Notepad.exe", FileName)
            End If


        Catch ex As Exception


        End Try

    End Sub


    ''' <summary>
    ''' Returns a three-column string table of AcademicYearID, StudentRef and LearningAimRef, one
    ''' row per grid row. Later rows that repeat an earlier row's year, student and case-insensitive
    ''' aim are removed.
    ''' </summary>
    Public Function GetListofStudentLearningAimsToFreeze() As DataTable

        ' Takes The Temporary DataGrid Up From Learning Aims And Places Them In An Instance Of A
        ' Data Table 'dt' That Also Carries Through The Current Academic Year And Student Ref. This
        ' Important Because We Utilise This Table For Our Staff Recs Freeze Insert Function.
        ' get list of aims for this course:

        Dim dt As DataTable = Nothing              'To Hold The Academic Year, Student Number And Learning Aims
        Dim column As DataColumn

        ' dt is always Nothing at this point, so a new "FreezeDt" table is always created.
        If dt IsNot Nothing Then
            dt.Reset()
        Else
            dt = New DataTable("FreezeDt")
        End If

        If DataGridView1.RowCount = 0 Then
            MessageBox.Show("The data grid is empty")
            ' On an empty grid the returned table has no columns and no rows.
            Return dt
        End If

        Dim strSPColumnsToCreate() As String = {}

        strSPColumnsToCreate = {"AcademicYearID", "StudentRef", "LearningAimRef"}

        For colIndex As Integer = 0 To 2
            column = New DataColumn()                                 ' Create a DataColumn object

            column.DataType = Type.GetType("System.String")           ' All Of Our Columns Will Be Character
            column.ColumnName = strSPColumnsToCreate(colIndex).ToString        ' Assign The Column With The Name From The Array Of Field Names
            column.Caption = strSPColumnsToCreate(colIndex).ToString           ' Assign The Heading Name To Be The Same As The Column Name
            column.ReadOnly = False                                                  ' No Sql Columns Are To Be Readonly
            dt.Columns.Add(column)

        Next

        Dim arr_rowtodt() As String = {}
        ' Values are appended in the order of strSPColumnsToCreate, not grid order, and each is
        ' trimmed. If a grid column with one of those names is absent, the array is shorter and
        ' Rows.Add leaves the trailing cells at their defaults.
        For Each row As DataGridViewRow In DataGridView1.Rows
            For Each colName As String In strSPColumnsToCreate
                For Each col As DataGridViewColumn In DataGridView1.Columns
                    If col.Index = 0 Then Continue For
                    If col.Name = colName Then arr_rowtodt = arr_rowtodt.Concat({Convert.ToString(row.Cells(col.Name).Value).Trim}).ToArray()
                Next
            Next
            dt.Rows.Add(arr_rowtodt)
            arr_rowtodt = {}

        Next

        Dim j As Integer = 0

        Dim dtWithoutDups As New DataTable
        dtWithoutDups.Columns.Add(New DataColumn("AcademicYearID", GetType(String)))
        dtWithoutDups.Columns.Add(New DataColumn("StudentRef", GetType(String)))
        dtWithoutDups.Columns.Add(New DataColumn("LearningAimRef", GetType(String)))
        Dim dr1 As DataRow
        ' Groups on exact year and student plus the upper-cased aim and keeps only groups of two
        ' or more. The copy below therefore holds every row that has a duplicate, not a
        ' deduplicated list.
        Dim grp = From r In dt Group By AcademicYearID = r(0), StudentRef = r(1), LearningAimRef = r(2).ToString.ToUpper Into gr = Group Where gr.Count > 1 Select gr

        For Each rows In grp
            For Each row In rows
                dr1 = dtWithoutDups.NewRow
                dr1(0) = row(0).ToString()
                dr1(1) = row(1).ToString()
                dr1(2) = row(2).ToString()
                dtWithoutDups.Rows.Add(dr1)
            Next
            j = j + 1
        Next

        Dim rowDelete As String = ""
        Dim rowCompare As String = ""
        Dim rowDeleteLA As String = ""
        Dim i As Integer = 0
        Dim foundDup As Boolean = False
        Dim j_minus As Integer = 0


        ' For each duplicate entry, the first matching row in dt is kept and every later match is
        ' removed. Example: rows A,B,A,A leave A,B after the first pass, and later passes for the
        ' same key find a single A and remove nothing.
        For j_minus = 0 To dtWithoutDups.Rows.Count - 1
            rowDelete = dtWithoutDups.Rows(j_minus)(0).ToString()
            rowCompare = dtWithoutDups.Rows(j_minus)(1).ToString()
            rowDeleteLA = dtWithoutDups.Rows(j_minus)(2).ToString.ToUpper
            foundDup = False

            For i = 0 To dt.Rows.Count - 1
                If dt.Rows(i)(0).ToString() = rowDelete And dt.Rows(i)(1).ToString() = rowCompare And dt.Rows(i)(2).ToString.ToUpper() = rowDeleteLA And foundDup = False Then
                    foundDup = True
                ElseIf dt.Rows(i)(0).ToString() = rowDelete And dt.Rows(i)(1).ToString() = rowCompare And dt.Rows(i)(2).ToString.ToUpper() = rowDeleteLA And foundDup = True Then
                    dt.Rows.RemoveAt(i)
                    ' Stepping i back makes the next pass re-examine the row that shifted into the
                    ' removed slot.
                    i = i - 1
                End If

                ' A VB For evaluates its upper bound once, so after removals this check stops the
                ' scan at the table's current last row rather than running past it.
                If i = dt.Rows.Count - 1 Then
                    Exit For
                End If
            Next

        Next


        GetListofStudentLearningAimsToFreeze = dt


    End Function
    ''' <summary>
    ''' Writes a headerless CSV of student, course and the two named grade columns, with blank
    ''' fields in between. Only the first row for each StudentRef and CourseCode pair is kept, and
    ''' the file then opens in Notepad.
    ''' </summary>
    Public Sub ExporttoCSV_TargetGrades(TargetGrade1 As String, TargetGrade2 As String)


        Dim FileName As String

        FileName = GetFilePathandName("csv", True)

        If DataGridView1.RowCount = 0 Then
            MessageBox.Show("The data grid is empty")
            Exit Sub
        End If
        Using sw As New System.IO.StreamWriter(FileName, True)
            Dim line As String = ""
            Dim rowNum As Integer = 0
            Dim arr_header() As String = {}


            Dim column As DataColumn
            Dim dt As DataTable = Nothing


            ' Each output row has seven quoted fields: StudentRef, CourseCode, two blanks, the two
            ' grade columns and a final blank.
            arr_header = {"StudentRef", "CourseCode", "Blank", "Blank", TargetGrade1, TargetGrade2, "Blank"}

            If dt IsNot Nothing Then
                dt.Reset()
            Else
                dt = New DataTable("ExportDt")
            End If

            Dim ColList() As String = {}

            ColList = {"StudentRef", "CourseCode", TargetGrade1, TargetGrade2}

            ' The two grade names become column names, so they must differ from each other and
            ' from StudentRef and CourseCode; DataColumnCollection rejects duplicate names.
            For colIndex As Integer = 0 To 3
                column = New DataColumn()                                   ' Create a DataColumn object

                column.DataType = Type.GetType("System.String")           ' All Of Our Columns Will Be Character
                column.ColumnName = ColList(colIndex).ToString        ' Assign The Column With The Name From The Array Of Field Names
                column.Caption = ColList(colIndex).ToString           ' Assign The Heading Name To Be The Same As The Column Name
                column.ReadOnly = False                                                  ' No Sql Columns Are To Be Readonly
                dt.Columns.Add(column)
            Next

            Dim arr_rowtodt() As String = {}
            For Each row As DataGridViewRow In DataGridView1.Rows
                For Each colName As String In ColList
                    For Each col As DataGridViewColumn In DataGridView1.Columns
                        If col.Index = 0 Then Continue For
                        If col.Name = colName Then
                            If colName = "CourseCode" Then
                                ' Removes the exact lower-case text "n/a" from course codes, so
                                ' such a row gets an empty course code.
                                arr_rowtodt = arr_rowtodt.Concat({Replace(Convert.ToString(row.Cells(col.Name).Value).Trim, "n/a", "")}).ToArray()
                            Else
                                arr_rowtodt = arr_rowtodt.Concat({Convert.ToString(row.Cells(col.Name).Value).Trim}).ToArray()
                            End If
                        End If
                    Next
                Next
                dt.Rows.Add(arr_rowtodt)
                arr_rowtodt = {}
            Next

            Dim j As Integer = 0

            'Next we must reteive the full data for the duplicates

            Dim duplicateRows = dt.AsEnumerable().GroupBy(Function(r) New With {Key .ID = CStr(r("StudentRef")), Key .Name = CStr(r("CourseCode"))}, Function(Dups, a) New With {Key .Dups = Dups, .Group = a})

            'Select All duplicate Rows

            Dim Duplicates = duplicateRows.Where(Function(a) a.Group.Count > 1).Select(Function(a) a.Dups)

            ' Joins dt back to the duplicated keys so that allRows holds every row whose key
            ' appears more than once, each occurrence included.
            Dim allRows = dt.AsEnumerable.Join(Duplicates,
                       Function(r) New With {Key .Key0 = CStr(r("StudentRef")), Key .Key1 = CStr(r("CourseCode"))}, Function(dupRow) New With {Key .Key0 = dupRow.ID, Key .Key1 = dupRow.Name}, Function(r, dupRow) r).ToList


            'Create a datatable that contains all of the duplicates.

            Dim ExtractDupDt As DataTable = Nothing

            If ExtractDupDt IsNot Nothing Then
                ExtractDupDt.Reset()
            Else
                ExtractDupDt = New DataTable("Dupdt")
            End If

            For colIndex As Integer = 0 To 0
                column = New DataColumn()                                   ' Create a DataColumn object

                column.DataType = Type.GetType("System.String")           ' All Of Our Columns Will Be Character
                column.ColumnName = "StudentRef"        ' Assign The Column With The Name
                column.Caption = "StudentRef"           ' Assign The Heading Name To Be The Same As The Column Name
                column.ReadOnly = False                                                  ' No Sql Columns Are To Be Readonly
                ExtractDupDt.Columns.Add(column)
            Next
            For colIndex As Integer = 1 To 1
                column = New DataColumn()                                   ' Create a DataColumn object

                column.DataType = Type.GetType("System.String")           ' All Of Our Columns Will Be Character
                column.ColumnName = "CourseCode"        ' Assign The Column With The Name
                column.Caption = "CourseCode"           ' Assign The Heading Name To Be The Same As The Column Name
                column.ReadOnly = False                                                  ' No Sql Columns Are To Be Readonly
                ExtractDupDt.Columns.Add(column)
            Next


            ' ExtractDupDt gets one StudentRef and CourseCode entry per duplicated row, so a key
            ' seen three times is listed three times.
            If allRows.Count > 0 Then
                For j = 0 To allRows.Count - 1

                    ExtractDupDt.Rows.Add()
                    ExtractDupDt.Rows(j)(0) = allRows(j).ItemArray(0).ToString()
                    ExtractDupDt.Rows(j)(1) = allRows(j).ItemArray(1).ToString()

                Next
            End If


            'now delete one row of the duplicates:

            Dim rowDelete As String = ""
            Dim rowCompare As String = ""


            Dim i As Integer = 0
            Dim foundDup As Boolean = False
            Dim j_minus As Integer = 0


            ' Each entry removes at most one row: the second match of its key, after which the
            ' scan exits, so the fixed For bound is never exceeded. A key on three rows loses its
            ' second row, then the next remaining extra one, and the third pass finds only the
            ' first row left.
            For j_minus = 0 To ExtractDupDt.Rows.Count - 1
                rowDelete = ExtractDupDt.Rows(j_minus)(0).ToString()
                rowCompare = ExtractDupDt.Rows(j_minus)(1).ToString()
                foundDup = False

                For i = 0 To dt.Rows.Count - 1
                    If dt.Rows(i)(0).ToString() = rowDelete And dt.Rows(i)(1).ToString() = rowCompare And foundDup = False Then
                        foundDup = True
                    ElseIf dt.Rows(i)(0).ToString() = rowDelete And dt.Rows(i)(1).ToString() = rowCompare And foundDup = True Then

                        dt.Rows.RemoveAt(i)
                        foundDup = False
                        Exit For

                    End If

                Next

            Next

            'Now Go Through The Data Table Printing Each Row In Turn:

            For Each row As DataRow In dt.Rows


                ' Fields follow arr_header, not dt's column order. "Blank" writes an empty quoted
                ' field, and other names copy the value of the dt column of that name.
                For Each hdr In arr_header
                    If hdr = "Blank" Then
                        line = line & """" + "" + ""","
                    Else
                        For Each col As DataColumn In dt.Columns()
                            If col.ColumnName = hdr Then
                                line += """" + Convert.ToString(row(col.ColumnName).ToString) + ""","

                            End If
                        Next
                    End If

                Next

                If Len(line) > 0 Then line = Mid(line, 1, Len(line) - 1)

                ' rowNum is never incremented in this method, so whenever the grid has more than
                ' one row every line, the last included, gets a newline.
                If rowNum < DataGridView1.Rows.Count - 1 Then
                    line = line & Environment.NewLine
                End If
            Next

            Try
                ' Strips any trailing newlines so the file does not end with an empty line. A
                ' failure here leaves line as it was.
                line = Regex.Replace(line, "(" & Environment.NewLine & ")*$", "")
            Catch
                'Intentionally Blank
            End Try


            sw.Write(line)



        End Using

        ' Unlike ExporttoCSV, a failure to start Notepad here is not caught.
        System.Diagnostics.Process.Start("Notepad.exe", FileName)

    End Sub

    ''' <summary>
    ''' Writes a copy of dt_mem to XML without its hidden columns and with the current row filter
    ''' applied, then opens it in Notepad.
    ''' </summary>
    Private Sub ExporttoXML()
        Dim i As Integer = 0
        Dim ColDeleteCount As Integer = 0
        Dim FileName As String


        FileName = GetFilePathandName("xml", True)


        If DataGridView1.RowCount = 0 Then
            MessageBox.Show("The data grid Is empty")
            Exit Sub
        End If


        Dim datatableForXMLExport As New DataTable()
        ' Working on a copy keeps dt_mem's columns intact for the grid.
        datatableForXMLExport = dt_mem.Copy()

        ' Entry i of ColumnArrayList is taken to describe column i of dt_mem, and item 4 marks it
        ' as shown. Subtracting the removal count corrects for the shift after each removal: with
        ' flags T,F,F,T, index 1 is removed and then index 2-1 = 1.
        For i = 0 To ColumnArrayList.Count - 1
            If Not CBool(ColumnArrayList(i)(4)) Then
                datatableForXMLExport.Columns.RemoveAt(i - ColDeleteCount)
                ColDeleteCount = ColDeleteCount + 1
            End If
        Next

        Dim vDataViewFiltered As New DataView(datatableForXMLExport)

        ' This Method Uses The Old Cyclomatic Filter Function To Build Up The 
        ' Variables Required And Assign Them To A Dataview Row Filter Property
        vDataViewFiltered.RowFilter = buildfilterlist()
        ' The DataSet and table names from mDataSource become the XML root and row element names.
        Dim myDataSet As New DataSet()
        myDataSet.Tables.Add(vDataViewFiltered.ToTable())
        myDataSet.DataSetName = mDataSource + "DataSet"
        myDataSet.Tables(0).TableName = mDataSource

        ' WriteXml writes a new file at the path, unlike the CSV exports, which append.
        myDataSet.WriteXml(FileName)
        System.Diagnostics.Process.Start("Notepad.exe", FileName)
        datatableForXMLExport = Nothing

    End Sub

#End Region

End Class
