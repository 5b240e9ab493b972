' Shows a grid of student rows from the vL3VAStudent view that match the row currently selected in
' the L3VAAnalysis form's grid. On load, and after each Back or Next step, GetGridSQLWhereClause
' reads that parent row's AcademicYearID and Grouping1 to Grouping4 cells, along with the parent's
' four grouping combo selections, and LoadGrid rebinds the grid with the resulting filter.
' Grouping choices that are display names of user-defined columns are mapped back to their system
' column names, using the names fetched by GetUserDefinedFieldNames, so that method must run
' first. Closing the form by any route re-enables the parent form.
Imports System.ComponentModel
''' <summary>
''' The display names below are the form's only state. Everything else is read from the L3VAAnalysis
''' form each time a filter is built, so the detail rows follow the parent's current selection.
''' </summary>
Public Class L3VAAnalysis_Details
    ''' <summary>
    ''' Display names set up for the first group of Enrolment and Student user-defined columns,
    ''' filled by GetUserDefinedFieldNames. They hold names, not values, so the Number and Date
    ''' entries are strings too, and they stay empty until loaded.
    ''' </summary>
    Private EnrolmentUserDefinedString1 As String = ""
    Private EnrolmentUserDefinedString2 As String = ""
    Private EnrolmentUserDefinedString3 As String = ""
    Private EnrolmentUserDefinedString4 As String = ""
    Private EnrolmentUserDefinedNumber As String = ""
    Private EnrolmentUserDefinedDate As String = ""
    Private StudentUserDefinedString1 As String = ""
    Private StudentUserDefinedString2 As String = ""
    Private StudentUserDefinedString3 As String = ""
    Private StudentUserDefinedString4 As String = ""
    Private StudentUserDefinedNumber As String = ""
    Private StudentUserDefinedDate As String = ""

    ''' <summary>
    ''' Display names for the further Enrolment, Student and Course user-defined columns in the
    ''' vL3VAStudent view. They are loaded and matched the same way as the first group.
    ''' </summary>
    Private EnrolmentUserDefinedString5 As String = ""
    Private EnrolmentUserDefinedString6 As String = ""
    Private EnrolmentUserDefinedString7 As String = ""
    Private EnrolmentUserDefinedString8 As String = ""
    Private EnrolmentUserDefinedNumber2 As String = ""
    Private StudentUserDefinedString5 As String = ""
    Private StudentUserDefinedString6 As String = ""
    Private StudentUserDefinedString7 As String = ""
    Private StudentUserDefinedString8 As String = ""
    Private StudentUserDefinedNumber2 As String = ""
    Private CourseUserDefinedString1 As String = ""
    Private CourseUserDefinedString2 As String = ""
    Private CourseUserDefinedString3 As String = ""
    Private CourseUserDefinedString4 As String = ""

    Private Sub L3VAAnalysis_Details_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' The wait cursor covers the 26 name lookups and the grid bind. Finally restores it
            ' even when either step throws.
            Cursor.Current = Cursors.WaitCursor


            ' This must run before the filter is built. The mapping in GetGridSQLWhereClause
            ' compares combo text against these names, and while they are still empty a
            ' user-defined grouping would be sent as its display name instead of a column name.
            Call GetUserDefinedFieldNames()

            Call LoadGrid(GetGridSQLWhereClause)


        Catch ex As Exception
            ' Any failure, including a database error, is reported to the user, and the form stays
            ' open with whatever grid state it had.
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        Finally
            Cursor.Current = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' Sets up the grid control for the vL3VAStudent view and rebinds it with the given filter.
    ''' Every property is set again on each call, so Back and Next can call it as often as needed;
    ''' only WhereClause differs from call to call.
    ''' </summary>
    Private Sub LoadGrid(SQLWhereClause As String)
        'to call datagrid
        Dim cols As New DataSourceColumnSpecification
        ExtendedDataGridView1.DataSource = "vL3VAStudent"
        ExtendedDataGridView1.ParentGridForm = Me
        ExtendedDataGridView1.ColumnArrayList = cols.vL3VAStudent_AnalysisColumnList
        ExtendedDataGridView1.ColorCells = True
        ExtendedDataGridView1.ShowFooter = True
        ExtendedDataGridView1.BorderStyle = BorderStyle.None
        ' Keeps the first six columns of the analysis column list in view during horizontal
        ' scrolling.
        ExtendedDataGridView1.FrozenColumns = 6
        ExtendedDataGridView1.WhereClause = SQLWhereClause
        ' BindGrid comes last so that it uses every setting above, the filter included.
        ExtendedDataGridView1.BindGrid()
    End Sub

    ''' <summary>
    ''' Builds the SQL filter for the detail grid from the parent form's current row. The result
    ''' always starts with the AcademicYearID test. It then adds one AND term for each grouping
    ''' combo that has a selection, using that grouping's column and the row's matching GroupingN
    ''' cell.
    ''' </summary>
    Private Function GetGridSQLWhereClause() As String


        Dim SelectedRecordID As Integer = L3VAAnalysis.ExtendedDataGridView1.SelectedRecordID
        ' Position of the selected row on the parent grid; the GroupingN and AcademicYearID cells
        ' below are read from this row.
        Dim SelectedRowIndex As Integer = L3VAAnalysis.ExtendedDataGridView1.SelectedRowIndex

        ' Holds the text of each parent grouping combo, or an empty string when nothing is
        ' selected, so the mapping loop always has four entries.
        Dim cboGrouping1String As String = ""
        Dim cboGrouping2String As String = ""
        Dim cboGrouping3String As String = ""
        Dim cboGrouping4String As String = ""

        If Not IsNothing(L3VAAnalysis.cboGrouping1.SelectedItem) Then
            cboGrouping1String = L3VAAnalysis.cboGrouping1.SelectedItem.ToString
        End If

        If Not IsNothing(L3VAAnalysis.cboGrouping2.SelectedItem) Then
            cboGrouping2String = L3VAAnalysis.cboGrouping2.SelectedItem.ToString
        Else
            cboGrouping2String = ""
        End If

        If Not IsNothing(L3VAAnalysis.cboGrouping3.SelectedItem) Then
            cboGrouping3String = L3VAAnalysis.cboGrouping3.SelectedItem.ToString
        Else
            cboGrouping3String = ""
        End If

        If Not IsNothing(L3VAAnalysis.cboGrouping4.SelectedItem) Then
            cboGrouping4String = L3VAAnalysis.cboGrouping4.SelectedItem.ToString
        Else
            cboGrouping4String = ""
        End If

        ' The four selections go into one array so they share a single mapping pass. Indexes 0 to
        ' 3 match combos 1 to 4.
        Dim cboAll() As String
        ' ReDim to -1 gives an empty array instead of Nothing, which the LINQ Concat calls below
        ' need as a starting point.
        ReDim cboAll(-1)

        cboAll = cboAll.Concat(New String() {cboGrouping1String}).ToArray
        cboAll = cboAll.Concat(New String() {cboGrouping2String}).ToArray
        cboAll = cboAll.Concat(New String() {cboGrouping3String}).ToArray
        cboAll = cboAll.Concat(New String() {cboGrouping4String}).ToArray

        Dim newcbo As Integer = 0

        ' Replaces each user-defined display name with its system column name. The checks run in
        ' order against the value as already rewritten, so the first match wins. For example, if
        ' StudentUserDefinedString1 and CourseUserDefinedString2 are both named Tutor, Tutor
        ' becomes StudentUserDefinedString1 and no later check matches that text. Text that
        ' matches none of the names, such as Size, is kept as it is.
        For Each Field As String In cboAll
            If Field = StudentUserDefinedString1 Then
                Field = "StudentUserDefinedString1"
            End If
            If Field = StudentUserDefinedString2 Then
                Field = "StudentUserDefinedString2"
            End If
            If Field = StudentUserDefinedString3 Then
                Field = "StudentUserDefinedString3"
            End If
            If Field = StudentUserDefinedString4 Then
                Field = "StudentUserDefinedString4"
            End If
            If Field = StudentUserDefinedNumber Then
                Field = "StudentUserDefinedNumber"
            End If
            If Field = StudentUserDefinedDate Then
                Field = "StudentUserDefinedDate"
            End If
            If Field = EnrolmentUserDefinedString1 Then
                Field = "EnrolmentUserDefinedString1"
            End If
            If Field = EnrolmentUserDefinedString2 Then
                Field = "EnrolmentUserDefinedString2"
            End If
            If Field = EnrolmentUserDefinedString3 Then
                Field = "EnrolmentUserDefinedString3"
            End If
            If Field = EnrolmentUserDefinedString4 Then
                Field = "EnrolmentUserDefinedString4"
            End If
            If Field = EnrolmentUserDefinedNumber Then
                Field = "EnrolmentUserDefinedNumber"
            End If
            If Field = EnrolmentUserDefinedDate Then
                Field = "EnrolmentUserDefinedDate"
            End If
            'Extra vL3VAStudent ones
            If Field = StudentUserDefinedString5 Then
                Field = "StudentUserDefinedString5"
            End If
            If Field = StudentUserDefinedString6 Then
                Field = "StudentUserDefinedString6"
            End If
            If Field = StudentUserDefinedString7 Then
                Field = "StudentUserDefinedString7"
            End If
            If Field = StudentUserDefinedString8 Then
                Field = "StudentUserDefinedString8"
            End If
            If Field = StudentUserDefinedNumber2 Then
                Field = "StudentUserDefinedNumber2"
            End If
            If Field = EnrolmentUserDefinedString5 Then
                Field = "EnrolmentUserDefinedString5"
            End If
            If Field = EnrolmentUserDefinedString6 Then
                Field = "EnrolmentUserDefinedString6"
            End If
            If Field = EnrolmentUserDefinedString7 Then
                Field = "EnrolmentUserDefinedString7"
            End If
            If Field = EnrolmentUserDefinedString8 Then
                Field = "EnrolmentUserDefinedString8"
            End If
            If Field = EnrolmentUserDefinedNumber2 Then
                Field = "EnrolmentUserDefinedNumber2"
            End If
            If Field = CourseUserDefinedString1 Then
                Field = "CourseUserDefinedString1"
            End If
            If Field = CourseUserDefinedString2 Then
                Field = "CourseUserDefinedString2"
            End If
            If Field = CourseUserDefinedString3 Then
                Field = "CourseUserDefinedString3"
            End If
            If Field = CourseUserDefinedString4 Then
                Field = "CourseUserDefinedString4"
            End If
            ' Assigning to Field does not change the array, so the result is written back by
            ' position; newcbo tracks the index alongside the For Each.
            cboAll(newcbo) = Field
            newcbo += 1
        Next

        ' An unselected combo's empty text can still match a user-defined name that is empty and
        ' get rewritten in the loop. So the selection is checked again here, and the mapped value
        ' is used only when the combo has a selection.
        Dim cboGrouping1 As String = ""
        If Not IsNothing(L3VAAnalysis.cboGrouping1.SelectedItem) Then
            cboGrouping1 = cboAll(0).ToString
        End If

        Dim cboGrouping2 As String = ""
        If Not IsNothing(L3VAAnalysis.cboGrouping2.SelectedItem) Then
            cboGrouping2 = cboAll(1).ToString
        End If

        Dim cboGrouping3 As String = ""
        If Not IsNothing(L3VAAnalysis.cboGrouping3.SelectedItem) Then
            cboGrouping3 = cboAll(2).ToString
        End If

        Dim cboGrouping4 As String = ""
        If Not IsNothing(L3VAAnalysis.cboGrouping4.SelectedItem) Then
            cboGrouping4 = cboAll(3).ToString
        End If

        ' These cells hold the group values of the parent's selected row, in the same order as the
        ' combos.
        Dim cboGrouping1ReturnField As String = L3VAAnalysis.ExtendedDataGridView1.SelectedCellValue(SelectedRowIndex, "Grouping1")
        Dim cboGrouping2ReturnField As String = L3VAAnalysis.ExtendedDataGridView1.SelectedCellValue(SelectedRowIndex, "Grouping2")
        Dim cboGrouping3ReturnField As String = L3VAAnalysis.ExtendedDataGridView1.SelectedCellValue(SelectedRowIndex, "Grouping3")
        Dim cboGrouping4ReturnField As String = L3VAAnalysis.ExtendedDataGridView1.SelectedCellValue(SelectedRowIndex, "Grouping4")

        Dim AcademicYearID As String = L3VAAnalysis.ExtendedDataGridView1.SelectedCellValue(SelectedRowIndex, "AcademicYearID")

        ' Single quotes are doubled so that a value such as St Mary's becomes 'St Mary''s' and
        ' stays one SQL string literal. AcademicYearID is always compared as a quoted string.
        Dim WhereClause As String = " AcademicYearID = '" & Replace(AcademicYearID, "'", "''") & "'"

        ' Each grouping adds one term. EthnicGroupID and Size are written unquoted, other columns
        ' as quoted strings, and an empty cell becomes IS NULL. Example: Size and a column named
        ' Tutor are selected, and the row holds AY1, 3 and an empty Tutor cell. The result is
        ' AcademicYearID = 'AY1' AND Size = 3 AND StudentUserDefinedString1 IS NULL.
        If Len(cboGrouping1) > 0 Then
            If cboGrouping1 = "EthnicGroupID" Or cboGrouping1 = "Size" Then
                If Len(cboGrouping1ReturnField) > 0 Then
                    WhereClause += " AND " & cboGrouping1 & " = " & cboGrouping1ReturnField
                Else
                    WhereClause += " AND " & cboGrouping1 & " IS NULL"
                End If
            Else
                If Len(cboGrouping1ReturnField) > 0 Then
                    WhereClause += " AND " & cboGrouping1 & " = " & "'" & Replace(cboGrouping1ReturnField, "'", "''") & "'"
                Else
                    WhereClause += " AND " & cboGrouping1 & " IS NULL"
                End If
            End If
        End If

        ' Same rules as grouping 1, applied to the second combo and the Grouping2 cell. Each term
        ' is independent, so this one is added even when the first combo has no selection.
        If Len(cboGrouping2) > 0 Then
            If cboGrouping2 = "EthnicGroupID" Or cboGrouping2 = "Size" Then
                If Len(cboGrouping2ReturnField) > 0 Then
                    WhereClause += " AND " & cboGrouping2 & " = " & cboGrouping2ReturnField
                Else
                    WhereClause += " AND " & cboGrouping2 & " IS NULL"
                End If
            Else
                If Len(cboGrouping2ReturnField) > 0 Then
                    WhereClause += " AND " & cboGrouping2 & " = " & "'" & Replace(cboGrouping2ReturnField, "'", "''") & "'"
                Else
                    WhereClause += " AND " & cboGrouping2 & " IS NULL"
                End If
            End If
        End If

        ' Same rules again for the third combo and the Grouping3 cell.
        If Len(cboGrouping3) > 0 Then
            If cboGrouping3 = "EthnicGroupID" Or cboGrouping3 = "Size" Then
                If Len(cboGrouping3ReturnField) > 0 Then
                    WhereClause += " AND " & cboGrouping3 & " = " & cboGrouping3ReturnField
                Else
                    WhereClause += " AND " & cboGrouping3 & " IS NULL"
                End If
            Else
                If Len(cboGrouping3ReturnField) > 0 Then
                    WhereClause += " AND " & cboGrouping3 & " = " & "'" & Replace(cboGrouping3ReturnField, "'", "''") & "'"
                Else
                    WhereClause += " AND " & cboGrouping3 & " IS NULL"
                End If
            End If
        End If

        ' Same rules again for the fourth combo and the Grouping4 cell.
        If Len(cboGrouping4) > 0 Then
            If cboGrouping4 = "EthnicGroupID" Or cboGrouping4 = "Size" Then
                If Len(cboGrouping4ReturnField) > 0 Then
                    WhereClause += " AND " & cboGrouping4 & " = " & cboGrouping4ReturnField
                Else
                    WhereClause += " AND " & cboGrouping4 & " IS NULL"
                End If
            Else
                If Len(cboGrouping4ReturnField) > 0 Then
                    WhereClause += " AND " & cboGrouping4 & " = " & "'" & Replace(cboGrouping4ReturnField, "'", "''") & "'"
                Else
                    WhereClause += " AND " & cboGrouping4 & " IS NULL"
                End If
            End If
        End If


        ' The clause starts with a space and has no WHERE keyword; it is passed unchanged to the
        ' grid's WhereClause.
        Return WhereClause

    End Function

    ''' <summary>
    ''' Loads the display name set up for each of the 26 user-defined columns the mapping loop
    ''' knows, with one query per column against UserDefinedFields. Each query is keyed on TableName
    ''' and SystemName. The same SystemName occurs under Enrolment, Student and Course, so the
    ''' TableName test keeps them apart.
    ''' </summary>
    Private Sub GetUserDefinedFieldNames()


        EnrolmentUserDefinedString1 = SQLData.GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName " &
                                                        "FROM UserDefinedFields " &
                                                        "WHERE TableName = 'Enrolment' " &
                                                        "AND SystemName = 'UserDefinedString1'")

        EnrolmentUserDefinedString2 = SQLData.GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName " &
                                                        "FROM UserDefinedFields " &
                                                        "WHERE TableName = 'Enrolment' " &
                                                        "AND SystemName = 'UserDefinedString2'")

        EnrolmentUserDefinedString3 = SQLData.GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName " &
                                                        "FROM UserDefinedFields " &
                                                        "WHERE TableName = 'Enrolment' " &
                                                        "AND SystemName = 'UserDefinedString3'")

        EnrolmentUserDefinedString4 = SQLData.GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName " &
                                                        "FROM UserDefinedFields " &
                                                        "WHERE TableName = 'Enrolment' " &
                                                        "AND SystemName = 'UserDefinedString4'")

        EnrolmentUserDefinedNumber = SQLData.GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName " &
                                                         "FROM UserDefinedFields " &
                                                         "WHERE TableName = 'Enrolment' " &
                                                         "AND SystemName = 'UserDefinedNumber'")

        EnrolmentUserDefinedDate = SQLData.GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName " &
                                                       "FROM UserDefinedFields " &
                                                       "WHERE TableName = 'Enrolment' " &
                                                       "AND SystemName = 'UserDefinedDate'")


        StudentUserDefinedString1 = SQLData.GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName " &
                                                        "FROM UserDefinedFields " &
                                                        "WHERE TableName = 'Student' " &
                                                        "AND SystemName = 'UserDefinedString1'")

        StudentUserDefinedString2 = SQLData.GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName " &
                                                        "FROM UserDefinedFields " &
                                                        "WHERE TableName = 'Student' " &
                                                        "AND SystemName = 'UserDefinedString2'")

        StudentUserDefinedString3 = SQLData.GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName " &
                                                        "FROM UserDefinedFields " &
                                                        "WHERE TableName = 'Student' " &
                                                        "AND SystemName = 'UserDefinedString3'")

        StudentUserDefinedString4 = SQLData.GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName " &
                                                        "FROM UserDefinedFields " &
                                                        "WHERE TableName = 'Student' " &
                                                        "AND SystemName = 'UserDefinedString4'")

        StudentUserDefinedNumber = SQLData.GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName " &
                                                        "FROM UserDefinedFields " &
                                                        "WHERE TableName = 'Student' " &
                                                        "AND SystemName = 'UserDefinedNumber'")

        StudentUserDefinedDate = SQLData.GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName " &
                                                       "FROM UserDefinedFields " &
                                                       "WHERE TableName = 'Student' " &
                                                       "AND SystemName = 'UserDefinedDate'")

        ' Second group, matching the fields declared after the first block.
        EnrolmentUserDefinedString5 = SQLData.GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName " &
                                                        "FROM UserDefinedFields " &
                                                        "WHERE TableName = 'Enrolment' " &
                                                        "AND SystemName = 'UserDefinedString5'")

        EnrolmentUserDefinedString6 = SQLData.GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName " &
                                                        "FROM UserDefinedFields " &
                                                        "WHERE TableName = 'Enrolment' " &
                                                        "AND SystemName = 'UserDefinedString6'")

        EnrolmentUserDefinedString7 = SQLData.GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName " &
                                                        "FROM UserDefinedFields " &
                                                        "WHERE TableName = 'Enrolment' " &
                                                        "AND SystemName = 'UserDefinedString7'")

        EnrolmentUserDefinedString8 = SQLData.GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName " &
                                                        "FROM UserDefinedFields " &
                                                        "WHERE TableName = 'Enrolment' " &
                                                        "AND SystemName = 'UserDefinedString8'")

        EnrolmentUserDefinedNumber2 = SQLData.GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName " &
                                                        "FROM UserDefinedFields " &
                                                        "WHERE TableName = 'Enrolment' " &
                                                        "AND SystemName = 'UserDefinedNumber2'")

        StudentUserDefinedString5 = SQLData.GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName " &
                                                        "FROM UserDefinedFields " &
                                                        "WHERE TableName = 'Student' " &
                                                        "AND SystemName = 'UserDefinedString5'")

        StudentUserDefinedString6 = SQLData.GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName " &
                                                        "FROM UserDefinedFields " &
                                                        "WHERE TableName = 'Student' " &
                                                        "AND SystemName = 'UserDefinedString6'")

        StudentUserDefinedString7 = SQLData.GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName " &
                                                        "FROM UserDefinedFields " &
                                                        "WHERE TableName = 'Student' " &
                                                        "AND SystemName = 'UserDefinedString7'")

        StudentUserDefinedString8 = SQLData.GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName " &
                                                        "FROM UserDefinedFields " &
                                                        "WHERE TableName = 'Student' " &
                                                        "AND SystemName = 'UserDefinedString8'")

        StudentUserDefinedNumber2 = SQLData.GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName " &
                                                        "FROM UserDefinedFields " &
                                                        "WHERE TableName = 'Student' " &
                                                        "AND SystemName = 'UserDefinedNumber2'")

        CourseUserDefinedString1 = SQLData.GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName " &
                                                        "FROM UserDefinedFields " &
                                                        "WHERE TableName = 'Course' " &
                                                        "AND SystemName = 'UserDefinedString1'")

        CourseUserDefinedString2 = SQLData.GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName " &
                                                        "FROM UserDefinedFields " &
                                                        "WHERE TableName = 'Course' " &
                                                        "AND SystemName = 'UserDefinedString2'")

        CourseUserDefinedString3 = SQLData.GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName " &
                                                        "FROM UserDefinedFields " &
                                                        "WHERE TableName = 'Course' " &
                                                        "AND SystemName = 'UserDefinedString3'")

        CourseUserDefinedString4 = SQLData.GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName " &
                                                        "FROM UserDefinedFields " &
                                                        "WHERE TableName = 'Course' " &
                                                        "AND SystemName = 'UserDefinedString4'")

    End Sub


    ''' <summary>
    ''' Moves the parent grid's selection back one record and rebuilds the filter from the newly
    ''' selected row, so the detail grid follows the parent without reopening the form.
    ''' </summary>
    Private Sub btnBack_Click(sender As Object, e As EventArgs) Handles btnBack.Click
        Try

            L3VAAnalysis.ExtendedDataGridView1.MoveBackRecord(True)
            ' The filter must be built after the move, because it reads the parent's selected row.
            LoadGrid(GetGridSQLWhereClause)

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Same as Back, but steps forward one record.
    ''' </summary>
    Private Sub btnNext_Click(sender As Object, e As EventArgs) Handles btnNext.Click
        Try
            L3VAAnalysis.ExtendedDataGridView1.MoveNextRecord(True)
            LoadGrid(GetGridSQLWhereClause)

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Try

            ' The parent is re-enabled before closing. The Closing handler does the same again,
            ' which changes nothing because Enabled is already True.
            L3VAAnalysis.Enabled = True
            Close()

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Covers every other way the form can close, such as the title bar button, so the parent
    ''' L3VAAnalysis form is re-enabled however this form goes away.
    ''' </summary>
    Private Sub Qualification_Details_Closing(ByVal sender As Object, ByVal e As CancelEventArgs) Handles Me.Closing
        Try
            L3VAAnalysis.Enabled = True
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' While the main window's tab control is on the primary screen, keeps the form's top-left
    ''' corner at least 30 pixels from the left and 45 from the top. For example, a drag to (10,
    ''' 100) is corrected to (30, 100). Setting Location raises Move again, but the corrected point
    ''' passes both tests unchanged, so the correction does not repeat.
    ''' </summary>
    Private Sub Details_Move(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Move
        Try
            If Screen.FromControl(Main.TabControl1).Primary Then
                Dim X As Integer = Me.Location.X
                Dim Y As Integer = Me.Location.Y

                If X < 30 Then
                    X = 30
                End If
                If Y < 45 Then
                    Y = 45
                End If

                Me.Location = New Point(X, Y)
            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

End Class
