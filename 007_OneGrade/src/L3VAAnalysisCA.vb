''' <summary>
''' Builds a form where up to four grouping fields are chosen in combo boxes and a grid is then
''' filled from a stored procedure grouped by them. The constructor calls PopulateCombos, which
''' reads the display label of each user-defined Enrolment, Student and Course field into the
''' private fields and merges them with fixed column names into one sorted master list shared by all
''' four boxes. Each drop-down rebuilds its box from that list minus the other boxes' choices, so a
''' field cannot be picked twice. The populate button checks the boxes were filled in order.
''' PopulateGrid then turns labels back into field names, passes them as four quoted arguments, and
''' sets header text and hidden columns to match.
''' </summary>
Public Class L3VAAnalysisCA

    ''' <summary>
    ''' Each of these fields holds the display label read from UserDefinedFields for one
    ''' user-defined column. They start empty, are filled once by PopulateCombos, and serve twice:
    ''' as entries in the combo lists and as the lookup PopulateGrid uses to turn a chosen label
    ''' back into its field name.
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
    ''' Second set of Enrolment and Student labels, loaded and mapped the same way as the first set.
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

    ''' <summary>
    ''' Course labels, loaded and mapped the same way as the Enrolment and Student labels.
    ''' </summary>
    Private CourseUserDefinedString1 As String = ""
    Private CourseUserDefinedString2 As String = ""
    Private CourseUserDefinedString3 As String = ""
    Private CourseUserDefinedString4 As String = ""

    ''' <summary>
    ''' Sorted master list of every grouping choice, blanks included. It is built in PopulateCombos
    ''' and read again on every drop-down by Maintaincbolists, so it must be filled before any box
    ''' is opened.
    ''' </summary>
    Private L3VAAnalysisGroupingList As String()

    Public Sub New()
        InitializeComponent()
        ' PopulateCombos needs the combo boxes that InitializeComponent creates, so it runs after
        ' it. A failure is shown in a message box rather than thrown, so the form still opens,
        ' possibly with empty lists.
        Try
            PopulateCombos()
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub btnPopulateGrid_Click(sender As Object, e As EventArgs) Handles btnPopulateGrid.Click
        ' Handles the populate button and only lets PopulateGrid run when the chosen grouping
        ' levels are contiguous from box 1.
        Try
            ' Bit mask of the boxes holding a real choice: box 1 adds 1, box 2 adds 2, box 3 adds
            ' 4, box 4 adds 8.
            Dim GroupingCount As Integer = 0
            'Ensure that no fields have a null value - sometimes occurs after a change
            If cboGrouping1.Text = "" Then cboGrouping1.SelectedItem = Nothing
            ' A box whose text was blanked can still report a SelectedItem, so it is cleared here.
            ' This lets the mask, PopulateGrid, the header list and FieldsToHide all treat it as
            ' unselected.
            If cboGrouping2.Text = "" Then cboGrouping2.SelectedItem = Nothing
            If cboGrouping3.Text = "" Then cboGrouping3.SelectedItem = Nothing
            If cboGrouping4.Text = "" Then cboGrouping4.SelectedItem = Nothing

            'Identify the number of groupings specified - defensive programming to ensure that all groupings are selected in turn and there are no jumps
            If Not IsNothing(cboGrouping1.SelectedItem) Then
                ' Counts a box only when its text still equals its selected item, so text typed
                ' over a choice does not count as a selection.
                If cboGrouping1.Text = cboGrouping1.SelectedItem.ToString Then
                    GroupingCount += 1
                End If
            End If
            If Not IsNothing(cboGrouping2.SelectedItem) Then
                If cboGrouping2.Text = cboGrouping2.SelectedItem.ToString Then
                    GroupingCount += 2
                End If
            End If
            If Not IsNothing(cboGrouping3.SelectedItem) Then
                If cboGrouping3.Text = cboGrouping3.SelectedItem.ToString Then
                    GroupingCount += 4
                End If
            End If
            If Not IsNothing(cboGrouping4.SelectedItem) Then
                If cboGrouping4.Text = cboGrouping4.SelectedItem.ToString Then
                    GroupingCount += 8
                End If
            End If
            ' Only 1, 3, 7 and 15 mean boxes 1..n are filled with no gap. For example, boxes 1 and
            ' 3 give 1 + 4 = 5 and are rejected, while boxes 1 and 2 give 3 and are accepted.
            ' Nothing selected gives 0, which is also rejected.
            If GroupingCount = 1 Or GroupingCount = 3 Or GroupingCount = 7 Or GroupingCount = 15 Then
                PopulateGrid()
            Else
                MsgBox("Please ensure that you select groupings sequentially." & vbCrLf & "e.g. for a 2 level analysis, select grouping levels 1 and 2 only", MsgBoxStyle.Information, GlobalVariables.ApplicationName)
            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the stored procedure command from the four boxes and configures and binds the grid.
    ''' It is only called after the click handler confirmed that boxes 1..n are filled in order.
    ''' </summary>
    Private Sub PopulateGrid()

        'Get the selected values from the dropdowns for the filters
        Dim GroupingString As String = ""
        Dim Grouping1 As String = ""
        Dim Grouping2 As String = ""
        Dim Grouping3 As String = ""
        Dim Grouping4 As String = ""
        ' Grouping1 keeps its empty default when box 1 is unselected, just as the Else branches
        ' set empty strings for the other boxes.
        If Not IsNothing(cboGrouping1.SelectedItem) Then
            Grouping1 = cboGrouping1.SelectedItem.ToString
        End If
        If Not IsNothing(cboGrouping2.SelectedItem) Then
            Grouping2 = cboGrouping2.SelectedItem.ToString
        Else
            Grouping2 = ""
        End If
        If Not IsNothing(cboGrouping3.SelectedItem) Then
            Grouping3 = cboGrouping3.SelectedItem.ToString
        Else
            Grouping3 = ""
        End If
        If Not IsNothing(cboGrouping4.SelectedItem) Then
            Grouping4 = cboGrouping4.SelectedItem.ToString
        Else
            Grouping4 = ""
        End If

        'change user defined field names
        Dim GroupingArray() As String = {}
        ' Four slots in box order, so index 0..3 always matches grouping level 1..4, even when
        ' later levels are empty.
        GroupingArray = GroupingArray.Concat({Grouping1}).ToArray
        GroupingArray = GroupingArray.Concat({Grouping2}).ToArray
        GroupingArray = GroupingArray.Concat({Grouping3}).ToArray
        GroupingArray = GroupingArray.Concat({Grouping4}).ToArray
        Dim iCount As Integer = 0

        ' Replaces a user-defined display label with the name of the field it belongs to. For
        ' example, if the label loaded for StudentUserDefinedString1 is House, choosing House
        ' sends StudentUserDefinedString1. Fixed names such as Gender match no label and pass
        ' through unchanged.
        For Each GroupingField In GroupingArray
            If GroupingField = StudentUserDefinedString1 Then GroupingField = "StudentUserDefinedString1"
            If GroupingField = StudentUserDefinedString2 Then GroupingField = "StudentUserDefinedString2"
            If GroupingField = StudentUserDefinedString3 Then GroupingField = "StudentUserDefinedString3"
            If GroupingField = StudentUserDefinedString4 Then GroupingField = "StudentUserDefinedString4"
            If GroupingField = StudentUserDefinedNumber Then GroupingField = "StudentUserDefinedNumber"
            If GroupingField = StudentUserDefinedDate Then GroupingField = "StudentUserDefinedDate"
            If GroupingField = EnrolmentUserDefinedString1 Then GroupingField = "EnrolmentUserDefinedString1"
            If GroupingField = EnrolmentUserDefinedString2 Then GroupingField = "EnrolmentUserDefinedString2"
            If GroupingField = EnrolmentUserDefinedString3 Then GroupingField = "EnrolmentUserDefinedString3"
            If GroupingField = EnrolmentUserDefinedString4 Then GroupingField = "EnrolmentUserDefinedString4"
            If GroupingField = EnrolmentUserDefinedNumber Then GroupingField = "EnrolmentUserDefinedNumber"
            If GroupingField = EnrolmentUserDefinedDate Then GroupingField = "EnrolmentUserDefinedDate"

            If GroupingField = StudentUserDefinedString5 Then GroupingField = "StudentUserDefinedString5"
            If GroupingField = StudentUserDefinedString6 Then GroupingField = "StudentUserDefinedString6"
            If GroupingField = StudentUserDefinedString7 Then GroupingField = "StudentUserDefinedString7"
            If GroupingField = StudentUserDefinedString8 Then GroupingField = "StudentUserDefinedString8"
            If GroupingField = StudentUserDefinedNumber2 Then GroupingField = "StudentUserDefinedNumber2"
            If GroupingField = EnrolmentUserDefinedString5 Then GroupingField = "EnrolmentUserDefinedString5"
            If GroupingField = EnrolmentUserDefinedString6 Then GroupingField = "EnrolmentUserDefinedString6"
            If GroupingField = EnrolmentUserDefinedString7 Then GroupingField = "EnrolmentUserDefinedString7"
            If GroupingField = EnrolmentUserDefinedString8 Then GroupingField = "EnrolmentUserDefinedString8"
            If GroupingField = EnrolmentUserDefinedNumber2 Then GroupingField = "EnrolmentUserDefinedNumber2"
            If GroupingField = CourseUserDefinedString1 Then GroupingField = "CourseUserDefinedString1"
            If GroupingField = CourseUserDefinedString2 Then GroupingField = "CourseUserDefinedString2"
            If GroupingField = CourseUserDefinedString3 Then GroupingField = "CourseUserDefinedString3"
            If GroupingField = CourseUserDefinedString4 Then GroupingField = "CourseUserDefinedString4"
            ' The loop variable is a copy, so the result is written back by index. Single quotes
            ' are doubled because each value is later wrapped in single quotes in the command
            ' text; for example, O'Neill becomes O''Neill.
            GroupingArray(iCount) = GroupingField.Replace("'", "''")
            iCount += 1
        Next

        ' Unselected levels are written as an empty quoted argument based on the combo box, not
        ' the array, so the procedure always gets four arguments. For example, Gender and
        ' Ethnicity give 'Gender','Ethnicity','',''.
        If Not IsNothing(cboGrouping1.SelectedItem) Then
            GroupingString = "'" & GroupingArray(0) & "'"
        End If
        If Not IsNothing(cboGrouping2.SelectedItem) Then
            GroupingString = GroupingString & ",'" & GroupingArray(1) & "'"
        Else
            GroupingString = GroupingString & ",''"
        End If
        If Not IsNothing(cboGrouping3.SelectedItem) Then
            GroupingString = GroupingString & ",'" & GroupingArray(2) & "'"
        Else
            GroupingString = GroupingString & ",''"
        End If
        If Not IsNothing(cboGrouping4.SelectedItem) Then
            GroupingString = GroupingString & ",'" & GroupingArray(3) & "'"
        Else
            GroupingString = GroupingString & ",''"
        End If

        Dim Cols As New DataSourceColumnSpecification
        ' The grid is given the procedure name followed by the argument list as one command
        ' string.
        ExtendedDataGridView1.DataSource = "sp_KS5Aim_L2L3CAStudent_Grouping " & GroupingString
        ExtendedDataGridView1.DataSourceType = "Stored Procedure"
        ' Sorts by academic year newest first, then by each grouping column in level order.
        ExtendedDataGridView1.DefaultSortOrder = "AcademicYearID DESC, Grouping1 ASC, Grouping2 ASC, Grouping3 ASC, Grouping4 ASC"

        ExtendedDataGridView1.DetailsForm = "L3VAAnalysisCA_Details"
        ExtendedDataGridView1.ParentGridForm = Me
        ' Column definitions for this procedure's result set come from
        ' DataSourceColumnSpecification.
        ExtendedDataGridView1.ColumnArrayList = Cols.KS5Aim_L2L3CAStudent_SPGroupingColumnList
        ExtendedDataGridView1.ShowFooter = True
        ExtendedDataGridView1.BorderStyle = BorderStyle.None
        ExtendedDataGridView1.ColorCells = True
        ' Header text and hidden columns are both derived from the current box selections. If the
        ' boxes change, the grid must be repopulated to keep them in step.
        ExtendedDataGridView1.ReplacementHeaderTextColumnArrayList = ColumnHeaderReplacementTextArrayList()
        ExtendedDataGridView1.ColumnsToHide = FieldsToHide()
        ExtendedDataGridView1.BindGrid()
    End Sub

    ''' <summary>
    ''' Returns four two-item lists, each pairing a result column name (Grouping1..Grouping4) with
    ''' the header text to show for it. The header uses the label as chosen, not the mapped field
    ''' name, so users see the name they picked. An unselected level gets an empty header, and
    ''' FieldsToHide hides that column anyway.
    ''' </summary>
    Private Function ColumnHeaderReplacementTextArrayList() As List(Of List(Of String))

        Dim ReplacementArray As New List(Of List(Of String))
        ReplacementArray.Add(New List(Of String))
        ReplacementArray.Add(New List(Of String))
        ReplacementArray.Add(New List(Of String))
        ReplacementArray.Add(New List(Of String))


        ReplacementArray(0).Add("Grouping1")
        If Not IsNothing(cboGrouping1.SelectedItem) Then
            ReplacementArray(0).Add(cboGrouping1.SelectedItem.ToString)
        Else
            ReplacementArray(0).Add("")
        End If

        ReplacementArray(1).Add("Grouping2")
        If Not IsNothing(cboGrouping2.SelectedItem) Then
            ReplacementArray(1).Add(cboGrouping2.SelectedItem.ToString)
        Else
            ReplacementArray(1).Add("")
        End If

        ReplacementArray(2).Add("Grouping3")
        If Not IsNothing(cboGrouping3.SelectedItem) Then
            ReplacementArray(2).Add(cboGrouping3.SelectedItem.ToString)
        Else
            ReplacementArray(2).Add("")
        End If

        ReplacementArray(3).Add("Grouping4")
        If Not IsNothing(cboGrouping4.SelectedItem) Then
            ReplacementArray(3).Add(cboGrouping4.SelectedItem.ToString)
        Else
            ReplacementArray(3).Add("")
        End If

        Return ReplacementArray

    End Function

    ''' <summary>
    ''' Lists the grouping columns to hide, one per unselected box. For example, with only boxes 1
    ''' and 2 chosen it returns Grouping3 and Grouping4. With all four chosen it returns an empty
    ''' array.
    ''' </summary>
    Private Function FieldsToHide() As String()
        Dim FieldArray() As String = {}
        If IsNothing(cboGrouping1.SelectedItem) Then FieldArray = FieldArray.Concat({"Grouping1"}).ToArray
        If IsNothing(cboGrouping2.SelectedItem) Then FieldArray = FieldArray.Concat({"Grouping2"}).ToArray
        If IsNothing(cboGrouping3.SelectedItem) Then FieldArray = FieldArray.Concat({"Grouping3"}).ToArray
        If IsNothing(cboGrouping4.SelectedItem) Then FieldArray = FieldArray.Concat({"Grouping4"}).ToArray

        Return FieldArray
    End Function

    ''' <summary>
    ''' Loads the label for each user-defined field, then builds and sorts the master list and seeds
    ''' all four boxes from it.
    ''' </summary>
    Private Sub PopulateCombos()

        'For mapping column names in SQL to user defined column headers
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


        ' Fixed column names plus every loaded label. Labels of fields that were never named stay
        ' in the array as blank entries, and the loop below and Maintaincbolists filter them out
        ' of the combo lists.
        L3VAAnalysisGroupingList = {"Gender",
                    "Ethnicity",
                    "LLDDandHealthProblem",
                    "LearningAimRefTitle",
                    "Type",
                    "Size",
                    "DescriptionOfSubject",
                    "TutorGroupCode",
                    "FreeSchoolMeal",
                    EnrolmentUserDefinedString1,
                    EnrolmentUserDefinedString2,
                    EnrolmentUserDefinedString3,
                    EnrolmentUserDefinedString4,
                    EnrolmentUserDefinedNumber,
                    EnrolmentUserDefinedDate,
                    EnrolmentUserDefinedString5,
                    EnrolmentUserDefinedString6,
                    EnrolmentUserDefinedString7,
                    EnrolmentUserDefinedString8,
                    EnrolmentUserDefinedNumber2,
                    "LearningAimRef",
                    "CourseCode",
                    "CourseTitle",
                    "TeachingGroupCode",
                    StudentUserDefinedString1,
                    StudentUserDefinedString2,
                    StudentUserDefinedString3,
                    StudentUserDefinedString4,
                    StudentUserDefinedNumber,
                    StudentUserDefinedDate,
                    StudentUserDefinedString5,
                    StudentUserDefinedString6,
                    StudentUserDefinedString7,
                    StudentUserDefinedString8,
                    StudentUserDefinedNumber2,
                    CourseUserDefinedString1,
                    CourseUserDefinedString2,
                    CourseUserDefinedString3,
                    CourseUserDefinedString4}
        ' Sorting here gives every box, on first load and after each rebuild, the same
        ' alphabetical order.
        Array.Sort(L3VAAnalysisGroupingList)
        ' Sized to the full list, blanks included, so box 1 can show every choice without
        ' scrolling.
        cboGrouping1.MaxDropDownItems = L3VAAnalysisGroupingList.Length

        For Each GroupingField As String In L3VAAnalysisGroupingList
            ' Skips blank labels so user-defined fields that were never named are not offered as
            ' choices.
            If Not String.IsNullOrWhiteSpace(GroupingField) Then
                cboGrouping1.Items.Add(GroupingField)
                cboGrouping2.Items.Add(GroupingField)
                cboGrouping3.Items.Add(GroupingField)
                cboGrouping4.Items.Add(GroupingField)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Each drop-down handler rebuilds its own list just before it opens, so it reflects the other
    ''' boxes' current choices.
    ''' </summary>
    Private Sub cboGrouping1_DropDown(sender As Object, e As EventArgs) Handles cboGrouping1.DropDown
        Try
            Maintaincbolists(cboGrouping1)
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub cboGrouping2_DropDown(sender As Object, e As EventArgs) Handles cboGrouping2.DropDown
        Try
            Maintaincbolists(cboGrouping2)
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub cboGrouping3_DropDown(sender As Object, e As EventArgs) Handles cboGrouping3.DropDown
        Try
            Maintaincbolists(cboGrouping3)
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub cboGrouping4_DropDown(sender As Object, e As EventArgs) Handles cboGrouping4.DropDown
        Try
            Maintaincbolists(cboGrouping4)
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the list of the box being opened from the master list, leaving out whatever the
    ''' other three boxes currently hold. For example, with Gender in box 1 and Ethnicity in box 2,
    ''' opening box 3 shows every entry except those two.
    ''' </summary>
    Private Sub Maintaincbolists(ByVal cbo As ComboBox)
        'Empties and repopulates the available strings in the combobox, minus the selected strings in the other three combo boxes
        Dim Grouping1 As String = ""
        Dim Grouping2 As String = ""
        Dim Grouping3 As String = ""
        Dim Grouping4 As String = ""

        ' A box's choice is taken only when its text and selected item agree and match a master
        ' entry. Otherwise that box's value stays empty and excludes nothing.
        For Each GroupingField In L3VAAnalysisGroupingList
            If cboGrouping1.Text = GroupingField.ToString And cboGrouping1.SelectedItem = GroupingField.ToString Then
                Grouping1 = cboGrouping1.Text
            End If
        Next
        For Each GroupingField In L3VAAnalysisGroupingList
            If cboGrouping2.Text = GroupingField.ToString And cboGrouping2.SelectedItem = GroupingField.ToString Then
                Grouping2 = cboGrouping2.Text
            End If
        Next
        For Each GroupingField In L3VAAnalysisGroupingList
            If cboGrouping3.Text = GroupingField.ToString And cboGrouping3.SelectedItem = GroupingField.ToString Then
                Grouping3 = cboGrouping3.Text
            End If
        Next
        For Each GroupingField In L3VAAnalysisGroupingList
            If cboGrouping4.Text = GroupingField.ToString And cboGrouping4.SelectedItem = GroupingField.ToString Then
                Grouping4 = cboGrouping4.Text
            End If
        Next
        ' The list is rebuilt from the full sorted list each time. An item freed in another box
        ' comes back on the next drop-down.
        ' The box's own choice is put back after the refill, unless its text was edited away from it.
        Dim SelectedGrouping As Object = If(cbo.Text = CStr(cbo.SelectedItem), cbo.SelectedItem, Nothing)
        cbo.Items.Clear()
        ' Refilling from the master list brings back blank entries, which the loops below remove
        ' again.
        For Each GroupingField In L3VAAnalysisGroupingList
            cbo.Items.Add(GroupingField)
        Next
        ' Boxes are told apart by Name. Removing an empty string or an item not in the list leaves
        ' the list unchanged.
        If cbo.Name = cboGrouping1.Name Then
            cbo.Items.Remove(Grouping2)
            cbo.Items.Remove(Grouping3)
            cbo.Items.Remove(Grouping4)
        End If
        If cbo.Name = cboGrouping2.Name Then
            cbo.Items.Remove(Grouping1)
            cbo.Items.Remove(Grouping3)
            cbo.Items.Remove(Grouping4)
        End If
        If cbo.Name = cboGrouping3.Name Then
            cbo.Items.Remove(Grouping1)
            cbo.Items.Remove(Grouping2)
            cbo.Items.Remove(Grouping4)
        End If
        If cbo.Name = cboGrouping4.Name Then
            cbo.Items.Remove(Grouping1)
            cbo.Items.Remove(Grouping2)
            cbo.Items.Remove(Grouping3)
        End If

        'remove null values from list
        For i As Integer = cboGrouping1.Items.Count - 1 To 0 Step -1
            If String.IsNullOrWhiteSpace(cboGrouping1.Items(i)) Then
                cboGrouping1.Items.RemoveAt(i)
            End If
        Next
        For i As Integer = cboGrouping2.Items.Count - 1 To 0 Step -1
            If String.IsNullOrWhiteSpace(cboGrouping2.Items(i)) Then
                cboGrouping2.Items.RemoveAt(i)
            End If
        Next
        For i As Integer = cboGrouping3.Items.Count - 1 To 0 Step -1
            If String.IsNullOrWhiteSpace(cboGrouping3.Items(i)) Then
                cboGrouping3.Items.RemoveAt(i)
            End If
        Next
        For i As Integer = cboGrouping4.Items.Count - 1 To 0 Step -1
            If String.IsNullOrWhiteSpace(cboGrouping4.Items(i)) Then
                cboGrouping4.Items.RemoveAt(i)
            End If
        Next
        ' Putting the saved item back keeps Text and SelectedItem equal, so the click handler
        ' still counts this box as selected.
        If Not IsNothing(SelectedGrouping) Then
            cbo.SelectedItem = SelectedGrouping
        End If
    End Sub

End Class
