' Computes footer figures for the grid and manages its saved filter and sort views. Each Calculate
' routine scans every row of DataGridView1, writes a rounded result or "n/a" into a read-only
' footer TextBox, and may set a balloon tooltip and append the same explanation to
' InformationText, which the information icon displays. SetPosition and the icon-positioning
' routines align those boxes and icons under the matching column headers, while the resize
' handlers only raise flags. The filter button and the default-view loader update the filter and
' sort lists, then call BindGrid followed by ApplyFilter.
Imports System.Data.SqlClient

Partial Public Class ExtendedDataGridView
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Skips DBNull cells in both the total and the divisor, so the result is the mean of the
    ''' non-null values only. For example, cells 2, DBNull and 5 give 7 / 2 = 3.5.
    ''' </summary>
    Private Sub CalculateAverage(ColumnName As String, tb As TextBox)
        Dim runningtotal As Decimal = 0
        Dim runningrowcount As Integer = 0

        For rowCounter As Integer = 0 To DataGridView1.Rows.Count - 1

            If Not (IsDBNull(DataGridView1(ColumnName, rowCounter).Value)) Then
                runningtotal += Convert.ToDecimal(DataGridView1(ColumnName, rowCounter).Value)
                runningrowcount += 1
            End If

        Next

        ' The runningrowcount check is what prevents dividing by zero when every cell in the
        ' column is DBNull. `And` evaluates both sides, which is harmless here.
        If DataGridView1.RowCount > 0 And runningrowcount > 0 Then
            tb.Text = Math.Round(runningtotal / runningrowcount, 2).ToString
        Else
            tb.Text = "n/a"
        End If

        ' The enrolment-points box still gets its value but no tooltip or InformationText entry;
        ' ImgInformationEnrolmentGrade_Click describes that box instead.
        If tb.Name <> "tb_EnrolmentPoints" Then
            Dim strToolTip As String = ""
            Dim strAddurl As String = ""

            If mParentGridForm.Name = "Est_Act_VAAnalysis" Then
                ' Mid from position Len-2 returns the last three characters of the box name. On
                ' the VA analysis form, a box named for example "tb_VA2dp" with column "VA" takes
                ' its header text from column "VA2dp".
                If Mid(tb.Name, Len(tb.Name) - 2) = "2dp" Then
                    strAddurl = "2dp"
                End If
            End If

            strToolTip = "Calculation: (Sum(" & DataGridView1.Columns(ColumnName & strAddurl).HeaderText & ") / Count(" & DataGridView1.Columns(ColumnName & strAddurl).HeaderText & ") )."

            ' InformationText only grows here, with one block per box labelled by tb.Tag, and
            ' nothing in these methods clears it. Repeated calls therefore keep appending.
            InformationText &= tb.Tag & ": " & vbNewLine & strToolTip & vbNewLine & vbNewLine
            TT.IsBalloon = True
            TT.UseFading = True
            ' AutoPopDelay is in milliseconds, so the balloon stays up for 30 seconds.
            TT.AutoPopDelay = 30000
            TT.SetToolTip(tb, strToolTip)
        End If

        tb.BringToFront()
        tb.ReadOnly = True

    End Sub

    ''' <summary>
    ''' Computes Sum(A) / Sum(B), counting only rows where both cells are non-null, so the two sums
    ''' always cover the same rows. For example, A = 10, 20, DBNull and B = 2, 3, 4 give 30 / 5 = 6.
    ''' </summary>
    Private Sub CalculateSumColumnADividedBySumColumnB(ColumnA As String, ColumnB As String, tb As TextBox)
        Dim runningtotal As Decimal = 0
        Dim runningtotalB As Decimal = 0

        For rowCounter As Integer = 0 To DataGridView1.Rows.Count - 1

            If Not (IsDBNull(DataGridView1(ColumnA, rowCounter).Value) Or IsDBNull(DataGridView1(ColumnB, rowCounter).Value)) Then
                runningtotal += Convert.ToDecimal(DataGridView1(ColumnA, rowCounter).Value)
                runningtotalB += Convert.ToDecimal(DataGridView1(ColumnB, rowCounter).Value)
            End If

        Next

        ' A zero or negative denominator yields "n/a" rather than a division.
        If runningtotalB > 0 Then
            tb.Text = Math.Round(runningtotal / runningtotalB, 2).ToString
        Else
            tb.Text = "n/a"
        End If

        ' The two VA score boxes get no tooltip here; their formula text is shown by
        ' ImgInformationEnrolmentGrade_Click instead.
        If Not tb.Name = "tb_EnrolmentGradeVAScore_vs_Orig" AndAlso Not tb.Name = "tb_EnrolmentGradeVAScore_vs_Adj" Then
            Dim strToolTip As String = ""

            ' The ESS/ES pair gets a fixed formula description instead of one built from the two
            ' header texts.
            If ColumnA = "ESS" And ColumnB = "ES" Then
                strToolTip = "Calculation: (Sum(CountofEnrolments x Size x (VAScore/(Size x 10))) / Sum(CountofEnrolments x Size))."
            Else
                strToolTip = "Calculation: (Sum(" & DataGridView1.Columns(ColumnA).HeaderText & ") / Sum(" & DataGridView1.Columns(ColumnB).HeaderText & ") )."
            End If

            InformationText &= tb.Tag & ": " & vbNewLine & strToolTip & vbNewLine & vbNewLine
            TT.IsBalloon = True
            TT.UseFading = True
            TT.AutoPopDelay = 30000
            TT.SetToolTip(tb, strToolTip)
        End If

        tb.BringToFront()
        tb.ReadOnly = True
    End Sub

    ''' <summary>
    ''' Adds up the non-null cells of one column. An empty grid gives "n/a", but a grid whose cells
    ''' are all DBNull gives 0.
    ''' </summary>
    Private Sub CalculateSum(ColumnName As String, tb As TextBox)
        Dim runningTotal As Decimal = 0
        Dim strTooltip As String
        For I = 0 To DataGridView1.Rows.Count - 1
            If Not IsDBNull(DataGridView1(ColumnName, I).Value) Then
                runningTotal += Convert.ToDecimal(DataGridView1(ColumnName, I).Value)
            End If
        Next
        If DataGridView1.RowCount > 0 Then
            tb.Text = Math.Round(runningTotal, 2).ToString
        Else
            tb.Text = "n/a"
        End If

        strTooltip = ""
        strTooltip = "Calculation: Sum(" & DataGridView1.Columns(ColumnName).HeaderText & ")."
        InformationText &= tb.Tag & ": " & vbNewLine & strTooltip & vbNewLine & vbNewLine
        TT.IsBalloon = True
        TT.UseFading = True
        TT.AutoPopDelay = 30000
        TT.SetToolTip(tb, strTooltip)

        tb.BringToFront()
        tb.ReadOnly = True
    End Sub

    ''' <summary>
    ''' Averages distinct (ID, value) pairs, so duplicate rows for the same record count once. A row
    ''' with a blank ID sets the warning flag and is left out. A row with a null value is left out
    ''' without setting the flag.
    ''' </summary>
    Private Sub CalculateAverageofDistinctRecords(IDcolumnname As String, Valuecolumnname As String, tb As TextBox)
        Dim blnIDmissing As Boolean = False
        Try
            Dim dtDistinctvalues As New DataTable()

            dtDistinctvalues.Columns.Add(New DataColumn("ID", GetType(String)))
            dtDistinctvalues.Columns.Add(New DataColumn("Value", GetType(Decimal)))

            For I = 0 To DataGridView1.Rows.Count - 1
                If IsDBNull(DataGridView1(IDcolumnname, I).Value) OrElse String.IsNullOrWhiteSpace(DataGridView1(IDcolumnname, I).Value) Then
                    blnIDmissing = True
                Else
                    If Not IsDBNull(DataGridView1(Valuecolumnname, I).Value) Then
                        Dim ValueRow As DataRow = dtDistinctvalues.NewRow()
                        ValueRow("ID") = DataGridView1(IDcolumnname, I).Value
                        ValueRow("Value") = Convert.ToDecimal(DataGridView1(Valuecolumnname, I).Value)
                        dtDistinctvalues.Rows.Add(ValueRow)
                    End If
                End If
            Next

            ' Grouping on an anonymous type with Key fields treats rows as equal when both the ID
            ' and the value match. For example, (A,5), (A,5), (B,3) collapse to two rows with an
            ' average of 4, but (A,5), (A,6) stay as two rows. CopyToDataTable throws when there
            ' are no rows, which the Catch turns into "n/a".
            dtDistinctvalues = dtDistinctvalues.AsEnumerable().GroupBy(Function(r) New With {Key .ID = r.Field(Of String)("ID"), Key .IDValue = r.Field(Of Decimal)("Value")}).Select(Function(g) g.First).CopyToDataTable()

            Dim TotalValue As Decimal = 0
            Dim TotalCount As Integer = dtDistinctvalues.Rows.Count
            For Each dr As DataRow In dtDistinctvalues.Rows
                ' dr("Value") is an Object, added to the Decimal through late binding.
                TotalValue += dr("Value")
            Next

            If TotalCount > 0 Then
                tb.Text = Math.Round(TotalValue / TotalCount, 2).ToString
                If blnIDmissing Then
                    ' The " (!)" suffix and the red text below mark an average built from only the
                    ' rows that had an ID.
                    tb.Text &= " (!)"
                End If
            Else
                tb.Text = "n/a"
            End If

            Dim strToolTip As String = ""
            If blnIDmissing Then
                ' TotalCount here is the number of distinct pairs, compared against all grid rows,
                ' so the two numbers can differ because of duplicates as well as missing IDs.
                strToolTip = "Only " & TotalCount.ToString & " distinct records have been counted out of the available " & DataGridView1.Rows.Count.ToString & " because " & IDcolumnname & " is available for those records." & vbNewLine & _
                     "Therefore the average value will be inaccurate." & vbNewLine & _
                     "Calculation: Sum(" & Valuecolumnname & ") / Count(" & IDcolumnname & ")"
                tb.ForeColor = Color.Red
            Else
                strToolTip = "Average is calculated by looking at unique, distinct " & IDcolumnname & " records." & vbNewLine & _
                    "In the currently visible grid, there are " & TotalCount.ToString & " unique " & IDcolumnname & " records." & vbNewLine & _
                    "Calculation: Sum(" & Valuecolumnname & ") / Count(" & IDcolumnname & ") of these unique, distinct records."
                tb.ForeColor = Color.Black
            End If

            ' When the result is "n/a", no tooltip is set and no text is appended, so any tooltip
            ' from an earlier call stays on the box.
            If Not tb.Text = "n/a" Then
                TT.IsBalloon = True
                TT.UseFading = True
                TT.AutoPopDelay = 30000
                TT.SetToolTip(tb, strToolTip)
                InformationText &= tb.Tag & ": " & vbNewLine & strToolTip & vbNewLine & vbNewLine
            End If


        Catch ex As Exception
            ' The Catch also skips the colour and tooltip updates, leaving whatever the box showed
            ' before apart from its text.
            tb.Text = "n/a"
        End Try

        tb.BringToFront()
        tb.ReadOnly = True
    End Sub

    ''' <summary>
    ''' Sizes the box to the column width and places it at the header cell's X offset. The Y offset
    ''' is one pixel past the grid's height. Hidden columns hide their box.
    ''' </summary>
    Private Sub SetPosition(ColumnName As String, tb As TextBox, clr As Color)
        tb.Width = DataGridView1.Columns(ColumnName).Width
        Dim headerLeft As Integer

        Dim columnIndex = DataGridView1.Columns(ColumnName).Index
        ' Row index -1 addresses the header cell, and the True argument clips it to the visible
        ' area. A column scrolled out of view returns an empty rectangle, which puts the box at X
        ' = 0.
        headerLeft = DataGridView1.GetCellDisplayRectangle(columnIndex, -1, True).Location.X
        tb.Location = New Point(headerLeft, DataGridView1.Height + 1)

        If DataGridView1.Columns(ColumnName).Visible Then
            tb.Visible = True
            tb.BringToFront()
            tb.ReadOnly = True
            tb.BackColor = clr
        Else
            tb.Visible = False
        End If
    End Sub

    Private Sub SetPositionofInfo(ColumnName As String)
        Dim headerLeft As Integer

        Dim columnIndex = DataGridView1.Columns(ColumnName).Index
        headerLeft = DataGridView1.GetCellDisplayRectangle(columnIndex, -1, True).Location.X
        ' The icon sits 26 pixels to the left of the column's header edge, at the same height as
        ' the footer boxes.
        ImgInformation.Location = New Point(headerLeft - 26, DataGridView1.Height + 1)
        ImgInformation.BringToFront()
    End Sub

    Private Sub SetPositionofEnrolmentGradeInfo(ColumnName As String)
        Dim headerLeft As Integer

        Dim columnIndex = DataGridView1.Columns(ColumnName).Index
        headerLeft = DataGridView1.GetCellDisplayRectangle(columnIndex, -1, True).Location.X
        ImgInformationEnrolmentGrade.Location = New Point(headerLeft - 26, DataGridView1.Height + 1)
        ImgInformationEnrolmentGrade.BringToFront()
    End Sub

    Private Sub DataGridView1_ColumnWidthChanged(sender As Object, e As DataGridViewColumnEventArgs) Handles DataGridView1.ColumnWidthChanged
        'you cannot do a method, such as setaverage here.  IF you do, the scrollbars start to move even though the size of the columns don't seem to have changed

        Try
            ' The handler only records that a resize happened while the footer is shown.
            ' Repositioning is left to whatever code reads ColumnsResized, for the reason given
            ' above.
            If mShowFooter Then
                ColumnsResized = True
            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub DataGridView1_ClientSizeChanged(sender As Object, e As EventArgs) Handles DataGridView1.ClientSizeChanged
        'you cannot do a method, such as setaverage here.  IF you do, the scrollbars start to move even though the size of the client doesn't seem to have changed

        Try
            If mShowFooter Then
                GridResized = True
            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try

    End Sub

    Private Sub ImgInformation_Click(sender As Object, e As EventArgs) Handles ImgInformation.Click
        ' Shows every explanation that the Calculate routines have appended to InformationText.
        MsgBox(InformationText, MsgBoxStyle.Information, GlobalVariables.ApplicationName)
    End Sub

    Private Sub ImgInformationEnrolmentGrade_Click(sender As Object, e As EventArgs) Handles ImgInformationEnrolmentGrade.Click
        Dim strinfo As String = ""

        ' With mShowOrigAdj set, the text also covers the two VA score boxes that the ratio
        ' routine leaves without tooltips.
        If mShowOrigAdj Then
            strinfo = "Enrolment Grade VA Score vs Orig: " & vbNewLine & _
                "Calculation: (Sum(Enrolment Grade VA Score vs Orig) / Sum(Size))" & vbNewLine & _
                vbNewLine & _
                "Enrolment Grade VA Score vs Adj" & vbNewLine & _
                "Calculation: (Sum(Enrolment Grade VA Score vs Adj) / Sum(Size))" & vbNewLine & _
                vbNewLine & _
                "Enrolment Points:" & vbNewLine & _
                "Calculation:(Sum(Enrolment Points / Size) / Count(Enrolment Points / Size))"
        Else
            strinfo = "Enrolment Points:" & vbNewLine & _
                "Calculation:(Sum(Enrolment Points / Size) / Count(Enrolment Points / Size))"
        End If

        MsgBox(strinfo, MsgBoxStyle.Information, GlobalVariables.ApplicationName)
    End Sub

    Public Sub ShowbtnFilter()
        btnFilter.Visible = True
    End Sub

    Private Sub btnFilter_Click(sender As Object, e As EventArgs) Handles btnFilter.Click
        Try
            ' The dialog receives the current filter and sort lists. If it is cancelled, neither
            ' the lists nor the grid change.
            Dim filterdetailsform As New FilterDetails(Me.ParentForm, mDataViewName, mColumnArrayListName, filterlistarray, sortorderarray)

            filterdetailsform.StartPosition = FormStartPosition.CenterScreen
            filterdetailsform.ShowDialog()

            If filterdetailsform.FilterDetails_Cancel = False Then

                'if a filter has been applied then DO the Changed Filters
                'if No filter Has been Selected, then CLEAR the Grid Filter!

                If filterdetailsform.SelectedFilterArray.Count = 0 Then
                    'An empty filter list is returned by the filter form when CLEAR FILTER is clicked. This will CLEAR
                    'any filters applied to the grid and the Columnsequal column will not have any fields in the list.
                    ClearFilter()
                Else
                    DefaultFilter(filterdetailsform.SelectedFilterArray)
                End If

                ' An empty sort list from the dialog clears the sort order; otherwise the returned
                ' list replaces sortorderarray.
                If filterdetailsform.SelectedSortArray.Count = 0 Then
                    ClearSortOrder()
                Else
                    sortorderarray = filterdetailsform.SelectedSortArray
                End If

                ' The label changes only when the dialog returns a filter name, so an unnamed
                ' filter keeps the previous label text.
                If Len(filterdetailsform.SelectedFilterName) > 0 Then
                    mFilterName = filterdetailsform.SelectedFilterName
                    lblAppliedFilter.Text = "Filter Applied: " & mFilterName
                    ' Records the size of filterlistarray as it stands after the filter calls
                    ' above, against the applied name.
                    mFilterNameListCount = filterlistarray.Count
                End If
                ' The grid is rebound first, and ApplyFilter then runs against the rebound data.
                BindGrid()
                ApplyFilter()
            End If
        Catch ex As Exception
            ErrMsgbox.Show("There was a problem opening the Filter Details screen (btnFilter_Click)." & vbNewLine & ex.Message, ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Chooses in order: reapply retained filter fields if there are any, else load the view marked
    ''' DefaultView = 1 for this data view, else bind without filtering.
    ''' </summary>
    Public Sub Bind_and_LoadDefaultSavedViewFilter()
        Try
            Dim SavedViewID As Integer = 0
            ' Single quotes in the view name are doubled so that it fits inside the SQL string
            ' literal.
            SavedViewID = SQLData.GetSingleSQLIntegerValue("SELECT ID FROM System_SavedView WHERE DataViewName = '" & Replace(mDataViewName, "'", "''") & "' AND DefaultView = 1")

            ' `And` evaluates filterlistarray.Count even when mRetainFilterFields is False.
            If mRetainFilterFields And filterlistarray.Count > 0 Then
                BindGrid()
                ApplyFilter()
            ElseIf SavedViewID > 0 Then
                Dim SavedViewName As String = ""
                ' The query already restricts to DefaultView = 1, so the CASE always appends "
                ' (Default)" to the returned name.
                SavedViewName = SQLData.GetSingleSQLStringValue("SELECT Name + (CASE WHEN DefaultView = 1 THEN ' (Default)' ELSE '' END) AS Name FROM System_SavedView WHERE DataViewName = '" & Replace(mDataViewName, "'", "''") & "' AND DefaultView = 1")
                Load_SortString(SavedViewID)
                DefaultFilter(Load_FilterArray(SavedViewID))
                ' The sort list comes back in the stored [Order] sequence.
                sortorderarray = Load_SortString(SavedViewID)
                mFilterName = SavedViewName
                lblAppliedFilter.Text = "Filter Applied: " & mFilterName
                mFilterNameListCount = filterlistarray.Count
                BindGrid()
                ApplyFilter()
            Else
                BindGrid()
            End If
        Catch ex As Exception
            ErrMsgbox.Show("There was a problem loading the default saved view (Bind_and_LoadDefaultSavedViewFilter)." & vbNewLine & ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the Expression column of each stored filter row for the view, in whatever order the
    ''' query returns them. If the connection check fails or an error occurs, the list holds
    ''' whatever was added before the failure, possibly nothing, and the caller still receives it.
    ''' </summary>
    Private Function Load_FilterArray(SavedViewID As String) As ArrayList
        Dim filterarraylist As New ArrayList
        Dim _theConnectionString = New DBConnectionString
        Dim _DBconnectionstring = _theConnectionString.DatabaseConnectionString

        If _theConnectionString.ConnectionOK Then
            Try
                Dim sqlServerQuery = "SELECT ID, Expression FROM System_SavedView_Filter WHERE SavedViewID = @SavedViewID "
                Using connection As New SqlConnection(_DBconnectionstring)
                    connection.Open()
                    Using command As New SqlCommand(sqlServerQuery, connection)
                        ' The ID is passed as a parameter rather than concatenated, and
                        ' AddWithValue infers the SQL type from the string argument.
                        command.Parameters.AddWithValue("@SavedViewID", SavedViewID)
                        Dim dr1 As SqlDataReader = command.ExecuteReader()
                        Dim dt1 = New DataTable
                        dt1.Load(dr1)
                        If dt1.Rows.Count > 0 Then
                            For Each row In dt1.Rows
                                filterarraylist.Add(row.itemarray(1).ToString)
                            Next
                        End If

                    End Using

                End Using
            Catch ex As Exception
                ErrMsgbox.Show("There was a problem retrieving the Filter List from the database." & vbNewLine & ex.Message, ex.StackTrace)
            Finally

            End Try
        End If
        Return filterarraylist
    End Function

    ''' <summary>
    ''' Works like Load_FilterArray but reads the sort table, ordered by its [Order] column, which
    ''' is bracketed because Order is a reserved word.
    ''' </summary>
    Private Function Load_SortString(SavedViewID As String) As ArrayList
        Dim filterarraylist As New ArrayList
        Dim _theConnectionString = New DBConnectionString
        Dim _DBconnectionstring = _theConnectionString.DatabaseConnectionString

        If _theConnectionString.ConnectionOK Then
            Try
                Dim sqlServerQuery = "SELECT ID, Expression FROM System_SavedView_Sort WHERE SavedViewID = @SavedViewID Order by [Order] "
                Using connection As New SqlConnection(_DBconnectionstring)
                    connection.Open()
                    Using command As New SqlCommand(sqlServerQuery, connection)
                        command.Parameters.AddWithValue("@SavedViewID", SavedViewID)
                        Dim dr1 As SqlDataReader = command.ExecuteReader()
                        Dim dt1 = New DataTable
                        dt1.Load(dr1)
                        If dt1.Rows.Count > 0 Then
                            For Each row In dt1.Rows
                                filterarraylist.Add(row.itemarray(1).ToString)
                            Next
                        End If

                    End Using

                End Using
            Catch ex As Exception
                ErrMsgbox.Show("There was a problem retrieving the Sort List from the database." & vbNewLine & ex.Message, ex.StackTrace)
            Finally

            End Try
        End If
        Return filterarraylist
    End Function

    ''' <summary>
    ''' Finds the entry in mcolumnarraylist whose first element matches columnname and writes to
    ''' grid cell position + 1, so grid columns are offset by one from the list. The last match
    ''' wins. For example, a match at list position 1 writes to cell 2. With no match, intIndex
    ''' stays 0 and the value goes into the first cell.
    ''' </summary>
    Public Sub UpdateValue(rowindex As Integer, columnname As String, fieldvalue As String)
        Dim intIndex As Integer = 0
        For I = 0 To mcolumnarraylist.Count - 1

            If (mcolumnarraylist.Item(I)(0) = columnname) Then
                intIndex = I + 1
            End If
        Next

        DataGridView1.Rows(rowindex).Cells(intIndex).Value = fieldvalue
    End Sub

    ''' <summary>
    ''' Signatures for the control's notification events: two carry no data, the row-count event
    ''' passes the count as text, and the selection event passes an integer ID.
    ''' </summary>
    Public Delegate Sub ExtendedGridFilterClearedEventHandler()
    Public Delegate Sub ExtendedGridLastFilterRemovedEventHandler()
    Public Delegate Sub ExtendedGridRowCountUpdateEventHandler(strRowCount As String)
    Public Delegate Sub ExtendedGridSelectionChangedEventHandler(SelectedID As Integer)

End Class
