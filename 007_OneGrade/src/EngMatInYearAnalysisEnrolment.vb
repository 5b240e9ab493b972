' Shows English or Maths in-year enrolment data for one academic year in ExtendedDataGridView1,
' and can rebuild the summary tables behind it. The constructor fills the three option combo boxes
' and reads the user-defined field labels into form fields. It also fills the add and remove
' column lists and shows the summary time and the points-scheme label. PopulateGrid runs from the
' Show button and after each column add or remove; it turns the combo choices, the checkboxes and
' the items still in cboAddColumn into a where clause and a hide list, then binds the grid.
' PopulateCombos must have filled the label fields before PopulateGrid runs, because the hide
' list, the label-to-column mapping and the header replacements all read them. btnSummarise_Click
' runs the summary stored procedure and then refreshes the two labels.
Option Explicit On

Imports System.Data.SqlClient

Public Class EngMatInYearAnalysisEnrolment

    ''' <summary>
    ''' Display labels for the enrolment user-defined columns, filled once by PopulateCombos. They
    ''' stay empty strings until then. An empty label makes PopulateGrid hide that column. A
    ''' non-empty label is what the add-column list shows, and it becomes the column's header text.
    ''' </summary>
    Dim EnrolmentUserDefinedString1 As String = ""
    Dim EnrolmentUserDefinedString2 As String = ""
    Dim EnrolmentUserDefinedString3 As String = ""
    Dim EnrolmentUserDefinedString4 As String = ""
    Dim EnrolmentUserDefinedNumber As String = ""
    Dim EnrolmentUserDefinedDate As String = ""
    Dim EnrolmentUserDefinedString5 As String = ""
    Dim EnrolmentUserDefinedString6 As String = ""
    Dim EnrolmentUserDefinedString7 As String = ""
    Dim EnrolmentUserDefinedString8 As String = ""
    Dim EnrolmentUserDefinedNumber2 As String = ""

    ''' <summary>
    ''' Student labels cover the same system names as the enrolment set, read from rows with
    ''' TableName 'Student'. Which field holds a label is the only thing that ties it to its Student
    ''' column.
    ''' </summary>
    Dim StudentUserDefinedString1 As String = ""
    Dim StudentUserDefinedString2 As String = ""
    Dim StudentUserDefinedString3 As String = ""
    Dim StudentUserDefinedString4 As String = ""
    Dim StudentUserDefinedNumber As String = ""
    Dim StudentUserDefinedDate As String = ""
    Dim StudentUserDefinedString5 As String = ""
    Dim StudentUserDefinedString6 As String = ""
    Dim StudentUserDefinedString7 As String = ""
    Dim StudentUserDefinedString8 As String = ""
    Dim StudentUserDefinedNumber2 As String = ""

    ''' <summary>
    ''' Only four course labels exist, all string fields. The course set has no number or date field
    ''' in the lookups, the hide rules or the header pairs.
    ''' </summary>
    Dim CourseUserDefinedString1 As String = ""
    Dim CourseUserDefinedString2 As String = ""
    Dim CourseUserDefinedString3 As String = ""
    Dim CourseUserDefinedString4 As String = ""

    ''' <summary>
    ''' The order matters. The combo boxes are filled before the user-defined labels and the column
    ''' lists, and the summary time and points-scheme label come last. The grid is not bound here;
    ''' it is first bound when the Show button passes validation.
    ''' </summary>
    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        Try
            ' Each Load_ method has its own Try. A database failure in one shows its own message,
            ' and the constructor still goes on to the next step.
            Call Load_cboAcademicYearID()

            Call Load_cboEngMatType()

            Call Load_cboStartPointsOptions()

            ' PopulateCombos and LoadSummaryTime have no Try of their own. An exception from
            ' either jumps to the Catch below, and every later step is skipped, including the
            ' tooltip.
            Call PopulateCombos()
            Call LoadSummaryTime()
            LoadInformationLabel()

            ' The ToolTip is a local object. It only attaches the hint text to btnPopulateGrid and
            ' is not kept in a field.
            Dim btnPopulateGrid_ToolTip As New ToolTip
            btnPopulateGrid_ToolTip.SetToolTip(btnPopulateGrid, "Show data in the main grid depending on the options chosen.")

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Returns an empty string when an academic year is selected, and a message otherwise. Callers
    ''' treat a zero-length result as valid. The ElseIf runs only when SelectedValue is not Nothing,
    ''' so ToString always has an object to call on.
    ''' </summary>
    Private Function ValidateAcYr() As String
        ValidateAcYr = ""
        If IsNothing(cboAcademicYearID.SelectedValue) Then
            ValidateAcYr += "Please select an Academic Year from the list."
        ElseIf String.IsNullOrWhiteSpace(cboAcademicYearID.SelectedValue.ToString) Then
            ValidateAcYr += "Please select an Academic Year from the list."
        End If
    End Function

    ''' <summary>
    ''' Same rule as ValidateAcYr for the English/Maths combo. An empty result means valid; a
    ''' selection that is Nothing or whitespace returns a prompt.
    ''' </summary>
    Private Function ValidateEngMatType() As String
        ValidateEngMatType = ""
        If IsNothing(cboEngMat.SelectedValue) Then
            ValidateEngMatType += "Please select English / Maths from the list."
        ElseIf String.IsNullOrWhiteSpace(cboEngMat.SelectedValue.ToString) Then
            ValidateEngMatType += "Please select English / Maths Year from the list."
        End If
    End Function

    ''' <summary>
    ''' Same empty-means-valid pattern for the InYear/Cumulative combo, whose values come from
    ''' Load_cboStartPointsOptions.
    ''' </summary>
    Private Function ValidatecboStartPointsOptions() As String
        ValidatecboStartPointsOptions = ""
        If IsNothing(cboStartPointsOptions.SelectedValue) Then
            ValidatecboStartPointsOptions += "Please select InYear / Cumulative from the list."
        ElseIf String.IsNullOrWhiteSpace(cboStartPointsOptions.SelectedValue.ToString) Then
            ValidatecboStartPointsOptions += "Please select InYear / Cumulative from the list."
        End If
    End Function

    ''' <summary>
    ''' Reads the [Value] of one SystemSettingFlag row and converts it with CBool. True shows the
    ''' new-scheme text and false shows the old-scheme text. It runs at construction and again after
    ''' a summary rebuild.
    ''' </summary>
    Private Sub LoadInformationLabel()
        ' Any exception, including a value CBool cannot convert, is caught and ignored. The label
        ' then keeps whatever text it had.
        Try
            If CBool(SQLData.GetSingleSQLStringValue("SELECT [Value] FROM SystemSettingFlag WHERE [ID] = 22")) Then
                lblSystemSetting_PointsInfo.Text = "The Summary is using the new English/Maths Points scheme from 19/20 onwards (System Setting)"
            Else
                lblSystemSetting_PointsInfo.Text = "The Summary is using the old English/Maths Points scheme prior to 19/20 (System Setting)"
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The grid is only built when both the year and the English/Maths checks return empty strings.
    ''' </summary>
    Private Sub btnPopulateGrid_Click(sender As Object, e As EventArgs) Handles btnPopulateGrid.Click
        Try
            ' Each Validate function is called again for the message. Both only read the combo
            ' boxes, so the second call gives the same text as the first.
            If Len(ValidateAcYr) = 0 And Len(ValidateEngMatType) = 0 Then
                Call PopulateGrid()
            Else
                ' Both messages are joined with a line break. If only the year is missing, the box
                ' shows the year prompt followed by an empty line from the English/Maths check.
                MsgBox(ValidateAcYr() + vbCrLf + ValidateEngMatType(), vbInformation, GlobalVariables.ApplicationName)
            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Builds every grid setting from the current screen state, then binds. The where clause comes
    ''' from the year and subject combos. The hide list is built in this order: optional columns not
    ''' yet added, user-defined columns with no label, DfE columns, per-point columns and the InYear
    ''' or Cumulative start set. Nothing is validated here. A Nothing year selection makes the
    ''' ToString below throw, and the exception reaches the caller's Catch.
    ''' </summary>
    Private Sub PopulateGrid()
        Dim whereclause_AcademicYearID As String = ""

        ' Doubles any single quote and wraps the value in quotes to make a SQL string literal. For
        ' example, a SelectedValue of AB'C becomes 'AB''C'.
        whereclause_AcademicYearID = "'" & Replace(cboAcademicYearID.SelectedValue.ToString, "'", "''") & "'"

        'code to only show first 12 points
        Dim ColArrayListToUse As DataSourceColumnSpecification = New DataSourceColumnSpecification()

        'Where EngMatType < > Both (uses ERW on its own), In Maths (uses both E & M) can only use the Latest.
        'Or in Latest DataView the English is synonymous with Reading, Maths with Writing, Therefore where only 1 exists could be either original / resit
        'Reading, Writing, English & Maths when 2 exist they must be original / resit

        Dim whereclause_EngMatType As String = ""
        ' SelectedValue is an Object compared to a string. Only the exact value Maths picks the
        ' Maths filter; any other value, including English, filters on English.
        If cboEngMat.SelectedValue = "Maths" Then
            whereclause_EngMatType = " EngMatType = 'Maths'"
        Else
            whereclause_EngMatType = " EngMatType = 'English'"
        End If


        ' The grid is told a source name rather than given data. The details form is also named as
        ' a string, and the grid is given this form as its parent.
        ExtendedDataGridView1.DataSource = "EngMat_Enrolment_InYear"

        ' With year value X and Maths chosen, the clause reads " AcademicYearID = 'X' AND
        ' EngMatType = 'Maths'". The doubled space comes from the leading space in the EngMatType
        ' fragment.
        ExtendedDataGridView1.WhereClause = " AcademicYearID = " & whereclause_AcademicYearID & " AND " & whereclause_EngMatType
        ExtendedDataGridView1.DetailsForm = "EngMatInYearAnalysisEnrolment_Details"

        ExtendedDataGridView1.ParentGridForm = Me
        ' The column specification object supplies the column list for this source name.
        ExtendedDataGridView1.ColumnArrayList = ColArrayListToUse.EngMat_Enrolment_InYearColumnList

        ExtendedDataGridView1.ColorCells = True
        ExtendedDataGridView1.HeaderFontSize = 6.5
        ExtendedDataGridView1.ShowFooter = True
        ExtendedDataGridView1.BorderStyle = BorderStyle.None

        ' Built from the current label fields, so it must run after PopulateCombos. Otherwise
        ' every replacement header would be an empty string.
        ExtendedDataGridView1.ReplacementHeaderTextColumnArrayList = ColumnHeaderReplacementTextArrayList()

        ' CumulativeColumns and InYearColumns are parallel sets of nine names each. The
        ' InYear/Cumulative choice near the end hides exactly one of the two sets.
        Dim CumulativeColumns() As String = {"CumulativeStartPoints", "CumulativeStartInfo", "CumulativeStartQOE_HighestGrade", "CumulativeStartQOE_HighestQualType",
        "CumulativeProgress", "CumulativeCappedProgress", "CumulativeMaxPotentialProgress", "CumulativeTargetGrade", "CumulativeTargetPoints"}
        Dim InYearColumns() As String = {"StartPoints", "StartInfo", "StartQOE_HighestGrade", "StartQOE_HighestQualType",
        "Progress", "CappedProgress", "MaxPotentialProgress", "TargetGrade", "TargetPoints"}

        ' Each append uses Concat and ToArray to make a new array, so order is kept. No step
        ' removes duplicates, so a name can appear more than once when the grid receives the list.
        Dim ColumnsToHide() As String = {}

        ' These six DfE columns are hidden as a block unless chkShowDfEInfo is ticked.
        Dim DfEInfoColumns() As String = {"DfE3Yr_Progress", "DfE3Yr_Progress_Year", "DFE3Yr_Progress_StudentInMeasure",
        "College_vs_DfE_Progress", "DfE3Yr_BaselinePoints", "DfE3Yr_HighestPoints"}

        'loop over existing array, adding the replacements
        For Each ColumnToHide As String In FieldsToHide()

            ' FieldsToHide returns the optional columns still waiting in cboAddColumn. For
            ' user-defined fields these are labels, not column names, so each label is mapped back
            ' to its system column here. For example, if StudentUserDefinedString1 holds House and
            ' House has not been added, the item becomes StudentUserDefinedString1 and that column
            ' is hidden. Labels never match empty strings here, because PopulateCombos left blank
            ' labels out of cboAddColumn. The Contains check skips the mapping when that system
            ' name is already in the list.
            If ColumnToHide = StudentUserDefinedString1 AndAlso Not ColumnsToHide.Contains("StudentUserDefinedString1") Then
                ColumnToHide = "StudentUserDefinedString1"
            End If
            If ColumnToHide = StudentUserDefinedString2 AndAlso Not ColumnsToHide.Contains("StudentUserDefinedString2") Then
                ColumnToHide = "StudentUserDefinedString2"
            End If
            If ColumnToHide = StudentUserDefinedString3 AndAlso Not ColumnsToHide.Contains("StudentUserDefinedString3") Then
                ColumnToHide = "StudentUserDefinedString3"
            End If
            If ColumnToHide = StudentUserDefinedString4 AndAlso Not ColumnsToHide.Contains("StudentUserDefinedString4") Then
                ColumnToHide = "StudentUserDefinedString4"
            End If
            If ColumnToHide = StudentUserDefinedNumber AndAlso Not ColumnsToHide.Contains("StudentUserDefinedNumber") Then
                ColumnToHide = "StudentUserDefinedNumber"
            End If
            If ColumnToHide = StudentUserDefinedDate AndAlso Not ColumnsToHide.Contains("StudentUserDefinedDate") Then
                ColumnToHide = "StudentUserDefinedDate"
            End If
            If ColumnToHide = StudentUserDefinedString5 AndAlso Not ColumnsToHide.Contains("StudentUserDefinedString5") Then
                ColumnToHide = "StudentUserDefinedString5"
            End If
            If ColumnToHide = StudentUserDefinedString6 AndAlso Not ColumnsToHide.Contains("StudentUserDefinedString6") Then
                ColumnToHide = "StudentUserDefinedString6"
            End If
            If ColumnToHide = StudentUserDefinedString7 AndAlso Not ColumnsToHide.Contains("StudentUserDefinedString7") Then
                ColumnToHide = "StudentUserDefinedString7"
            End If
            If ColumnToHide = StudentUserDefinedString8 AndAlso Not ColumnsToHide.Contains("StudentUserDefinedString8") Then
                ColumnToHide = "StudentUserDefinedString8"
            End If
            If ColumnToHide = StudentUserDefinedNumber2 AndAlso Not ColumnsToHide.Contains("StudentUserDefinedNumber2") Then
                ColumnToHide = "StudentUserDefinedNumber2"
            End If
            If ColumnToHide = EnrolmentUserDefinedString1 AndAlso Not ColumnsToHide.Contains("EnrolmentUserDefinedString1") Then
                ColumnToHide = "EnrolmentUserDefinedString1"
            End If
            If ColumnToHide = EnrolmentUserDefinedString2 AndAlso Not ColumnsToHide.Contains("EnrolmentUserDefinedString2") Then
                ColumnToHide = "EnrolmentUserDefinedString2"
            End If
            If ColumnToHide = EnrolmentUserDefinedString3 AndAlso Not ColumnsToHide.Contains("EnrolmentUserDefinedString3") Then
                ColumnToHide = "EnrolmentUserDefinedString3"
            End If
            If ColumnToHide = EnrolmentUserDefinedString4 AndAlso Not ColumnsToHide.Contains("EnrolmentUserDefinedString4") Then
                ColumnToHide = "EnrolmentUserDefinedString4"
            End If
            If ColumnToHide = EnrolmentUserDefinedNumber AndAlso Not ColumnsToHide.Contains("EnrolmentUserDefinedNumber") Then
                ColumnToHide = "EnrolmentUserDefinedNumber"
            End If
            If ColumnToHide = EnrolmentUserDefinedDate AndAlso Not ColumnsToHide.Contains("EnrolmentUserDefinedDate") Then
                ColumnToHide = "EnrolmentUserDefinedDate"
            End If
            If ColumnToHide = EnrolmentUserDefinedString5 AndAlso Not ColumnsToHide.Contains("EnrolmentUserDefinedString5") Then
                ColumnToHide = "EnrolmentUserDefinedString5"
            End If
            If ColumnToHide = EnrolmentUserDefinedString6 AndAlso Not ColumnsToHide.Contains("EnrolmentUserDefinedString6") Then
                ColumnToHide = "EnrolmentUserDefinedString6"
            End If
            If ColumnToHide = EnrolmentUserDefinedString7 AndAlso Not ColumnsToHide.Contains("EnrolmentUserDefinedString7") Then
                ColumnToHide = "EnrolmentUserDefinedString7"
            End If
            If ColumnToHide = EnrolmentUserDefinedString8 AndAlso Not ColumnsToHide.Contains("EnrolmentUserDefinedString8") Then
                ColumnToHide = "EnrolmentUserDefinedString8"
            End If
            If ColumnToHide = EnrolmentUserDefinedNumber2 AndAlso Not ColumnsToHide.Contains("EnrolmentUserDefinedNumber2") Then
                ColumnToHide = "EnrolmentUserDefinedNumber2"
            End If
            ' After a match, the item holds a system name, which later label comparisons in this
            ' chain do not normally equal. Fixed names such as DOB match no label and pass through
            ' unchanged.
            If ColumnToHide = CourseUserDefinedString1 AndAlso Not ColumnsToHide.Contains("CourseUserDefinedString1") Then
                ColumnToHide = "CourseUserDefinedString1"
            End If
            If ColumnToHide = CourseUserDefinedString2 AndAlso Not ColumnsToHide.Contains("CourseUserDefinedString2") Then
                ColumnToHide = "CourseUserDefinedString2"
            End If
            If ColumnToHide = CourseUserDefinedString3 AndAlso Not ColumnsToHide.Contains("CourseUserDefinedString3") Then
                ColumnToHide = "CourseUserDefinedString3"
            End If
            If ColumnToHide = CourseUserDefinedString4 AndAlso Not ColumnsToHide.Contains("CourseUserDefinedString4") Then
                ColumnToHide = "CourseUserDefinedString4"
            End If

            ' The mapped system name, or the fixed column name as it was, is appended to the hide
            ' list.
            ColumnsToHide = ColumnsToHide.Concat(New String() {ColumnToHide}).ToArray()
        Next

        'list of User Defined Field columns - if empty then hide automatically
        If StudentUserDefinedString1 = "" Then
            ' A user-defined field with no label is hidden even though it never appeared in the
            ' add list. VB string equality treats Nothing as equal to "", so a Nothing label is
            ' hidden too.
            ColumnsToHide = ColumnsToHide.Concat(New String() {"StudentUserDefinedString1"}).ToArray()
        Else
        End If
        If StudentUserDefinedString2 = "" Then
            ColumnsToHide = ColumnsToHide.Concat(New String() {"StudentUserDefinedString2"}).ToArray()
        Else
        End If
        If StudentUserDefinedString3 = "" Then
            ColumnsToHide = ColumnsToHide.Concat(New String() {"StudentUserDefinedString3"}).ToArray()
        Else
        End If
        If StudentUserDefinedString4 = "" Then
            ColumnsToHide = ColumnsToHide.Concat(New String() {"StudentUserDefinedString4"}).ToArray()
        Else
        End If
        If StudentUserDefinedNumber = "" Then
            ColumnsToHide = ColumnsToHide.Concat(New String() {"StudentUserDefinedNumber"}).ToArray()
        Else
        End If
        If StudentUserDefinedDate = "" Then
            ColumnsToHide = ColumnsToHide.Concat(New String() {"StudentUserDefinedDate"}).ToArray()
        Else
        End If
        If StudentUserDefinedString5 = "" Then
            ColumnsToHide = ColumnsToHide.Concat(New String() {"StudentUserDefinedString5"}).ToArray()
        Else
        End If
        If StudentUserDefinedString6 = "" Then
            ColumnsToHide = ColumnsToHide.Concat(New String() {"StudentUserDefinedString6"}).ToArray()
        Else
        End If
        If StudentUserDefinedString7 = "" Then
            ColumnsToHide = ColumnsToHide.Concat(New String() {"StudentUserDefinedString7"}).ToArray()
        Else
        End If
        If StudentUserDefinedString8 = "" Then
            ColumnsToHide = ColumnsToHide.Concat(New String() {"StudentUserDefinedString8"}).ToArray()
        Else
        End If
        If StudentUserDefinedNumber2 = "" Then
            ColumnsToHide = ColumnsToHide.Concat(New String() {"StudentUserDefinedNumber2"}).ToArray()
        Else
        End If
        ' The enrolment labels follow the same rule: an empty label hides its column.
        If EnrolmentUserDefinedString1 = "" Then
            ColumnsToHide = ColumnsToHide.Concat(New String() {"EnrolmentUserDefinedString1"}).ToArray()
        Else
        End If
        If EnrolmentUserDefinedString2 = "" Then
            ColumnsToHide = ColumnsToHide.Concat(New String() {"EnrolmentUserDefinedString2"}).ToArray()
        Else
        End If
        If EnrolmentUserDefinedString3 = "" Then
            ColumnsToHide = ColumnsToHide.Concat(New String() {"EnrolmentUserDefinedString3"}).ToArray()
        Else
        End If
        If EnrolmentUserDefinedString4 = "" Then
            ColumnsToHide = ColumnsToHide.Concat(New String() {"EnrolmentUserDefinedString4"}).ToArray()
        Else
        End If
        If EnrolmentUserDefinedNumber = "" Then
            ColumnsToHide = ColumnsToHide.Concat(New String() {"EnrolmentUserDefinedNumber"}).ToArray()
        Else
        End If

        If EnrolmentUserDefinedDate = "" Then
            ColumnsToHide = ColumnsToHide.Concat(New String() {"EnrolmentUserDefinedDate"}).ToArray()
        Else
        End If
        If EnrolmentUserDefinedString5 = "" Then
            ColumnsToHide = ColumnsToHide.Concat(New String() {"EnrolmentUserDefinedString5"}).ToArray()
        Else
        End If
        If EnrolmentUserDefinedString6 = "" Then
            ColumnsToHide = ColumnsToHide.Concat(New String() {"EnrolmentUserDefinedString6"}).ToArray()
        Else
        End If
        If EnrolmentUserDefinedString7 = "" Then
            ColumnsToHide = ColumnsToHide.Concat(New String() {"EnrolmentUserDefinedString7"}).ToArray()
        Else
        End If
        If EnrolmentUserDefinedString8 = "" Then
            ColumnsToHide = ColumnsToHide.Concat(New String() {"EnrolmentUserDefinedString8"}).ToArray()
        Else
        End If
        If EnrolmentUserDefinedNumber2 = "" Then
            ColumnsToHide = ColumnsToHide.Concat(New String() {"EnrolmentUserDefinedNumber2"}).ToArray()
        Else
        End If

        ' The course labels follow the same rule, for the four course string columns only.
        If CourseUserDefinedString1 = "" Then
            ColumnsToHide = ColumnsToHide.Concat(New String() {"CourseUserDefinedString1"}).ToArray()
        Else
        End If
        If CourseUserDefinedString2 = "" Then
            ColumnsToHide = ColumnsToHide.Concat(New String() {"CourseUserDefinedString2"}).ToArray()
        Else
        End If
        If CourseUserDefinedString3 = "" Then
            ColumnsToHide = ColumnsToHide.Concat(New String() {"CourseUserDefinedString3"}).ToArray()
        Else
        End If
        If CourseUserDefinedString4 = "" Then
            ColumnsToHide = ColumnsToHide.Concat(New String() {"CourseUserDefinedString4"}).ToArray()
        Else
        End If

        'DfEColumns
        If chkShowDfEInfo.Checked = False Then
            ' Runs only when the DfE checkbox is clear, and appends all six DfE names.
            For Each datItem As String In DfEInfoColumns
                ColumnsToHide = ColumnsToHide.Concat(New String() {datItem}).ToArray()
            Next
        End If


        ' Each of the twelve points and the latest point follows the same rule. If its checkbox is
        ' clear, all four of its columns are hidden: points, grade, in-year progress and
        ' cumulative progress. If it is ticked, only the progress column for the other start mode
        ' is hidden. For example, with chkPoint3 ticked and Cumulative chosen, IYProgress3 is
        ' hidden and IYPoints3, IYGrade3 and CumulativeIYProgress3 stay visible.
        If ChkPoint1.Checked = False Then
            'Static column - will always be hidden if not selected on screen - EXAMPLE
            ColumnsToHide = ColumnsToHide.Concat(New String() {"IYPoints1"}).ToArray()
            ColumnsToHide = ColumnsToHide.Concat(New String() {"IYGrade1"}).ToArray()
            ColumnsToHide = ColumnsToHide.Concat(New String() {"IYProgress1"}).ToArray()
            ColumnsToHide = ColumnsToHide.Concat(New String() {"CumulativeIYProgress1"}).ToArray()
        Else
            ' Only the exact value InYear takes this branch; any other selection value falls to
            ' the cumulative side.
            If cboStartPointsOptions.SelectedValue = "InYear" Then
                'Show InYearPoint
                'IYProgress1
                ColumnsToHide = ColumnsToHide.Concat(New String() {"CumulativeIYProgress1"}).ToArray()
            Else
                'Show CumulativeIYPoint
                'CumulativeIYProgress1
                ColumnsToHide = ColumnsToHide.Concat(New String() {"IYProgress1"}).ToArray()
            End If
        End If

        ' Point 2 uses the same four-column rule as point 1.
        If chkPoint2.Checked = False Then
            'Static column - will always be hidden if not selected on screen - EXAMPLE
            ColumnsToHide = ColumnsToHide.Concat(New String() {"IYPoints2"}).ToArray()
            ColumnsToHide = ColumnsToHide.Concat(New String() {"IYGrade2"}).ToArray()
            ColumnsToHide = ColumnsToHide.Concat(New String() {"IYProgress2"}).ToArray()
            ColumnsToHide = ColumnsToHide.Concat(New String() {"CumulativeIYProgress2"}).ToArray()
        Else
            If cboStartPointsOptions.SelectedValue = "InYear" Then
                'Show InYearPoint
                ColumnsToHide = ColumnsToHide.Concat(New String() {"CumulativeIYProgress2"}).ToArray()
            Else
                'Show CumulativeIYPoint
                ColumnsToHide = ColumnsToHide.Concat(New String() {"IYProgress2"}).ToArray()
            End If
        End If

        ' Point 3 uses the same four-column rule as point 1.
        If chkPoint3.Checked = False Then
            'Static column - will always be hidden if not selected on screen - EXAMPLE
            ColumnsToHide = ColumnsToHide.Concat(New String() {"IYPoints3"}).ToArray()
            ColumnsToHide = ColumnsToHide.Concat(New String() {"IYGrade3"}).ToArray()
            ColumnsToHide = ColumnsToHide.Concat(New String() {"IYProgress3"}).ToArray()
            ColumnsToHide = ColumnsToHide.Concat(New String() {"CumulativeIYProgress3"}).ToArray()
        Else
            If cboStartPointsOptions.SelectedValue = "InYear" Then
                'Show InYearPoint
                ColumnsToHide = ColumnsToHide.Concat(New String() {"CumulativeIYProgress3"}).ToArray()
            Else
                'Show CumulativeIYPoint
                ColumnsToHide = ColumnsToHide.Concat(New String() {"IYProgress3"}).ToArray()
            End If
        End If

        ' Point 4 uses the same four-column rule as point 1.
        If chkPoint4.Checked = False Then
            'Static column - will always be hidden if not selected on screen - EXAMPLE
            ColumnsToHide = ColumnsToHide.Concat(New String() {"IYPoints4"}).ToArray()
            ColumnsToHide = ColumnsToHide.Concat(New String() {"IYGrade4"}).ToArray()
            ColumnsToHide = ColumnsToHide.Concat(New String() {"IYProgress4"}).ToArray()
            ColumnsToHide = ColumnsToHide.Concat(New String() {"CumulativeIYProgress4"}).ToArray()
        Else
            If cboStartPointsOptions.SelectedValue = "InYear" Then
                'Show InYearPoint
                ColumnsToHide = ColumnsToHide.Concat(New String() {"CumulativeIYProgress4"}).ToArray()
            Else
                'Show CumulativeIYPoint
                ColumnsToHide = ColumnsToHide.Concat(New String() {"IYProgress4"}).ToArray()
            End If
        End If

        ' Point 5 uses the same four-column rule as point 1.
        If chkPoint5.Checked = False Then
            'Static column - will always be hidden if not selected on screen - EXAMPLE
            ColumnsToHide = ColumnsToHide.Concat(New String() {"IYPoints5"}).ToArray()
            ColumnsToHide = ColumnsToHide.Concat(New String() {"IYGrade5"}).ToArray()
            ColumnsToHide = ColumnsToHide.Concat(New String() {"IYProgress5"}).ToArray()
            ColumnsToHide = ColumnsToHide.Concat(New String() {"CumulativeIYProgress5"}).ToArray()
        Else
            If cboStartPointsOptions.SelectedValue = "InYear" Then
                'Show InYearPoint
                ColumnsToHide = ColumnsToHide.Concat(New String() {"CumulativeIYProgress5"}).ToArray()
            Else
                'Show CumulativeIYPoint
                ColumnsToHide = ColumnsToHide.Concat(New String() {"IYProgress5"}).ToArray()
            End If
        End If

        ' Point 6 uses the same four-column rule as point 1.
        If chkPoint6.Checked = False Then
            'Static column - will always be hidden if not selected on screen - EXAMPLE
            ColumnsToHide = ColumnsToHide.Concat(New String() {"IYPoints6"}).ToArray()
            ColumnsToHide = ColumnsToHide.Concat(New String() {"IYGrade6"}).ToArray()
            ColumnsToHide = ColumnsToHide.Concat(New String() {"IYProgress6"}).ToArray()
            ColumnsToHide = ColumnsToHide.Concat(New String() {"CumulativeIYProgress6"}).ToArray()
        Else
            If cboStartPointsOptions.SelectedValue = "InYear" Then
                'Show InYearPoint
                ColumnsToHide = ColumnsToHide.Concat(New String() {"CumulativeIYProgress6"}).ToArray()
            Else
                'Show CumulativeIYPoint
                ColumnsToHide = ColumnsToHide.Concat(New String() {"IYProgress6"}).ToArray()
            End If
        End If
        ' Point 7 uses the same four-column rule as point 1.
        If chkPoint7.Checked = False Then
            'Static column - will always be hidden if not selected on screen - EXAMPLE
            ColumnsToHide = ColumnsToHide.Concat(New String() {"IYPoints7"}).ToArray()
            ColumnsToHide = ColumnsToHide.Concat(New String() {"IYGrade7"}).ToArray()
            ColumnsToHide = ColumnsToHide.Concat(New String() {"IYProgress7"}).ToArray()
            ColumnsToHide = ColumnsToHide.Concat(New String() {"CumulativeIYProgress7"}).ToArray()
        Else
            If cboStartPointsOptions.SelectedValue = "InYear" Then
                'Show InYearPoint
                ColumnsToHide = ColumnsToHide.Concat(New String() {"CumulativeIYProgress7"}).ToArray()
            Else
                'Show CumulativeIYPoint
                ColumnsToHide = ColumnsToHide.Concat(New String() {"IYProgress7"}).ToArray()
            End If
        End If
        ' Point 8 uses the same four-column rule as point 1.
        If chkPoint8.Checked = False Then
            'Static column - will always be hidden if not selected on screen - EXAMPLE
            ColumnsToHide = ColumnsToHide.Concat(New String() {"IYPoints8"}).ToArray()
            ColumnsToHide = ColumnsToHide.Concat(New String() {"IYGrade8"}).ToArray()
            ColumnsToHide = ColumnsToHide.Concat(New String() {"IYProgress8"}).ToArray()
            ColumnsToHide = ColumnsToHide.Concat(New String() {"CumulativeIYProgress8"}).ToArray()
        Else
            If cboStartPointsOptions.SelectedValue = "InYear" Then
                'Show InYearPoint
                ColumnsToHide = ColumnsToHide.Concat(New String() {"CumulativeIYProgress8"}).ToArray()
            Else
                'Show CumulativeIYPoint
                ColumnsToHide = ColumnsToHide.Concat(New String() {"IYProgress8"}).ToArray()
            End If
        End If
        ' Point 9 uses the same four-column rule as point 1.
        If chkPoint9.Checked = False Then
            'Static column - will always be hidden if not selected on screen - EXAMPLE
            ColumnsToHide = ColumnsToHide.Concat(New String() {"IYPoints9"}).ToArray()
            ColumnsToHide = ColumnsToHide.Concat(New String() {"IYGrade9"}).ToArray()
            ColumnsToHide = ColumnsToHide.Concat(New String() {"IYProgress9"}).ToArray()
            ColumnsToHide = ColumnsToHide.Concat(New String() {"CumulativeIYProgress9"}).ToArray()
        Else
            If cboStartPointsOptions.SelectedValue = "InYear" Then
                'Show InYearPoint
                ColumnsToHide = ColumnsToHide.Concat(New String() {"CumulativeIYProgress9"}).ToArray()
            Else
                'Show CumulativeIYPoint
                ColumnsToHide = ColumnsToHide.Concat(New String() {"IYProgress9"}).ToArray()
            End If
        End If
        ' Point 10 uses the same four-column rule as point 1.
        If chkPoint10.Checked = False Then
            'Static column - will always be hidden if not selected on screen - EXAMPLE
            ColumnsToHide = ColumnsToHide.Concat(New String() {"IYPoints10"}).ToArray()
            ColumnsToHide = ColumnsToHide.Concat(New String() {"IYGrade10"}).ToArray()
            ColumnsToHide = ColumnsToHide.Concat(New String() {"IYProgress10"}).ToArray()
            ColumnsToHide = ColumnsToHide.Concat(New String() {"CumulativeIYProgress10"}).ToArray()
        Else
            If cboStartPointsOptions.SelectedValue = "InYear" Then
                'Show InYearPoint
                ColumnsToHide = ColumnsToHide.Concat(New String() {"CumulativeIYProgress10"}).ToArray()
            Else
                'Show CumulativeIYPoint
                ColumnsToHide = ColumnsToHide.Concat(New String() {"IYProgress10"}).ToArray()
            End If
        End If
        ' Point 11 uses the same four-column rule as point 1.
        If chkPoint11.Checked = False Then
            'Static column - will always be hidden if not selected on screen - EXAMPLE
            ColumnsToHide = ColumnsToHide.Concat(New String() {"IYPoints11"}).ToArray()
            ColumnsToHide = ColumnsToHide.Concat(New String() {"IYGrade11"}).ToArray()
            ColumnsToHide = ColumnsToHide.Concat(New String() {"IYProgress11"}).ToArray()
            ColumnsToHide = ColumnsToHide.Concat(New String() {"CumulativeIYProgress11"}).ToArray()
        Else
            If cboStartPointsOptions.SelectedValue = "InYear" Then
                'Show InYearPoint
                ColumnsToHide = ColumnsToHide.Concat(New String() {"CumulativeIYProgress11"}).ToArray()
            Else
                'Show CumulativeIYPoint
                ColumnsToHide = ColumnsToHide.Concat(New String() {"IYProgress11"}).ToArray()
            End If
        End If
        ' Point 12 uses the same four-column rule as point 1.
        If chkPoint12.Checked = False Then
            'Static column - will always be hidden if not selected on screen - EXAMPLE
            ColumnsToHide = ColumnsToHide.Concat(New String() {"IYPoints12"}).ToArray()
            ColumnsToHide = ColumnsToHide.Concat(New String() {"IYGrade12"}).ToArray()
            ColumnsToHide = ColumnsToHide.Concat(New String() {"IYProgress12"}).ToArray()
            ColumnsToHide = ColumnsToHide.Concat(New String() {"CumulativeIYProgress12"}).ToArray()
        Else
            If cboStartPointsOptions.SelectedValue = "InYear" Then
                'Show InYearPoint
                ColumnsToHide = ColumnsToHide.Concat(New String() {"CumulativeIYProgress12"}).ToArray()
            Else
                'Show CumulativeIYPoint
                ColumnsToHide = ColumnsToHide.Concat(New String() {"IYProgress12"}).ToArray()
            End If
        End If
        ' The latest-point block uses MostRecent and IYProgressMostRecent names instead of a
        ' number, but the same four-column rule.
        If chkPointLatest.Checked = False Then
            'Static column - will always be hidden if not selected on screen - EXAMPLE
            ColumnsToHide = ColumnsToHide.Concat(New String() {"MostRecentIYPoints"}).ToArray()
            ColumnsToHide = ColumnsToHide.Concat(New String() {"MostRecentIYGrade"}).ToArray()
            ColumnsToHide = ColumnsToHide.Concat(New String() {"IYProgressMostRecent"}).ToArray()
            ColumnsToHide = ColumnsToHide.Concat(New String() {"CumulativeIYProgressMostRecent"}).ToArray()
        Else
            If cboStartPointsOptions.SelectedValue = "InYear" Then
                'Show InYearPoint
                ColumnsToHide = ColumnsToHide.Concat(New String() {"CumulativeIYProgressMostRecent"}).ToArray()
            Else
                'Show CumulativeIYPoint
                ColumnsToHide = ColumnsToHide.Concat(New String() {"IYProgressMostRecent"}).ToArray()
            End If
        End If

        'CUMULATIVE OPTION
        If cboStartPointsOptions.SelectedValue = "InYear" Then
            'Show InYearPoints
            'DataItem To Hide: CumulativeStartPoints
            For Each datItem As String In CumulativeColumns
                ' In InYear mode, all nine cumulative start and target columns are hidden, leaving
                ' the in-year set.
                ColumnsToHide = ColumnsToHide.Concat(New String() {datItem}).ToArray()
            Next
        Else
            'Show CumulativePoints
            'DataItemTo Hide: StartInfo, StartGrade, StartPoints
            For Each datItem As String In InYearColumns
                ' In any mode other than InYear, the nine in-year start and target columns are
                ' hidden instead.
                ColumnsToHide = ColumnsToHide.Concat(New String() {datItem}).ToArray()
            Next
        End If

        ' The finished list, with possible duplicates, is handed to the grid in one assignment.
        ExtendedDataGridView1.ColumnsToHide = ColumnsToHide
        ExtendedDataGridView1.RetainFilterFields = True
        ' Rows are ordered by surname, then forenames, then student reference, so students sharing
        ' both names still come out in a fixed order.
        ExtendedDataGridView1.DefaultSortOrder = "Surname ASC, Forenames ASC, StudentRef ASC"

        ' BindGrid is the last step, after the source, where clause, column list, headers, hide
        ' list and sort order have all been assigned.
        ExtendedDataGridView1.BindGrid()
    End Sub

    ''' <summary>
    ''' Returns 26 two-item lists, one per user-defined column. Item 0 is the system column name and
    ''' item 1 is its current label. Indexes 0 to 10 are enrolment, 11 to 21 are student and 22 to
    ''' 25 are course. A pair is added even when its label is empty.
    ''' </summary>
    Private Function ColumnHeaderReplacementTextArrayList() As List(Of List(Of String))

        Dim ColHeaderReplacementTextArrayList = New List(Of List(Of String))

        ' 0 To 25 is inclusive, so it creates the 26 inner lists that the index assignments below
        ' fill. A new user-defined column would need this bound raised and a new index.
        For i = 0 To 25
            ColHeaderReplacementTextArrayList.Add(New List(Of String))
        Next

        ColHeaderReplacementTextArrayList(0).Add("EnrolmentUserDefinedString1")
        ColHeaderReplacementTextArrayList(0).Add(EnrolmentUserDefinedString1)
        ColHeaderReplacementTextArrayList(1).Add("EnrolmentUserDefinedString2")
        ColHeaderReplacementTextArrayList(1).Add(EnrolmentUserDefinedString2)
        ColHeaderReplacementTextArrayList(2).Add("EnrolmentUserDefinedString3")
        ColHeaderReplacementTextArrayList(2).Add(EnrolmentUserDefinedString3)
        ColHeaderReplacementTextArrayList(3).Add("EnrolmentUserDefinedString4")
        ColHeaderReplacementTextArrayList(3).Add(EnrolmentUserDefinedString4)
        ColHeaderReplacementTextArrayList(4).Add("EnrolmentUserDefinedNumber")
        ColHeaderReplacementTextArrayList(4).Add(EnrolmentUserDefinedNumber)
        ColHeaderReplacementTextArrayList(5).Add("EnrolmentUserDefinedDate")
        ColHeaderReplacementTextArrayList(5).Add(EnrolmentUserDefinedDate)
        ColHeaderReplacementTextArrayList(6).Add("EnrolmentUserDefinedString5")
        ColHeaderReplacementTextArrayList(6).Add(EnrolmentUserDefinedString5)
        ColHeaderReplacementTextArrayList(7).Add("EnrolmentUserDefinedString6")
        ColHeaderReplacementTextArrayList(7).Add(EnrolmentUserDefinedString6)
        ColHeaderReplacementTextArrayList(8).Add("EnrolmentUserDefinedString7")
        ColHeaderReplacementTextArrayList(8).Add(EnrolmentUserDefinedString7)
        ColHeaderReplacementTextArrayList(9).Add("EnrolmentUserDefinedString8")
        ColHeaderReplacementTextArrayList(9).Add(EnrolmentUserDefinedString8)
        ColHeaderReplacementTextArrayList(10).Add("EnrolmentUserDefinedNumber2")
        ColHeaderReplacementTextArrayList(10).Add(EnrolmentUserDefinedNumber2)

        ' The student pairs take indexes 11 to 21, straight after the eleven enrolment pairs.
        ColHeaderReplacementTextArrayList(11).Add("StudentUserDefinedString1")
        ColHeaderReplacementTextArrayList(11).Add(StudentUserDefinedString1)
        ColHeaderReplacementTextArrayList(12).Add("StudentUserDefinedString2")
        ColHeaderReplacementTextArrayList(12).Add(StudentUserDefinedString2)
        ColHeaderReplacementTextArrayList(13).Add("StudentUserDefinedString3")
        ColHeaderReplacementTextArrayList(13).Add(StudentUserDefinedString3)
        ColHeaderReplacementTextArrayList(14).Add("StudentUserDefinedString4")
        ColHeaderReplacementTextArrayList(14).Add(StudentUserDefinedString4)
        ColHeaderReplacementTextArrayList(15).Add("StudentUserDefinedNumber")
        ColHeaderReplacementTextArrayList(15).Add(StudentUserDefinedNumber)
        ColHeaderReplacementTextArrayList(16).Add("StudentUserDefinedDate")
        ColHeaderReplacementTextArrayList(16).Add(StudentUserDefinedDate)
        ColHeaderReplacementTextArrayList(17).Add("StudentUserDefinedString5")
        ColHeaderReplacementTextArrayList(17).Add(StudentUserDefinedString5)
        ColHeaderReplacementTextArrayList(18).Add("StudentUserDefinedString6")
        ColHeaderReplacementTextArrayList(18).Add(StudentUserDefinedString6)
        ColHeaderReplacementTextArrayList(19).Add("StudentUserDefinedString7")
        ColHeaderReplacementTextArrayList(19).Add(StudentUserDefinedString7)
        ColHeaderReplacementTextArrayList(20).Add("StudentUserDefinedString8")
        ColHeaderReplacementTextArrayList(20).Add(StudentUserDefinedString8)
        ColHeaderReplacementTextArrayList(21).Add("StudentUserDefinedNumber2")
        ColHeaderReplacementTextArrayList(21).Add(StudentUserDefinedNumber2)

        ' The course pairs fill the last four indexes, 22 to 25.
        ColHeaderReplacementTextArrayList(22).Add("CourseUserDefinedString1")
        ColHeaderReplacementTextArrayList(22).Add(CourseUserDefinedString1)
        ColHeaderReplacementTextArrayList(23).Add("CourseUserDefinedString2")
        ColHeaderReplacementTextArrayList(23).Add(CourseUserDefinedString2)
        ColHeaderReplacementTextArrayList(24).Add("CourseUserDefinedString3")
        ColHeaderReplacementTextArrayList(24).Add(CourseUserDefinedString3)
        ColHeaderReplacementTextArrayList(25).Add("CourseUserDefinedString4")
        ColHeaderReplacementTextArrayList(25).Add(CourseUserDefinedString4)

        ' The result is returned by assigning it to the function name.
        ColumnHeaderReplacementTextArrayList = ColHeaderReplacementTextArrayList
    End Function

    ''' <summary>
    ''' Fills the year combo with visible academic years in their [Order] sequence, then preselects
    ''' the year the database function gives for today's date.
    ''' </summary>
    Private Sub Load_cboAcademicYearID()

        Dim objDBConnectionString As New DBConnectionString
        Dim Connection_String As String = objDBConnectionString.DatabaseConnectionString
        ' When ConnectionOK is false, nothing is loaded and no message is shown. The combo stays
        ' empty, and ValidateAcYr then blocks the grid.
        If objDBConnectionString.ConnectionOK Then

            Try
                Dim SQLString As String = "SELECT AcademicYearID FROM AcademicYear WHERE Visible = 1 ORDER BY [Order] "
                Dim int_AcademicYear As String

                Using con As New SqlConnection(Connection_String)
                    con.Open()
                    Using com As New SqlCommand(SQLString, con)
                        ' The reader is loaded fully into a DataTable before the Using blocks
                        ' close, so the combo keeps its data after the connection is disposed.
                        ' ValueMember and DisplayMember are set before DataSource is assigned.
                        Dim reader = com.ExecuteReader()
                        Dim dt As New DataTable
                        dt.Load(reader)
                        cboAcademicYearID.ValueMember = "AcademicYearID"
                        cboAcademicYearID.DisplayMember = "AcademicYearID"
                        cboAcademicYearID.DataSource = dt
                    End Using
                End Using

                'Automatically load Academic Year from Current Date (GetDate())
                int_AcademicYear = SQLData.GetSingleSQLStringValue("SELECT dbo.GetAcademicYearFromDate(GetDate())")
                ' The preselection only happens when the function returns a non-blank value.
                ' Otherwise the combo keeps the selection that binding gave it.
                If String.IsNullOrWhiteSpace(int_AcademicYear) = False Then
                    cboAcademicYearID.SelectedValue = int_AcademicYear
                End If

            Catch ex As Exception

                ' Any failure in the query, the binding or the date lookup is reported as a
                ' connection problem.
                ErrMsgbox.Show("There was a problem connecting to the SQL Server Database." & vbNewLine & ex.Message, ex.StackTrace)
            Finally

            End Try

        End If

    End Sub

    ''' <summary>
    ''' Fills the English/Maths combo from a two-row literal query. Value and display use the same
    ''' column, so SelectedValue is the exact text English or Maths that PopulateGrid compares
    ''' against.
    ''' </summary>
    Private Sub Load_cboEngMatType()

        Dim objDBConnectionString As New DBConnectionString
        Dim Connection_String As String = objDBConnectionString.DatabaseConnectionString
        If objDBConnectionString.ConnectionOK Then

            Try
                Dim SQLString As String = "SELECT 'English' AS EngMatType " &
                    "UNION SELECT 'Maths' "
                Dim int_AcademicYear As String

                Using con As New SqlConnection(Connection_String)
                    con.Open()
                    Using com As New SqlCommand(SQLString, con)
                        Dim reader = com.ExecuteReader()
                        Dim dt As New DataTable
                        dt.Load(reader)
                        cboEngMat.ValueMember = "EngMatType"
                        cboEngMat.DisplayMember = "EngMatType"
                        cboEngMat.DataSource = dt
                    End Using
                End Using

                ' The variable named int_AcademicYear holds the default subject here. English is
                ' preselected.
                int_AcademicYear = "English"
                cboEngMat.SelectedValue = int_AcademicYear

            Catch ex As Exception

                ErrMsgbox.Show("There was a problem connecting to the SQL Server Database." & vbNewLine & ex.Message, ex.StackTrace)
            Finally

            End Try

        End If

    End Sub

    ''' <summary>
    ''' Fills the start-point combo. Each option has a short value, InYear or Cumulative, and a
    ''' longer description. PopulateGrid compares the value against the literal InYear, so the two
    ''' strings must stay in step.
    ''' </summary>
    Private Sub Load_cboStartPointsOptions()

        Dim objDBConnectionString As New DBConnectionString
        Dim Connection_String As String = objDBConnectionString.DatabaseConnectionString
        If objDBConnectionString.ConnectionOK Then

            Try
                Dim SQLString As String = "SELECT 'InYear' AS StartPointOption, 'InYear - Start Points for this AcademicYear' AS Description " &
                    "UNION SELECT 'Cumulative', 'Cumulative - Start Points when student started college' "
                Dim int_AcademicYear As String

                Using con As New SqlConnection(Connection_String)
                    con.Open()
                    Using com As New SqlCommand(SQLString, con)
                        Dim reader = com.ExecuteReader()
                        Dim dt As New DataTable
                        dt.Load(reader)
                        cboStartPointsOptions.ValueMember = "StartPointOption"
                        cboStartPointsOptions.DisplayMember = "Description"
                        cboStartPointsOptions.DataSource = dt
                    End Using
                End Using

                ' Cumulative is the default start-point mode, so a fresh screen hides the in-year
                ' start set.
                int_AcademicYear = "Cumulative"
                cboStartPointsOptions.SelectedValue = int_AcademicYear

            Catch ex As Exception

                ErrMsgbox.Show("There was a problem connecting to the SQL Server Database." & vbNewLine & ex.Message, ex.StackTrace)
            Finally

            End Try

        End If

    End Sub

    ''' <summary>
    ''' Moves the chosen optional column from the add list to the remove list, then rebuilds the
    ''' grid. FieldsToHide reads whatever is left in cboAddColumn, so taking an item out of it is
    ''' what makes that column visible.
    ''' </summary>
    Private Sub btnAddColumn_Click(sender As Object, e As EventArgs) Handles btnAddColumn.Click
        Try
            ' Blank text clears the selection, so text typed and then erased adds nothing.
            If cboAddColumn.Text = "" Then
                cboAddColumn.SelectedItem = Nothing
            End If

            If IsNothing(cboAddColumn.SelectedItem) Then
                'Leave Blank
            Else
                Dim col_Name As String = cboAddColumn.SelectedItem.ToString
                ' Items are removed by their string value, which matches how PopulateCombos added
                ' them.
                cboAddColumn.Items.Remove(col_Name)
                cboRemoveColumn.Items.Add(col_Name)
                ' Setting Sorted to True re-sorts both lists after the move.
                cboRemoveColumn.Sorted = True
                cboAddColumn.Sorted = True

                cboAddColumn.SelectedItem = Nothing
                cboAddColumn.Text = ""
                ' Rebuilds the grid straight away, without the validation that the Show button
                ' applies.
                PopulateGrid()
            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        Finally

        End Try
    End Sub 'Add Column Button

    ''' <summary>
    ''' The reverse of btnAddColumn_Click. The column goes back into cboAddColumn, so the next
    ''' PopulateGrid hides it again.
    ''' </summary>
    Private Sub btnRemoveColumn_Click(sender As Object, e As EventArgs) Handles tnRemoveColumn.Click
        Try
            If cboRemoveColumn.Text = "" Then
                cboRemoveColumn.SelectedItem = Nothing
            End If

            If IsNothing(cboRemoveColumn.SelectedItem) Then
                'Leave Blank
            Else

                ' The name moves unchanged. A user-defined label stays a label and is mapped back
                ' to its system column when PopulateGrid builds the hide list.
                Dim col_Name As String = cboRemoveColumn.SelectedItem.ToString
                cboRemoveColumn.Items.Remove(col_Name)
                cboAddColumn.Items.Add(col_Name)
                cboRemoveColumn.Sorted = True
                cboAddColumn.Sorted = True

                cboRemoveColumn.SelectedItem = Nothing
                cboRemoveColumn.Text = ""
                ' The grid is rebuilt at once so the column disappears without pressing Show.
                PopulateGrid()
            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        Finally

        End Try
    End Sub 'Remove Column Button

    ''' <summary>
    ''' Returns a copy of every item still in cboAddColumn, in list order. User-defined entries are
    ''' labels, and PopulateGrid maps them back to system names. An empty add list returns an empty
    ''' array.
    ''' </summary>
    Private Function FieldsToHide() As String()
        'Note: COLUMNS_TO_HIDE = COLUMN_ADDED_ID
        'ie Adding an Optional Column, adds it to a form of ID list, these are later removed from the Grid (ie. to hide / clear the optional column from view)

        Dim ColumnsToHide() As String = {}

        ' Runs from 0 to Count - 1, so it does not run at all when the list is empty.
        For intColumnsToHide As Integer = 0 To cboAddColumn.Items.Count - 1
            ColumnsToHide = ColumnsToHide.Concat(New String() {cboAddColumn.Items(intColumnsToHide).ToString}).ToArray()
        Next

        FieldsToHide = ColumnsToHide
    End Function

    ''' <summary>
    ''' Reads 26 labels, one per user-defined system column, each from a UserDefinedFields row
    ''' matched by table and system name. It then builds the add-column list from fixed column names
    ''' plus those labels. PopulateGrid and ColumnHeaderReplacementTextArrayList both read the label
    ''' fields set here.
    ''' </summary>
    Private Sub PopulateCombos()
        '====================================
        'Populate User Defined Field List
        EnrolmentUserDefinedString1 = SQLData.GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName FROM UserDefinedFields WHERE TableName = 'Enrolment' AND SystemName = 'UserDefinedString1'")
        EnrolmentUserDefinedString2 = SQLData.GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName FROM UserDefinedFields WHERE TableName = 'Enrolment' AND SystemName = 'UserDefinedString2'")
        EnrolmentUserDefinedString3 = SQLData.GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName FROM UserDefinedFields WHERE TableName = 'Enrolment' AND SystemName = 'UserDefinedString3'")
        EnrolmentUserDefinedString4 = SQLData.GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName FROM UserDefinedFields WHERE TableName = 'Enrolment' AND SystemName = 'UserDefinedString4'")
        EnrolmentUserDefinedNumber = SQLData.GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName FROM UserDefinedFields WHERE TableName = 'Enrolment' AND SystemName = 'UserDefinedNumber'")
        EnrolmentUserDefinedDate = SQLData.GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName FROM UserDefinedFields WHERE TableName = 'Enrolment' AND SystemName = 'UserDefinedDate'")
        EnrolmentUserDefinedString5 = SQLData.GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName FROM UserDefinedFields WHERE TableName = 'Enrolment' AND SystemName = 'UserDefinedString5'")
        EnrolmentUserDefinedString6 = SQLData.GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName FROM UserDefinedFields WHERE TableName = 'Enrolment' AND SystemName = 'UserDefinedString6'")
        EnrolmentUserDefinedString7 = SQLData.GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName FROM UserDefinedFields WHERE TableName = 'Enrolment' AND SystemName = 'UserDefinedString7'")
        EnrolmentUserDefinedString8 = SQLData.GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName FROM UserDefinedFields WHERE TableName = 'Enrolment' AND SystemName = 'UserDefinedString8'")
        EnrolmentUserDefinedNumber2 = SQLData.GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName FROM UserDefinedFields WHERE TableName = 'Enrolment' AND SystemName = 'UserDefinedNumber2'")

        ' The same lookup for the Student table fills the eleven student labels.
        StudentUserDefinedString1 = SQLData.GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName FROM UserDefinedFields WHERE TableName = 'Student' AND SystemName = 'UserDefinedString1'")
        StudentUserDefinedString2 = SQLData.GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName FROM UserDefinedFields WHERE TableName = 'Student' AND SystemName = 'UserDefinedString2'")
        StudentUserDefinedString3 = SQLData.GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName FROM UserDefinedFields WHERE TableName = 'Student' AND SystemName = 'UserDefinedString3'")
        StudentUserDefinedString4 = SQLData.GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName FROM UserDefinedFields WHERE TableName = 'Student' AND SystemName = 'UserDefinedString4'")
        StudentUserDefinedNumber = SQLData.GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName FROM UserDefinedFields WHERE TableName = 'Student' AND SystemName = 'UserDefinedNumber'")
        StudentUserDefinedDate = SQLData.GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName FROM UserDefinedFields WHERE TableName = 'Student' AND SystemName = 'UserDefinedDate'")
        StudentUserDefinedString5 = SQLData.GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName FROM UserDefinedFields WHERE TableName = 'Student' AND SystemName = 'UserDefinedString5'")
        StudentUserDefinedString6 = SQLData.GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName FROM UserDefinedFields WHERE TableName = 'Student' AND SystemName = 'UserDefinedString6'")
        StudentUserDefinedString7 = SQLData.GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName FROM UserDefinedFields WHERE TableName = 'Student' AND SystemName = 'UserDefinedString7'")
        StudentUserDefinedString8 = SQLData.GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName FROM UserDefinedFields WHERE TableName = 'Student' AND SystemName = 'UserDefinedString8'")
        StudentUserDefinedNumber2 = SQLData.GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName FROM UserDefinedFields WHERE TableName = 'Student' AND SystemName = 'UserDefinedNumber2'")

        ' Only course string fields 1 to 4 are looked up.
        CourseUserDefinedString1 = SQLData.GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName FROM UserDefinedFields WHERE TableName = 'Course' AND SystemName = 'UserDefinedString1'")
        CourseUserDefinedString2 = SQLData.GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName FROM UserDefinedFields WHERE TableName = 'Course' AND SystemName = 'UserDefinedString2'")
        CourseUserDefinedString3 = SQLData.GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName FROM UserDefinedFields WHERE TableName = 'Course' AND SystemName = 'UserDefinedString3'")
        CourseUserDefinedString4 = SQLData.GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName FROM UserDefinedFields WHERE TableName = 'Course' AND SystemName = 'UserDefinedString4'")

        '====================================
        Dim arrShowColumnsDropdown() As String = {"DOB", "EthnicityCode", "EthnicityDefinition", "Gender", "TutorGroupCode",
        StudentUserDefinedString1, StudentUserDefinedString2, StudentUserDefinedString3, StudentUserDefinedString4, StudentUserDefinedString5, StudentUserDefinedString6, StudentUserDefinedString7, StudentUserDefinedString8, StudentUserDefinedNumber, StudentUserDefinedNumber2, StudentUserDefinedDate,
        EnrolmentUserDefinedString1, EnrolmentUserDefinedString2, EnrolmentUserDefinedString3, EnrolmentUserDefinedString4, EnrolmentUserDefinedString5, EnrolmentUserDefinedString6, EnrolmentUserDefinedString7, EnrolmentUserDefinedString8, EnrolmentUserDefinedNumber, EnrolmentUserDefinedNumber2, EnrolmentUserDefinedDate,
        "LLDDandHealthProblemCode", "LLDDandHealthProblemDefinition", "FreeSchoolMeal", "Exempt_DiffDisab", "Exempt_Overseas", "Exempt_LessThan150Hrs", "CompletionStatus", "WDNumDaysAfterStart", "OutcomeDescription",
        "CourseTitle", "TeachingGroupCode", "TeachingGroupTitle",
        CourseUserDefinedString1, CourseUserDefinedString2, CourseUserDefinedString3, CourseUserDefinedString4, "PersonalTargetGrade"}


        ' Sorted before adding, so the list starts alphabetical. A Nothing label also sorts into
        ' the array and is then skipped by the blank check below.
        Array.Sort(arrShowColumnsDropdown)

        For Each item As String In arrShowColumnsDropdown
            ' Blank and whitespace labels are left out, so a user-defined field with no label can
            ' never be added. PopulateGrid hides it instead.
            If String.IsNullOrWhiteSpace(item) Then
            Else
                cboAddColumn.Items.Add(item)
            End If
        Next

        '====================================

        Dim arrHideColumnsDropdown() As String = {"EngMatType"}

        ' EngMatType starts in the remove list, so it is visible by default. Moving it to the add
        ' list hides it.
        For Each item As String In arrHideColumnsDropdown
            If String.IsNullOrWhiteSpace(item) Then
            Else
                cboRemoveColumn.Items.Add(item)
            End If
        Next

        Array.Sort(arrHideColumnsDropdown)

    End Sub

    ''' <summary>
    ''' Shows when the English/Maths summary tables were last filled.
    ''' </summary>
    Private Sub LoadSummaryTime()
        Dim tmpDate As String = ""

        tmpDate = SQLData.GetSingleSQLStringValue("SELECT EngMat FROM SummaryTablePopulateTime")
        ' Len treats Nothing as length 0, so both a missing and an empty value show the no-summary
        ' text.
        If Len(tmpDate) < 1 Then
            tmpDate = "(No summary created yet)"
        Else
            ' The stored value is appended exactly as returned, with no date formatting.
            tmpDate = "Last Updated:" & tmpDate
        End If

        LblSummariseData.Text = tmpDate
    End Sub

    ''' <summary>
    ''' Shows a fixed hint telling the user that progress grades come from the English / Maths
    ''' import.
    ''' </summary>
    Private Sub ImgInformation_Click(sender As Object, e As EventArgs) Handles ImgInformation.Click
        MsgBox("Use the English / Maths Import facility to import Progress Grades for one or more of the In Year Points.", MsgBoxStyle.Information, GlobalVariables.ApplicationName)
    End Sub

    'ENROL(Cumulative Only)
    Private Async Sub btnSummarise_Click(sender As Object, e As EventArgs) Handles btnSummarise.Click

        ' sqlInfo holds the tooltip text and delaySS the display time in seconds, both read from
        ' system settings, where COALESCE falls back to the default value when none is set.
        Dim sqlInfo As String = ""
        Dim delaySS As Integer = 0

        sqlInfo = SQLData.GetSingleSQLStringValue("SELECT COALESCE(SystemSettingValue, DefaultValue) FROM SystemSettingValue WHERE SystemSettingID = 75")
        delaySS = SQLData.GetSingleSQLIntegerValue("SELECT COALESCE(SystemSettingValue, DefaultValue) FROM SystemSettingValue WHERE SystemSettingID = 76")

        ' A delay of zero or less skips the tooltip entirely.
        If delaySS > 0 Then

            ' Places the tooltip above the button and shows it for delaySS seconds. For example, a
            ' 30-pixel button and a delay of 5 give a y offset of -45 and a duration of 5000 ms.
            ToolTipSummarise.Show(sqlInfo, btnSummarise, 0, CInt(-(btnSummarise.Height * 1.5)), delaySS * 1000)

        End If

        'Just so the Tooltip appear before the MsgBox
        Await Task.Delay(50)

        ' The short Await lets the message loop paint the tooltip. The work below runs
        ' synchronously on the UI thread, so the window does not repaint until it finishes.
        Cursor.Current = Cursors.WaitCursor

        'This will re-Index the whole database so that the search is quicker.
        'If the Database already has too many indexes these will not be re-built.
        SQLData.ReIndexDatabase()

        ' strResult takes the first column of the first row the procedure returns.
        Dim strResult As String = ""

        Dim objDBConnectionString As New DBConnectionString
        Dim Connection_String As String = objDBConnectionString.DatabaseConnectionString
        Dim SQLConnection2 As SqlConnection


        SQLConnection2 = New SqlConnection(Connection_String)

        ' The Using disposes the connection however the block ends, including through Exit Sub.
        Using SQLConnection2

            Try
                SQLConnection2.Open()
                System.Windows.Forms.Cursor.Current = Cursors.WaitCursor


                ' The procedure name is run as an EXEC text command. Its timeout comes from the
                ' same connection-string object.
                Using UploadsqlComm As New SqlCommand("EXEC sp_EngMat_Run_Populate_Summary_Tables", SQLConnection2) 'Enrolment and Assessment
                    UploadsqlComm.CommandTimeout = objDBConnectionString.Timeout
                    UploadsqlComm.CommandType = CommandType.Text
                    strResult = UploadsqlComm.ExecuteScalar
                End Using

                ' Results of one character or less count as success. A longer result counts as
                ' success only if it starts with SUCCESS:. For example, "SUCCESS: done" passes,
                ' while "Error 5" shows the message and stops.
                If Len(strResult) > 1 Then
                    If InStr(1, strResult, "SUCCESS:") <> 1 Then
                        ErrMsgbox.Show("There was a problem Populating the Summary data table" & vbNewLine & strResult, strResult)
                        ' Exit Sub inside the Try still runs the Finally and the Using disposal,
                        ' but skips the label refresh below.
                        Exit Sub
                    End If
                End If
            Catch ex As Exception
                ' After a caught exception, the handler carries on and refreshes the labels
                ' anyway.
                ErrMsgbox.Show("There was a problem Populating the Summary data table" & vbNewLine & ex.Message, ex.StackTrace)
            Finally
                System.Windows.Forms.Cursor.Current = Cursors.Default
            End Try
        End Using

        ' Both labels are re-read so the screen shows the new summary time and the current points
        ' scheme.
        LoadSummaryTime()
        LoadInformationLabel()

        Cursor.Current = Cursors.Default

    End Sub

End Class
