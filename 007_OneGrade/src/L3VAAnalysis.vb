' Builds a grouping analysis grid from up to four grouping choices made in four combo boxes. The
' constructor reads the display names of the enrolment, student and course user defined fields
' from the database and fills the combos with them and a fixed set of column names. Each time a
' combo opens, it is rebuilt so that it leaves out what the other combos hold. Pressing the button
' first checks that the groupings were chosen in sequence. The display names are then turned back
' into system column names and passed as four quoted arguments to a stored procedure, whose grid
' gets renamed grouping headers and hides the unused grouping columns.
Option Explicit On

Public Class L3VAAnalysis

    ' Generates the contents of the L3VA 'Full Target Setting Grouping Analysis' tab.

    ' Users can have up to 4 grouping levels.

    ' If only one grouping level is specified the Grouping1 column should always be displayed.

    ' If two grouping levels are specified the two grouping columns should always be displayed.

    ' The third grouping goes after the second grouping, i.e. before the fourth grouping.

    Dim EnrolmentUserDefinedString1 As String = ""
    ''' <summary>
    ''' Each of these fields holds the display name the database gives one user defined column.
    ''' PopulateCombos fills them, and PopulateGrid compares a chosen grouping against them to
    ''' recover the system name. They stay empty until PopulateCombos runs.
    ''' </summary>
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
    ''' This holds the sorted list of grouping options, built once in PopulateCombos. It may include
    ''' blank entries for user defined fields that have no name, and Maintaincbolists rebuilds each
    ''' combo from it.
    ''' </summary>
    Private L3VAAnalysisGroupingList As String()

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        Try

            ' InitializeComponent must run first, because PopulateCombos adds items to the
            ' designer-created combo boxes. A database failure here is reported, and the combos
            ' are left partly or wholly unfilled.
            Call PopulateCombos()

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Builds a bit code from the four combos, with values 1, 2, 4 and 8. The grid is only
    ''' populated when that code is 1, 3, 7 or 15. Those are the only codes where the chosen levels
    ''' run unbroken from Grouping1. For example, choosing levels 1 and 3 gives 1 + 4 = 5, which is
    ''' rejected.
    ''' </summary>
    Private Sub btnPopulateGrid_Click(sender As Object, e As EventArgs) Handles btnPopulateGrid.Click

        ' If the user hits 'Show' then they are asking for the current specified groupings to be calculated.

        Try

            Dim SelectedItemCode As Integer = 0

            ' An emptied combo text clears its selection. The bit checks below and PopulateGrid,
            ' which looks only at SelectedItem, then treat that level as unused.
            If cboGrouping1.Text = "" Then cboGrouping1.SelectedItem = Nothing
            If cboGrouping2.Text = "" Then cboGrouping2.SelectedItem = Nothing
            If cboGrouping3.Text = "" Then cboGrouping3.SelectedItem = Nothing
            If cboGrouping4.Text = "" Then cboGrouping4.SelectedItem = Nothing

            ' A level counts only when its text still equals its selected item. Text typed over a
            ' selection does not set the bit, so the sequence check fails and the grid is not
            ' shown.
            If Not IsNothing(cboGrouping1.SelectedItem) AndAlso cboGrouping1.Text = cboGrouping1.SelectedItem.ToString Then
                SelectedItemCode = SelectedItemCode + 1
            End If

            If Not IsNothing(cboGrouping2.SelectedItem) AndAlso cboGrouping2.Text = cboGrouping2.SelectedItem.ToString Then
                SelectedItemCode = SelectedItemCode + 2
            End If

            If Not IsNothing(cboGrouping3.SelectedItem) AndAlso cboGrouping3.Text = cboGrouping3.SelectedItem.ToString Then
                SelectedItemCode = SelectedItemCode + 4
            End If

            If Not IsNothing(cboGrouping4.SelectedItem) AndAlso cboGrouping4.Text = cboGrouping4.SelectedItem.ToString Then
                SelectedItemCode = SelectedItemCode + 8
            End If

            If SelectedItemCode = 1 Or SelectedItemCode = 3 Or SelectedItemCode = 7 Or SelectedItemCode = 15 Then
                Call PopulateGrid()
            Else
                MsgBox("Please ensure that you select groupings sequentially." & vbCrLf & "e.g. for a 2 level analysis, select grouping levels 1 and 2 only", MsgBoxStyle.Information, ApplicationName)
            End If

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' The caller has already ensured that Grouping1 is selected and that the chosen levels are
    ''' contiguous. This routine turns the chosen display names into stored procedure arguments and
    ''' configures the grid. The grid shows its result with the original display names as headers.
    ''' </summary>
    Private Sub PopulateGrid()

        ' Provided that the user has selected at least one option from the 'Grouping1' drop down then we need to construct the call to the stored procedure. 

        ' Typically this involves having a list of fields selected from the drop downs which need to be retained and provided to the call to the stored procedure in the order in which they were selected.

        Dim sWhere As String = ""

        ' Unselected levels stay as empty strings, so SelectedGroupings always has exactly four
        ' entries, in combo order.
        Dim LocalGrouping1 As String = ""
        Dim LocalGrouping2 As String = ""
        Dim LocalGrouping3 As String = ""
        Dim LocalGrouping4 As String = ""

        ' Check if we have selected items from the drop down lists 'Grouping1' thru 'Grouping4' inclusive.

        If Not IsNothing(cboGrouping1.SelectedItem) Then
            LocalGrouping1 = cboGrouping1.SelectedItem.ToString
        End If

        If Not IsNothing(cboGrouping2.SelectedItem) Then
            LocalGrouping2 = cboGrouping2.SelectedItem.ToString
        Else
            LocalGrouping2 = ""
        End If

        If Not IsNothing(cboGrouping3.SelectedItem) Then
            LocalGrouping3 = cboGrouping3.SelectedItem.ToString
        Else
            LocalGrouping3 = ""
        End If

        If Not IsNothing(cboGrouping4.SelectedItem) Then
            LocalGrouping4 = cboGrouping4.SelectedItem.ToString
        Else
            LocalGrouping4 = ""
        End If

        ' Each Concat appends one slot. This keeps index 0 to 3 matched to Grouping1 to Grouping4
        ' for the later lookups by position.
        Dim SelectedGroupings As String() = New String() {}

        ' SelectedGroupings holds the selection from each combo box, in order.

        SelectedGroupings = SelectedGroupings.Concat(
                        New String() {LocalGrouping1}).ToArray()

        SelectedGroupings = SelectedGroupings.Concat(
                               New String() {LocalGrouping2}).ToArray()

        SelectedGroupings = SelectedGroupings.Concat(
                               New String() {LocalGrouping3}).ToArray()

        SelectedGroupings = SelectedGroupings.Concat(
                               New String() {LocalGrouping4}).ToArray()

        ' For Each gives no index, so this counter tracks which slot of SelectedGroupings the
        ' mapped value is written back to.
        Dim GroupingNameCount As Integer = 0

        ' Replace any user defined field name returned from UserDefinedFields with the true name for stored procedure usage.

        For Each x As String In SelectedGroupings

            ' The checks run in sequence against the renamed x. So when two user defined fields
            ' share a display name, the first matching check wins. For example, if the student and
            ' course string 1 fields are both named House, x becomes StudentUserDefinedString1,
            ' and the later course check no longer matches. A fixed option such as Gender passes
            ' through unchanged unless a user defined field is also named Gender.
            If x = StudentUserDefinedString1 Then x = "StudentUserDefinedString1"
            If x = StudentUserDefinedString2 Then x = "StudentUserDefinedString2"
            If x = StudentUserDefinedString3 Then x = "StudentUserDefinedString3"
            If x = StudentUserDefinedString4 Then x = "StudentUserDefinedString4"
            If x = StudentUserDefinedNumber Then x = "StudentUserDefinedNumber"
            If x = StudentUserDefinedDate Then x = "StudentUserDefinedDate"

            If x = EnrolmentUserDefinedString1 Then x = "EnrolmentUserDefinedString1"
            If x = EnrolmentUserDefinedString2 Then x = "EnrolmentUserDefinedString2"
            If x = EnrolmentUserDefinedString3 Then x = "EnrolmentUserDefinedString3"
            If x = EnrolmentUserDefinedString4 Then x = "EnrolmentUserDefinedString4"
            If x = EnrolmentUserDefinedNumber Then x = "EnrolmentUserDefinedNumber"
            If x = EnrolmentUserDefinedDate Then x = "EnrolmentUserDefinedDate"

            If x = StudentUserDefinedString5 Then x = "StudentUserDefinedString5"
            If x = StudentUserDefinedString6 Then x = "StudentUserDefinedString6"
            If x = StudentUserDefinedString7 Then x = "StudentUserDefinedString7"
            If x = StudentUserDefinedString8 Then x = "StudentUserDefinedString8"
            If x = StudentUserDefinedNumber2 Then x = "StudentUserDefinedNumber2"

            If x = EnrolmentUserDefinedString5 Then x = "EnrolmentUserDefinedString5"
            If x = EnrolmentUserDefinedString6 Then x = "EnrolmentUserDefinedString6"
            If x = EnrolmentUserDefinedString7 Then x = "EnrolmentUserDefinedString7"
            If x = EnrolmentUserDefinedString8 Then x = "EnrolmentUserDefinedString8"
            If x = EnrolmentUserDefinedNumber2 Then x = "EnrolmentUserDefinedNumber2"

            If x = CourseUserDefinedString1 Then x = "CourseUserDefinedString1"
            If x = CourseUserDefinedString2 Then x = "CourseUserDefinedString2"
            If x = CourseUserDefinedString3 Then x = "CourseUserDefinedString3"
            If x = CourseUserDefinedString4 Then x = "CourseUserDefinedString4"

            ' Writing back by index is needed because assigning to x changes only the loop
            ' variable, not the array element.
            SelectedGroupings(GroupingNameCount) = x

            GroupingNameCount = GroupingNameCount + 1

        Next

        ' Only slots whose combo has a selected item are read from SelectedGroupings. Any other
        ' slot is sent as '' whatever the mapping loop made of it.
        If Not IsNothing(cboGrouping1.SelectedItem) Then
            ' Grouping1 is selected whenever this runs from the button. So the list starts with a
            ' quoted value and each later slot adds a comma and a quoted value or ''. For example,
            ' Gender and Cohort give 'Gender','Cohort','',''.
            sWhere = "'" & SelectedGroupings(0) & "'"
        End If

        If Not IsNothing(cboGrouping2.SelectedItem) Then
            sWhere = sWhere & ",'" & SelectedGroupings(1) & "'"
        Else
            sWhere = sWhere & ",''"
        End If

        If Not IsNothing(cboGrouping3.SelectedItem) Then
            sWhere = sWhere & ",'" & SelectedGroupings(2) & "'"
        Else
            sWhere = sWhere & ",''"
        End If

        If Not IsNothing(cboGrouping4.SelectedItem) Then
            sWhere = sWhere & ",'" & SelectedGroupings(3) & "'"
        Else
            sWhere = sWhere & ",''"
        End If

        ' The column list comes from this specification object's L3VAStudent_SPGroupingColumnList.
        Dim L3VAStudentGroupingParameterList As DataSourceColumnSpecification = New DataSourceColumnSpecification

        ' The procedure name and its four arguments form one command string, and the type below
        ' marks it as a stored procedure call.
        ExtendedDataGridView1.DataSource = "sp_vL3VAStudent_Grouping " & sWhere
        ExtendedDataGridView1.DataSourceType = "Stored Procedure"

        ' The sort names the generic Grouping1 to Grouping4 columns. It therefore applies
        ' whichever fields were chosen, with the newest academic year first.
        ExtendedDataGridView1.DefaultSortOrder = "AcademicYearID DESC, Grouping1 ASC, Grouping2 ASC, Grouping3 ASC, Grouping4 ASC"

        ExtendedDataGridView1.DetailsForm = "L3VAAnalysis_Details"

        ExtendedDataGridView1.ParentGridForm = Me

        ExtendedDataGridView1.ColumnArrayList = L3VAStudentGroupingParameterList.L3VAStudent_SPGroupingColumnList

        ExtendedDataGridView1.ShowFooter = True

        '2 April 2019
        ExtendedDataGridView1.BorderStyle = BorderStyle.None

        ExtendedDataGridView1.ColorCells = True ' <<< 18 July 2019

        ' 1 July 2019
        ExtendedDataGridView1.ReplacementHeaderTextColumnArrayList = ColumnHeaderReplacementTextArrayList()

        ' 18 July 2019
        ExtendedDataGridView1.ColumnsToHide = FieldsToHide()

        ' All grid properties, including header replacements and hidden columns, are set before
        ' this final call.
        ExtendedDataGridView1.BindGrid()
    End Sub

    ''' <summary>
    ''' Returns four pairs, one per grouping column, each holding the grid column name followed by
    ''' its header text. Selecting Gender in Grouping1 gives the pair Grouping1 and Gender. An
    ''' unselected level gets an empty header, and FieldsToHide hides that column anyway. The header
    ''' uses the display name, not the mapped system name sent to the procedure.
    ''' </summary>
    Private Function ColumnHeaderReplacementTextArrayList() As List(Of List(Of String))

        ' 27 June 2019 

        ' If a grouping combobox has not been populated with a 'selectedItem' then the corresponding grid column name should be 'Grouping1', 'Grouping2', 'Grouping3' or 'Grouping4' respectively.

        Dim ColumnHeaderText As List(Of List(Of String)) = New List(Of List(Of String))

        ' These will replace non-unique header text
        ColumnHeaderText.Add(New List(Of String))
        ' The outer list is indexed 0 to 3, matching Grouping1 to Grouping4, and the entries below
        ' are added by those indexes.
        ColumnHeaderText.Add(New List(Of String))
        ColumnHeaderText.Add(New List(Of String))
        ColumnHeaderText.Add(New List(Of String))

        ColumnHeaderText(0).Add("Grouping1")
        If Not IsNothing(cboGrouping1.SelectedItem) Then
            ColumnHeaderText(0).Add(cboGrouping1.SelectedItem.ToString)
        Else
            ColumnHeaderText(0).Add("")
        End If

        ColumnHeaderText(1).Add("Grouping2")
        If Not IsNothing(cboGrouping2.SelectedItem) Then
            ColumnHeaderText(1).Add(cboGrouping2.SelectedItem.ToString)
        Else
            ColumnHeaderText(1).Add("")
        End If

        ColumnHeaderText(2).Add("Grouping3")
        If Not IsNothing(cboGrouping3.SelectedItem) Then
            ColumnHeaderText(2).Add(cboGrouping3.SelectedItem.ToString)
        Else
            ColumnHeaderText(2).Add("")
        End If

        ColumnHeaderText(3).Add("Grouping4")
        If Not IsNothing(cboGrouping4.SelectedItem) Then
            ColumnHeaderText(3).Add(cboGrouping4.SelectedItem.ToString)
        Else
            ColumnHeaderText(3).Add("")
        End If

        Return ColumnHeaderText

    End Function

    ''' <summary>
    ''' Lists the grouping columns whose combo has no selection. A two level analysis returns
    ''' Grouping3 and Grouping4. When all four are selected, the array is empty and no grouping
    ''' column is hidden.
    ''' </summary>
    Private Function FieldsToHide() As String()

        ' 18 July 2019

        Dim CombosToHide As String() = New String() {}

        If IsNothing(cboGrouping1.SelectedItem) Then
            CombosToHide = CombosToHide.Concat(New String() {"Grouping1"}).ToArray()
        End If

        If IsNothing(cboGrouping2.SelectedItem) Then
            CombosToHide = CombosToHide.Concat(New String() {"Grouping2"}).ToArray()
        End If

        If IsNothing(cboGrouping3.SelectedItem) Then
            CombosToHide = CombosToHide.Concat(New String() {"Grouping3"}).ToArray()
        End If

        If IsNothing(cboGrouping4.SelectedItem) Then
            CombosToHide = CombosToHide.Concat(New String() {"Grouping4"}).ToArray()
        End If

        Return CombosToHide

    End Function

    ''' <summary>
    ''' Issues one single-value query per user defined column, 26 in all, to read its display name.
    ''' It then joins them with 14 fixed column names into a 40 entry list, sorts it, and adds every
    ''' non-blank entry to all four combos.
    ''' </summary>
    Private Sub PopulateCombos()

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

        ' The 'L3VAAnalysisGroupingList' list will be the list of 'additional grouping' options available to users.

        L3VAAnalysisGroupingList = New String() {"Gender", "Ethnicity", "LLDDandHealthProblem", "QualificationCodeandName", "SubjectCodeandName",
                                           "Qualification", "Cohort", "Size", "TutorGroupCode", "FreeSchoolMeal",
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
                                           CourseUserDefinedString4
                                                     }
        ' Sorting puts the fixed and user defined names into one alphabetical order. Blank names
        ' from unnamed user defined fields stay in the array and are only skipped when the items
        ' are added.
        Array.Sort(L3VAAnalysisGroupingList)

        ' The height is sized on the full list length, blanks included, so the whole list can show
        ' without scrolling.
        cboGrouping1.MaxDropDownItems = L3VAAnalysisGroupingList.Length

        For Each li As String In L3VAAnalysisGroupingList
            If Not String.IsNullOrWhiteSpace(li) Then
                cboGrouping1.Items.Add(li)
                cboGrouping2.Items.Add(li)
                cboGrouping3.Items.Add(li)
                cboGrouping4.Items.Add(li)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Filtering happens when a combo opens, not when a selection changes. So a combo only drops
    ''' the other combos' choices the next time it is opened.
    ''' </summary>
    Private Sub cboGrouping1_DropDown(sender As Object, e As EventArgs) Handles cboGrouping1.DropDown

        ' Each time a user opens a combobox the list of options needs to exclude the items selected in the other three combo boxes.
        ' For example if the user selects the item 'Gender' from the 'Grouping2' list then the 'Grouping1' list should not offer the option 'Gender'.

        Try
            Call Maintaincbolists(cboGrouping1)
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try

    End Sub

    Private Sub cboGrouping2_DropDown(sender As Object, e As EventArgs) Handles cboGrouping2.DropDown
        Try
            Call Maintaincbolists(cboGrouping2)
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub cboGrouping3_DropDown(sender As Object, e As EventArgs) Handles cboGrouping3.DropDown
        Try
            Call Maintaincbolists(cboGrouping3)
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub cboGrouping4_DropDown(sender As Object, e As EventArgs) Handles cboGrouping4.DropDown
        Try
            Call Maintaincbolists(cboGrouping4)
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the opened combo from the full option list, leaving out the values held by the
    ''' other three. It strips blank entries from all four combos and then restores the opened
    ''' combo's own selection. For example, if Grouping1 holds Gender and Grouping2 holds Cohort,
    ''' opening Grouping1 offers every non-blank option except Cohort and still shows Gender.
    ''' </summary>
    Private Sub Maintaincbolists(cbo As ComboBox)

        ' 1. Identify the currently selected items.
        ' 2. Clear the cbo
        ' 3. Refill the cbo with items from the original full list.
        ' 4. Remove the items selected in the other combo boxes from the cbo.
        ' 5. Remove blank items from all four combo boxes.

        Dim cboGrouping1Selected As String = ""

        ' Each of these stays empty unless its combo's text matches both its selected item and an
        ' entry in the option list. So a combo whose text was typed over removes nothing from the
        ' others.
        Dim cboGrouping2Selected As String = ""

        Dim cboGrouping3Selected As String = ""

        Dim cboGrouping4Selected As String = ""

        For Each li In L3VAAnalysisGroupingList

            If cboGrouping1.Text = li.ToString And cboGrouping1.SelectedItem = li.ToString Then

                cboGrouping1Selected = cboGrouping1.Text

            End If

        Next

        For Each li In L3VAAnalysisGroupingList

            If cboGrouping2.Text = li.ToString And cboGrouping2.SelectedItem = li.ToString Then

                cboGrouping2Selected = cboGrouping2.Text

            End If

        Next

        For Each li In L3VAAnalysisGroupingList

            If cboGrouping3.Text = li.ToString And cboGrouping3.SelectedItem = li.ToString Then

                cboGrouping3Selected = cboGrouping3.Text

            End If

        Next

        For Each li In L3VAAnalysisGroupingList

            If cboGrouping4.Text = li.ToString And cboGrouping4.SelectedItem = li.ToString Then

                cboGrouping4Selected = cboGrouping4.Text

            End If

        Next

        ' The opened combo's own choice must be captured before Items.Clear, which drops the
        ' selection along with the items.
        Dim cboOwnSelected As String = ""
        If Not IsNothing(cbo.SelectedItem) AndAlso cbo.Text = cbo.SelectedItem.ToString Then cboOwnSelected = cbo.Text

        cbo.Items.Clear()

        ' The refill uses the full list, blanks included. Blanks are removed further down, so the
        ' opened combo first has all 40 entries.
        For Each li In L3VAAnalysisGroupingList
            cbo.Items.Add(li)
        Next

        ' Remove the values already selected in the other combo boxes.

        If cbo.Name = cboGrouping1.Name Then
            cbo.Items.Remove(cboGrouping2Selected)
            cbo.Items.Remove(cboGrouping3Selected)
            cbo.Items.Remove(cboGrouping4Selected)
        End If

        If cbo.Name = cboGrouping2.Name Then
            cbo.Items.Remove(cboGrouping1Selected)
            cbo.Items.Remove(cboGrouping3Selected)
            cbo.Items.Remove(cboGrouping4Selected)
        End If

        If cbo.Name = cboGrouping3.Name Then
            cbo.Items.Remove(cboGrouping1Selected)
            cbo.Items.Remove(cboGrouping2Selected)
            cbo.Items.Remove(cboGrouping4Selected)
        End If

        If cbo.Name = cboGrouping4.Name Then
            cbo.Items.Remove(cboGrouping1Selected)
            cbo.Items.Remove(cboGrouping2Selected)
            cbo.Items.Remove(cboGrouping3Selected)
        End If

        ' Walking backwards means RemoveAt never shifts an item that has not yet been checked. All
        ' four combos are cleaned, not only the one that was opened.
        For i = cboGrouping1.Items.Count - 1 To 0 Step -1
            If String.IsNullOrWhiteSpace(CType(cboGrouping1.Items(i), String)) Then
                cboGrouping1.Items.RemoveAt(i)
            End If
        Next

        For i = cboGrouping2.Items.Count - 1 To 0 Step -1
            If String.IsNullOrWhiteSpace(CType(cboGrouping2.Items(i), String)) Then
                cboGrouping2.Items.RemoveAt(i)
            End If
        Next

        For i = cboGrouping3.Items.Count - 1 To 0 Step -1
            If String.IsNullOrWhiteSpace(CType(cboGrouping3.Items(i), String)) Then
                cboGrouping3.Items.RemoveAt(i)
            End If
        Next

        For i = cboGrouping4.Items.Count - 1 To 0 Step -1
            If String.IsNullOrWhiteSpace(CType(cboGrouping4.Items(i), String)) Then
                cboGrouping4.Items.RemoveAt(i)
            End If
        Next

        ' The opened combo keeps the choice it had before its items were rebuilt.
        If cboOwnSelected <> "" Then cbo.SelectedItem = cboOwnSelected


    End Sub

End Class
