' Lists the EstActVA records behind one row selected on the L3VAAnalysisAllGrouping grid, reading
' that form's controls directly for its groupings, saved view, column options and selected row. On
' load, the user-defined field display names are fetched first. GetGridSQLWhereClause then turns
' the parent's grouping combos and the selected row's cell values into a SQL where clause, and
' LoadGrid configures and binds ExtendedDataGridView1 with it. The Back and Next buttons move the
' parent grid's selection and repeat those two steps, so this grid follows the parent row by row.
' Closing the form, by button or otherwise, re-enables the parent form.
Imports System.Data.SqlClient
Imports System.ComponentModel

Public Class L3VAAnalysisAllGrouping_Details
    ''' <summary>
    ''' Display names users see for the Enrolment and Student user-defined columns. They keep their
    ''' initial empty value until GetUserDefinedFieldNames fills them. GetGridSQLWhereClause
    ''' compares combo text against them to recover the real column names, so the fetch has to come
    ''' first.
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

    ''' <summary>
    ''' Course user-defined names play the same role, but Course has only four string slots and no
    ''' number or date slots.
    ''' </summary>
    Dim CourseUserDefinedString1 As String = ""
    Dim CourseUserDefinedString2 As String = ""
    Dim CourseUserDefinedString3 As String = ""
    Dim CourseUserDefinedString4 As String = ""


    ''' <summary>
    ''' The user-defined names are loaded before GetGridSQLWhereClause runs, because its mapping
    ''' loop compares combo selections against them. Any exception from the parent's controls or the
    ''' database is shown in ErrMsgbox, and the remaining steps are skipped.
    ''' </summary>
    Private Sub L3VAAnalysisAllGrouping_Details_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            ' The wait cursor covers the database lookups and the grid binding. Finally restores
            ' it even when an error has been reported.
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
            'Get the user defined field names
            GetUserDefinedFieldNames()
            LoadGrid(GetGridSQLWhereClause())

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        Finally
            System.Windows.Forms.Cursor.Current = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Sets every grid option first and only then calls BindGrid, so the source, column list, where
    ''' clause, hidden columns and banding flags are all in place when binding runs. It is called on
    ''' load and again after each Back or Next move.
    ''' </summary>
    Private Sub LoadGrid(SQLWhereClause As String)
        Dim DataSourceColumns As New DataSourceColumnSpecification

        ExtendedDataGridView1.DataSource = "EstActVA"
        ExtendedDataGridView1.ParentGridForm = Me
        ExtendedDataGridView1.ColumnArrayList = DataSourceColumns.EstActVA_GroupingDetailsColumnList
        ExtendedDataGridView1.ColorCells = True
        ExtendedDataGridView1.BorderStyle = BorderStyle.None
        ExtendedDataGridView1.FrozenColumns = 5
        ExtendedDataGridView1.WhereClause = SQLWhereClause
        ' Header replacements and hidden columns are recomputed on every call. Changes to the
        ' parent's academic year or checkboxes therefore take effect on the next Back or Next.
        ExtendedDataGridView1.ReplacementHeaderTextColumnArrayList = ColumnHeaderReplacementTextArrayList()
        ExtendedDataGridView1.ColumnsToHide = FieldsToHide()

        'Get the national banding from the system settings
        Dim NationalBanding As Boolean = False
        ' The setting comes back as a string and is converted to Boolean on assignment. It must
        ' hold something Visual Basic can convert, such as "True", "False" or a number; anything
        ' else raises an exception that the caller's Catch reports.
        NationalBanding = SQLData.GetSingleSQLStringValue("SELECT [Value] FROM SystemSettingFlag WHERE [ID] = 25")
        Dim EP_QOE_NationalBanding = False
        EP_QOE_NationalBanding = SQLData.GetSingleSQLStringValue("SELECT [Value] FROM SystemSettingFlag WHERE [ID] = 26")
        ' When setting 26 is off, the two national banding columns are still requested in the SQL
        ' but not displayed. When it is on, the list is emptied so no extra columns are added this
        ' way.
        If EP_QOE_NationalBanding = False Then
            'these columns are needed to populate banding columns even if not being displayed
            ExtendedDataGridView1.ColumnsToIncludeinSQLbutNotDisplay = {"IYMostRecent_vs_RecentTarget_NationalBanding", "EnrolmentGradeVAScore_vs_MostRecent_NationalBanding"}
        Else
            ExtendedDataGridView1.ColumnsToIncludeinSQLbutNotDisplay = {}
        End If

        ' Setting 25 alone decides whether national colour coding is shown. ColorCells is switched
        ' on above regardless of it.
        ExtendedDataGridView1.ShowNationalColourCoding = NationalBanding

        ExtendedDataGridView1.BindGrid()

    End Sub

    ''' <summary>
    ''' Builds the filter for the detail rows from the parent form's state. It starts with fixed
    ''' conditions on academic year, VA type and cohort taken from the selected row, then adds an
    ''' optional qualification condition and one condition per selected grouping combo. The saved
    ''' view's filter expressions come last. Text values are quoted with single quotes doubled, so a
    ''' value such as O'Neil becomes 'O''Neil'.
    ''' </summary>
    Private Function GetGridSQLWhereClause() As String
        Dim SQLWhereClause As String
        Dim SelectedRecordID As Integer = L3VAAnalysisAllGrouping.ExtendedDataGridView1.SelectedRecordID
        ' Every SelectedCellValue read below uses this row index. Back and Next must therefore
        ' move the parent's selection before this function runs.
        Dim SelectedRowIndex As Integer = L3VAAnalysisAllGrouping.ExtendedDataGridView1.SelectedRowIndex

        'work out the contents of the selected row - may not be the same as the selected datagridview fields
        Dim Grouping1 As String = ""
        Dim Grouping2 As String = ""
        Dim Grouping3 As String = ""
        Dim Grouping4 As String = ""


        ' An empty combo leaves its slot as an empty string. This keeps the four slots aligned
        ' with the Grouping1 to Grouping4 cells of the parent's row.
        If IsNothing(L3VAAnalysisAllGrouping.cboGrouping1.SelectedItem) = False Then
            Grouping1 = L3VAAnalysisAllGrouping.cboGrouping1.SelectedItem.ToString
        End If
        If IsNothing(L3VAAnalysisAllGrouping.cboGrouping2.SelectedItem) = False Then
            Grouping2 = L3VAAnalysisAllGrouping.cboGrouping2.SelectedItem.ToString
        Else
            Grouping2 = ""
        End If

        If IsNothing(L3VAAnalysisAllGrouping.cboGrouping3.SelectedItem) = False Then
            Grouping3 = L3VAAnalysisAllGrouping.cboGrouping3.SelectedItem.ToString
        Else
            Grouping3 = ""
        End If

        If IsNothing(L3VAAnalysisAllGrouping.cboGrouping4.SelectedItem) = False Then
            Grouping4 = L3VAAnalysisAllGrouping.cboGrouping4.SelectedItem.ToString
        Else
            Grouping4 = ""
        End If

        'create array of the combo field and data grid view field names that were selected on the previous screen - the grid field names must match those that are heading the grid
        Dim Fields() As String = {}

        ' The array always ends with exactly four entries, one per combo in order, so indexes 0 to
        ' 3 below match combos 1 to 4.
        Fields = Fields.Concat({Grouping1}).ToArray
        Fields = Fields.Concat({Grouping2}).ToArray
        Fields = Fields.Concat({Grouping3}).ToArray
        Fields = Fields.Concat({Grouping4}).ToArray

        'Checking for UserDefined
        Dim J As Integer = 0
        ' Turns a user-defined display name chosen in a combo into its system column name. For
        ' example, if the Student UserDefinedString2 field is shown to users as House, a selection
        ' of House becomes StudentUserDefinedString2. The checks run one after another on the same
        ' variable, so each later check sees any value already renamed. Names that match nothing
        ' pass through unchanged.
        For Each Field As String In Fields
            If Field = StudentUserDefinedString1 Then Field = "StudentUserDefinedString1"
            If Field = StudentUserDefinedString2 Then Field = "StudentUserDefinedString2"
            If Field = StudentUserDefinedString3 Then Field = "StudentUserDefinedString3"
            If Field = StudentUserDefinedString4 Then Field = "StudentUserDefinedString4"
            If Field = StudentUserDefinedNumber Then Field = "StudentUserDefinedNumber"
            If Field = StudentUserDefinedDate Then Field = "StudentUserDefinedDate"

            If Field = EnrolmentUserDefinedString1 Then Field = "EnrolmentUserDefinedString1"
            If Field = EnrolmentUserDefinedString2 Then Field = "EnrolmentUserDefinedString2"
            If Field = EnrolmentUserDefinedString3 Then Field = "EnrolmentUserDefinedString3"
            If Field = EnrolmentUserDefinedString4 Then Field = "EnrolmentUserDefinedString4"
            If Field = EnrolmentUserDefinedNumber Then Field = "EnrolmentUserDefinedNumber"
            If Field = EnrolmentUserDefinedDate Then Field = "EnrolmentUserDefinedDate"

            If Field = StudentUserDefinedString5 Then Field = "StudentUserDefinedString5"
            If Field = StudentUserDefinedString6 Then Field = "StudentUserDefinedString6"
            If Field = StudentUserDefinedString7 Then Field = "StudentUserDefinedString7"
            If Field = StudentUserDefinedString8 Then Field = "StudentUserDefinedString8"
            If Field = StudentUserDefinedNumber2 Then Field = "StudentUserDefinedNumber2"

            If Field = EnrolmentUserDefinedString5 Then Field = "EnrolmentUserDefinedString5"
            If Field = EnrolmentUserDefinedString6 Then Field = "EnrolmentUserDefinedString6"
            If Field = EnrolmentUserDefinedString7 Then Field = "EnrolmentUserDefinedString7"
            If Field = EnrolmentUserDefinedString8 Then Field = "EnrolmentUserDefinedString8"
            If Field = EnrolmentUserDefinedNumber2 Then Field = "EnrolmentUserDefinedNumber2"

            If Field = CourseUserDefinedString1 Then Field = "CourseUserDefinedString1"
            If Field = CourseUserDefinedString2 Then Field = "CourseUserDefinedString2"
            If Field = CourseUserDefinedString3 Then Field = "CourseUserDefinedString3"
            If Field = CourseUserDefinedString4 Then Field = "CourseUserDefinedString4"

            ' The value is written back by index because assigning to the For Each variable alone
            ' would leave the array unchanged.
            Fields(J) = Field
            J += 1
        Next
        'get the grouping names from the SelectedItem in the comboboxes
        Dim Field1 As String = ""
        ' Each field is taken only when its combo has a selection. An empty slot, which the loop
        ' above may have renamed when a user-defined name is also empty, therefore never produces
        ' a condition.
        If IsNothing(L3VAAnalysisAllGrouping.cboGrouping1.SelectedItem) = False Then
            Field1 = Fields(0).ToString
        End If

        Dim Field2 As String = ""
        If IsNothing(L3VAAnalysisAllGrouping.cboGrouping2.SelectedItem) = False Then
            Field2 = Fields(1).ToString
        End If

        Dim Field3 As String = ""
        If IsNothing(L3VAAnalysisAllGrouping.cboGrouping3.SelectedItem) = False Then
            Field3 = Fields(2).ToString
        End If

        Dim Field4 As String = ""
        If IsNothing(L3VAAnalysisAllGrouping.cboGrouping4.SelectedItem) = False Then
            Field4 = Fields(3).ToString
        End If

        'get the grouping values from the datagridview

        Dim Value1 As String = L3VAAnalysisAllGrouping.ExtendedDataGridView1.SelectedCellValue(SelectedRowIndex, "Grouping1")
        Dim Value2 As String = L3VAAnalysisAllGrouping.ExtendedDataGridView1.SelectedCellValue(SelectedRowIndex, "Grouping2")
        Dim Value3 As String = L3VAAnalysisAllGrouping.ExtendedDataGridView1.SelectedCellValue(SelectedRowIndex, "Grouping3")
        Dim Value4 As String = L3VAAnalysisAllGrouping.ExtendedDataGridView1.SelectedCellValue(SelectedRowIndex, "Grouping4")

        ' The fixed keys are read by column name from the same selected parent row as the grouping
        ' values above.
        Dim AcademicYearID As String = L3VAAnalysisAllGrouping.ExtendedDataGridView1.SelectedCellValue(SelectedRowIndex, "AcademicYearID")
        Dim VA_Type As String = L3VAAnalysisAllGrouping.ExtendedDataGridView1.SelectedCellValue(SelectedRowIndex, "VA_Type")
        Dim Cohort As String = L3VAAnalysisAllGrouping.ExtendedDataGridView1.SelectedCellValue(SelectedRowIndex, "Cohort")
        Dim QualificationType As String = L3VAAnalysisAllGrouping.ExtendedDataGridView1.SelectedCellValue(SelectedRowIndex, "QualificationType")


        ' These three conditions are always present, so every later part can simply be prefixed
        ' with " AND ".
        SQLWhereClause = " AcademicYearID = '" & Replace(AcademicYearID, "'", "''") & "'"
        SQLWhereClause &= " AND  VA_Type = '" & Replace(VA_Type, "'", "''") & "'"
        SQLWhereClause &= " AND  Cohort = '" & Replace(Cohort, "'", "''") & "'"


        'get QualTypeID
        Dim QualTypeID As Integer = 0
        Dim QualID As Integer = 0
        ' For CA rows, the qualification text is resolved to a CA_QualType ID and filtered by that
        ' number. For L3VA rows, the QualificationLookup ID only shows whether the description
        ' exists, and the filter then compares QualificationDescription as text. Any other
        ' VA_Type, or a lookup returning 0, adds no qualification condition.
        Select Case VA_Type
            Case "CA"
                QualTypeID = SQLData.GetSingleSQLIntegerValue("SELECT CA_QualType.ID FROM CA_QualType WHERE CA_QualType.QualTypeDescription = '" & Replace(QualificationType, "'", "''") & "'")
            Case "L3VA"
                QualID = SQLData.GetSingleSQLIntegerValue("SELECT QualificationLookup.ID FROM QualificationLookup WHERE QualificationLookup.QualificationDescription = '" & Replace(QualificationType, "'", "''") & "'")
        End Select
        If QualTypeID > 0 Then
            SQLWhereClause &= " AND  CA_QualTypeID = " & QualTypeID
        End If
        If QualID > 0 Then
            SQLWhereClause &= " AND  QualificationDescription = '" & Replace(QualificationType, "'", "''") & "'"
        End If


        'now add in grouping fields as where statements
        If Len(Field1) > 0 Then
            ' AgeOn31Aug and Size are compared as numbers through NumericSQLValue, and an empty
            ' cell matches NULL. Other columns compare as quoted text, where an empty cell matches
            ' an empty string rather than NULL. For example, Size with a cell of 12 adds " AND
            ' Size = 12", and with an empty cell it adds " AND Size IS NULL ".
            If Field1 = "AgeOn31Aug" Or Field1 = "Size" Then
                If Len(Value1) > 0 Then
                    SQLWhereClause &= " AND " & Field1 & " = " & NumericSQLValue(Value1)
                Else
                    SQLWhereClause &= " AND " & Field1 & " IS NULL "
                End If
            Else
                If Len(Value1) > 0 Then
                    SQLWhereClause &= " AND " & Field1 & " = '" & Replace(Value1, "'", "''") & "'"
                Else
                    SQLWhereClause &= " AND " & Field1 & " = '' "
                End If
            End If
        End If
        ' The empty Then branch adds nothing when the second combo has no selection. The Field2 to
        ' Field4 blocks repeat the Field1 rules exactly.
        If Len(Field2) = 0 Then
        Else
            If Field2 = "AgeOn31Aug" Or Field2 = "Size" Then
                If Len(Value2) > 0 Then
                    SQLWhereClause &= " AND " & Field2 & " = " & NumericSQLValue(Value2)
                Else
                    SQLWhereClause &= " AND " & Field2 & " IS NULL "
                End If
            Else
                If Len(Value2) > 0 Then
                    SQLWhereClause &= " AND " & Field2 & " = '" & Replace(Value2, "'", "''") & "'"
                Else
                    SQLWhereClause &= " AND " & Field2 & " = '' "
                End If
            End If
        End If
        If Len(Field3) = 0 Then
        Else
            If Field3 = "AgeOn31Aug" Or Field3 = "Size" Then
                If Len(Value3) > 0 Then
                    SQLWhereClause &= " AND " & Field3 & " = " & NumericSQLValue(Value3)
                Else
                    SQLWhereClause &= " AND " & Field3 & " IS NULL "
                End If
            Else
                If Len(Value3) > 0 Then
                    SQLWhereClause &= " AND " & Field3 & " = '" & Replace(Value3, "'", "''") & "'"
                Else
                    SQLWhereClause &= " AND " & Field3 & " = '' "
                End If
            End If
        End If
        If Len(Field4) = 0 Then
        Else
            If Field4 = "AgeOn31Aug" Or Field4 = "Size" Then
                If Len(Value4) > 0 Then
                    SQLWhereClause &= " AND " & Field4 & " = " & NumericSQLValue(Value4)
                Else
                    SQLWhereClause &= " AND " & Field4 & " IS NULL "
                End If
            Else
                If Len(Value4) > 0 Then
                    SQLWhereClause &= " AND " & Field4 & " = '" & Replace(Value4, "'", "''") & "'"
                Else
                    SQLWhereClause &= " AND " & Field4 & " = '' "
                End If
            End If
        End If


        'check if a filter is being used
        Dim SavedView As Integer = 0
        ' An unselected combo gives Nothing, which converts to 0 and so skips the saved view
        ' filter.
        SavedView = L3VAAnalysisAllGrouping.cboSavedView.SelectedValue
        'now create text to filter grid
        Dim FilterWhereClause As String = ""
        FilterWhereClause = Load_FilterArray(SavedView)
        ' Only IDs above 0 add the saved view's expressions, appended after " AND " so they narrow
        ' the conditions built above.
        If SavedView > 0 Then
            FilterWhereClause = Load_FilterArray(SavedView)
            If Len(FilterWhereClause) > 0 Then
                SQLWhereClause &= " AND " & FilterWhereClause
            End If
        End If


        Return SQLWhereClause

    End Function

    ''' <summary>
    ''' Formats a grouping cell for a numeric comparison. Text that parses as a decimal under the
    ''' invariant culture is written back in invariant form, so "1,234.5" becomes 1234.5 whatever
    ''' the user's regional settings. Text that does not parse, such as "n/a", becomes a quoted
    ''' string literal with single quotes doubled.
    ''' </summary>
    Private Function NumericSQLValue(Value As String) As String
        Dim Number As Decimal
        If Decimal.TryParse(Value, Globalization.NumberStyles.Number, Globalization.CultureInfo.InvariantCulture, Number) Then
            Return Number.ToString(Globalization.CultureInfo.InvariantCulture)
        End If
        Return "'" & Replace(Value, "'", "''") & "'"
    End Function

    ''' <summary>
    ''' Fills all 26 display-name fields, one query each on UserDefinedFields, keyed by table name
    ''' and system column name. It runs once on load, and the names stay fixed while Back and Next
    ''' move through rows.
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
    ''' MoveBackRecord runs first so that GetGridSQLWhereClause reads the newly selected parent row.
    ''' Swapping the two lines would reload the rows for the previous selection.
    ''' </summary>
    Private Sub btnBack_Click(sender As Object, e As EventArgs) Handles btnBack.Click
        Try
            L3VAAnalysisAllGrouping.ExtendedDataGridView1.MoveBackRecord(True)
            LoadGrid(GetGridSQLWhereClause())
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Same order as Back: the parent's selection moves forward before the where clause is rebuilt
    ''' from it.
    ''' </summary>
    Private Sub btnNext_Click(sender As Object, e As EventArgs) Handles btnNext.Click
        Try
            L3VAAnalysisAllGrouping.ExtendedDataGridView1.MoveNextRecord(True)
            LoadGrid(GetGridSQLWhereClause())
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Re-enables the parent before closing. The Closing handler below does the same, so either
    ''' path leaves the parent usable.
    ''' </summary>
    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Try
            L3VAAnalysisAllGrouping.Enabled = True
            Me.Close()
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Runs on every close, including the window's own close box, so the parent is re-enabled even
    ''' when btnClose is not used.
    ''' </summary>
    Private Sub Qualification_Details_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        Try
            L3VAAnalysisAllGrouping.Enabled = True

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' When the screen holding Main.TabControl1 is the primary screen, the form's top-left corner
    ''' is kept at least 30 pixels from the left and 45 from the top. For example, dragging it to
    ''' (10, 100) puts it at (30, 100). A position that is already clamped passes both checks
    ''' unchanged.
    ''' </summary>
    Private Sub Details_Move(sender As Object, e As EventArgs) Handles MyBase.Move
        Try
            If System.Windows.Forms.Screen.FromControl(Main.TabControl1).Primary = True Then
                Dim MyX As Integer = Me.Location.X
                Dim MyY As Integer = Me.Location.Y
                If MyX < 30 Then MyX = 30
                If MyY < 45 Then MyY = 45
                Me.Location = New Point(MyX, MyY)
            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the saved view's filter expressions joined with AND. It returns an empty string when
    ''' the connection check fails or the view has no filter rows. If the query fails, an error is
    ''' shown and the result keeps only the expressions read so far. Each Expression is used as raw
    ''' SQL text, so it must already be a valid condition on the grid's data source.
    ''' </summary>
    Private Function Load_FilterArray(SavedViewID As String) As String
        Dim objarray As New ArrayList
        Dim FilterWhereClause As String = ""

        Dim DBConnectStr As New DBConnectionString
        Dim connectionString As String = DBConnectStr.DatabaseConnectionString
        If DBConnectStr.ConnectionOK = True Then
            Try
                Dim queryString As String = "SELECT ID, Expression FROM System_SavedView_Filter WHERE SavedViewID = @SavedViewID "
                Using connection As New SqlConnection(connectionString)
                    connection.Open()
                    Using command As New SqlCommand(queryString, connection)
                        ' The ID arrives as a String and is bound as a parameter rather than
                        ' spliced into the SQL text.
                        command.Parameters.AddWithValue("@SavedViewID", SavedViewID)

                        Dim reader As SqlDataReader = command.ExecuteReader
                        Dim dt As New DataTable
                        dt.Load(reader)
                        If dt.Rows.Count > 0 Then
                            ' Index 1 of each row is Expression, the second column in the SELECT
                            ' list above.
                            For Each RowObject In dt.Rows
                                'add the content to each arraylist
                                objarray.Add(RowObject.itemarray(1).ToString)
                            Next
                        End If

                    End Using
                End Using
            Catch ex As Exception
                ErrMsgbox.Show("There was a problem retrieving the Filter List from the database." & vbNewLine & ex.Message, ex.StackTrace)
            Finally

            End Try
        End If

        'now add array of filters to the where clase
        If IsNothing(objarray) = False Then
            If objarray.Count > 0 Then
                For Each item In objarray
                    ' Every asterisk is turned into a percent sign, the SQL LIKE wildcard, so Name
                    ' LIKE 'Sm*' runs as Name LIKE 'Sm%'. Each term is followed by " AND ", and
                    ' the trailing one is cut off below. For two expressions A and B, "A AND B AND
                    ' " loses its last five characters and becomes "A AND B".
                    FilterWhereClause &= Replace(item, "*", "%", 1) & " AND "
                Next
            End If
        End If

        'and remove last and (5 characters long)
        If Len(FilterWhereClause) > 0 Then FilterWhereClause = Mid(FilterWhereClause, 1, Len(FilterWhereClause) - 5)

        Return FilterWhereClause

    End Function


    ''' <summary>
    ''' Builds ten pairs for the grid's header text. Each inner list holds a column name at index 0
    ''' and its replacement header at index 1, with the parent's selected academic year inserted.
    ''' For example, with a selected year value of Y, EstPoints_L3VAStu is headed "Est (Y) (Final)".
    ''' </summary>
    Private Function ColumnHeaderReplacementTextArrayList() As List(Of List(Of String))
        Dim TextArrayList As New List(Of List(Of String))


        Dim I As Integer = 0
        ' The ten empty lists are created first so that indexes 0 to 9 below exist. Adding another
        ' pair needs this loop bound raised to match.
        Do Until I = 10
            TextArrayList.Add(New List(Of String))
            I += 1
        Loop
        ' An academic year must be selected on the parent. Otherwise SelectedValue is Nothing,
        ' ToString raises an exception, and the calling handler reports it.
        Dim SelectedAcademic As String = L3VAAnalysisAllGrouping.cboAcademicYearID.SelectedValue.ToString

        TextArrayList(0).Add("EstPoints_L3VAStu")
        TextArrayList(0).Add("Est (" & SelectedAcademic & ") (Final)")
        TextArrayList(1).Add("EstGrade_L3VAStu")
        TextArrayList(1).Add("Est G (" & SelectedAcademic & ") (Final)")
        TextArrayList(2).Add("ActPoints_L3VAStu2dp")
        TextArrayList(2).Add("Act (" & SelectedAcademic & ") (Final)")
        TextArrayList(3).Add("ActGrade_L3VAStu")
        TextArrayList(3).Add("Act G (" & SelectedAcademic & ") (Final)")
        TextArrayList(4).Add("VAScore_L3VAStu2dp")
        TextArrayList(4).Add("VA (" & SelectedAcademic & ") (Final)")
        TextArrayList(5).Add("GroupingEstGrade_L3VAStu")
        TextArrayList(5).Add("Est G (" & SelectedAcademic & ") (Final)")
        TextArrayList(6).Add("GroupingActGrade_L3VAStu")
        TextArrayList(6).Add("Act G (" & SelectedAcademic & ") (Final)")
        TextArrayList(7).Add("EnrolmentGradeVAScore_vs_AcYr")
        TextArrayList(7).Add("Enrol VA (" & SelectedAcademic & ")")
        TextArrayList(8).Add("EstPoints_AcYr")
        TextArrayList(8).Add("Est (" & SelectedAcademic & ")")
        TextArrayList(9).Add("EstGrade_AcYr")
        TextArrayList(9).Add("Est G (" & SelectedAcademic & ")")

        Return TextArrayList
    End Function


    ''' <summary>
    ''' Returns the column names to hide, based on the parent's checkboxes: each unchecked box adds
    ''' its whole group. EnrolmentGradeVAScore_vs_AcYr belongs to both the enrolment grade group and
    ''' the academic-year group. It is hidden when either box is unchecked and listed twice when
    ''' both are. With every box checked, the result is an empty array.
    ''' </summary>
    Private Function FieldsToHide() As String()
        Dim HiddenFields() As String = {}
        Dim EnrolmentGradePoints() As String = {"EnrolmentGrade", "EnrolmentPoints", "EnrolmentGradeVAScore_vs_MostRecent", "EnrolmentGradeVAScore_vs_MostRecent_NationalBanding"}
        Dim EnrolmentGradePackage() As String = {"EnrolmentGradeVAScore_vs_AcYr"}
        Dim DfEVA() As String = {"QOEPoints_Final", "QOEPoints_GCSE_Final", "EstPoints_L3VAStu", "EstGrade_L3VAStu", "ActPoints_L3VAStu", "ActGrade_L3VAStu", "VAScore_L3VAStu", "VAScore_vs_MostRecent"}
        Dim EstActPackagedGradePoints() As String = {"EstPoints_AcYr", "EstGrade_AcYr"}
        Dim IY() As String = {"IYMostRecentGrade", "IYMostRecentPoints", "IYMostRecent_vs_RecentTarget", "IYMostRecent_vs_RecentTarget_NationalBanding"}
        Dim Point1() As String = {"Point1_Grade", "Point1_Points", "Point1_vs_MostRecent"}
        Dim Point2() As String = {"Point2_Grade", "Point2_Points", "Point2_vs_MostRecent"}
        Dim Point3() As String = {"Point3_Grade", "Point3_Points", "Point3_vs_MostRecent"}
        Dim Point4() As String = {"Point4_Grade", "Point4_Points", "Point4_vs_MostRecent"}
        Dim Point5() As String = {"Point5_Grade", "Point5_Points", "Point5_vs_MostRecent"}
        Dim Point6() As String = {"Point6_Grade", "Point6_Points", "Point6_vs_MostRecent"}
        Dim Point7() As String = {"Point7_Grade", "Point7_Points", "Point7_vs_MostRecent"}
        Dim Point8() As String = {"Point8_Grade", "Point8_Points", "Point8_vs_MostRecent"}
        Dim Point9() As String = {"Point9_Grade", "Point9_Points", "Point9_vs_MostRecent"}
        Dim Point10() As String = {"Point10_Grade", "Point10_Points", "Point10_vs_MostRecent"}
        Dim Point11() As String = {"Point11_Grade", "Point11_Points", "Point11_vs_MostRecent"}
        Dim Point12() As String = {"Point12_Grade", "Point12_Points", "Point12_vs_MostRecent"}


        If L3VAAnalysisAllGrouping.chkShowEnrolmentGradePoints.Checked = False Then
            For Each col In EnrolmentGradePoints
                HiddenFields = HiddenFields.Concat({col}).ToArray
            Next
            For Each col In EnrolmentGradePackage
                HiddenFields = HiddenFields.Concat({col}).ToArray
            Next
        End If

        ' The DfEVA group hides eight columns, covering QOE points, estimates, actuals and VA
        ' scores.
        If L3VAAnalysisAllGrouping.chkShowDfEVA.Checked = False Then
            For Each col In DfEVA
                HiddenFields = HiddenFields.Concat({col}).ToArray
            Next
        End If

        If L3VAAnalysisAllGrouping.chkAcYrGradesPoints.Checked = False Then
            For Each col In EstActPackagedGradePoints
                HiddenFields = HiddenFields.Concat({col}).ToArray
            Next
            For Each col In EnrolmentGradePackage
                HiddenFields = HiddenFields.Concat({col}).ToArray
            Next
        End If

        If L3VAAnalysisAllGrouping.chkIY.Checked = False Then
            For Each col In IY
                HiddenFields = HiddenFields.Concat({col}).ToArray
            Next
        End If

        'Points
        If L3VAAnalysisAllGrouping.chkPoint1.Checked = False Then
            For Each col In Point1
                HiddenFields = HiddenFields.Concat({col}).ToArray
            Next
        End If
        ' Points 1 to 12 each have their own checkbox and a group of three columns, added in the
        ' same way as Point1 above.
        If L3VAAnalysisAllGrouping.chkPoint2.Checked = False Then
            For Each col In Point2
                HiddenFields = HiddenFields.Concat({col}).ToArray
            Next
        End If
        If L3VAAnalysisAllGrouping.chkPoint3.Checked = False Then
            For Each col In Point3
                HiddenFields = HiddenFields.Concat({col}).ToArray
            Next
        End If
        If L3VAAnalysisAllGrouping.chkPoint4.Checked = False Then
            For Each col In Point4
                HiddenFields = HiddenFields.Concat({col}).ToArray
            Next
        End If
        If L3VAAnalysisAllGrouping.chkPoint5.Checked = False Then
            For Each col In Point5
                HiddenFields = HiddenFields.Concat({col}).ToArray
            Next
        End If
        If L3VAAnalysisAllGrouping.chkPoint6.Checked = False Then
            For Each col In Point6
                HiddenFields = HiddenFields.Concat({col}).ToArray
            Next
        End If
        If L3VAAnalysisAllGrouping.chkPoint7.Checked = False Then
            For Each col In Point7
                HiddenFields = HiddenFields.Concat({col}).ToArray
            Next
        End If
        If L3VAAnalysisAllGrouping.chkPoint8.Checked = False Then
            For Each col In Point8
                HiddenFields = HiddenFields.Concat({col}).ToArray
            Next
        End If
        If L3VAAnalysisAllGrouping.chkPoint9.Checked = False Then
            For Each col In Point9
                HiddenFields = HiddenFields.Concat({col}).ToArray
            Next
        End If
        If L3VAAnalysisAllGrouping.chkPoint10.Checked = False Then
            For Each col In Point10
                HiddenFields = HiddenFields.Concat({col}).ToArray
            Next
        End If
        If L3VAAnalysisAllGrouping.chkPoint11.Checked = False Then
            For Each col In Point11
                HiddenFields = HiddenFields.Concat({col}).ToArray
            Next
        End If
        If L3VAAnalysisAllGrouping.chkPoint12.Checked = False Then
            For Each col In Point12
                HiddenFields = HiddenFields.Concat({col}).ToArray
            Next
        End If


        ' Columns appear in the order the checks run, because each Concat call adds to the end of
        ' the array.
        Return HiddenFields
    End Function

End Class
