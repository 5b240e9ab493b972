' Turns imported grid data into a typed table, flags problem cells in the grid, gives grid cells a
' right-click Copy menu and a left-click problem tooltip, and lists rows that share the same key
' for each curriculum delta import type. mdt is the source for
' TransferImportDataToStronglyTypedTable, which rebuilds mdt_StronglyTyped from it. A right-click
' must store dgviewcell and add the Copy button before CopyText can read that cell, and the
' Closing handler empties ContextMenuStrip1 again. Left-click tooltips show text only after
' SetUpDataGridViewTooltip has moved the "(!)" messages into the cells' ToolTipText.
' GetTableDuplicates moves ProgressBar1 within the band that starts at 60.
Option Explicit On
Imports ValnoRa
Imports System.Data.SqlClient
Imports System.Collections.Generic
Imports System.Windows.Forms
Imports Microsoft.VisualBasic
Imports System.Runtime.InteropServices
Imports System.ComponentModel

Partial Public Class DeltaImportData
    Inherits System.Windows.Forms.Form

#Region "Globals, Enums and Constants"

#End Region

#Region "Strongly Typed DataTable Creation"           'To be used to create modules which need a Strongly typed version of the imported data

    ''' <summary>
    ''' Builds mdt_StronglyTyped with one typed column per column of mdt, copies every row of mdt
    ''' into it, and for curriculum delta imports adds a ValueDate column taken from txtDate.
    ''' </summary>
    Private Sub TransferImportDataToStronglyTypedTable(ByVal ImportSpec As List(Of List(Of String)))
        ' Reset drops the old columns as well as the rows, so a reused table gets a fresh schema;
        ' otherwise adding columns with the same names again would throw.
        If mdt_StronglyTyped IsNot Nothing Then mdt_StronglyTyped.Reset() Else mdt_StronglyTyped = New DataTable("mdt_StronglyTyped")
        Dim dc As DataColumn
        Dim dr As DataRow
        ' ImportSpec needs at least one entry per column of mdt, in the same order; item (0) is
        ' the column name and item (1) is a type name that Type.GetType can resolve, such as
        ' "System.DateTime".
        For i = 0 To mdt.Columns.Count - 1
            dc = New DataColumn
            dc.DataType = System.Type.GetType(ImportSpec(i)(1).ToString)
            dc.ColumnName = ImportSpec(i)(0).ToString
            dc.Caption = ImportSpec(i)(0).ToString
            dc.ReadOnly = False
            mdt_StronglyTyped.Columns.Add(dc)
        Next

        ' ItemArray copies values by position, so the typed columns must line up with mdt's
        ' columns; each value is converted to its column's type as the row is added.
        For Each dr In mdt.Rows
            mdt_StronglyTyped.Rows.Add(dr.ItemArray)
        Next

        ' ValueDate is added after the rows are copied, so it starts empty in every row and the
        ' loop below fills it.
        If ImportID = ImportFiles.ImportTypes.ImportCurriculumDelta Then
            'As the data currently being imported goes through another procedure which provides a date, the value date needs to get added to the 
            Dim dcValueDate As DataColumn
            If mdt_StronglyTyped IsNot Nothing Then
                dcValueDate = New DataColumn
                dcValueDate.DataType = System.Type.GetType("System.DateTime")
                dcValueDate.ColumnName = "ValueDate"
                dcValueDate.Caption = "ValueDate"
                dcValueDate.ReadOnly = False
                dcValueDate.Unique = False
                mdt_StronglyTyped.Columns.Add(dcValueDate)
            End If

            If mdt_StronglyTyped.Rows.Count > 0 Then
                For Each dr In mdt_StronglyTyped.Rows
                    ' Taking only the date part removes the time of day. Every row gets the
                    ' same date, or DBNull when the picker is unchecked.
                    dr("ValueDate") = IIf(txtDate.Checked, txtDate.Value.Date, System.DBNull.Value)
                Next
            End If
        End If
    End Sub
#End Region


    ''' <summary>
    ''' Looks in every cell for the "(!)" marker, colours a marked cell red with white text, and
    ''' splits its text so the part before the marker stays as the value and the part after becomes
    ''' the tooltip.
    ''' </summary>
    Private Sub SetUpDataGridViewTooltip()
        For Each row As DataGridViewRow In DataGridView1.Rows
            For i = 0 To DataGridView1.ColumnCount - 1
                ' Convert.ToString turns Nothing or DBNull into an empty string, so the ToString
                ' calls below only run on cells that hold a value.
                If String.IsNullOrWhiteSpace(Convert.ToString(row.Cells(i).Value)) = False Then
                    If Trim(row.Cells(i).Value.ToString).Contains("(!)") = True Then
                        row.Cells(i).Style.BackColor = Color.Red
                        row.Cells(i).Style.ForeColor = Color.White
                        ' For "ABC (!) Missing ref", InStr finds the marker at 5, so
                        ' StartOfTooltip is 8; the tooltip is " Missing ref" with its leading
                        ' space, and Mid(...,1,4) trimmed gives "ABC". Only the first marker is
                        ' used.
                        Dim StartOfTooltip As Integer = InStr(1, Trim(Trim(row.Cells(i).Value)).ToUpper, "(!)", vbTextCompare) + 3
                        Dim tooltiptext As String = Mid(Trim(row.Cells(i).Value).ToString, StartOfTooltip)
                        Dim strNewText As String = Trim(Mid(Trim(row.Cells(i).Value).ToString, 1, StartOfTooltip - 4))

                        row.Cells(i).ToolTipText = tooltiptext
                        ' The marker is removed from the value, so running this again does not
                        ' match the same cell; the colours and tooltip stay.
                        row.Cells(i).Value = strNewText
                    End If
                End If
            Next
        Next
    End Sub
#Region "Right Clicks Menus of DataViews"

    ''' <summary>
    ''' A right-click makes the clicked cell the only selection and builds the Copy menu, and a
    ''' left-click shows that cell's problem text; any exception is swallowed.
    ''' </summary>
    Private Sub datagridview1_CellMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles DataGridView1.CellMouseDown
        Try
            ' Header cells report index -1, so the checks on both indexes keep header clicks out.
            If e.Button = MouseButtons.Right And e.ColumnIndex >= 0 And e.RowIndex >= 0 Then
                DataGridView1.ClearSelection()
                DataGridView1.CurrentCell = DataGridView1.Rows(e.RowIndex).Cells(e.ColumnIndex)
                ' dgviewcell holds the cell that CopyText will later put on the clipboard.
                dgviewcell = DataGridView1.CurrentCell
                DataGridView1.Rows(e.RowIndex).Cells(e.ColumnIndex).Selected = True
                SetUpCopyRClickMenu()
            End If

            ' Unmarked cells have no ToolTipText, so for them the tooltip has no message to show.
            If (e.Button = MouseButtons.Left And e.ColumnIndex >= 0 And e.RowIndex >= 0) Then
                ViewFilter(DataGridView1.Rows(e.RowIndex).Cells(e.ColumnIndex).ToolTipText)
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Shows the given text in a tooltip on DataGridView1 under the title "Field Problem:".
    ''' </summary>
    Private Sub ViewFilter(ByVal strTooltiptext As Object)

            ' A Static local in an instance method lives once per form, so the ToolTip is built
            ' once and only its settings are applied again on each call.
            Static filtertooltip As New ToolTip
            filtertooltip.ToolTipTitle = "Field Problem:"
            filtertooltip.UseFading = True
            filtertooltip.UseAnimation = True
            filtertooltip.IsBalloon = False
            ' The tooltip stays for 5000 ms, and the same ToolTip is reused on every click.
            filtertooltip.Show(strTooltiptext, DataGridView1, 5000)
    End Sub
    ''' <summary>
    ''' Adds one "Copy" button to ContextMenuStrip1 on each call; the Closing handler clears the
    ''' items, so the strip holds only one button at a time.
    ''' </summary>
    Private Sub SetUpCopyRClickMenu()

        Dim miCopy As New ToolStripButton
        miCopy.Text = "Copy"
        miCopy.AutoSize = False
        miCopy.Width = 50
        miCopy.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        ContextMenuStrip1.Items.Add(miCopy)

        ' The lambda calls CopyText, which reads dgviewcell when the button is clicked, not when
        ' it is added.
        AddHandler miCopy.Click _
        , Sub(Sendertb As Object, eventargstb As EventArgs)
              CopyText()
          End Sub
    End Sub

    ''' <summary>
    ''' If the cell's value is Nothing, or is an empty string as DBNull gives, the copy raises an
    ''' error, which is shown through ErrMsgbox with its stack trace.
    ''' </summary>
    Private Sub CopyText()           'This method is used to copy the Text of the dgviewcell.
        Try
            Clipboard.SetText(dgviewcell.Value.ToString)
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub
    ''' <summary>
    ''' Clearing the items on each close is what stops Copy buttons from piling up over repeated
    ''' right-clicks.
    ''' </summary>
    Private Sub Close_ContextmenuStrip(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripDropDownClosingEventArgs) Handles ContextMenuStrip1.Closing
        Try
            ContextMenuStrip1.Items.Clear()
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Groups the rows of table by the key columns for the given import type, keeps groups with
    ''' more than one row, and returns one row per duplicated key as strings. Column 0 is never part
    ''' of a key.
    ''' </summary>
    Public Function GetTableDuplicates(ByVal table As DataTable, ByVal ImportID As Integer) As DataTable
        Dim iImportPtsSpan As Integer = 20                    'Used in progress bar to denote number of percent that this step runs..
        Dim iCurrentProgressPosition As Integer = 0
        Dim iSourceLoop As Integer = 0

        Dim iSourceTotal As Integer
        Try
            ' If table is Nothing, reading Rows throws and 20000 is used, so the progress sums
            ' still have a divisor.
            iSourceTotal = table.Rows.Count               'This is used to show the number of loops and the total to the user in the progress bar
        Catch ex As Exception
            iSourceTotal = 20000
        End Try

        lblProgressBar.Text = "Checking Duplicates."

        Dim dtTableHasDups As New DataTable             'This will hold the datarows that have duplicates
        Dim dr As DataRow

        ' An ImportID outside these four cases returns an empty table with no columns.
        Select Case ImportID
            Case ImportFiles.ImportTypes.ImportCurriculumDelta
                dtTableHasDups.Columns.Add(New DataColumn("AcademicYearID", GetType(String)))
                dtTableHasDups.Columns.Add(New DataColumn("StudentRef", GetType(String)))
                dtTableHasDups.Columns.Add(New DataColumn("DeltaCategoryName", GetType(String)))
                ' AcademicYearID is grouped on its raw value, while the text keys are upper-cased,
                ' so "s001" and "S001" in the same year and category fall into one group.
                Dim newgroupedQuery =
                                From rows In table.AsEnumerable.GroupBy(Function(r) New With {Key .AcademicYearID = r(1), Key .StudentRef = r(2).ToString.ToUpper, Key .DeltaCategoryName = r(3).ToString.ToUpper}).Where(Function(gr) gr.Count > 1).ToList
                                Select rows

                ' Each row of a duplicate group is written out, so a key that appears three times
                ' gives three rows here before the distinct step.
                For Each rows In newgroupedQuery
                    For Each rowEach In rows
                        dr = dtTableHasDups.NewRow
                        dr(0) = rowEach(1).ToString        'Academic Year ID
                        dr(1) = rowEach(2).ToString        'Student Ref
                        dr(2) = rowEach(3).ToString        'Delta Category Name

                        dtTableHasDups.Rows.Add(dr)
                    Next

                    'Part of Progress Bar Management
                    iSourceLoop += 1
                    Try
                        ' Division with / is floating point and the result is rounded into the
                        ' Integer; with 200 rows, the 10th group gives 20/200*10+60 = 61. Each
                        ' group has two or more rows, so there are at most half as many groups as
                        ' rows and the value stays at or below 70. Empty tables never reach this
                        ' line. Setting a Value outside the bar's range throws, and the Catch
                        ' ignores it.
                        iCurrentProgressPosition = iImportPtsSpan / iSourceTotal * iSourceLoop + 60 'Progress bar starts at 60 after passing option strict for event validation
                        ProgressBar1.Value = iCurrentProgressPosition
                    Catch ex As Exception

                    End Try
                    'End of Progress Bar Management

                Next

                ' ToTable with True removes identical rows, so each duplicated key appears only
                ' once, as in the three-row example above.
                dtTableHasDups = dtTableHasDups.DefaultView.ToTable(True, "AcademicYearID", "StudentRef", "DeltaCategoryName")
            Case ImportFiles.ImportTypes.ImportCurriculumDeltaCourses
                dtTableHasDups.Columns.Add(New DataColumn("AcademicYearID", GetType(String)))
                dtTableHasDups.Columns.Add(New DataColumn("StudentRef", GetType(String)))
                dtTableHasDups.Columns.Add(New DataColumn("CourseCode", GetType(String)))
                dtTableHasDups.Columns.Add(New DataColumn("DeltaCategoryName", GetType(String)))
                ' CourseCode is added to the key, and the category moves to column 4.
                Dim newgroupedQuery =
                                From rows In table.AsEnumerable.GroupBy(Function(r) New With {Key .AcademicYearID = r(1), Key .StudentRef = r(2).ToString.ToUpper, Key .CourseCode = r(3).ToString.ToUpper, Key .DeltaCategoryName = r(4).ToString.ToUpper}).Where(Function(gr) gr.Count > 1).ToList
                                Select rows

                For Each rows In newgroupedQuery
                    For Each rowEach In rows
                        dr = dtTableHasDups.NewRow
                        dr(0) = rowEach(1).ToString        'Academic Year ID
                        dr(1) = rowEach(2).ToString        'Student Ref
                        dr(2) = rowEach(3).ToString        'Course Code
                        dr(3) = rowEach(4).ToString        'Delta Category Name
                        dtTableHasDups.Rows.Add(dr)
                    Next

                    'Part of Progress Bar Management
                    iSourceLoop += 1
                    Try
                        iCurrentProgressPosition = iImportPtsSpan / iSourceTotal * iSourceLoop + 60 'Progress bar starts at 60 after passing option strict for event validation
                        ProgressBar1.Value = iCurrentProgressPosition
                    Catch ex As Exception

                    End Try
                    'End of Progress Bar Management

                Next
                dtTableHasDups = dtTableHasDups.DefaultView.ToTable(True, "AcademicYearID", "StudentRef", "CourseCode", "DeltaCategoryName")
            Case ImportFiles.ImportTypes.ImportCurriculumDeltaInterventions
                dtTableHasDups.Columns.Add(New DataColumn("AcademicYearID", GetType(String)))
                dtTableHasDups.Columns.Add(New DataColumn("StudentRef", GetType(String)))
                dtTableHasDups.Columns.Add(New DataColumn("CourseCode", GetType(String)))
                dtTableHasDups.Columns.Add(New DataColumn("InterventionDate", GetType(String)))
                dtTableHasDups.Columns.Add(New DataColumn("Information", GetType(String)))
                ' InterventionDate is grouped on its raw value and is not upper-cased like the
                ' text keys.
                Dim newgroupedQuery =
                                From rows In table.AsEnumerable.GroupBy(Function(r) New With {Key .AcademicYearID = r(1), Key .StudentRef = r(2).ToString.ToUpper, Key .CourseCode = r(3).ToString.ToUpper, Key .InterventionDate = r(4), Key .Information = r(5).ToString.ToUpper}).Where(Function(gr) gr.Count > 1).ToList
                                Select rows

                For Each rows In newgroupedQuery
                    For Each rowEach In rows
                        dr = dtTableHasDups.NewRow
                        dr(0) = rowEach(1).ToString        'Academic Year ID
                        dr(1) = rowEach(2).ToString        'Student Ref
                        dr(2) = rowEach(3).ToString        'Course Code
                        dr(3) = rowEach(4).ToString        'InterventionDate - don't convert this to currency or date. it just takes the format from the excel document without interference.
                        dr(4) = rowEach(5).ToString        'Information
                        dtTableHasDups.Rows.Add(dr)
                    Next

                    'Part of Progress Bar Management
                    iSourceLoop += 1
                    Try
                        iCurrentProgressPosition = iImportPtsSpan / iSourceTotal * iSourceLoop + 60 'Progress bar starts at 60 after passing option strict for event validation
                        ProgressBar1.Value = iCurrentProgressPosition
                    Catch ex As Exception

                    End Try
                    'End of Progress Bar Management

                Next
                dtTableHasDups = dtTableHasDups.DefaultView.ToTable(True, "AcademicYearID", "StudentRef", "CourseCode", "InterventionDate", "Information")
            Case ImportFiles.ImportTypes.ImportCurriculumDeltaLearning
                dtTableHasDups.Columns.Add(New DataColumn("AcademicYearID", GetType(String)))
                dtTableHasDups.Columns.Add(New DataColumn("StudentRef", GetType(String)))
                ' Only the year and the student reference make up the key, so a student appearing
                ' twice in the same year counts as a duplicate.
                Dim newgroupedQuery =
                                From rows In table.AsEnumerable.GroupBy(Function(r) New With {Key .AcademicYearID = r(1), Key .StudentRef = r(2).ToString.ToUpper}).Where(Function(gr) gr.Count > 1).ToList
                                Select rows

                For Each rows In newgroupedQuery
                    For Each rowEach In rows
                        dr = dtTableHasDups.NewRow
                        dr(0) = rowEach(1).ToString        'Academic Year ID
                        dr(1) = rowEach(2).ToString        'Student Ref
                        dtTableHasDups.Rows.Add(dr)
                    Next


                    'Part of Progress Bar Management
                    iSourceLoop += 1
                    Try
                        iCurrentProgressPosition = iImportPtsSpan / iSourceTotal * iSourceLoop + 60 'Progress bar starts at 60 after passing option strict for event validation
                        ProgressBar1.Value = iCurrentProgressPosition
                    Catch ex As Exception

                    End Try
                    'End of Progress Bar Management

                Next
                dtTableHasDups = dtTableHasDups.DefaultView.ToTable(True, "AcademicYearID", "StudentRef")
        End Select

        ' The caller gets one row per duplicated key, with the columns set for its import type.
        Return dtTableHasDups
    End Function


    ''' <summary>
    ''' Holds the import type numbers that ImportID is compared against, both here and in
    ''' TransferImportDataToStronglyTypedTable.
    ''' </summary>
    Private Class ImportFiles
        ''' <summary>
        ''' ImportID is a plain Integer, so these numeric values must match the numbers it is given.
        ''' </summary>
        Enum ImportTypes
            ImportCurriculumDelta = 27
            ImportCurriculumDeltaCourses = 28
            ImportCurriculumDeltaInterventions = 29
            ImportCurriculumDeltaLearning = 30
        End Enum
    End Class
End Class
