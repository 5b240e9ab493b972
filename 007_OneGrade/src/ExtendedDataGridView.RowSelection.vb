' Manages row selection for the wrapped DataGridView1 and turns clicks, menu actions and
' navigation calls into a selected record ID. Clicks and double-clicks, MoveNextRecord and
' MoveBackRecord all write the same shared SelectedID and RowIndex fields, and
' ExtendedGridSelectionChanged reports the ID column of the current row. When mDetailsForm is set,
' AddButtontoEachRow's inserted button column moves the ID from cell 0 to cell 1, and the handlers
' choose the cell on that basis. Right-clicks build context menus according to where the mouse
' lands, and the refresh helpers rebind, refilter and then restore a selection.
Imports System.Drawing.Printing

Partial Public Class ExtendedDataGridView
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Checks the type name of the cell in column 0, so that calling this again after the button
    ''' column is already in place does not insert a second one. Every row shares the single
    ''' "Details" caption because UseColumnTextForButtonValue is set.
    ''' </summary>
    Private Sub AddButtontoEachRow()
        'Add button to gridview as first column for opening detail screens
        If (DataGridView1.Columns(0).CellType.UnderlyingSystemType.Name <> "DataGridViewButtonCell") Then
            Dim buttoncol As New System.Windows.Forms.DataGridViewButtonColumn
            buttoncol.HeaderText = ""
            buttoncol.Text = "Details"
            buttoncol.Name = "btn"
            buttoncol.CellTemplate.Style.BackColor = Color.SteelBlue
            buttoncol.CellTemplate.Style.SelectionBackColor = Color.CornflowerBlue
            buttoncol.CellTemplate.Style.ForeColor = Color.White
            buttoncol.CellTemplate.Style.SelectionForeColor = Color.White
            buttoncol.Width = 50
            buttoncol.FlatStyle = FlatStyle.Flat
            buttoncol.UseColumnTextForButtonValue = True
            DataGridView1.Columns.Insert(0, buttoncol)
        End If
    End Sub

    ''' <summary>
    ''' With a details form set, only clicks in column 0 (the button column) open it. Without one,
    ''' the click just records the ID and row, and any error is ignored. The cursor is restored in
    ''' Finally even when something fails.
    ''' </summary>
    Private Sub DataGridView1_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView1.CellClick
        Try
            Cursor.Current = Cursors.WaitCursor
            If Not mDetailsForm Is Nothing Then

                If e.ColumnIndex = 0 Then
                    Try
                        ' Row index is -1 for a header click, so Rows(-1) throws; the catch below
                        ' shows the error only when the index is 0 or more, which keeps header
                        ' clicks silent.
                        SelectedID = DataGridView1.Rows(e.RowIndex).Cells(1).Value 'ID is in second column
                        DataGridView1.Rows(e.RowIndex).Selected = True
                        RowIndex = e.RowIndex
                        FormHandler.OpenForm(mParentGridForm, mDetailsForm)
                    Catch ex As Exception
                        If e.RowIndex >= 0 Then ErrMsgbox.Show(ex.Message, ex.StackTrace)
                    End Try
                End If
            Else
                Try
                    SelectedID = DataGridView1.Rows(e.RowIndex).Cells(0).Value 'ID is in first column
                    RowIndex = e.RowIndex
                Catch ex As Exception

                End Try
            End If

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Behaves like a button click but reacts to a double-click on any column. The ID cell again
    ''' depends on whether the button column is present.
    ''' </summary>
    Private Sub DataGridView1_CellMouseDoubleClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles DataGridView1.CellMouseDoubleClick
        Try
            If Not mDetailsForm Is Nothing Then
                SelectedID = DataGridView1.Rows(e.RowIndex).Cells(1).Value 'ID is in second column
                DataGridView1.Rows(e.RowIndex).Selected = True
                RowIndex = e.RowIndex
                FormHandler.OpenForm(mParentGridForm, mDetailsForm)
            Else
                SelectedID = DataGridView1.Rows(e.RowIndex).Cells(0).Value 'ID is in first column
                DataGridView1.Rows(e.RowIndex).Selected = True
                RowIndex = e.RowIndex
            End If
        Catch ex As Exception
            If e.RowIndex >= 0 Then ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Moves the selection down one row, or with MoveRecord False re-selects the current row, and
    ''' then refreshes SelectedID and RowIndex from cell 1. Nothing happens on the last row, and
    ''' every exception, including a missing CurrentRow, is swallowed.
    ''' </summary>
    Public Sub MoveNextRecord(Optional ByVal MoveRecord As Boolean = True)
        Try
            If DataGridView1.CurrentRow.Index < DataGridView1.RowCount - 1 Then
                DataGridView1.CurrentRow.Selected = False
                If MoveRecord = True Then
                    DataGridView1.Rows(DataGridView1.CurrentRow.Index + 1).Selected = True
                    DataGridView1.Rows(DataGridView1.CurrentRow.Index + 1).Selected = True
                    ' CurrentCell must be a visible cell, so column 3 is used when column 2 is
                    ' hidden. Setting CurrentCell moves CurrentRow, so the ID read below comes
                    ' from the new row.
                    If DataGridView1.Rows(DataGridView1.CurrentRow.Index + 1).Cells(2).Visible = True Then
                        DataGridView1.CurrentCell = DataGridView1.Rows(DataGridView1.CurrentRow.Index + 1).Cells(2)
                    Else
                        DataGridView1.CurrentCell = DataGridView1.Rows(DataGridView1.CurrentRow.Index + 1).Cells(3)
                    End If
                Else
                    DataGridView1.Rows(DataGridView1.CurrentRow.Index).Selected = True
                    DataGridView1.Rows(DataGridView1.CurrentRow.Index).Selected = True
                    If DataGridView1.Rows(DataGridView1.CurrentRow.Index + 1).Cells(2).Visible = True Then
                        DataGridView1.CurrentCell = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(2)
                    Else
                        DataGridView1.CurrentCell = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(3)
                    End If

                End If
                ' By this point CurrentRow is the row just made current. For example, starting on
                ' row 2 with MoveRecord True, this reads row 3's cell 1 and sets RowIndex to 3.
                SelectedID = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(1).Value
                RowIndex = DataGridView1.CurrentRow.Index
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Mirror of MoveNextRecord going upward. It does nothing on row 0 and swallows all exceptions.
    ''' </summary>
    Public Sub MoveBackRecord(Optional ByVal MoveRecord As Boolean = True)
        Try
            If DataGridView1.CurrentRow.Index > 0 Then
                DataGridView1.CurrentRow.Selected = False
                If MoveRecord = True Then
                    DataGridView1.Rows(DataGridView1.CurrentRow.Index - 1).Selected = True
                    DataGridView1.Rows(DataGridView1.CurrentRow.Index - 1).Selected = True
                    ' Same visibility rule as in MoveNextRecord: fall back to column 3 when column
                    ' 2 is hidden.
                    If DataGridView1.Rows(DataGridView1.CurrentRow.Index - 1).Cells(2).Visible = True Then
                        DataGridView1.CurrentCell = DataGridView1.Rows(DataGridView1.CurrentRow.Index - 1).Cells(2)
                    Else
                        DataGridView1.CurrentCell = DataGridView1.Rows(DataGridView1.CurrentRow.Index - 1).Cells(3)
                    End If
                Else
                    DataGridView1.Rows(DataGridView1.CurrentRow.Index).Selected = True
                    DataGridView1.Rows(DataGridView1.CurrentRow.Index).Selected = True
                    If DataGridView1.Rows(DataGridView1.CurrentRow.Index - 1).Cells(2).Visible = True Then
                        DataGridView1.CurrentCell = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(2)
                    Else
                        DataGridView1.CurrentCell = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(3)
                    End If

                End If
                SelectedID = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(1).Value
                RowIndex = DataGridView1.CurrentRow.Index
            End If
        Catch ex As Exception
        End Try
    End Sub



    ''' <summary>
    ''' Builds the row-count text and sends it to the label and to ExtendedGridRowCountUpdate. For
    ''' example, 1 row gives "1 row", and 12 rows with active filters give "12 rows (filtered)" in
    ''' dark green.
    ''' </summary>
    Private Sub UpdateRowcount()
        Dim newstring As String
        Dim rc As Integer = DataGridView1.RowCount
        If rc = 1 Then
            newstring = rc & " row"
        Else
            newstring = rc & " rows"
        End If
        If filterlistarray.Count > 0 Then
            newstring = newstring & " (filtered)"
            lblRowCount.ForeColor = Color.DarkGreen
        Else
            lblRowCount.ForeColor = Color.Black
        End If
        lblRowCount.Text = newstring


        'If the name of the filter list is not the same as the filter name then clear the filter name
        'That way the filter name is displayed when someone cancels their filter (which fires the row select event) and the filter
        'is reapplied.
        'If it is a different filter list then clear the filter name.
        If filterlistarray.Count <> mFilterNameListCount Or Len(mFilterName) = 0 Then
            mFilterName = ""
            lblAppliedFilter.Text = ""
        End If
        RaiseEvent ExtendedGridRowCountUpdate(newstring)
    End Sub


    ''' <summary>
    ''' On Error Resume Next skips the whole RaiseEvent when there is no current row or no "ID"
    ''' column, so no event fires in that case.
    ''' </summary>
    Private Sub DataGridView1_SelectionChanged(sender As Object, e As EventArgs) Handles DataGridView1.SelectionChanged
        On Error Resume Next
        RaiseEvent ExtendedGridSelectionChanged(DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells("ID").Value)
    End Sub

    ''' <summary>
    ''' Rebinds and refilters, then tries to reselect the row at the given index. If that index no
    ''' longer exists after the rebind, the catch selects row 0 instead. An empty grid gets no
    ''' selection.
    ''' </summary>
    Public Sub RefreshRow(rowindex As Integer)
        BindGrid()
        ApplyFilter()
        If DataGridView1.RowCount > 0 Then 'Check if grid is empty
            Try
                DataGridView1.CurrentCell = DataGridView1.Rows(rowindex).Cells(0)
                DataGridView1.Rows(rowindex).Selected = True
            Catch ex As Exception
                'Here in case someone has added a row - happened on markinglist
                DataGridView1.CurrentCell = DataGridView1.Rows(0).Cells(0)
                DataGridView1.Rows(0).Selected = True
            End Try
        End If
    End Sub

    ''' <summary>
    ''' BindGrid runs first and ApplyFilter second. A failure in either is shown in a message box
    ''' rather than raised.
    ''' </summary>
    Public Sub RefreshGrid()
        Try
            BindGrid()
            ApplyFilter()
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True only if some row's "ID" cell equals the given ID; a comparison error returns
    ''' False.
    ''' </summary>
    Public Function CanRecordbeSelected(ByVal ID As Object) As Boolean

        CanRecordbeSelected = False
        Try
            Dim i As Integer
            For i = 0 To DataGridView1.RowCount - 1
                If ID = DataGridView1.Rows(i).Cells("ID").Value Then
                    CanRecordbeSelected = True
                    ' Assigning RowCount - 1 to the loop variable makes Next step past the end, so
                    ' the loop stops and the True result is not overwritten by later rows. For
                    ' example, with 5 rows and a match at row 1, i becomes 4, Next makes it 5, and
                    ' the loop exits.
                    i = DataGridView1.RowCount - 1
                Else
                    CanRecordbeSelected = False 'Must return false if record cant be selected
                End If
            Next i
        Catch ex As Exception
            CanRecordbeSelected = False
        End Try

    End Function
    ''' <summary>
    ''' Does not stop at the first match. If several rows carry the ID, each one is made current in
    ''' turn, so the last match ends up current. An unmatched ID changes nothing.
    ''' </summary>
    Public Sub SelectRecord(ByVal ID As Integer)
        'Finds matching id and if possible highlights it
        Try
            Dim i As Integer
            For i = 0 To DataGridView1.RowCount - 1
                If ID = DataGridView1.Rows(i).Cells("ID").Value Then

                    Try
                        ' A failure to make one matching row current is ignored so that the scan
                        ' can continue.
                        DataGridView1.CurrentCell = DataGridView1.Rows(i).Cells(0)

                        DataGridView1.Rows(i).Selected = True
                    Catch ex As Exception
                    End Try

                End If
            Next i
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub
    ''' <summary>
    ''' Clamps the index to the last remaining row. For example, deleting row 4 of 5 leaves 4 rows,
    ''' so index 4 becomes 3.
    ''' </summary>
    Public Sub SelectRowIndexAfterDelete(ByVal DeletedRowIndex As Integer)
        Try
            If DeletedRowIndex > DataGridView1.RowCount - 1 Then
                DeletedRowIndex = DataGridView1.RowCount - 1
            End If
            DataGridView1.CurrentCell = DataGridView1.Rows(DeletedRowIndex).Cells(0)
            DataGridView1.Rows(DeletedRowIndex).Selected = True
        Catch ex As Exception
            'Cant select the row if it is out of bounds, so it doesn't get selected.
            'This happens when deleting the last record(s) in a grid
        End Try
    End Sub


    ''' <summary>
    ''' Colours the cells from the paint handler while mColorCells is True and mCellsColoured is
    ''' still False.
    ''' </summary>
    Private Sub ExtendedDataGridView_Paint(sender As Object, e As PaintEventArgs) Handles Me.Paint
        Try
            If mColorCells = True And mCellsColoured = False Then
                SetCellColour()
            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Acts only on a plain left click, with neither Ctrl nor Shift held, where the hit test
    ''' reports TopLeftHeader. It then moves the selection to the clicked row and picks column 2, or
    ''' column 3 if 2 is hidden, as the current cell.
    ''' </summary>
    Private Sub DataGridView1_RowHeaderMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles DataGridView1.RowHeaderMouseClick
        Try
            'Cant do multiple select if user clicks the header.  Cant resolve context menu strip
            If My.Computer.Keyboard.CtrlKeyDown = False Then
                If My.Computer.Keyboard.ShiftKeyDown = False Then
                    If DataGridView1.HitTest(e.X, e.Y).Type = DataGridViewHitTestType.TopLeftHeader And e.Button = MouseButtons.Left Then
                        DataGridView1.CurrentRow.Selected = False
                        DataGridView1.Rows(e.RowIndex).Selected = True
                        If DataGridView1.Rows(e.RowIndex).Cells(2).Visible = True Then
                            DataGridView1.CurrentCell = DataGridView1.Rows(e.RowIndex).Cells(2)
                        Else
                            DataGridView1.CurrentCell = DataGridView1.Rows(e.RowIndex).Cells(3)
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try

    End Sub
    ''' <summary>
    ''' A right-click on empty grid space builds the clear-filter menu, and a right-click on a row
    ''' header builds the select-all and copy menu.
    ''' </summary>
    Private Sub datagridview_MouseDown(sender As Object, e As MouseEventArgs) Handles DataGridView1.MouseDown
        Try
            Dim ht As DataGridView.HitTestInfo = DataGridView1.HitTest(e.X, e.Y)
            If ht.Type = DataGridViewHitTestType.None And e.Button = MouseButtons.Right Then
                SetupContextMenu_ClearFilter()
            End If
            If ht.Type = DataGridViewHitTestType.RowHeader And e.Button = MouseButtons.Right Then
                SetupRowCopyContextMenu()
            End If

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub
    ''' <summary>
    ''' On a right-click over a data cell, this makes that cell the only selection. It also stores
    ''' the cell and its column's DataPropertyName in dgviewcell and dgviewcolumnname for
    ''' setupmaincontextmenu to use. Exceptions, such as those from header indices of -1, are
    ''' ignored.
    ''' </summary>
    Private Sub datagridview_CellMouseDown(sender As Object, e As DataGridViewCellMouseEventArgs) Handles DataGridView1.CellMouseDown
        'http://stackoverflow.com/questions/14352307/how-to-create-a-context-menu-for-datagridview-cell-in-vb-net-windows-app
        Try
            If e.Button = MouseButtons.Right Then
                If DataGridView1.Rows(e.RowIndex).Cells(e.ColumnIndex) Is Nothing Then
                    SetupContextMenu_ClearFilter()
                End If

                ' Header rows and columns report an index of -1, so only real cells reach the menu
                ' setup.
                If (e.ColumnIndex >= 0 And e.RowIndex >= 0) Then
                    DataGridView1.ClearSelection()
                    DataGridView1.CurrentCell = DataGridView1.Rows(e.RowIndex).Cells(e.ColumnIndex)
                    dgviewcell = DataGridView1.CurrentCell
                    dgviewcolumnname = DataGridView1.Columns(e.ColumnIndex).DataPropertyName
                    DataGridView1.Rows(e.RowIndex).Cells(e.ColumnIndex).Selected = True
                    setupmaincontextmenu()
                End If
            End If

        Catch ex As Exception

        End Try
    End Sub

    Private Sub SelectAllDataGrid()
        DataGridView1.SelectAll()
    End Sub

    ''' <summary>
    ''' Appends two fixed-width buttons to ContextMenuStrip1. Their lambda handlers call
    ''' SelectAllDataGrid and CopySelectedRows.
    ''' </summary>
    Private Sub SetupRowCopyContextMenu()

        Dim tsbuttonselectall As New ToolStripButton() With {
       .Text = "Select All",
       .AutoSize = False,
       .Width = 150,
            .TextAlign = ContentAlignment.MiddleLeft
       }
        ContextMenuStrip1.Items.Add(tsbuttonselectall)
        AddHandler tsbuttonselectall.Click, Sub(Sendertb, eventargstb)
                                                SelectAllDataGrid()
                                            End Sub

        Dim tsbuttoncopy As New ToolStripButton() With {
       .Text = "Copy",
       .AutoSize = False,
       .Width = 150,
            .TextAlign = ContentAlignment.MiddleLeft
       }
        ContextMenuStrip1.Items.Add(tsbuttoncopy)
        AddHandler tsbuttoncopy.Click, Sub(Sendertb, eventargstb)
                                           CopySelectedRows()
                                       End Sub

    End Sub

End Class
