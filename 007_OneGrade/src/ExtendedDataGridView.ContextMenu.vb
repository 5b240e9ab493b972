' Builds the grid's right-click menu on demand and carries out the sort, filter, copy, export,
' highlight and refresh actions its items trigger. Each button is created in code with a fixed
' 150-pixel width and wired with a lambda that calls one of the class's action methods. Optional
' items appear only when sortorderarray or filterlistarray hold entries. Filter actions turn the
' current cell (dgviewcell) and its column type into an expression through constructcellfilter,
' append it to filterlistarray, then call ApplyFilter. ItemClicked marks the View Filter / Sort
' Order item so the Closing handler cancels that close and shows a tooltip; any other close
' empties the strip, so a setup method must refill it before the next showing.
Partial Public Class ExtendedDataGridView
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Holds the single tooltip used for filter messages; ViewFilter and checkforRtn dispose the
    ''' previous one before creating another, so tips do not pile up.
    ''' </summary>
    Private m_filterTip As System.Windows.Forms.ToolTip

    ''' <summary>
    ''' Appends the full item set to ContextMenuStrip1 in display order without clearing it first,
    ''' so it depends on the Closing handler having emptied the strip; running it twice with no
    ''' close in between would list every item twice.
    ''' </summary>
    Private Sub setupmaincontextmenu()


        ' Declared before the lambdas below so they capture this exact box and can pass it on.
        Dim tbfiltertext As System.Windows.Forms.TextBox

        Dim tbsortasc As New Windows.Forms.ToolStripButton
        tbsortasc.Text = "Sort Ascending"
        tbsortasc.AutoSize = False
        tbsortasc.Width = 150
        tbsortasc.TextAlign = ContentAlignment.MiddleLeft
        ContextMenuStrip1.Items.Add(tbsortasc)

        ' The lambda ignores sender and args; SortAsc works from state kept in the class, not from
        ' the button.
        AddHandler tbsortasc.Click, Sub(Sendertb As Object, eventargstb As EventArgs) SortAsc()

        Dim tbsortdes As New Windows.Forms.ToolStripButton
        tbsortdes.Text = "Sort Descending"
        tbsortdes.AutoSize = False
        tbsortdes.Width = 150
        tbsortdes.TextAlign = ContentAlignment.MiddleLeft
        ContextMenuStrip1.Items.Add(tbsortdes)

        AddHandler tbsortdes.Click, Sub(Sendertb As Object, eventargstb As EventArgs) SortDesc()

        Dim TSp1 As New Windows.Forms.ToolStripSeparator
        ContextMenuStrip1.Items.Add(TSp1)

        Dim tbkeepfil As New Windows.Forms.ToolStripButton
        tbkeepfil.Text = "Filter For"
        tbkeepfil.AutoSize = False
        tbkeepfil.Width = 150
        tbkeepfil.TextAlign = ContentAlignment.MiddleLeft
        ContextMenuStrip1.Items.Add(tbkeepfil)
        AddHandler tbkeepfil.Click, Sub(Sendertb As Object, eventargstb As EventArgs) FilterFor()

        Dim tbrmvfil As New Windows.Forms.ToolStripButton
        tbrmvfil.Text = "Filter Excluding"
        tbrmvfil.AutoSize = False
        tbrmvfil.Width = 150
        tbrmvfil.TextAlign = ContentAlignment.MiddleLeft
        ContextMenuStrip1.Items.Add(tbrmvfil)
        AddHandler tbrmvfil.Click, Sub(Sendertb As Object, eventargstb As EventArgs) FilterExcl()


        ' A plain TextBox is hosted in the strip through ToolStripControlHost so filter text can
        ' be typed inside the menu itself.
        tbfiltertext = New System.Windows.Forms.TextBox
        Dim tbfiltertexth As New Windows.Forms.ToolStripControlHost(tbfiltertext)

        ' Enter in the box builds and applies a text filter through checkforRtn, which needs the
        ' box itself to read its text and to anchor an error tip.
        AddHandler tbfiltertext.KeyDown, Sub(Sendertb As Object, eventargstb As Windows.Forms.KeyEventArgs) checkforRtn(tbfiltertext, eventargstb)
        ' The first click wipes the placeholder; whether it does is decided by showwatermark,
        ' which the Closing handler sets back to True.
        AddHandler tbfiltertext.MouseClick, Sub(Sendertb As Object, eventargstb As Windows.Forms.MouseEventArgs) clearwatermark(tbfiltertext)


        ' Grey italic "Filter Text..." is the placeholder look that clearwatermark swaps for
        ' regular black text.
        tbfiltertext.ForeColor = Color.DarkSlateGray
        tbfiltertext.Text = "Filter Text..."
        ' Turning off AutoSize on the host lets the width of 150 stick, matching the buttons.
        tbfiltertexth.AutoSize = False
        tbfiltertexth.Width = 150

        tbfiltertext.Font = New Font("Tahoma", 8, FontStyle.Italic)
        ' Keeps the box at least 100 by 16 pixels even though its own AutoSize is off.
        tbfiltertext.MinimumSize = New Size(100, 16)
        tbfiltertext.AutoSize = False

        ContextMenuStrip1.Items.Add(tbfiltertexth)


        Dim TSp2 As New Windows.Forms.ToolStripSeparator
        ContextMenuStrip1.Items.Add(TSp2)

        Dim tbsortaccomb As New Windows.Forms.ToolStripButton
        tbsortaccomb.Text = "Sort Ascending +"
        tbsortaccomb.AutoSize = False
        tbsortaccomb.Width = 150
        tbsortaccomb.TextAlign = ContentAlignment.MiddleLeft
        ContextMenuStrip1.Items.Add(tbsortaccomb)

        ' The "+" items call SortAscplus and SortDescplus instead of SortAsc and SortDesc.
        AddHandler tbsortaccomb.Click, Sub(Sendertb As Object, eventargstb As EventArgs) SortAscplus()

        Dim tbsortdescomb As New Windows.Forms.ToolStripButton
        tbsortdescomb.Text = "Sort Descending +"
        tbsortdescomb.AutoSize = False
        tbsortdescomb.Width = 150
        tbsortdescomb.TextAlign = ContentAlignment.MiddleLeft
        ContextMenuStrip1.Items.Add(tbsortdescomb)

        AddHandler tbsortdescomb.Click, Sub(Sendertb As Object, eventargstb As EventArgs) SortDescplus()


        ' Clear Sort Order needs more than one sort entry: a count of 2 shows it, a count of 1
        ' does not.
        If sortorderarray.Count > 1 Then

            Dim tbsortclear As New Windows.Forms.ToolStripButton
            tbsortclear.Text = "Clear Sort Order"
            tbsortclear.AutoSize = False
            tbsortclear.Width = 150
            tbsortclear.TextAlign = ContentAlignment.MiddleLeft
            ContextMenuStrip1.Items.Add(tbsortclear)
            AddHandler tbsortclear.Click, Sub(Sendertb As Object, eventargstb As EventArgs) ClearSortOrder()
        End If

        Dim TSp3 As New Windows.Forms.ToolStripSeparator
        ContextMenuStrip1.Items.Add(TSp3)

        ' Both removal items and their trailing separator appear only when at least one filter
        ' expression is stored.
        If filterlistarray.Count > 0 Then
            Dim tbremovelast As New Windows.Forms.ToolStripButton
            tbremovelast.Text = "Remove last Filter"
            tbremovelast.AutoSize = False
            tbremovelast.Width = 150
            tbremovelast.TextAlign = ContentAlignment.MiddleLeft
            ContextMenuStrip1.Items.Add(tbremovelast)
            AddHandler tbremovelast.Click, Sub(Sendertb As Object, eventargstb As EventArgs) ClearLastFilter()


            Dim tbremfil As New Windows.Forms.ToolStripButton
            tbremfil.Text = "Clear Filter"
            tbremfil.AutoSize = False
            tbremfil.Width = 150
            tbremfil.TextAlign = ContentAlignment.MiddleLeft
            ContextMenuStrip1.Items.Add(tbremfil)
            AddHandler tbremfil.Click, Sub(Sendertb As Object, eventargstb As EventArgs) ClearFilter()

            Dim TSp4 As New Windows.Forms.ToolStripSeparator
            ContextMenuStrip1.Items.Add(TSp4)

        End If

        ' Either condition is enough, for example one filter and one sort entry, or no filter and
        ' two sort entries. The item gets no Click handler: ContextMenuStrip1_ItemClicked
        ' recognises it by its text, so this text must stay identical to the string compared
        ' there.
        If filterlistarray.Count > 0 Or sortorderarray.Count > 1 Then
            Dim tbviewfil As New Windows.Forms.ToolStripButton
            tbviewfil.Text = "View Filter / Sort Order"
            tbviewfil.AutoSize = False
            tbviewfil.Width = 150
            tbviewfil.TextAlign = ContentAlignment.MiddleLeft
            ContextMenuStrip1.Items.Add(tbviewfil)

            Dim TSp3b As New Windows.Forms.ToolStripSeparator
            ContextMenuStrip1.Items.Add(TSp3b)


        End If

        Dim tbcopy As New Windows.Forms.ToolStripButton
        tbcopy.Text = "Copy"
        tbcopy.AutoSize = False
        tbcopy.Width = 150
        tbcopy.TextAlign = ContentAlignment.MiddleLeft
        ContextMenuStrip1.Items.Add(tbcopy)

        AddHandler tbcopy.Click, Sub(Sendertb As Object, eventargstb As EventArgs) CopyText()

        Dim TSp5 As New Windows.Forms.ToolStripSeparator
        ContextMenuStrip1.Items.Add(TSp5)


        Dim tbcsvN As New Windows.Forms.ToolStripButton
        tbcsvN.Text = "Export As CSV (Notepad)"
        tbcsvN.AutoSize = False
        tbcsvN.Width = 150
        tbcsvN.TextAlign = ContentAlignment.MiddleLeft
        ContextMenuStrip1.Items.Add(tbcsvN)

        ' ExporttoCSV is told the target program as a string, "Notepad" here and "Excel" below.
        AddHandler tbcsvN.Click, Sub(Sendertb As Object, eventargstb As EventArgs) ExporttoCSV("Notepad")

        Dim tbcsvE As New Windows.Forms.ToolStripButton
        tbcsvE.Text = "Export As CSV (Excel)"
        tbcsvE.AutoSize = False
        tbcsvE.Width = 150
        tbcsvE.TextAlign = ContentAlignment.MiddleLeft
        ContextMenuStrip1.Items.Add(tbcsvE)

        AddHandler tbcsvE.Click, Sub(Sendertb As Object, eventargstb As EventArgs) ExporttoCSV("Excel")


        Dim tbhighlightcolumn As New Windows.Forms.ToolStripButton
        tbhighlightcolumn.Text = "Toggle Column Highlight"
        tbhighlightcolumn.AutoSize = False
        tbhighlightcolumn.Width = 150
        tbhighlightcolumn.TextAlign = ContentAlignment.MiddleLeft
        ContextMenuStrip1.Items.Add(tbhighlightcolumn)

        AddHandler tbhighlightcolumn.Click, Sub(Sendertb As Object, eventargstb As EventArgs) HighlightColumn()

        Dim tbrefresh As New Windows.Forms.ToolStripButton
        tbrefresh.Text = "Refresh"
        tbrefresh.AutoSize = False
        tbrefresh.Width = 150
        tbrefresh.TextAlign = ContentAlignment.MiddleLeft
        ContextMenuStrip1.Items.Add(tbrefresh)

        ' Wired with AddressOf rather than a lambda, so RefreshGrid must have the (sender,
        ' EventArgs) shape of a Click handler.
        AddHandler tbrefresh.Click, AddressOf RefreshGrid

    End Sub

    ''' <summary>
    ''' A shorter menu. With no filters, Refresh is shown only when mDataSource is set.
    ''' </summary>
    Private Sub SetupContextMenu_ClearFilter()
        ' With filters present this menu gives removal, view and refresh items with no separators;
        ' here View Filter depends on the filter count only, not on the sort order.
        If filterlistarray.Count > 0 Then
            Dim tbremovelast As New Windows.Forms.ToolStripButton
            tbremovelast.Text = "Remove last Filter"
            tbremovelast.AutoSize = False
            tbremovelast.Width = 150
            tbremovelast.TextAlign = ContentAlignment.MiddleLeft
            ContextMenuStrip1.Items.Add(tbremovelast)
            AddHandler tbremovelast.Click, Sub(Sendertb As Object, eventargstb As EventArgs) ClearLastFilter()


            Dim tbremfil As New Windows.Forms.ToolStripButton
            tbremfil.Text = "Clear Filter"
            tbremfil.AutoSize = False
            tbremfil.Width = 150
            tbremfil.TextAlign = ContentAlignment.MiddleLeft
            ContextMenuStrip1.Items.Add(tbremfil)
            AddHandler tbremfil.Click, Sub(Sendertb As Object, eventargstb As EventArgs) ClearFilter()


            ' Like the full menu, this item is picked up by ItemClicked through its exact text.
            Dim tbviewfil As New Windows.Forms.ToolStripButton
            tbviewfil.Text = "View Filter / Sort Order"
            tbviewfil.AutoSize = False
            tbviewfil.Width = 150
            tbviewfil.TextAlign = ContentAlignment.MiddleLeft
            ContextMenuStrip1.Items.Add(tbviewfil)

            Dim tbrefresh As New Windows.Forms.ToolStripButton
            tbrefresh.Text = "Refresh"
            tbrefresh.AutoSize = False
            tbrefresh.Width = 150
            tbrefresh.TextAlign = ContentAlignment.MiddleLeft
            ContextMenuStrip1.Items.Add(tbrefresh)

            AddHandler tbrefresh.Click, AddressOf RefreshGrid
        Else
            ' A non-Nothing mDataSource means there is a bound source that Refresh can reload.
            If IsNothing(mDataSource) = False Then
                Dim tbrefresh As New Windows.Forms.ToolStripButton
                tbrefresh.Text = "Refresh"
                tbrefresh.AutoSize = False
                tbrefresh.Width = 150
                tbrefresh.TextAlign = ContentAlignment.MiddleLeft
                ContextMenuStrip1.Items.Add(tbrefresh)
                AddHandler tbrefresh.Click, AddressOf RefreshGrid
            End If
        End If


    End Sub

#Region "Contexstrip events "

    ''' <summary>
    ''' Runs on every close of the strip. If View Filter was just clicked the close is cancelled so
    ''' the tooltip can attach to the still-visible strip; otherwise all items are dropped and the
    ''' placeholder flag reset, which is why the menu has to be rebuilt before it is shown again.
    ''' </summary>
    Private Sub Close_ContextmenuStrip(sender As Object, e As ToolStripDropDownClosingEventArgs) Handles ContextMenuStrip1.Closing

        Try
            If m_viewfilter Then
                e.Cancel = True
                ViewFilter()
            Else
                ContextMenuStrip1.Items.Clear()
                showwatermark = True
            End If
            ' Cleared in both branches, so the cancel applies to one close only and the next close
            ' goes through.
            m_viewfilter = False
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)


        End Try

    End Sub



    ''' <summary>
    ''' Acts only while showwatermark is True, so later clicks keep what was typed; it empties the
    ''' box and switches it from the placeholder styling to regular black text.
    ''' </summary>
    Private Sub clearwatermark(tb As Windows.Forms.TextBox)
        If showwatermark Then
            tb.Clear()
            tb.Font = New Font("Tahoma", 8, FontStyle.Regular)
            tb.ForeColor = Color.Black
            showwatermark = False
        End If


    End Sub

#End Region

    ''' <summary>
    ''' Records the click for the Closing handler, which reads m_viewfilter and the saved Y position
    ''' when the strip then tries to close.
    ''' </summary>
    Private Sub ContextMenuStrip1_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles ContextMenuStrip1.ItemClicked
        Try
            If e.ClickedItem.Text.ToString = "View Filter / Sort Order" Then
                m_viewfilter = True
                ' The item's top edge is saved so the tooltip lines up with the clicked row of the
                ' menu.
                m_verticalpos_ViewFilter = e.ClickedItem.Bounds.Y
            End If

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub


    ''' <summary>
    ''' Shows ShowFilterList's text in a plain, non-balloon tooltip for 5000 ms at x 135 on the
    ''' strip and the saved Y; an item whose bounds start at Y 180 gets the tip at (135, 180).
    ''' </summary>
    Private Sub ViewFilter()

        If m_filterTip IsNot Nothing Then m_filterTip.Dispose()
        m_filterTip = New System.Windows.Forms.ToolTip
        Dim t As System.Windows.Forms.ToolTip = m_filterTip
        t.ToolTipTitle = "Filter"
        t.UseFading = True
        t.UseAnimation = True
        t.IsBalloon = False
        t.Show(ShowFilterList, ContextMenuStrip1, 135, m_verticalpos_ViewFilter, 5000)


    End Sub

    Private Sub checkforRtn(ByVal Tb As Windows.Forms.TextBox, ByVal e As Windows.Forms.KeyEventArgs)
        ' Only Enter triggers a filter; every other key is left to the box as normal typing.
        If e.KeyCode = Windows.Forms.Keys.Enter Then
            Dim filterstring As String

            ' The typed text is turned into an expression for dgviewcell's column type; an empty
            ' result, as for a column type not handled there, is not added.
            filterstring = constructcellfilter("FilterText", Tb.Text.ToString)
            If Len(filterstring) > 0 Then
                filterlistarray.Add(filterstring)
            End If

            Try
                ApplyFilter()
                ' Closing the strip after success also runs the Closing handler, which empties the
                ' menu.
                Me.ContextMenuStrip1.Close()
            Catch ex As Exception
                ' On failure the last entry of filterlistarray is dropped, the remaining filters
                ' are applied again, and a balloon tip 75 pixels above the box reports the
                ' problem.
                filterlistarray.RemoveAt(filterlistarray.Count - 1)
                ApplyFilter()
                If m_filterTip IsNot Nothing Then m_filterTip.Dispose()
                m_filterTip = New System.Windows.Forms.ToolTip
                Dim t As System.Windows.Forms.ToolTip = m_filterTip
                t.ToolTipTitle = "Filter"
                t.UseFading = True
                t.UseAnimation = True
                t.IsBalloon = True

                t.Show("The filter could Not be applied.", Tb, 0, -75, 5000)
            End Try

        End If


    End Sub


    ''' <summary>
    ''' Toggles bold on the column that owns dgviewcell: a column with no own font or a non-bold one
    ''' becomes bold, a bold one goes back to regular, and its header follows.
    ''' </summary>
    Private Sub HighlightColumn()


        Try

            Dim addèr As Boolean

            ' A column's DefaultCellStyle.Font stays Nothing until the column is given its own
            ' font, so Nothing counts as not highlighted.
            If IsNothing(DataGridView1.Columns(dgviewcell.OwningColumn.Name).DefaultCellStyle.Font) Then
                addèr = True
            Else
                If DataGridView1.Columns(dgviewcell.OwningColumn.Name).DefaultCellStyle.Font.Bold Then
                    addèr = False
                Else
                    addèr = True
                End If

            End If

            Dim columnHeaderStyle As New DataGridViewCellStyle()
            Dim NewFilterStyle As New DataGridViewCellStyle()

            If addèr Then
                ' Turning on uses a fixed Microsoft Sans Serif 7 bold; turning off copies the
                ' grid's default cell font in regular style.
                DataGridView1.Columns(dgviewcell.OwningColumn.Name).DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 7, FontStyle.Bold)
                NewFilterStyle.Font = New Font(DataGridView1.DefaultCellStyle.Font, FontStyle.Bold)

                ' A positive mHeaderFontSize sets the header to Microsoft Sans Serif at that size;
                ' otherwise the header style is built from the row headers' default font with only
                ' its style changed.
                If mHeaderFontSize > 0 Then
                    columnHeaderStyle.Font = New Font("Microsoft Sans Serif", CType(mHeaderFontSize, Single), FontStyle.Bold)
                    DataGridView1.Columns(dgviewcell.OwningColumn.Name).HeaderCell.Style.Font = New Font("Microsoft Sans Serif", CType(mHeaderFontSize, Single), FontStyle.Bold)
                Else
                    columnHeaderStyle.Font = New Font(DataGridView1.RowHeadersDefaultCellStyle.Font, FontStyle.Bold)
                    DataGridView1.Columns(dgviewcell.OwningColumn.Name).HeaderCell.Style = New DataGridViewCellStyle(columnHeaderStyle)

                End If


            Else
                DataGridView1.Columns(dgviewcell.OwningColumn.Name).DefaultCellStyle.Font = New Font(DataGridView1.DefaultCellStyle.Font, FontStyle.Regular)
                NewFilterStyle.Font = New Font(DataGridView1.DefaultCellStyle.Font, FontStyle.Regular)

                If mHeaderFontSize > 0 Then
                    columnHeaderStyle.Font = New Font("Microsoft Sans Serif", CType(mHeaderFontSize, Single), FontStyle.Regular)
                    DataGridView1.Columns(dgviewcell.OwningColumn.Name).HeaderCell.Style.Font = New Font("Microsoft Sans Serif", CType(mHeaderFontSize, Single), FontStyle.Regular)
                Else
                    columnHeaderStyle.Font = New Font(DataGridView1.RowHeadersDefaultCellStyle.Font, FontStyle.Regular)
                    DataGridView1.Columns(dgviewcell.OwningColumn.Name).HeaderCell.Style = New DataGridViewCellStyle(columnHeaderStyle)

                End If
            End If

            'the for loop might not be necessary
            For Each ctrl As Control In Me.Controls
                ' A TextBox placed directly on this control whose Tag equals the column's header
                ' text gets the same weight, keeping it in step with the column.
                If ctrl.GetType = GetType(System.Windows.Forms.TextBox) Then
                    If ctrl.Tag = DataGridView1.Columns(dgviewcell.OwningColumn.Name).HeaderText Then
                        ctrl.Font = NewFilterStyle.Font
                    End If
                End If

            Next

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)

        End Try

    End Sub

    ''' <summary>
    ''' Adds an equality filter on the current cell's value and reapplies the whole filter list.
    ''' </summary>
    Private Sub FilterFor()


        filterlistarray.Add(constructcellfilter("FilterFor"))


        ApplyFilter()


    End Sub

    ''' <summary>
    ''' Same steps as FilterFor, using the excluding expression.
    ''' </summary>
    Private Sub FilterExcl()


        filterlistarray.Add(constructcellfilter("FilterExcl"))


        ApplyFilter()


    End Sub

    ''' <summary>
    ''' Returns a SQL-like expression for dgviewcolumnname chosen by FilterType and the column's
    ''' value type; an unlisted type, or any exception inside, leaves the result empty because the
    ''' Catch swallows it.
    ''' </summary>
    Private Function constructcellfilter(ByVal FilterType As String, Optional ByVal FilterText As String = "") As String

        Dim Filter As String = ""
        Try

            Select Case FilterType
                Case "FilterFor"
                    Select Case dgviewcell.OwningColumn.ValueType.UnderlyingSystemType.FullName
                        Case "System.Int32", "System.Decimal"
                            ' An empty cell value becomes a null test rather than a comparison
                            ' with nothing.
                            If String.IsNullOrEmpty(dgviewcell.Value.ToString) Then
                                Filter = String.Format(dgviewcolumnname & " Is NULL")
                            Else
                                Filter = String.Format(dgviewcolumnname & " = {0}", dgviewcell.Value.ToString)
                            End If
                        Case "System.String"
                            ' Single quotes are doubled so a value like it's becomes 'it''s' and
                            ' stays one literal.
                            Filter = String.Format(dgviewcolumnname & " = '{0}'", dgviewcell.Value.ToString.Replace("'", "''"))
                        Case "System.DateTime"
                            If String.IsNullOrEmpty(dgviewcell.Value.ToString) Then
                                Filter = String.Format(dgviewcolumnname & " IS NULL")
                            Else
                                ' Dates are compared as quoted text using the value's ToString
                                ' form.
                                Filter = String.Format(dgviewcolumnname & " = '{0}'", dgviewcell.Value.ToString)
                            End If


                        Case "System.Boolean"
                            Filter = String.Format(dgviewcolumnname & " = {0}", dgviewcell.Value.ToString)

                    End Select


                Case "FilterExcl"
                    Select Case dgviewcell.OwningColumn.ValueType.UnderlyingSystemType.FullName
                        Case "System.Int32", "System.Decimal"
                            If String.IsNullOrEmpty(dgviewcell.Value.ToString) Then
                                Filter = String.Format(dgviewcolumnname & " IS NOT NULL")
                            Else
                                ' Excluding a number keeps null rows through the OR branch: value
                                ' 5 in a column named Qty gives (Qty <> 5 OR Qty IS NULL).
                                Filter = "(" & String.Format(dgviewcolumnname & " <> {0}", dgviewcell.Value.ToString) & " OR " & String.Format(dgviewcolumnname & " IS NULL)")
                            End If
                        Case "System.String"
                            ' Strings exclude with <> alone and have no null branch.
                            Filter = String.Format(dgviewcolumnname & " <> '{0}'", dgviewcell.Value.ToString.Replace("'", "''"))
                        Case "System.DateTime"
                            If String.IsNullOrEmpty(dgviewcell.Value.ToString) Then
                                Filter = String.Format(dgviewcolumnname & " IS NOT NULL", dgviewcell.Value.ToString)
                            Else
                                Filter = "(" & String.Format(dgviewcolumnname & " <> '{0}'", dgviewcell.Value.ToString) & " OR " & String.Format(dgviewcolumnname & " IS NULL)")
                            End If
                        Case "System.Boolean"
                            Filter = String.Format(dgviewcolumnname & " <> {0}", dgviewcell.Value.ToString)

                    End Select


                ' Typed text goes to a per-type helper; for strings it is trimmed first.
                Case "FilterText"
                    Select Case dgviewcell.OwningColumn.ValueType.UnderlyingSystemType.FullName
                        Case "System.Int32", "System.Decimal"
                            Filter = Filtertext_Numeric(FilterText)

                        Case "System.Boolean"
                            Filter = FilterText_Boolean(FilterText)

                        Case "System.DateTime"
                            Filter = FilterText_Date(FilterText)

                        Case "System.String"
                            Filter = FilterText_Text(Trim(FilterText))
                    End Select



            End Select

        Catch ex As Exception

        End Try

        ' Empty when no case matched or an exception occurred; checkforRtn skips an empty result,
        ' while FilterFor and FilterExcl add it as returned.
        Return Filter
    End Function
End Class
