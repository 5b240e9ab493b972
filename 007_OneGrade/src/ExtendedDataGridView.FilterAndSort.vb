' Turns typed filter text and sort choices for the grid into DataView row-filter and sort
' expressions, then rebinds the grid to a fresh view over dt_mem. Filter clauses accumulate in
' filterlistarray and sort keys in sortorderarray. Each routine here that changes either list,
' except DefaultFilter, then calls ApplyFilter. ApplyFilter joins the clauses with AND and the
' keys with commas, and falls back to DefaultSortOrder when no key is held. FilterText_Text builds
' one such clause for the column in dgviewcolumnname from what the user typed, and
' GetFilePathandName picks the target file for CSV or XML exports.
Imports System.Runtime.CompilerServices
Imports System.IO
Imports System.Xml
Partial Public Class ExtendedDataGridView
    Inherits UserControl

    ''' <summary>
    ''' Returns a DataView RowFilter clause for the column named in dgviewcolumnname, or an empty
    ''' string for blank input. Matching of "NOT " and " OR " ignores case, and single quotes in
    ''' values are doubled so they stay inside the quoted literal. A wildcard (* or %) counts only
    ''' at the very start or end of a value, so a value such as "a*b", with its only wildcard in the
    ''' middle, yields a plain equality test.
    ''' </summary>
    Private Function FilterText_Text(Filtertext As String) As String
        Dim rtn As String = ""
        Try
            If Len(Trim(Filtertext)) > 0 Then
                'if no wildcards and no or
                If Not Trim(Filtertext).Contains("*") And Not Trim(Filtertext).Contains("%") Then
                    If Not Trim(Filtertext).ToUpper().Contains(" OR ") Then
                        If Mid(Trim(Filtertext), 1, 4).ToUpper() = "NOT " Then
                            ' Every "NOT " in the text is removed, not just the leading one, and
                            ' the untrimmed remainder becomes the value. For a column called Name,
                            ' "NOT Smith" gives "Name <> 'Smith'".
                            Filtertext = Replace(Filtertext, "NOT ", "", 1, -1, CompareMethod.Text)
                            rtn = String.Format(dgviewcolumnname + " <> '{0}'", Replace(Filtertext, "'", "''"))
                        ElseIf (Trim(Filtertext).ToUpper() = "[IS NOT BLANK]") Then
                            ' These bracketed keywords are matched only as the whole trimmed text,
                            ' and they test for null as well as for the empty string.
                            rtn = String.Format(dgviewcolumnname + " IS NOT NULL AND " + dgviewcolumnname + " <> ''")
                        ElseIf (Trim(Filtertext).ToUpper() = "[IS BLANK]") Then
                            rtn = String.Format("(" + dgviewcolumnname + " IS NULL OR " + dgviewcolumnname + " = '')")
                        Else
                            'no not so just treat it as equals
                            rtn = String.Format(dgviewcolumnname + " = '{0}'", Replace(Filtertext, "'", "''"))
                        End If
                    Else
                        'no wildcards but has an or in the text
                        'split the text on or
                        Dim arrdata() As String = Split(Trim(Filtertext), " OR ", , CompareMethod.Text)
                        If arrdata.Length > 0 Then
                            rtn += "("
                        End If
                        For inctr = 0 To arrdata.Length - 1
                            'if it has a not then
                            If arrdata(inctr).ToUpper().Contains("NOT ") Then
                                arrdata(inctr) = Replace(arrdata(inctr), "NOT ", "", 1, -1, CompareMethod.Text)
                                rtn += String.Format(dgviewcolumnname + " <> '{0}'", Replace(Trim(arrdata(inctr)), "'", "''")) + " OR "
                            Else
                                'just treat it as equals
                                rtn += String.Format(dgviewcolumnname + " = '{0}'", Replace(Trim(arrdata(inctr)), "'", "''")) + " OR "
                            End If
                        Next
                        'now strip of trailing or
                        If Len(rtn) > 0 Then
                            ' Removes the four characters of the " OR " appended after the last
                            ' part.
                            rtn = Mid(rtn, 1, Len(rtn) - 4)
                        End If
                        'now add last closing bracket
                        If Len(rtn) > 0 Then
                            rtn += ")"
                        End If
                    End If
                    'its got wildcards
                ElseIf Not Trim(Filtertext).ToUpper().Contains(" OR ") Then
                    ''no or only one filter and with wildcards
                    'see if text contains a not 
                    If Mid(Trim(Filtertext), 1, 4).ToUpper() = "NOT " Then
                        ' A wildcard at either end gives NOT LIKE, so "NOT *son" becomes "Name NOT
                        ' LIKE '*son'". With no wildcard at the ends the clause falls back to <>.
                        Filtertext = Replace(Filtertext, "NOT ", "", 1, -1, CompareMethod.Text)
                        'if has wilcards then we need to find out if they are at beginning or end
                        If Mid(Trim(Filtertext), 1, 1) = "*" Or Mid(Trim(Filtertext), 1, 1) = "%" Then
                            'at beginning
                            If Mid(Trim(Filtertext), Len(Trim(Filtertext)), 1) = "*" Or Mid(Trim(Filtertext), Len(Trim(Filtertext)), 1) = "%" Then
                                'at end
                                rtn = String.Format(dgviewcolumnname + " NOT LIKE '{0}'", Replace(Filtertext, "'", "''"))
                            Else
                                'use not like
                                rtn = String.Format(dgviewcolumnname + " NOT LIKE '{0}'", Replace(Filtertext, "'", "''"))
                            End If
                        ElseIf Mid(Trim(Filtertext), Len(Trim(Filtertext)), 1) = "*" Or Mid(Trim(Filtertext), Len(Trim(Filtertext)), 1) = "%" Then
                            'not at beginning but has at end use not like
                            rtn = String.Format(dgviewcolumnname + " NOT LIKE '{0}'", Replace(Filtertext, "'", "''"))
                        Else
                            'not at end and not begin so change filter to not equal
                            rtn = String.Format(dgviewcolumnname + " <> '{0}'", Replace(Filtertext, "'", "''"))
                        End If
                    Else
                        'no not in filter
                        'has wildcards but no other filters and no not
                        'if has wilcards then we need to find out if they are at beginning or end
                        If Mid(Trim(Filtertext), 1, 1) = "*" Or Mid(Trim(Filtertext), 1, 1) = "%" Then
                            'at beginning
                            If Mid(Trim(Filtertext), Len(Trim(Filtertext)), 1) = "*" Or Mid(Trim(Filtertext), Len(Trim(Filtertext)), 1) = "%" Then
                                'at end
                                rtn = String.Format(dgviewcolumnname + " LIKE '{0}'", Replace(Filtertext, "'", "''"))

                            Else
                                'use like
                                rtn = String.Format(dgviewcolumnname + " LIKE '{0}'", Replace(Filtertext, "'", "''"))
                            End If
                        ElseIf Mid(Trim(Filtertext), Len(Trim(Filtertext)), 1) = "*" Or Mid(Trim(Filtertext), Len(Trim(Filtertext)), 1) = "%" Then
                            'not at beginning but has at end use like
                            rtn = String.Format(dgviewcolumnname + " LIKE '{0}'", Replace(Filtertext, "'", "''"))
                        Else
                            'not at end and not begin so change filter to equal
                            rtn = String.Format(dgviewcolumnname + " = '{0}'", Replace(Filtertext, "'", "''"))
                        End If
                    End If
                Else
                    'has or but also has wildcards
                    Dim arrdata() As String = Split(Trim(Filtertext), " OR ", , CompareMethod.Text)

                    ' This follows the same shape as the OR branch without wildcards, but each
                    ' part is now tested for wildcards at its ends. For example, "*a OR not b%"
                    ' yields "(Name LIKE '*a' OR Name NOT LIKE 'b%')".
                    If arrdata.Length > 0 Then
                        rtn += "("
                    End If
                    For inctr = 0 To arrdata.Length - 1
                        'if it has a not then
                        If arrdata(inctr).ToUpper().Contains("NOT ") Then
                            arrdata(inctr) = Replace(arrdata(inctr), "NOT ", "", 1, -1, CompareMethod.Text)
                            'if one of the wildcards then use not like
                            If Mid(Trim(arrdata(inctr)), 1, 1) = "*" Or Mid(Trim(arrdata(inctr)), 1, 1) = "%" Then
                                If Mid(Trim(arrdata(inctr)), Len(Trim(arrdata(inctr))), 1) = "*" Or Mid(Trim(arrdata(inctr)), Len(Trim(arrdata(inctr))), 1) = "%" Then
                                    rtn += String.Format(dgviewcolumnname + " NOT LIKE '{0}'", Replace(Trim(arrdata(inctr)), "'", "''")) + " OR "
                                Else
                                    rtn += String.Format(dgviewcolumnname + " NOT LIKE '{0}'", Replace(Trim(arrdata(inctr)), "'", "''")) + " OR "
                                End If
                            Else
                                If Mid(Trim(arrdata(inctr)), Len(Trim(arrdata(inctr))), 1) = "*" Or Mid(Trim(arrdata(inctr)), Len(Trim(arrdata(inctr))), 1) = "%" Then
                                    rtn += String.Format(dgviewcolumnname + " NOT LIKE '{0}'", Replace(Trim(arrdata(inctr)), "'", "''")) + " OR "
                                Else
                                    rtn += String.Format(dgviewcolumnname + " <> '{0}'", Replace(Trim(arrdata(inctr)), "'", "''")) + " OR "
                                End If
                            End If
                        Else

                            'if one of the wildcards then use like
                            If Mid(Trim(arrdata(inctr)), 1, 1) = "*" Or Mid(Trim(arrdata(inctr)), 1, 1) = "%" Then
                                If Mid(Trim(arrdata(inctr)), Len(Trim(arrdata(inctr))), 1) = "*" Or Mid(Trim(arrdata(inctr)), Len(Trim(arrdata(inctr))), 1) = "%" Then
                                    rtn += String.Format(dgviewcolumnname + " LIKE '{0}'", Replace(Trim(arrdata(inctr)), "'", "''")) + " OR "
                                Else
                                    rtn += String.Format(dgviewcolumnname + " LIKE '{0}'", Replace(Trim(arrdata(inctr)), "'", "''")) + " OR "
                                End If
                            Else
                                If Mid(Trim(arrdata(inctr)), Len(Trim(arrdata(inctr))), 1) = "*" Or Mid(Trim(arrdata(inctr)), Len(Trim(arrdata(inctr))), 1) = "%" Then
                                    rtn += String.Format(dgviewcolumnname + " LIKE '{0}'", Replace(Trim(arrdata(inctr)), "'", "''")) + " OR "
                                Else
                                    rtn += String.Format(dgviewcolumnname + " = '{0}'", Replace(Trim(arrdata(inctr)), "'", "''")) + " OR "
                                End If
                            End If
                        End If
                    Next

                    'now strip of trailing or
                    If Len(rtn) > 0 Then
                        rtn = Mid(rtn, 1, Len(rtn) - 4) 'strip off or
                    End If
                    'now add last closing bracket
                    If Len(rtn) > 0 Then
                        rtn += ")"
                    End If
                End If
            End If
        Catch ex As Exception
            ' Any failure while building yields an empty clause instead of an exception for the
            ' caller.
            rtn = ""
        End Try
        Return rtn
    End Function
    ''' <summary>
    ''' Rebinds the grid to the raw table and empties the filter list. It then rebuilds the view so
    ''' any sort keys still held keep applying.
    ''' </summary>
    Public Sub ClearFilter()
        DataGridView1.DataSource = dt_mem
        filterlistarray.Clear()
        ApplyFilter()
        ' From here on errors are ignored, so a failing handler of the cleared event does not
        ' surface. Errors in the lines above still propagate.
        On Error Resume Next
        RaiseEvent ExtendedGridFilterCleared()
    End Sub
    Private Sub ClearLastFilter()
        ' Expects at least one entry. The most recently added clause is dropped and the remaining
        ' ones are reapplied.
        filterlistarray.RemoveAt(filterlistarray.Count - 1)
        ApplyFilter()
        On Error Resume Next
        RaiseEvent ExtendedGridLastFilterRemoved()

    End Sub
    ''' <summary>
    ''' Replaces the filter list with the given clauses but does not call ApplyFilter, so the grid
    ''' shows the unfiltered table until ApplyFilter runs. A Nothing or empty list leaves everything
    ''' unchanged.
    ''' </summary>
    Public Sub DefaultFilter(defaultarraylist As ArrayList)
        If Not IsNothing(defaultarraylist) = True Then
            Dim inccounter As Integer = defaultarraylist.Count
            If inccounter > 0 Then
                DataGridView1.DataSource = dt_mem
                filterlistarray.Clear()

                ' The inner loop runs once per item and counts inccounter down to zero, so the
                ' outer loop passes only once and the clauses land in reverse order: A, B, C is
                ' stored as C, B, A. Clauses are joined with AND, so the order does not change
                ' which rows match.
                Do While inccounter > 0
                    For Each item In defaultarraylist
                        filterlistarray.Add(defaultarraylist(inccounter - 1))
                        inccounter = inccounter - 1
                    Next
                Loop
            End If
        End If
    End Sub

    Private Sub CopyText()
        ' Copies the value of the cell held in dgviewcell, as text.
        Clipboard.SetText(dgviewcell.Value.ToString())
    End Sub
    Private Sub SortAsc()
        ' A plain sort replaces all earlier keys with this column alone. The "plus" variants below
        ' append a further key instead.
        sortorderarray.Clear()
        sortorderarray.Add(dgviewcell.OwningColumn.Name + " ASC")
        ApplyFilter()
    End Sub
    Private Sub SortDesc()
        sortorderarray.Clear()
        sortorderarray.Add(dgviewcell.OwningColumn.Name + " DESC")
        ApplyFilter()
    End Sub
    Private Sub datagridview1_sorted(sender As Object, e As EventArgs) Handles DataGridView1.Sorted
        Try
            ' Runs after the user sorts by clicking a header. The grid's own sort becomes the
            ' single sort key, so the view rebuilt by ApplyFilter keeps that order.
            sortorderarray.Clear()
            Dim sorttext As String = ""
            ' SortOrder is compared by its enum name. For None the key is stored with an empty
            ' direction.
            Select Case DataGridView1.SortOrder.ToString()
                Case "Ascending"
                    sorttext = "ASC"
                Case "Descending"
                    sorttext = "DESC"
            End Select
            sortorderarray.Add(DataGridView1.SortedColumn.Name + " " + sorttext)
            ApplyFilter()
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub
    Private Sub SortAscplus()
        ' Appends this column as a lower-priority key after those already held. "Name ASC"
        ' followed by "Age DESC" sorts by name, then by age within equal names.
        sortorderarray.Add(dgviewcell.OwningColumn.Name + " ASC")
        ApplyFilter()
    End Sub
    Private Sub SortDescplus()
        sortorderarray.Add(dgviewcell.OwningColumn.Name + " DESC")
        ApplyFilter()
    End Sub
    Private Function BuildSortOrderList() As String
        ' Produces text such as "Name ASC, Age DESC" by trimming the final ", ". An empty list
        ' gives an empty string, which ApplyFilter treats as no sort.
        Dim Retstring As String = ""
        For Each Item In sortorderarray
            Retstring += Item + ", "
        Next
        If Len(Retstring) > 0 Then Retstring = Mid(Retstring, 1, Len(Retstring) - 2)
        Return Retstring
    End Function
    Private Sub ClearSortOrder()
        sortorderarray.Clear()
        ApplyFilter()
    End Sub
    Private Function buildfilterlist() As String
        ' Clauses are joined with " AND ", and the last five characters remove the trailing
        ' separator, so a row shows only if it meets every clause.
        Dim filterstring As String = ""
        For Each item In filterlistarray
            filterstring += item + " AND "
        Next
        If Len(filterstring) > 0 Then filterstring = Mid(filterstring, 1, Len(filterstring) - 5)
        Return filterstring
    End Function
    Public Sub ApplyFilter()
        Try
            ' A new DataView is built on every call, so filtering and sorting always start from
            ' the full dt_mem.
            Dim dv1 As DataView = New DataView(dt_mem)
            Dim inctr As Integer = 0

            If btnFilter.Visible = True Then
                Dim filtercheck As String = buildfilterlist()
                Dim sortcheck As String = ""
                sortcheck = BuildSortOrderList()

                Dim combinedstring As String = ""
                combinedstring = filtercheck + " " + sortcheck


                ' When the filter button is visible, columns from ColumnArrayList are added to
                ' dt_mem if absent. A column qualifies when its name, the first element, appears
                ' anywhere in the filter or sort text. This keeps the expressions from naming a
                ' missing column. The match is by substring, so a name contained in a longer one
                ' also counts.
                For inctr = 0 To ColumnArrayList.Count - 1
                    If combinedstring.Contains(ColumnArrayList(inctr)(0)) Then

                        If dt_mem.Columns.Contains(ColumnArrayList(inctr)(0)) = False Then
                            dt_mem.Columns.Add(ColumnArrayList(inctr)(0))
                        End If
                    End If
                Next
            End If

            dv1.RowFilter = buildfilterlist()

            If Len(BuildSortOrderList) = 0 Then
                ' With no sort keys held, DefaultSortOrder is used.
                dv1.Sort = DefaultSortOrder
            Else
                dv1.Sort = BuildSortOrderList()
            End If
            dv1.ApplyDefaultSort = True

            ' Binding the view replaces whatever source the grid had before, including the raw
            ' table set by ClearFilter or DefaultFilter.
            DataGridView1.DataSource = dv1
            DataGridView1.Refresh()
            ' Layout is suspended while the footer and cell colours are redone. It is resumed
            ' before the row count is updated.
            Me.SuspendLayout()

            lblrecordLimit.Visible = False
            If mShowFooter Then
                ShowGridFooter()
            End If
            If mColorCells Then
                SetCellColour()
            End If
            Me.ResumeLayout()
            UpdateRowcount()

        Catch ex As Exception
            ' Any failure is reported in the error dialog rather than thrown to the caller.
            ErrMsgbox.Show("Could not Apply Filter." + vbNewLine + ex.Message, ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Returns the export file path inside a per-application folder under the user's local
    ''' application data, creating the folder if needed. Only "csv" and "xml" map to a file name.
    ''' </summary>
    Private Function GetFilePathandName(exporttype As String, overwrite As Boolean) As String
        Dim foldername = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) + "\ZalreRex\" + GlobalVariables.ApplicationName + "\"
        If Not Directory.Exists(foldername) Then
            Directory.CreateDirectory(foldername)
        End If
        Dim filepath As String = ""
        Select Case exporttype
            Case "csv"
                filepath = foldername + "csvexport.csv"
            Case "xml"
                filepath = foldername + "xmlexport.xml"
        End Select
        Dim fileName As String = Path.GetFileNameWithoutExtension(filepath)
        Dim fileExtension As String = Path.GetExtension(filepath)
        Dim filePath2 As String = Path.GetDirectoryName(filepath)

        ' Get a full path with an available file name
        Dim fullPath As String = filepath
        Dim i As Integer = 1

        ' Without overwrite, numbered names are tried until one is free. Increment raises i before
        ' i - 1 is read, so Math.Max returns the new value. The first candidate is
        ' csvexport(2).csv, then (3), and so on.
        While File.Exists(fullPath) And Not overwrite
            Dim tempFileName = String.Format("{0}({1})", fileName, Math.Max(System.Threading.Interlocked.Increment(i), i - 1))
            fullPath = Path.Combine(filePath2, tempFileName + fileExtension)
        End While

        ' With overwrite, an existing file is emptied here, so the caller starts from a
        ' zero-length file.
        If File.Exists(fullPath) And overwrite Then
            File.WriteAllText(fullPath, String.Empty)
        End If
        Return fullPath
    End Function


End Class
