' Shows the student rows behind the summary row currently selected on the L3VAAnalysisCA form. On
' load it reads the display names of the user-defined fields. It then builds a WHERE clause from
' the parent's four grouping combo boxes and from the selected row's grouping values and academic
' year, and binds the grid to the vKS5Aim_L2L3CAStudent view with that filter. Back and Next move
' the parent grid's selection and rebuild the filter, so this form relies on the parent's grid and
' combos staying populated while it is open. Closing the form, by any path, re-enables the parent
' form.
Imports System.ComponentModel

Public Class L3VAAnalysisCA_Details

    ''' <summary>
    ''' Display names of the user-defined columns, filled by GetUserDefinedFieldNames.
    ''' GetGridSQLWhereClause compares combo text against them to turn a display name back into the
    ''' column's system name, so they must be loaded before any filter is built.
    ''' </summary>
    Dim EnrolmentUserDefinedString1 As String = ""
    Dim EnrolmentUserDefinedString2 As String = ""
    Dim EnrolmentUserDefinedString3 As String = ""
    Dim EnrolmentUserDefinedString4 As String = ""
    Dim EnrolmentUserDefinedNumber As String = ""
    Dim EnrolmentUserDefinedDate As String = ""
    Dim StudentUserDefinedString1 As String = ""
    Dim StudentUserDefinedString2 As String = ""
    Dim StudentUserDefinedString3 As String = ""
    Dim StudentUserDefinedString4 As String = ""
    Dim StudentUserDefinedNumber As String = ""
    Dim StudentUserDefinedDate As String = ""

    ''' <summary>
    ''' Second block of display names, covering the later Enrolment and Student slots and the four
    ''' Course strings; it is used the same way as the first block.
    ''' </summary>
    Dim EnrolmentUserDefinedString5 As String = ""
    Dim EnrolmentUserDefinedString6 As String = ""
    Dim EnrolmentUserDefinedString7 As String = ""
    Dim EnrolmentUserDefinedString8 As String = ""
    Dim EnrolmentUserDefinedNumber2 As String = ""
    Dim StudentUserDefinedString5 As String = ""
    Dim StudentUserDefinedString6 As String = ""
    Dim StudentUserDefinedString7 As String = ""
    Dim StudentUserDefinedString8 As String = ""
    Dim StudentUserDefinedNumber2 As String = ""
    Dim CourseUserDefinedString1 As String = ""
    Dim CourseUserDefinedString2 As String = ""
    Dim CourseUserDefinedString3 As String = ""
    Dim CourseUserDefinedString4 As String = ""

    ''' <summary>
    ''' The names are loaded before the filter is built because the name mapping in
    ''' GetGridSQLWhereClause compares against these fields. Any failure is shown in ErrMsgbox, and
    ''' the Finally block always restores the cursor.
    ''' </summary>
    Private Sub L3VAAnalysisCA_Details_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try

            Cursor.Current = Cursors.WaitCursor

            Call GetUserDefinedFieldNames()
            Call LoadGrid(GetGridSQLWhereClause())

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Each call reconfigures and rebinds the grid from scratch with the given filter. This runs
    ''' once on load and again after every Back or Next, so only the WhereClause changes between
    ''' calls.
    ''' </summary>
    Private Sub LoadGrid(ByVal SQLWhereClause As String)

        Dim SelectedColumnSet As New DataSourceColumnSpecification

        ' The data source is a view name, not a data object. The grid queries it with WhereClause
        ' when BindGrid runs, so every property must be set before that call.
        ExtendedDataGridView1.DataSource = "vKS5Aim_L2L3CAStudent"
        ExtendedDataGridView1.ParentGridForm = Me
        ExtendedDataGridView1.ColumnArrayList = SelectedColumnSet.vKS5Aim_L2L3CAStudentColumnList
        ExtendedDataGridView1.ColorCells = True
        ExtendedDataGridView1.ShowFooter = True
        ExtendedDataGridView1.BorderStyle = BorderStyle.None
        ExtendedDataGridView1.WhereClause = SQLWhereClause

        ExtendedDataGridView1.BindGrid()

    End Sub
    ''' <summary>
    ''' Builds the filter for the selected parent row. It always starts with an AcademicYearID
    ''' condition and adds one AND term per grouping combo that has a selection. For example, year
    ''' "A1", combo 1 "Size" with cell value "12", and combo 2 a text column "Col" with an empty
    ''' cell give " AcademicYearID = 'A1' AND Size = 12 AND Col IS NULL". The result has no leading
    ''' WHERE keyword.
    ''' </summary>
    Private Function GetGridSQLWhereClause() As String


        Dim SelectedRecordID As Integer
        Dim SelectedRowIndex As Integer
        Dim GroupingString1 As String = ""
        Dim GroupingString2 As String = ""
        Dim GroupingString3 As String = ""
        Dim GroupingString4 As String = ""

        SelectedRecordID = L3VAAnalysisCA.ExtendedDataGridView1.SelectedRecordID
        ' The row index, not the record ID, is what the SelectedCellValue calls below use to read
        ' the group values of the parent's current row.
        SelectedRowIndex = L3VAAnalysisCA.ExtendedDataGridView1.SelectedRowIndex

        ' No Else is needed here because GroupingString1 already starts as an empty string, so all
        ' four strings end up either the combo text or empty.
        If Not IsNothing(L3VAAnalysisCA.cboGrouping1.SelectedItem) Then GroupingString1 = L3VAAnalysisCA.cboGrouping1.SelectedItem.ToString
        If Not IsNothing(L3VAAnalysisCA.cboGrouping2.SelectedItem) Then
            GroupingString2 = L3VAAnalysisCA.cboGrouping2.SelectedItem.ToString
        Else
            GroupingString2 = ""
        End If
        If Not IsNothing(L3VAAnalysisCA.cboGrouping3.SelectedItem) Then
            GroupingString3 = L3VAAnalysisCA.cboGrouping3.SelectedItem.ToString
        Else
            GroupingString3 = ""
        End If
        If Not IsNothing(L3VAAnalysisCA.cboGrouping4.SelectedItem) Then
            GroupingString4 = L3VAAnalysisCA.cboGrouping4.SelectedItem.ToString
        Else
            GroupingString4 = ""
        End If

        ' Starts from a zero-length array and appends the four strings in combo order, so index 0
        ' to 3 lines up with combos 1 to 4 and with the Grouping1 to Grouping4 cell columns read
        ' later.
        Dim GroupingArray(-1) As String
        GroupingArray = GroupingArray.Concat(New String() {GroupingString1}).ToArray
        GroupingArray = GroupingArray.Concat(New String() {GroupingString2}).ToArray
        GroupingArray = GroupingArray.Concat(New String() {GroupingString3}).ToArray
        GroupingArray = GroupingArray.Concat(New String() {GroupingString4}).ToArray

        Dim i As Integer = 0
        ' The loop variable is a copy, so the mapped name is written back through the counter i.
        ' The checks run one after another, so when two fields share a display name the last
        ' matching check wins. Text that matches no display name, such as a built-in column name,
        ' passes through unchanged. For example, if StudentUserDefinedString1 is named "Campus",
        ' the combo text "Campus" becomes the column name "StudentUserDefinedString1".
        For Each Grouping As String In GroupingArray
            If Grouping = StudentUserDefinedString1 Then Grouping = "StudentUserDefinedString1"
            If Grouping = StudentUserDefinedString2 Then Grouping = "StudentUserDefinedString2"
            If Grouping = StudentUserDefinedString3 Then Grouping = "StudentUserDefinedString3"
            If Grouping = StudentUserDefinedString4 Then Grouping = "StudentUserDefinedString4"
            If Grouping = StudentUserDefinedNumber Then Grouping = "StudentUserDefinedNumber"
            If Grouping = StudentUserDefinedDate Then Grouping = "StudentUserDefinedDate"
            If Grouping = EnrolmentUserDefinedString1 Then Grouping = "EnrolmentUserDefinedString1"
            If Grouping = EnrolmentUserDefinedString2 Then Grouping = "EnrolmentUserDefinedString2"
            If Grouping = EnrolmentUserDefinedString3 Then Grouping = "EnrolmentUserDefinedString3"
            If Grouping = EnrolmentUserDefinedString4 Then Grouping = "EnrolmentUserDefinedString4"
            If Grouping = EnrolmentUserDefinedNumber Then Grouping = "EnrolmentUserDefinedNumber"
            If Grouping = EnrolmentUserDefinedDate Then Grouping = "EnrolmentUserDefinedDate"
            If Grouping = StudentUserDefinedString5 Then Grouping = "StudentUserDefinedString5"
            If Grouping = StudentUserDefinedString6 Then Grouping = "StudentUserDefinedString6"
            If Grouping = StudentUserDefinedString7 Then Grouping = "StudentUserDefinedString7"
            If Grouping = StudentUserDefinedString8 Then Grouping = "StudentUserDefinedString8"
            If Grouping = StudentUserDefinedNumber2 Then Grouping = "StudentUserDefinedNumber2"
            If Grouping = EnrolmentUserDefinedString5 Then Grouping = "EnrolmentUserDefinedString5"
            If Grouping = EnrolmentUserDefinedString6 Then Grouping = "EnrolmentUserDefinedString6"
            If Grouping = EnrolmentUserDefinedString7 Then Grouping = "EnrolmentUserDefinedString7"
            If Grouping = EnrolmentUserDefinedString8 Then Grouping = "EnrolmentUserDefinedString8"
            If Grouping = EnrolmentUserDefinedNumber2 Then Grouping = "EnrolmentUserDefinedNumber2"
            If Grouping = CourseUserDefinedString1 Then Grouping = "CourseUserDefinedString1"
            If Grouping = CourseUserDefinedString2 Then Grouping = "CourseUserDefinedString2"
            If Grouping = CourseUserDefinedString3 Then Grouping = "CourseUserDefinedString3"
            If Grouping = CourseUserDefinedString4 Then Grouping = "CourseUserDefinedString4"
            GroupingArray(i) = Grouping
            i = i + 1
        Next

        ' A mapped value is taken only when its combo has a selection. An unselected combo
        ' therefore adds no term, even if its empty string was rewritten by the mapping above.
        Dim Grouping1 As String = ""
        If Not IsNothing(L3VAAnalysisCA.cboGrouping1.SelectedItem) Then
            Grouping1 = GroupingArray(0).ToString
        End If

        Dim Grouping2 As String = ""
        If Not IsNothing(L3VAAnalysisCA.cboGrouping2.SelectedItem) Then
            Grouping2 = GroupingArray(1).ToString
        End If

        Dim Grouping3 As String = ""
        If Not IsNothing(L3VAAnalysisCA.cboGrouping3.SelectedItem) Then
            Grouping3 = GroupingArray(2).ToString
        End If

        Dim Grouping4 As String = ""
        If Not IsNothing(L3VAAnalysisCA.cboGrouping4.SelectedItem) Then
            Grouping4 = GroupingArray(3).ToString
        End If

        ' These are the values of the selected summary row in the parent grid. Each GroupingN cell
        ' holds the group value for the column chosen in comboN, and that value is matched against
        ' the detail rows.
        Dim GroupingValue1 As String = L3VAAnalysisCA.ExtendedDataGridView1.SelectedCellValue(SelectedRowIndex, "Grouping1")
        Dim GroupingValue2 As String = L3VAAnalysisCA.ExtendedDataGridView1.SelectedCellValue(SelectedRowIndex, "Grouping2")
        Dim GroupingValue3 As String = L3VAAnalysisCA.ExtendedDataGridView1.SelectedCellValue(SelectedRowIndex, "Grouping3")
        Dim GroupingValue4 As String = L3VAAnalysisCA.ExtendedDataGridView1.SelectedCellValue(SelectedRowIndex, "Grouping4")
        Dim AcademicYearID As String = L3VAAnalysisCA.ExtendedDataGridView1.SelectedCellValue(SelectedRowIndex, "AcademicYearID")

        ' The function name serves as the result variable, and later blocks append to it. Single
        ' quotes in the year are doubled so the value stays inside its SQL string literal.
        GetGridSQLWhereClause = " AcademicYearID = '" & Replace(AcademicYearID, "'", "''") & "'"

        ' EthnicGroupID and Size are compared as unquoted numbers, and every other column as a
        ' quoted string with its quotes doubled. An empty cell value becomes IS NULL, so a summary
        ' row with a blank group matches the detail rows whose column is null. The column name is
        ' inserted exactly as mapped from the combo text.
        If Len(Grouping1) > 0 Then
            If Grouping1 = "EthnicGroupID" Or Grouping1 = "Size" Then 'These are numeric fields
                If Len(GroupingValue1) > 0 Then
                    GetGridSQLWhereClause += " AND " & Grouping1 & " = " & GroupingValue1
                Else
                    GetGridSQLWhereClause += " AND " & Grouping1 & " IS NULL"
                End If
            Else
                If Len(GroupingValue1) > 0 Then
                    GetGridSQLWhereClause += " AND " & Grouping1 & " = '" & Replace(GroupingValue1, "'", "''") & "'"
                Else
                    GetGridSQLWhereClause += " AND " & Grouping1 & " IS NULL"
                End If
            End If
        End If

        ' The second grouping follows the same numeric, quoted-string and IS NULL rules as the
        ' first, using GroupingValue2.
        If Len(Grouping2) > 0 Then
            If Grouping2 = "EthnicGroupID" Or Grouping2 = "Size" Then 'These are numeric fields
                If Len(GroupingValue2) > 0 Then
                    GetGridSQLWhereClause += " AND " & Grouping2 & " = " & GroupingValue2
                Else
                    GetGridSQLWhereClause += " AND " & Grouping2 & " IS NULL"
                End If
            Else
                If Len(GroupingValue2) > 0 Then
                    GetGridSQLWhereClause += " AND " & Grouping2 & " = '" & Replace(GroupingValue2, "'", "''") & "'"
                Else
                    GetGridSQLWhereClause += " AND " & Grouping2 & " IS NULL"
                End If
            End If
        End If

        ' The third grouping uses the same rules with GroupingValue3, so any term can be omitted
        ' on its own when its combo is empty.
        If Len(Grouping3) > 0 Then
            If Grouping3 = "EthnicGroupID" Or Grouping3 = "Size" Then 'These are numeric fields
                If Len(GroupingValue3) > 0 Then
                    GetGridSQLWhereClause += " AND " & Grouping3 & " = " & GroupingValue3
                Else
                    GetGridSQLWhereClause += " AND " & Grouping3 & " IS NULL"
                End If
            Else
                If Len(GroupingValue3) > 0 Then
                    GetGridSQLWhereClause += " AND " & Grouping3 & " = '" & Replace(GroupingValue3, "'", "''") & "'"
                Else
                    GetGridSQLWhereClause += " AND " & Grouping3 & " IS NULL"
                End If
            End If
        End If

        ' The fourth grouping uses the same rules with GroupingValue4 and appends the last AND
        ' term, if there is one.
        If Len(Grouping4) > 0 Then
            If Grouping4 = "EthnicGroupID" Or Grouping4 = "Size" Then 'These are numeric fields
                If Len(GroupingValue4) > 0 Then
                    GetGridSQLWhereClause += " AND " & Grouping4 & " = " & GroupingValue4
                Else
                    GetGridSQLWhereClause += " AND " & Grouping4 & " IS NULL"
                End If
            Else
                If Len(GroupingValue4) > 0 Then
                    GetGridSQLWhereClause += " AND " & Grouping4 & " = '" & Replace(GroupingValue4, "'", "''") & "'"
                Else
                    GetGridSQLWhereClause += " AND " & Grouping4 & " IS NULL"
                End If
            End If
        End If

    End Function
    ''' <summary>
    ''' Runs one query per slot, 26 in all, to read each user-defined column's display name by table
    ''' (Enrolment, Student or Course) and system name. Each result lands in the field of the same
    ''' name, which the name mapping in GetGridSQLWhereClause relies on.
    ''' </summary>
    Private Sub GetUserDefinedFieldNames()

        EnrolmentUserDefinedString1 = SQLData.GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName FROM UserDefinedFields WHERE TableName = 'Enrolment' AND SystemName = 'UserDefinedString1'")
        EnrolmentUserDefinedString2 = SQLData.GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName FROM UserDefinedFields WHERE TableName = 'Enrolment' AND SystemName = 'UserDefinedString2'")
        EnrolmentUserDefinedString3 = SQLData.GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName FROM UserDefinedFields WHERE TableName = 'Enrolment' AND SystemName = 'UserDefinedString3'")
        EnrolmentUserDefinedString4 = SQLData.GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName FROM UserDefinedFields WHERE TableName = 'Enrolment' AND SystemName = 'UserDefinedString4'")
        EnrolmentUserDefinedNumber = SQLData.GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName FROM UserDefinedFields WHERE TableName = 'Enrolment' AND SystemName = 'UserDefinedNumber'")
        EnrolmentUserDefinedDate = SQLData.GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName FROM UserDefinedFields WHERE TableName = 'Enrolment' AND SystemName = 'UserDefinedDate'")
        StudentUserDefinedString1 = SQLData.GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName FROM UserDefinedFields WHERE TableName = 'Student' AND SystemName = 'UserDefinedString1'")
        StudentUserDefinedString2 = SQLData.GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName FROM UserDefinedFields WHERE TableName = 'Student' AND SystemName = 'UserDefinedString2'")
        StudentUserDefinedString3 = SQLData.GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName FROM UserDefinedFields WHERE TableName = 'Student' AND SystemName = 'UserDefinedString3'")
        StudentUserDefinedString4 = SQLData.GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName FROM UserDefinedFields WHERE TableName = 'Student' AND SystemName = 'UserDefinedString4'")
        StudentUserDefinedNumber = SQLData.GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName FROM UserDefinedFields WHERE TableName = 'Student' AND SystemName = 'UserDefinedNumber'")
        StudentUserDefinedDate = SQLData.GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName FROM UserDefinedFields WHERE TableName = 'Student' AND SystemName = 'UserDefinedDate'")


        EnrolmentUserDefinedString5 = SQLData.GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName FROM UserDefinedFields WHERE TableName = 'Enrolment' AND SystemName = 'UserDefinedString5'")
        EnrolmentUserDefinedString6 = SQLData.GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName FROM UserDefinedFields WHERE TableName = 'Enrolment' AND SystemName = 'UserDefinedString6'")
        EnrolmentUserDefinedString7 = SQLData.GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName FROM UserDefinedFields WHERE TableName = 'Enrolment' AND SystemName = 'UserDefinedString7'")
        EnrolmentUserDefinedString8 = SQLData.GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName FROM UserDefinedFields WHERE TableName = 'Enrolment' AND SystemName = 'UserDefinedString8'")
        EnrolmentUserDefinedNumber2 = SQLData.GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName FROM UserDefinedFields WHERE TableName = 'Enrolment' AND SystemName = 'UserDefinedNumber2'")
        StudentUserDefinedString5 = SQLData.GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName FROM UserDefinedFields WHERE TableName = 'Student' AND SystemName = 'UserDefinedString5'")
        StudentUserDefinedString6 = SQLData.GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName FROM UserDefinedFields WHERE TableName = 'Student' AND SystemName = 'UserDefinedString6'")
        StudentUserDefinedString7 = SQLData.GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName FROM UserDefinedFields WHERE TableName = 'Student' AND SystemName = 'UserDefinedString7'")
        StudentUserDefinedString8 = SQLData.GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName FROM UserDefinedFields WHERE TableName = 'Student' AND SystemName = 'UserDefinedString8'")
        StudentUserDefinedNumber2 = SQLData.GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName FROM UserDefinedFields WHERE TableName = 'Student' AND SystemName = 'UserDefinedNumber2'")

        CourseUserDefinedString1 = SQLData.GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName FROM UserDefinedFields WHERE TableName = 'Course' AND SystemName = 'UserDefinedString1'")
        CourseUserDefinedString2 = SQLData.GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName FROM UserDefinedFields WHERE TableName = 'Course' AND SystemName = 'UserDefinedString2'")
        CourseUserDefinedString3 = SQLData.GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName FROM UserDefinedFields WHERE TableName = 'Course' AND SystemName = 'UserDefinedString3'")
        CourseUserDefinedString4 = SQLData.GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName FROM UserDefinedFields WHERE TableName = 'Course' AND SystemName = 'UserDefinedString4'")

    End Sub
    ''' <summary>
    ''' The parent's selection must move first, because GetGridSQLWhereClause reads the parent's
    ''' current row. Rebuilding the filter before the move would reload the same rows.
    ''' </summary>
    Private Sub btnBack_Click(sender As Object, e As EventArgs) Handles btnBack.Click
        Try
            L3VAAnalysisCA.ExtendedDataGridView1.MoveBackRecord(True)
            Call LoadGrid(GetGridSQLWhereClause())
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub
    ''' <summary>
    ''' Same order as Back: the parent grid moves to the next record, and then the filter is rebuilt
    ''' from the newly selected row.
    ''' </summary>
    Private Sub btnNext_Click(sender As Object, e As EventArgs) Handles btnNext.Click
        Try
            L3VAAnalysisCA.ExtendedDataGridView1.MoveNextRecord(True)
            Call LoadGrid(GetGridSQLWhereClause())
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub
    ''' <summary>
    ''' The parent is re-enabled before closing. The Closing handler does the same, so either path
    ''' leaves the parent usable.
    ''' </summary>
    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Try
            L3VAAnalysisCA.Enabled = True
            Me.Close()
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub
    ''' <summary>
    ''' This handles every way the form can close, including the title-bar button, so the parent
    ''' form never stays disabled after this form goes away.
    ''' </summary>
    Private Sub Qualification_Details_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Try
            L3VAAnalysisCA.Enabled = True
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub
    Private Sub Details_Move(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Move

        'Used to ensure form screen location does not go off the screen

        Try

            ' Primary is true when the screen containing Main.TabControl1 is the primary screen,
            ' and the clamp below is applied only in that case.
            Dim DualMonitor As Boolean = Screen.FromControl(Main.TabControl1).Primary
            If DualMonitor = True Then
                Dim ScreenX As Integer = Me.Location.X
                Dim ScreenY As Integer = Me.Location.Y

                ' Keeps the form at least 30 pixels from the left and 45 from the top. For
                ' example, a move to (10, 20) snaps to (30, 45). Setting Location raises Move
                ' again, but the clamped point passes both checks, so nothing changes the second
                ' time.
                If ScreenX < 30 Then ScreenX = 30
                If ScreenY < 45 Then ScreenY = 45

                Location = New Point(ScreenX, ScreenY)

            End If

        Catch ex As Exception

            ErrMsgbox.Show(ex.Message, ex.StackTrace)

        End Try

    End Sub

End Class
