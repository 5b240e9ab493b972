' Cleans an imported DataTable (mdt) according to an import spec and copies it into a strongly
' typed table; the grid side shows field problems and offers a Copy menu. Each spec entry is
' matched to an mdt column by position, with the column name at index 0 and a .NET type name at
' index 1. Each cleaning routine unlocks a column, rewrites its cells, and then locks it again. In
' the grid, cells whose text contains "(!)" are shown in red and the text after the marker moves
' into the cell tooltip, which a left click displays. A right click adds a Copy item to a context
' menu, and the menu is emptied whenever it closes.
Option Explicit On
Option Infer Off
Partial Public Class ImportData
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' For DateTime columns, keeps only the text before the first space, and turns blank cells into
    ''' DBNull. The spec needs at least as many entries as mdt has columns.
    ''' </summary>
    Private Sub RemoveTimeFromDate(ImportSpec As List(Of List(Of String)))

        For index As Integer = 0 To mdt.Columns.Count - 1
            If ImportSpec(index)(1) = "System.DateTime" Then
                mdt.Columns(index).ReadOnly = False 'on td value
                For row As Integer = 0 To mdt.Rows.Count - 1
                    Dim strDate As String = ""
                    If InStr(Trim(mdt.Rows(row).Item(index).ToString), " ") > 0 Then
                        ' InStr is 1-based, so the length reaches the space itself. For
                        ' "12/03/2020 00:00:00", InStr gives 11, Substring(0, 11) returns
                        ' "12/03/2020 ", and the outer Trim drops the trailing space.
                        strDate = LTrim(Trim(mdt.Rows(row).Item(index).ToString).Substring(0, InStr(Trim(mdt.Rows(row).Item(index).ToString), " ")))
                        mdt.Rows(row).Item(index) = Trim(strDate)
                    End If
                    ' Runs after the time is stripped, so a cell holding only spaces also becomes
                    ' DBNull.
                    If Len(LTrim((mdt.Rows(row).Item(index).ToString))) = 0 Then
                        mdt.Columns(index).AllowDBNull = True
                        mdt.Rows(row).Item(index) = DBNull.Value
                    End If
                Next
                mdt.Columns(index).ReadOnly = True
            End If
        Next
    End Sub
    ''' <summary>
    ''' In every non-string column, blank or whitespace-only cells become DBNull, so the typed copy
    ''' receives null rather than an empty string for those columns.
    ''' </summary>
    Private Sub ReplaceEmptyStringWithNulls(ImportSpec As List(Of List(Of String)))
        For index As Integer = 0 To mdt.Columns.Count - 1
            If ImportSpec(index)(1) <> "System.String" Then
                mdt.Columns(index).ReadOnly = False 'on a td value
                For row As Integer = 0 To mdt.Rows.Count - 1
                    If Len(LTrim((mdt.Rows(row).Item(index).ToString))) = 0 Then
                        mdt.Columns(index).AllowDBNull = True
                        mdt.Rows(row).Item(index) = DBNull.Value
                    End If
                Next
                mdt.Columns(index).ReadOnly = True
            End If
        Next
    End Sub
    ''' <summary>
    ''' Only trims String columns. A DBNull cell's ToString is an empty string, so null cells end up
    ''' as "".
    ''' </summary>
    Private Sub TrimStrings(ImportSpec As List(Of List(Of String)))
        For index As Integer = 0 To mdt.Columns.Count - 1
            If ImportSpec(index)(1) = "System.String" Then
                mdt.Columns(index).ReadOnly = False 'on a td value
                For row As Integer = 0 To mdt.Rows.Count - 1
                    mdt.Rows(row).Item(index) = Trim(mdt.Rows(row).Item(index).ToString)
                Next
                mdt.Columns(index).ReadOnly = True
            End If
        Next
    End Sub
    ''' <summary>
    ''' Chooses the column by its spec name rather than its type, and fills blank cells with "n/a".
    ''' </summary>
    Private Sub ReplaceNullCourseCodeWithna(ImportSpec As List(Of List(Of String)))
        For index As Integer = 0 To mdt.Columns.Count - 1
            If ImportSpec(index)(0) = "CourseCode" Then
                mdt.Columns(index).ReadOnly = False 'on a td value
                For row As Integer = 0 To mdt.Rows.Count - 1
                    If Len(LTrim((mdt.Rows(row).Item(index).ToString))) = 0 Then
                        mdt.Rows(row).Item(index) = "n/a"
                    End If
                Next
                mdt.Columns(index).ReadOnly = True
            End If
        Next
    End Sub
    ''' <summary>
    ''' Chooses the column by its spec name, and sets blank CompletionID cells to 1.
    ''' </summary>
    Private Sub ReplaceNullCompletionIDWith1(ImportSpec As List(Of List(Of String)))
        For index As Integer = 0 To mdt.Columns.Count - 1
            If ImportSpec(index)(0) = "CompletionID" Then
                mdt.Columns(index).ReadOnly = False 'on a td value
                For row As Integer = 0 To mdt.Rows.Count - 1
                    If Len(LTrim((mdt.Rows(row).Item(index).ToString))) = 0 Then
                        mdt.Rows(row).Item(index) = 1
                    End If
                Next
                mdt.Columns(index).ReadOnly = True
            End If
        Next
    End Sub
    ''' <summary>
    ''' Rebuilds mdt_StronglyTyped from scratch: Reset drops any earlier columns and rows before
    ''' they are rebuilt.
    ''' </summary>
    Private Sub TransferImportDataToStronglyTypedTable(ImportSpec As List(Of List(Of String)))
        'tansfer from datatable to datatable with columns strongly typed
        If mdt_StronglyTyped IsNot Nothing Then
            mdt_StronglyTyped.Reset()
        Else
            mdt_StronglyTyped = New DataTable("mdt_StronglyTyped")
        End If
        Dim dataclmn As DataColumn
        For i As Integer = 0 To mdt.Columns.Count - 1
            'create columns from imported spreadsheet.
            dataclmn = New DataColumn
            ' Type.GetType needs a full type name such as "System.Int32".
            dataclmn.DataType = Type.GetType(ImportSpec(i)(1).ToString)
            dataclmn.ColumnName = ImportSpec(i)(0).ToString
            dataclmn.Caption = ImportSpec(i)(0).ToString
            dataclmn.ReadOnly = False
            mdt_StronglyTyped.Columns.Add(dataclmn)
        Next
        Dim dataRow As DataRow
        ' The columns follow the spec in the same order as mdt, so each ItemArray position lines
        ' up. Rows.Add converts each value to its column's type and throws if a value can't be
        ' converted.
        For Each dataRow In mdt.Rows
            mdt_StronglyTyped.Rows.Add(dataRow.ItemArray)
        Next
        ' For ImportID 6 only, appends an Int32 InYearPoint column and gives every row the value
        ' currently selected in CboInYearGradePoint.
        If ImportID = 6 Then
            'add in year point column before sending to db.
            Dim newdatacolumn As DataColumn
            If mdt_StronglyTyped IsNot Nothing Then
                newdatacolumn = New DataColumn
                newdatacolumn.DataType = Type.GetType("System.Int32")
                newdatacolumn.ColumnName = "InYearPoint"
                newdatacolumn.Caption = "InYearPoint"
                newdatacolumn.ReadOnly = False
                newdatacolumn.Unique = False
                mdt_StronglyTyped.Columns.Add(newdatacolumn)
            End If

            If mdt_StronglyTyped.Rows.Count > 0 Then
                For Each drow As DataRow In mdt_StronglyTyped.Rows
                    drow.Item("InYearPoint") = CboInYearGradePoint.SelectedValue
                Next
            End If
        End If

    End Sub
    ''' <summary>
    ''' Splits "(!)" cells into a display value and a tooltip. For "Smith (!)Missing ID", InStr
    ''' finds the marker at 7, so the start is 10 and the tooltip is "Missing ID". The value is
    ''' Mid(1, 6) = "Smith ", which is trimmed to "Smith".
    ''' </summary>
    Private Sub SetUpDataGridViewTooltip()
        For Each row As DataGridViewRow In DataGridView1.Rows
            For col As Integer = 0 To DataGridView1.ColumnCount - 1
                If (IIf(String.IsNullOrWhiteSpace(row.Cells(col).Value.ToString), "", Trim(row.Cells(col).Value.ToString))).Contains("(!)") Then
                    Dim alertsubstringStartPos As Integer
                    row.Cells(col).Style.BackColor = Color.Red
                    row.Cells(col).Style.ForeColor = Color.White
                    alertsubstringStartPos = InStr(1, Trim(Trim(CType(row.Cells(col).Value, String)).ToUpper), "(!)", CompareMethod.Text) + 3
                    Dim strTooltip As String = Mid(Trim(CType(row.Cells(col).Value, String)).ToString, alertsubstringStartPos)
                    Dim strValue As String = Trim(Mid(Trim(CType(row.Cells(col).Value, String)).ToString, Start:=1, Length:=alertsubstringStartPos - 4))
                    row.Cells(col).ToolTipText = strTooltip
                    row.Cells(col).Value = strValue
                End If
            Next
        Next
    End Sub

    Private Sub datagridview1_CellMouseDown(sender As Object, e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles DataGridView1.CellMouseDown
        Try
            ' A right click selects only the clicked cell and stores it in dgviewcell for
            ' CopyText. Header cells have a negative index and are ignored.
            If e.Button = Windows.Forms.MouseButtons.Right And e.ColumnIndex >= 0 And e.RowIndex >= 0 Then
                DataGridView1.ClearSelection()
                DataGridView1.CurrentCell = DataGridView1.Rows(e.RowIndex).Cells(e.ColumnIndex)
                dgviewcell = DataGridView1.CurrentCell
                DataGridView1.Rows(e.RowIndex).Cells(e.ColumnIndex).Selected = True
                SetUpCopyRClickMenu()
            End If
            If e.Button = Windows.Forms.MouseButtons.Left And e.ColumnIndex >= 0 And e.RowIndex >= 0 Then
                ' A left click shows that cell's tooltip text, which is empty for cells without a
                ' "(!)" problem.
                ViewFilter(DataGridView1.Rows(e.RowIndex).Cells(e.ColumnIndex).ToolTipText)
            End If
        Catch ex As Exception
        End Try
    End Sub
    Private infoTipB As System.Windows.Forms.ToolTip
    ''' <summary>
    ''' Disposes any earlier tooltip so that only one is shown; the new one appears over the grid
    ''' for 5000 ms.
    ''' </summary>
    Private Sub ViewFilter(strTooltiptext As Object)
        If infoTipB IsNot Nothing Then infoTipB.Dispose()
        infoTipB = New System.Windows.Forms.ToolTip
        infoTipB.ToolTipTitle = "Field Problem:"
        infoTipB.UseFading = True
        infoTipB.UseAnimation = True
        infoTipB.IsBalloon = False
        infoTipB.Show(CType(strTooltiptext, String), DataGridView1, 5000)

    End Sub
    ''' <summary>
    ''' Adds a new Copy button on every right click. This relies on Close_ContextmenuStrip clearing
    ''' the items, so buttons don't pile up.
    ''' </summary>
    Private Sub SetUpCopyRClickMenu()
        Dim ToolStripButtonCopy As New ToolStripButton
        With ToolStripButtonCopy
            .Text = "Copy"
            .AutoSize = False
            .Width = 50
            .TextAlign = ContentAlignment.MiddleLeft
        End With
        ContextMenuStrip1.Items.Add(ToolStripButtonCopy)
        AddHandler ToolStripButtonCopy.Click, Sub(Sendertb As Object, eventargstb As EventArgs)
                                                  CopyText()
                                              End Sub
    End Sub
    Private Sub CopyText()
        Try
            ' Copies the cell stored by the right-click handler. Clipboard.SetText throws on an
            ' empty string, and the exception is shown through ErrMsgbox.
            Clipboard.SetText(dgviewcell.Value.ToString)
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub
    ''' <summary>
    ''' Empties the menu each time it closes, so the next right click starts with a single Copy
    ''' item.
    ''' </summary>
    Private Sub Close_ContextmenuStrip(sender As Object, e As ToolStripDropDownClosingEventArgs) Handles ContextMenuStrip1.Closing
        Try
            ContextMenuStrip1.Items.Clear()
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub
End Class
