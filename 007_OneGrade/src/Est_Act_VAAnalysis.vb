' Drives a Windows Forms screen that shows estimated, actual and value-added grade data for one
' academic year in ExtendedDataGridView1. The user chooses which columns show, applies preset
' filters, exports two target-grade columns and rebuilds the summary table behind the grid. The
' constructor fills the year combo, reads user-defined field names into the form's fields and
' fills the add, remove and export combos. PopulateGrid then turns the combo contents, checkboxes
' and system flags into one list of hidden columns plus a set of header texts. Each add, remove or
' rules button ends by calling PopulateGrid again, so the grid follows the combos' current
' contents.
Imports System.Data.SqlClient

''' <summary>
''' Form for the estimated versus actual value-added analysis. Its state lives in the controls
''' (combos and checkboxes) and in the user-defined field names below; no grid data is cached in the
''' form itself.
''' </summary>
Public Class Est_Act_VAAnalysis

#Region "Variable Declarations"

    ''' <summary>
    ''' Display names that users gave to the enrolment, student and course user-defined columns,
    ''' read by PopulateCombos. An empty value means the slot has no name, and PopulateGrid then
    ''' always hides that column. The same names appear as items in the add/remove combos, as grid
    ''' header text and as export choices. PopulateGrid and btnExport_Click therefore map a display
    ''' name back to its system column name (for example "EnrolmentUserDefinedString2") before using
    ''' it.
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

    'Additional UDFs
    Dim EnrolmentUserDefinedString5 As String = ""
    ''' <summary>
    ''' Extra enrolment slots loaded the same way as the first six; an unnamed slot is hidden and
    ''' left out of the combos.
    ''' </summary>
    Dim EnrolmentUserDefinedString6 As String = ""
    Dim EnrolmentUserDefinedString7 As String = ""
    Dim EnrolmentUserDefinedString8 As String = ""
    Dim EnrolmentUserDefinedNumber2 As String = ""

    ''' <summary>
    ''' Extra student slots; they follow the same rules as the enrolment slots above.
    ''' </summary>
    Dim StudentUserDefinedString5 As String = ""
    Dim StudentUserDefinedString6 As String = ""
    Dim StudentUserDefinedString7 As String = ""
    Dim StudentUserDefinedString8 As String = ""
    Dim StudentUserDefinedNumber2 As String = ""

    ''' <summary>
    ''' Course slots; they are shown in the add combo and as headers, but btnExport_Click does not
    ''' offer or map them as export targets.
    ''' </summary>
    Dim CourseUserDefinedString1 As String = ""
    Dim CourseUserDefinedString2 As String = ""
    Dim CourseUserDefinedString3 As String = ""
    Dim CourseUserDefinedString4 As String = ""

#End Region

#Region "Form Handlers"

    ''' <summary>
    ''' Setup order matters. The year combo is loaded first so that SelectedValue exists.
    ''' PopulateCombos then fills the user-defined names that PopulateGrid and the export rely on.
    ''' The grid itself is not filled until the user clicks btnPopulateGrid.
    ''' </summary>
    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        Try
            ' On a failed connection this loads nothing and shows no message, leaving the year
            ' combo empty; ValidateAcYr later stops PopulateGrid from running with no year.
            Load_cboAcademicYearID()
            PopulateCombos()
            LoadSummaryTime()
            'Additional Code to change tick boxes
            Dim InflateChkd As Boolean = CBool(SQLData.GetSingleSQLStringValue("SELECT [Value] FROM SystemSettingFlag WHERE [ID] = 7"))
            ' When flag 7 is set, both boxes start ticked, so the first grid shows the estimated
            ' and most-recent columns without the user having to tick them.
            If InflateChkd = True Then
                chkShowEstGrades.Checked = True
                chkRecent.Checked = True
            End If

            ' The ToolTip is created per form and only attached to btnPopulateGrid; no reference
            ' is kept, and the button keeps its hint for the form's lifetime.
            Dim toolTipPopulateGrid As New ToolTip()
            toolTipPopulateGrid.SetToolTip(btnPopulateGrid, "Show data in the main grid depending on the options chosen.")
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

#End Region

#Region "User selects an items from a combo"

    ''' <summary>
    ''' Returns an empty string when a year is chosen and a message otherwise, so callers test the
    ''' length rather than a Boolean. Both a missing SelectedValue and one whose text is blank or
    ''' whitespace give the same message.
    ''' </summary>
    Private Function ValidateAcYr() As String
        Dim strError As String = ""
        If IsNothing(cboAcademicYearID.SelectedValue) Then
            strError = strError & "Please select an Academic Year from the list."
        ElseIf String.IsNullOrWhiteSpace(cboAcademicYearID.SelectedValue.ToString) Then
            strError = strError & "Please select an Academic Year from the list."
        End If

        Return strError
    End Function

    ''' <summary>
    ''' The grid is only rebuilt after a year check. PopulateGrid itself assumes SelectedValue is
    ''' set and would otherwise throw inside the catch here.
    ''' </summary>
    Private Sub btnPopulateGrid_Click(sender As System.Object, e As System.EventArgs) Handles btnPopulateGrid.Click
        'Checks
        Try
            If Len(ValidateAcYr()) = 0 Then
                PopulateGrid()
            Else
                MsgBox(ValidateAcYr(), MsgBoxStyle.Information + MsgBoxStyle.OkOnly, GlobalVariables.ApplicationName)
            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

#End Region

#Region "PopulateGrid Sub"
    ''' <summary>
    ''' Rebuilds the grid settings from scratch on every call. It sets the data source and the year
    ''' filter, and reads four system flags. It then builds TotalHiddenCols in stages: unselected
    ''' combo fields, unnamed user-defined fields, each checkbox group, year-specific columns and
    ''' inflated-grade columns. Finally it hands the list to the grid and binds. Each stage only
    ''' adds names and never removes one, so a column hidden by an earlier stage stays hidden even
    ''' if a later stage would allow it. It is called by the populate button, the add/remove
    ''' handlers and both rules buttons.
    ''' </summary>
    Private Sub PopulateGrid()

        Dim AcYrPassed As String = ""
        ' Builds a quoted SQL literal by doubling any single quote. For example, a selected value
        ' of 16/17 becomes '16/17', and the WhereClause below reads AcademicYearID = '16/17'.
        AcYrPassed = "'" & Replace(cboAcademicYearID.SelectedValue.ToString, "'", "''") & "'"


        Dim DSCS As New DataSourceColumnSpecification

        ' These grid properties are all set before Bind_and_LoadDefaultSavedViewFilter at the end,
        ' so the bind sees the data source, the column list, the header replacements and the hide
        ' list together.
        ExtendedDataGridView1.DataSource = "EstActVA"
        ExtendedDataGridView1.WhereClause = " AcademicYearID = " & AcYrPassed
        ExtendedDataGridView1.DetailsForm = "Est_Act_VAAnalysis_Details"
        ExtendedDataGridView1.ParentGridForm = Me
        ExtendedDataGridView1.ColumnArrayList = DSCS.sp_Student_Est_Act_VAColumnList
        ExtendedDataGridView1.ColorCells = True
        ExtendedDataGridView1.HeaderFontSize = 6.5
        ExtendedDataGridView1.ShowFooter = True
        ExtendedDataGridView1.BorderStyle = BorderStyle.None
        ' Header texts depend on the selected year and the user-defined names, so they are rebuilt
        ' on each call instead of once at startup.
        ExtendedDataGridView1.ReplacementHeaderTextColumnArrayList = ColumnHeaderReplacementTextArrayList()

        Dim Adjusted As Boolean = False
        ' Each flag is read fresh per call, so changing a system setting takes effect on the next
        ' populate without reopening the form. The assignments convert the returned text to
        ' Boolean implicitly; text that does not convert throws, and the calling handler's catch
        ' reports it.
        Adjusted = SQLData.GetSingleSQLStringValue("SELECT [Value] FROM SystemSettingFlag WHERE [ID] = 3") ' ADJUSTED GRADES

        Dim InflateChkd As Boolean = False
        InflateChkd = SQLData.GetSingleSQLStringValue("SELECT [Value] FROM SystemSettingFlag WHERE [ID] = 7")

        Dim NA_Chkd As Boolean = False
        NA_Chkd = SQLData.GetSingleSQLStringValue("SELECT [Value] FROM SystemSettingFlag WHERE [ID] = 25")

        Dim NBChkd As Boolean = False
        NBChkd = SQLData.GetSingleSQLStringValue("SELECT [Value] FROM SystemSettingFlag WHERE [ID] = 26")

        'Code for colour coding
        'Estimated Grades
        Dim EstGradeList() As String = {"EstGrade_AcYrMin1", "EstGrade_AcYrMin2", "EstGrade_AcYrMin3"}
        ' The name lists below group grid columns by checkbox. Each group has a grade/points list
        ' that hides when its box is off, a vs_Orig/vs_Adj list that also hides when the Adjusted
        ' flag is off, and a most-recent list that also hides when chkRecent is off.
        Dim RecentEstGradeList() As String = {"MostRecentCollegeEstGrade"}
        Dim InflatedEstGradeList() As String = {"EstGradeInflated_AcYrMin1", "EstGradeInflated_AcYrMin2", "EstGradeInflated_AcYrMin3"}
        Dim RecentInflatedEstGradeList() As String = {"MostRecentCollegeEstGradeInflated"}


        'Enrolment
        Dim EnrolmentGradePointsList() As String = {"EnrolmentGrade", "EnrolmentPoints"}
        ' Entries repeat in the vs_Orig/vs_Adj lists; each pass just appends the same names to the
        ' hide list again.
        Dim EnrolmentGradeVAScoreList As String() = {"EnrolmentGradeVAScore_vs_Orig", "EnrolmentGradeVAScore_vs_Adj", "EnrolmentGradeVAScore_vs_Orig", "EnrolmentGradeVAScore_vs_Adj"}
        Dim EnrolmentGradeVAScoreMostRecentList As String() = {"EnrolmentGradeVAScore_vs_MostRecent", "EnrolmentGradeVAScore_vs_MostRecent_NationalBanding"}

        ' Points 1 to 4 have all three kinds of list. Points 5 to 12 only have grade/points and
        ' most-recent lists, so the Adjusted flag has no effect on them.
        Dim Point1GradePointsList() As String = {"Point1_Grade", "Point1_Points"}
        Dim Point1GradeVAScoreList As String() = {"Point1_vs_Orig", "Point1_vs_Adj", "Point1_vs_Orig", "Point1_vs_Adj"}
        Dim Point1GradeVAScoreMostRecentList As String() = {"Point1_vs_MostRecent"}

        Dim Point2GradePointsList() As String = {"Point2_Grade", "Point2_Points"}
        Dim Point2GradeVAScoreList As String() = {"Point2_vs_Orig", "Point2_vs_Adj", "Point2_vs_Orig", "Point2_vs_Adj"}
        Dim Point2GradeVAScoreMostRecentList As String() = {"Point2_vs_MostRecent"}

        Dim Point3GradePointsList() As String = {"Point3_Grade", "Point3_Points"}
        Dim Point3GradeVAScoreList As String() = {"Point3_vs_Orig", "Point3_vs_Adj", "Point3_vs_Orig", "Point3_vs_Adj"}
        Dim Point3GradeVAScoreMostRecentList As String() = {"Point3_vs_MostRecent"}

        Dim Point4GradePointsList() As String = {"Point4_Grade", "Point4_Points"}
        Dim Point4GradeVAScoreList As String() = {"Point4_vs_Orig", "Point4_vs_Adj", "Point4_vs_Orig", "Point4_vs_Adj"}
        Dim Point4GradeVAScoreMostRecentList As String() = {"Point4_vs_MostRecent"}

        Dim Point5GradePointsList() As String = {"Point5_Grade", "Point5_Points"}
        Dim Point5GradeVAScoreMostRecentList As String() = {"Point5_vs_MostRecent"}

        Dim Point6GradePointsList() As String = {"Point6_Grade", "Point6_Points"}
        Dim Point6GradeVAScoreMostRecentList As String() = {"Point6_vs_MostRecent"}

        Dim Point7GradePointsList() As String = {"Point7_Grade", "Point7_Points"}
        Dim Point7GradeVAScoreMostRecentList As String() = {"Point7_vs_MostRecent"}

        Dim Point8GradePointsList() As String = {"Point8_Grade", "Point8_Points"}
        Dim Point8GradeVAScoreMostRecentList As String() = {"Point8_vs_MostRecent"}

        Dim Point9GradePointsList() As String = {"Point9_Grade", "Point9_Points"}
        Dim Point9GradeVAScoreMostRecentList As String() = {"Point9_vs_MostRecent"}

        Dim Point10GradePointsList() As String = {"Point10_Grade", "Point10_Points"}
        Dim Point10GradeVAScoreMostRecentList As String() = {"Point10_vs_MostRecent"}

        Dim Point11GradePointsList() As String = {"Point11_Grade", "Point11_Points"}
        Dim Point11GradeVAScoreMostRecentList As String() = {"Point11_vs_MostRecent"}

        Dim Point12GradePointsList() As String = {"Point12_Grade", "Point12_Points"}
        Dim Point12GradeVAScoreMostRecentList As String() = {"Point12_vs_MostRecent"}

        ' Most-recent in-year columns, controlled by chkPointLatest; the most-recent-target list
        ' includes a national banding column that is also passed separately in NBFields near the
        ' end.
        Dim MostRecentGradePointsList() As String = {"IYMostRecentGrade", "IYMostRecentPoints", "IYMostRecentPoint"}
        Dim MostRecentGradeVAScoreList As String() = {"IYMostRecent_vs_Orig", "IYMostRecent_vs_Adj", "IYMostRecent_vs_Orig", "IYMostRecent_vs_Adj"}
        Dim MostRecentVAScoreMostRecentTargetList As String() = {"IYMostRecent_vs_RecentTarget", "IYMostRecent_vs_RecentTarget_NationalBanding"}

        ' Final estimated, actual and value-added columns, controlled by chkShowDfEVA.
        Dim ActualGradePointsList As String() = {"EstPoints_L3VAStu", "EstGrade_L3VAStu", "ActPoints_L3VAStu", "ActGrade_L3VAStu", "VAScore_L3VAStu", "QOEPoints_GCSE_Final", "QOEPoints_Final"}
        Dim ValueAddedList As String() = {"VAScore_vs_Orig", "VAScore_vs_Adj"}
        Dim CurrentGradeVAScoreMostRecentList As String() = {"VAScore_vs_MostRecent"}

        ' Columns for the selected year itself, controlled by chkAcYrGradesPoints; the inflated
        ' and enrolment-VA versions also depend on a second box, see the two Or tests further
        ' down.
        Dim NCEstGradePointsList() As String = {"EstPoints_AcYr", "EstGrade_AcYr"}
        Dim NCEstGradePointsListInflated() As String = {"EstGradeInflated_AcYr"}

        Dim NCEnrolmentGradeVAScoreList() As String = {"EnrolmentGradeVAScore_vs_AcYr"}

        Dim RecentEstPointList() As String = {"MostRecentCollegeEstPoints"}
        ' AdjustedList holds the same names as ArrSYAdjNot14 further down, and NotAdjustedList the
        ' same as ArrSYNotAdjNot14. They are hidden only when the inflate flag is set.
        Dim AdjustedList() As String = {"EstGrade_AcYrMin1", "EstGrade_AcYrMin2", "EstGrade_AcYrMin3", "EstPoints_AcYrMin1", "EstPoints_AcYrMin2", "EstPoints_AcYrMin3", "EstGradeInflated_AcYrMin3", "EstGradeInflated_AcYrMin2", "EstGradeInflated_AcYrMin1", "EstPoints_AcYrMin1", "EstPoints_AcYrMin2", "EstPoints_AcYrMin3"}
        Dim NotAdjustedList() As String = {"VAScore_vs_Orig", "VAScore_vs_Adj", "EnrolmentGradeVAScore_vs_Orig", "EnrolmentGradeVAScore_vs_Adj", "VAScore_vs_Orig", "VAScore_vs_Adj", "EnrolmentGradeVAScore_vs_Orig", "EnrolmentGradeVAScore_vs_Adj"}

        'ColumnsToHide holds the fields that are still listed in the Add combo.
        Dim ColumnsToHide() As String = FieldsToHide()

        'The following bit of code hides the query fields which aren't selected for display.
        Dim TotalHiddenCols() As String = {}

        'User defined fields are listed by their user defined name, so hide them by their system name
        For Each strColumn As String In ColumnsToHide
            ' Items in cboAddColumn are display names, but the grid knows user-defined columns by
            ' system name, so each entry is turned into a system name here. For example, with
            ' StudentUserDefinedString1 and EnrolmentUserDefinedString2 both named House, the add
            ' combo holds House twice. The first House becomes StudentUserDefinedString1. On the
            ' second, that name is already hidden, so the test falls through to
            ' EnrolmentUserDefinedString2. Names that match no user-defined slot, such as DOB,
            ' pass through unchanged.
            Dim strField As String = strColumn
            ' These are separate Ifs, not ElseIf. When two user defined fields share a display
            ' name, each entry takes the first system name not already hidden.
            If strField = StudentUserDefinedString1 AndAlso Not TotalHiddenCols.Contains("StudentUserDefinedString1") Then
                ' Once strField has been replaced, the later tests compare the system name with
                ' the remaining display names, so a single entry is mapped at most once unless a
                ' display name is itself spelt like a system name.
                strField = "StudentUserDefinedString1"
            End If
            If strField = StudentUserDefinedString2 AndAlso Not TotalHiddenCols.Contains("StudentUserDefinedString2") Then
                strField = "StudentUserDefinedString2"
            End If
            If strField = StudentUserDefinedString3 AndAlso Not TotalHiddenCols.Contains("StudentUserDefinedString3") Then
                strField = "StudentUserDefinedString3"
            End If
            If strField = StudentUserDefinedString4 AndAlso Not TotalHiddenCols.Contains("StudentUserDefinedString4") Then
                strField = "StudentUserDefinedString4"
            End If
            If strField = StudentUserDefinedNumber AndAlso Not TotalHiddenCols.Contains("StudentUserDefinedNumber") Then
                strField = "StudentUserDefinedNumber"
            End If
            If strField = StudentUserDefinedDate AndAlso Not TotalHiddenCols.Contains("StudentUserDefinedDate") Then
                strField = "StudentUserDefinedDate"
            End If
            If strField = StudentUserDefinedString5 AndAlso Not TotalHiddenCols.Contains("StudentUserDefinedString5") Then
                strField = "StudentUserDefinedString5"
            End If
            If strField = StudentUserDefinedString6 AndAlso Not TotalHiddenCols.Contains("StudentUserDefinedString6") Then
                strField = "StudentUserDefinedString6"
            End If
            If strField = StudentUserDefinedString7 AndAlso Not TotalHiddenCols.Contains("StudentUserDefinedString7") Then
                strField = "StudentUserDefinedString7"
            End If
            If strField = StudentUserDefinedString8 AndAlso Not TotalHiddenCols.Contains("StudentUserDefinedString8") Then
                strField = "StudentUserDefinedString8"
            End If
            If strField = StudentUserDefinedNumber2 AndAlso Not TotalHiddenCols.Contains("StudentUserDefinedNumber2") Then
                strField = "StudentUserDefinedNumber2"
            End If
            If strField = EnrolmentUserDefinedString1 AndAlso Not TotalHiddenCols.Contains("EnrolmentUserDefinedString1") Then
                strField = "EnrolmentUserDefinedString1"
            End If
            If strField = EnrolmentUserDefinedString2 AndAlso Not TotalHiddenCols.Contains("EnrolmentUserDefinedString2") Then
                strField = "EnrolmentUserDefinedString2"
            End If
            If strField = EnrolmentUserDefinedString3 AndAlso Not TotalHiddenCols.Contains("EnrolmentUserDefinedString3") Then
                strField = "EnrolmentUserDefinedString3"
            End If
            If strField = EnrolmentUserDefinedString4 AndAlso Not TotalHiddenCols.Contains("EnrolmentUserDefinedString4") Then
                strField = "EnrolmentUserDefinedString4"
            End If
            If strField = EnrolmentUserDefinedNumber AndAlso Not TotalHiddenCols.Contains("EnrolmentUserDefinedNumber") Then
                strField = "EnrolmentUserDefinedNumber"
            End If
            If strField = EnrolmentUserDefinedDate AndAlso Not TotalHiddenCols.Contains("EnrolmentUserDefinedDate") Then
                strField = "EnrolmentUserDefinedDate"
            End If
            If strField = EnrolmentUserDefinedString5 AndAlso Not TotalHiddenCols.Contains("EnrolmentUserDefinedString5") Then
                strField = "EnrolmentUserDefinedString5"
            End If
            If strField = EnrolmentUserDefinedString6 AndAlso Not TotalHiddenCols.Contains("EnrolmentUserDefinedString6") Then
                strField = "EnrolmentUserDefinedString6"
            End If
            If strField = EnrolmentUserDefinedString7 AndAlso Not TotalHiddenCols.Contains("EnrolmentUserDefinedString7") Then
                strField = "EnrolmentUserDefinedString7"
            End If
            If strField = EnrolmentUserDefinedString8 AndAlso Not TotalHiddenCols.Contains("EnrolmentUserDefinedString8") Then
                strField = "EnrolmentUserDefinedString8"
            End If
            If strField = EnrolmentUserDefinedNumber2 AndAlso Not TotalHiddenCols.Contains("EnrolmentUserDefinedNumber2") Then
                strField = "EnrolmentUserDefinedNumber2"
            End If
            If strField = CourseUserDefinedString1 AndAlso Not TotalHiddenCols.Contains("CourseUserDefinedString1") Then
                strField = "CourseUserDefinedString1"
            End If
            If strField = CourseUserDefinedString2 AndAlso Not TotalHiddenCols.Contains("CourseUserDefinedString2") Then
                strField = "CourseUserDefinedString2"
            End If
            If strField = CourseUserDefinedString3 AndAlso Not TotalHiddenCols.Contains("CourseUserDefinedString3") Then
                strField = "CourseUserDefinedString3"
            End If
            If strField = CourseUserDefinedString4 AndAlso Not TotalHiddenCols.Contains("CourseUserDefinedString4") Then
                strField = "CourseUserDefinedString4"
            End If
            ' Concat plus ToArray builds a new array on every append, and this pattern is used for
            ' every addition in this method.
            TotalHiddenCols = TotalHiddenCols.Concat(New String() {strField}).ToArray()
        Next

        'Hide user defined fields that have no name
        If StudentUserDefinedString1 = "" Then
            ' Slots with no display name never reach the combos, so the loop above cannot hide
            ' them; they are added here directly by system name. If an unnamed slot was also
            ' hidden above, its name now appears twice in the list.
            TotalHiddenCols = TotalHiddenCols.Concat(New String() {"StudentUserDefinedString1"}).ToArray
        End If
        If StudentUserDefinedString2 = "" Then
            TotalHiddenCols = TotalHiddenCols.Concat(New String() {"StudentUserDefinedString2"}).ToArray
        End If
        If StudentUserDefinedString3 = "" Then
            TotalHiddenCols = TotalHiddenCols.Concat(New String() {"StudentUserDefinedString3"}).ToArray
        End If
        If StudentUserDefinedString4 = "" Then
            TotalHiddenCols = TotalHiddenCols.Concat(New String() {"StudentUserDefinedString4"}).ToArray
        End If
        If StudentUserDefinedNumber = "" Then
            TotalHiddenCols = TotalHiddenCols.Concat(New String() {"StudentUserDefinedNumber"}).ToArray
        End If
        If StudentUserDefinedDate = "" Then
            TotalHiddenCols = TotalHiddenCols.Concat(New String() {"StudentUserDefinedDate"}).ToArray
        End If
        If EnrolmentUserDefinedString1 = "" Then
            TotalHiddenCols = TotalHiddenCols.Concat(New String() {"EnrolmentUserDefinedString1"}).ToArray
        End If
        If EnrolmentUserDefinedString2 = "" Then
            TotalHiddenCols = TotalHiddenCols.Concat(New String() {"EnrolmentUserDefinedString2"}).ToArray
        End If
        If EnrolmentUserDefinedString3 = "" Then
            TotalHiddenCols = TotalHiddenCols.Concat(New String() {"EnrolmentUserDefinedString3"}).ToArray
        End If
        If EnrolmentUserDefinedString4 = "" Then
            TotalHiddenCols = TotalHiddenCols.Concat(New String() {"EnrolmentUserDefinedString4"}).ToArray
        End If
        If EnrolmentUserDefinedNumber = "" Then
            TotalHiddenCols = TotalHiddenCols.Concat(New String() {"EnrolmentUserDefinedNumber"}).ToArray
        End If
        If EnrolmentUserDefinedDate = "" Then
            TotalHiddenCols = TotalHiddenCols.Concat(New String() {"EnrolmentUserDefinedDate"}).ToArray
        End If

        'Additional UDFs
        If StudentUserDefinedString5 = "" Then
            TotalHiddenCols = TotalHiddenCols.Concat(New String() {"StudentUserDefinedString5"}).ToArray
        End If
        If StudentUserDefinedString6 = "" Then
            TotalHiddenCols = TotalHiddenCols.Concat(New String() {"StudentUserDefinedString6"}).ToArray
        End If
        If StudentUserDefinedString7 = "" Then
            TotalHiddenCols = TotalHiddenCols.Concat(New String() {"StudentUserDefinedString7"}).ToArray
        End If
        If StudentUserDefinedString8 = "" Then
            TotalHiddenCols = TotalHiddenCols.Concat(New String() {"StudentUserDefinedString8"}).ToArray
        End If
        If StudentUserDefinedNumber2 = "" Then
            TotalHiddenCols = TotalHiddenCols.Concat(New String() {"StudentUserDefinedNumber2"}).ToArray
        End If
        If EnrolmentUserDefinedString5 = "" Then
            TotalHiddenCols = TotalHiddenCols.Concat(New String() {"EnrolmentUserDefinedString5"}).ToArray
        End If
        If EnrolmentUserDefinedString6 = "" Then
            TotalHiddenCols = TotalHiddenCols.Concat(New String() {"EnrolmentUserDefinedString6"}).ToArray
        End If
        If EnrolmentUserDefinedString7 = "" Then
            TotalHiddenCols = TotalHiddenCols.Concat(New String() {"EnrolmentUserDefinedString7"}).ToArray
        End If
        If EnrolmentUserDefinedString8 = "" Then
            TotalHiddenCols = TotalHiddenCols.Concat(New String() {"EnrolmentUserDefinedString8"}).ToArray
        End If
        If EnrolmentUserDefinedNumber2 = "" Then
            TotalHiddenCols = TotalHiddenCols.Concat(New String() {"EnrolmentUserDefinedNumber2"}).ToArray
        End If

        'Course
        If CourseUserDefinedString1 = "" Then
            TotalHiddenCols = TotalHiddenCols.Concat(New String() {"CourseUserDefinedString1"}).ToArray
        End If
        If CourseUserDefinedString2 = "" Then
            TotalHiddenCols = TotalHiddenCols.Concat(New String() {"CourseUserDefinedString2"}).ToArray
        End If
        If CourseUserDefinedString3 = "" Then
            TotalHiddenCols = TotalHiddenCols.Concat(New String() {"CourseUserDefinedString3"}).ToArray
        End If
        If CourseUserDefinedString4 = "" Then
            TotalHiddenCols = TotalHiddenCols.Concat(New String() {"CourseUserDefinedString4"}).ToArray
        End If

        'Estimated grades
        If chkShowEstGrades.Checked = False Then
            ' With the box off, the earlier-year grades and the most recent college grade are both
            ' hidden.
            For Each strColumn As String In EstGradeList
                TotalHiddenCols = TotalHiddenCols.Concat(New String() {strColumn}).ToArray()
            Next
            For Each strColumn As String In RecentEstGradeList
                TotalHiddenCols = TotalHiddenCols.Concat(New String() {strColumn}).ToArray()
            Next

        Else
            ' The most recent columns only show when the Most Recent box is ticked as well.
            If chkRecent.Checked = False Then
                ' With estimated grades on but chkRecent off, only the most recent column is
                ' hidden. For example, Show Est ticked and Recent unticked leaves
                ' EstGrade_AcYrMin1 to Min3 visible and hides MostRecentCollegeEstGrade.
                For Each strColumn As String In RecentEstGradeList
                    TotalHiddenCols = TotalHiddenCols.Concat(New String() {strColumn}).ToArray()
                Next
            End If
        End If

        'Inflated estimated grades
        If chkShowInflatedEstGrades.Checked = False Then
            ' The same two-level rule as the plain estimated grades, applied to the inflated
            ' versions.
            For Each strColumn As String In InflatedEstGradeList
                TotalHiddenCols = TotalHiddenCols.Concat(New String() {strColumn}).ToArray()
            Next
            For Each strColumn As String In RecentInflatedEstGradeList
                TotalHiddenCols = TotalHiddenCols.Concat(New String() {strColumn}).ToArray()
            Next

        Else
            ' The most recent columns only show when the Most Recent box is ticked as well.
            If chkRecent.Checked = False Then
                For Each strColumn As String In RecentInflatedEstGradeList
                    TotalHiddenCols = TotalHiddenCols.Concat(New String() {strColumn}).ToArray()
                Next
            End If
        End If

        'Code so Enrolment Grade, Points, VA appear

        If chkShowEnrolmentGradePoints.Checked = False Then
            For Each strColumn As String In EnrolmentGradePointsList
                TotalHiddenCols = TotalHiddenCols.Concat(New String() {strColumn}).ToArray()
            Next
            For Each strColumn As String In EnrolmentGradeVAScoreList
                TotalHiddenCols = TotalHiddenCols.Concat(New String() {strColumn}).ToArray()
            Next
            For Each strColumn As String In EnrolmentGradeVAScoreMostRecentList
                TotalHiddenCols = TotalHiddenCols.Concat(New String() {strColumn}).ToArray()
            Next
        Else
            If Not Adjusted Then
                For Each strColumn As String In EnrolmentGradeVAScoreList
                    TotalHiddenCols = TotalHiddenCols.Concat(New String() {strColumn}).ToArray()
                Next
            End If
            If chkRecent.Checked = False Then
                For Each strColumn As String In EnrolmentGradeVAScoreMostRecentList
                    TotalHiddenCols = TotalHiddenCols.Concat(New String() {strColumn}).ToArray()
                Next
            End If
        End If


        'Code so Point1 Grade, Points, VA appear
        If ChkPoint1.Checked = False Then
            For Each strColumn As String In Point1GradePointsList
                TotalHiddenCols = TotalHiddenCols.Concat(New String() {strColumn}).ToArray()
            Next
            For Each strColumn As String In Point1GradeVAScoreList
                TotalHiddenCols = TotalHiddenCols.Concat(New String() {strColumn}).ToArray()
            Next
            For Each strColumn As String In Point1GradeVAScoreMostRecentList
                TotalHiddenCols = TotalHiddenCols.Concat(New String() {strColumn}).ToArray()
            Next
        Else
            If Not Adjusted Then
                For Each strColumn As String In Point1GradeVAScoreList
                    TotalHiddenCols = TotalHiddenCols.Concat(New String() {strColumn}).ToArray()
                Next
            End If
            If chkRecent.Checked = False Then
                For Each strColumn As String In Point1GradeVAScoreMostRecentList
                    TotalHiddenCols = TotalHiddenCols.Concat(New String() {strColumn}).ToArray()
                Next
            End If
        End If

        'Code so Point2 Grade, Points, VA appear
        If chkPoint2.Checked = False Then
            For Each strColumn As String In Point2GradePointsList
                TotalHiddenCols = TotalHiddenCols.Concat(New String() {strColumn}).ToArray()
            Next
            For Each strColumn As String In Point2GradeVAScoreList
                TotalHiddenCols = TotalHiddenCols.Concat(New String() {strColumn}).ToArray()
            Next
            For Each strColumn As String In Point2GradeVAScoreMostRecentList
                TotalHiddenCols = TotalHiddenCols.Concat(New String() {strColumn}).ToArray()
            Next
        Else
            If Not Adjusted Then
                For Each strColumn As String In Point2GradeVAScoreList
                    TotalHiddenCols = TotalHiddenCols.Concat(New String() {strColumn}).ToArray()
                Next
            End If
            If chkRecent.Checked = False Then
                For Each strColumn As String In Point2GradeVAScoreMostRecentList
                    TotalHiddenCols = TotalHiddenCols.Concat(New String() {strColumn}).ToArray()
                Next
            End If
        End If

        'Code so Point3 Grade, Points, VA appear
        If chkPoint3.Checked = False Then
            For Each strColumn As String In Point3GradePointsList
                TotalHiddenCols = TotalHiddenCols.Concat(New String() {strColumn}).ToArray()
            Next
            For Each strColumn As String In Point3GradeVAScoreList
                TotalHiddenCols = TotalHiddenCols.Concat(New String() {strColumn}).ToArray()
            Next
            For Each strColumn As String In Point3GradeVAScoreMostRecentList
                TotalHiddenCols = TotalHiddenCols.Concat(New String() {strColumn}).ToArray()
            Next
        Else
            If Not Adjusted Then
                For Each strColumn As String In Point3GradeVAScoreList
                    TotalHiddenCols = TotalHiddenCols.Concat(New String() {strColumn}).ToArray()
                Next
            End If
            If chkRecent.Checked = False Then
                For Each strColumn As String In Point3GradeVAScoreMostRecentList
                    TotalHiddenCols = TotalHiddenCols.Concat(New String() {strColumn}).ToArray()
                Next
            End If
        End If

        'Code so Point4 Grade, Points, VA appear
        If chkPoint4.Checked = False Then
            For Each strColumn As String In Point4GradePointsList
                TotalHiddenCols = TotalHiddenCols.Concat(New String() {strColumn}).ToArray()
            Next
            For Each strColumn As String In Point4GradeVAScoreList
                TotalHiddenCols = TotalHiddenCols.Concat(New String() {strColumn}).ToArray()
            Next
            For Each strColumn As String In Point4GradeVAScoreMostRecentList
                TotalHiddenCols = TotalHiddenCols.Concat(New String() {strColumn}).ToArray()
            Next
        Else
            If Not Adjusted Then
                For Each strColumn As String In Point4GradeVAScoreList
                    TotalHiddenCols = TotalHiddenCols.Concat(New String() {strColumn}).ToArray()
                Next
            End If
            If chkRecent.Checked = False Then
                For Each strColumn As String In Point4GradeVAScoreMostRecentList
                    TotalHiddenCols = TotalHiddenCols.Concat(New String() {strColumn}).ToArray()
                Next
            End If
        End If

        'Code so Point5 Grade, Points, VA appear
        If chkPoint5.Checked = False Then
            ' For Point5 to Point12 an unticked box hides grade, points and the most-recent score;
            ' a ticked box still hides the most-recent score while chkRecent is off.
            For Each strColumn As String In Point5GradePointsList
                TotalHiddenCols = TotalHiddenCols.Concat(New String() {strColumn}).ToArray()
            Next
            For Each strColumn As String In Point5GradeVAScoreMostRecentList
                TotalHiddenCols = TotalHiddenCols.Concat(New String() {strColumn}).ToArray()
            Next
        Else
            'No Adjusted Options
            If chkRecent.Checked = False Then
                For Each strColumn As String In Point5GradeVAScoreMostRecentList
                    TotalHiddenCols = TotalHiddenCols.Concat(New String() {strColumn}).ToArray()
                Next
            End If
        End If

        'Code so Point6 Grade, Points, VA appear
        If chkPoint6.Checked = False Then
            For Each strColumn As String In Point6GradePointsList
                TotalHiddenCols = TotalHiddenCols.Concat(New String() {strColumn}).ToArray()
            Next
            For Each strColumn As String In Point6GradeVAScoreMostRecentList
                TotalHiddenCols = TotalHiddenCols.Concat(New String() {strColumn}).ToArray()
            Next
        Else
            'No Adjusted Options
            If chkRecent.Checked = False Then
                For Each strColumn As String In Point6GradeVAScoreMostRecentList
                    TotalHiddenCols = TotalHiddenCols.Concat(New String() {strColumn}).ToArray()
                Next
            End If
        End If

        'Code so Point7 Grade, Points, VA appear
        If chkPoint7.Checked = False Then
            For Each strColumn As String In Point7GradePointsList
                TotalHiddenCols = TotalHiddenCols.Concat(New String() {strColumn}).ToArray()
            Next
            For Each strColumn As String In Point7GradeVAScoreMostRecentList
                TotalHiddenCols = TotalHiddenCols.Concat(New String() {strColumn}).ToArray()
            Next
        Else
            'No Adjusted Options
            If chkRecent.Checked = False Then
                For Each strColumn As String In Point7GradeVAScoreMostRecentList
                    TotalHiddenCols = TotalHiddenCols.Concat(New String() {strColumn}).ToArray()
                Next
            End If
        End If

        'Code so Point8 Grade, Points, VA appear
        If chkPoint8.Checked = False Then
            For Each strColumn As String In Point8GradePointsList
                TotalHiddenCols = TotalHiddenCols.Concat(New String() {strColumn}).ToArray()
            Next
            For Each strColumn As String In Point8GradeVAScoreMostRecentList
                TotalHiddenCols = TotalHiddenCols.Concat(New String() {strColumn}).ToArray()
            Next
        Else
            'No Adjusted Options
            If chkRecent.Checked = False Then
                For Each strColumn As String In Point8GradeVAScoreMostRecentList
                    TotalHiddenCols = TotalHiddenCols.Concat(New String() {strColumn}).ToArray()
                Next
            End If
        End If

        'Code so Point9 Grade, Points, VA appear
        If chkPoint9.Checked = False Then
            For Each strColumn As String In Point9GradePointsList
                TotalHiddenCols = TotalHiddenCols.Concat(New String() {strColumn}).ToArray()
            Next
            For Each strColumn As String In Point9GradeVAScoreMostRecentList
                TotalHiddenCols = TotalHiddenCols.Concat(New String() {strColumn}).ToArray()
            Next
        Else
            'No Adjusted Options
            If chkRecent.Checked = False Then
                For Each strColumn As String In Point9GradeVAScoreMostRecentList
                    TotalHiddenCols = TotalHiddenCols.Concat(New String() {strColumn}).ToArray()
                Next
            End If
        End If

        'Code so Point10 Grade, Points, VA appear
        If chkPoint10.Checked = False Then
            For Each strColumn As String In Point10GradePointsList
                TotalHiddenCols = TotalHiddenCols.Concat(New String() {strColumn}).ToArray()
            Next
            For Each strColumn As String In Point10GradeVAScoreMostRecentList
                TotalHiddenCols = TotalHiddenCols.Concat(New String() {strColumn}).ToArray()
            Next
        Else
            'No Adjusted Options
            If chkRecent.Checked = False Then
                For Each strColumn As String In Point10GradeVAScoreMostRecentList
                    TotalHiddenCols = TotalHiddenCols.Concat(New String() {strColumn}).ToArray()
                Next
            End If
        End If

        'Code so Point11 Grade, Points, VA appear
        If chkPoint11.Checked = False Then
            For Each strColumn As String In Point11GradePointsList
                TotalHiddenCols = TotalHiddenCols.Concat(New String() {strColumn}).ToArray()
            Next
            For Each strColumn As String In Point11GradeVAScoreMostRecentList
                TotalHiddenCols = TotalHiddenCols.Concat(New String() {strColumn}).ToArray()
            Next
        Else
            'No Adjusted Options
            If chkRecent.Checked = False Then
                For Each strColumn As String In Point11GradeVAScoreMostRecentList
                    TotalHiddenCols = TotalHiddenCols.Concat(New String() {strColumn}).ToArray()
                Next
            End If
        End If

        'Code so Point12 Grade, Points, VA appear
        If chkPoint12.Checked = False Then
            For Each strColumn As String In Point12GradePointsList
                TotalHiddenCols = TotalHiddenCols.Concat(New String() {strColumn}).ToArray()
            Next
            For Each strColumn As String In Point12GradeVAScoreMostRecentList
                TotalHiddenCols = TotalHiddenCols.Concat(New String() {strColumn}).ToArray()
            Next
        Else
            'No Adjusted Options
            If chkRecent.Checked = False Then
                For Each strColumn As String In Point12GradeVAScoreMostRecentList
                    TotalHiddenCols = TotalHiddenCols.Concat(New String() {strColumn}).ToArray()
                Next
            End If
        End If

        'Code so Most Recent Est Grades, Points, Pt, VA appears
        If chkPointLatest.Checked = False Then
            ' chkPointLatest follows the same three-way rule as the enrolment group, using the
            ' in-year most-recent lists.
            For Each strColumn As String In MostRecentGradePointsList
                TotalHiddenCols = TotalHiddenCols.Concat(New String() {strColumn}).ToArray()
            Next
            For Each strColumn As String In MostRecentGradeVAScoreList
                TotalHiddenCols = TotalHiddenCols.Concat(New String() {strColumn}).ToArray()
            Next
            For Each strColumn As String In MostRecentVAScoreMostRecentTargetList
                TotalHiddenCols = TotalHiddenCols.Concat(New String() {strColumn}).ToArray()
            Next
        Else
            If Not Adjusted Then
                For Each strColumn As String In MostRecentGradeVAScoreList
                    TotalHiddenCols = TotalHiddenCols.Concat(New String() {strColumn}).ToArray()
                Next
            End If
            If chkRecent.Checked = False Then
                For Each strColumn As String In MostRecentVAScoreMostRecentTargetList
                    TotalHiddenCols = TotalHiddenCols.Concat(New String() {strColumn}).ToArray()
                Next
            End If
        End If

        'ACTUAL GRADES/POINTS
        If chkShowDfEVA.Checked = False Then
            ' chkShowDfEVA off hides the final estimated, actual and VA columns, plus both VA
            ' score groups. When it is on, the Adjusted flag and chkRecent decide the two score
            ' groups, as in the other blocks.
            For Each strColumn As String In ActualGradePointsList
                TotalHiddenCols = TotalHiddenCols.Concat(New String() {strColumn}).ToArray()
            Next
            For Each strColumn As String In CurrentGradeVAScoreMostRecentList
                TotalHiddenCols = TotalHiddenCols.Concat(New String() {strColumn}).ToArray()
            Next
            For Each strColumn As String In ValueAddedList
                TotalHiddenCols = TotalHiddenCols.Concat(New String() {strColumn}).ToArray()
            Next
        Else
            If Not Adjusted Then
                For Each strColumn As String In ValueAddedList
                    TotalHiddenCols = TotalHiddenCols.Concat(New String() {strColumn}).ToArray()
                Next
            End If
            If chkRecent.Checked = False Then
                For Each strColumn As String In CurrentGradeVAScoreMostRecentList
                    TotalHiddenCols = TotalHiddenCols.Concat(New String() {strColumn}).ToArray()
                Next
            End If
        End If

        'Code for Est Grade/Points (AcYr) VA (AcYR)
        If chkAcYrGradesPoints.Checked = False Then
            ' The selected-year estimated grade and points follow chkAcYrGradesPoints alone.
            For Each strColumn As String In NCEstGradePointsList
                TotalHiddenCols = TotalHiddenCols.Concat(New String() {strColumn}).ToArray()
            Next
        End If

        ' The inflated selected-year grade needs both chkAcYrGradesPoints and
        ' chkShowInflatedEstGrades ticked; either one unticked hides it.
        If chkAcYrGradesPoints.Checked = False Or chkShowInflatedEstGrades.Checked = False Then
            For Each strColumn As String In NCEstGradePointsListInflated
                TotalHiddenCols = TotalHiddenCols.Concat(New String() {strColumn}).ToArray()
            Next
        End If
        ' The enrolment VA against the selected year needs both chkAcYrGradesPoints and
        ' chkShowEnrolmentGradePoints ticked.
        If chkAcYrGradesPoints.Checked = False Or chkShowEnrolmentGradePoints.Checked = False Then
            For Each strColumn As String In NCEnrolmentGradeVAScoreList
                TotalHiddenCols = TotalHiddenCols.Concat(New String() {strColumn}).ToArray()
            Next
        End If
        ' The most recent college estimated points hide on chkRecent alone, even when Show Est
        ' Grades is ticked.
        If chkRecent.Checked = False Then
            For Each strColumn As String In RecentEstPointList
                TotalHiddenCols = TotalHiddenCols.Concat(New String() {strColumn}).ToArray()
            Next

        End If

        'Code to hide adjusted figures for the earlier academic years
        'ADJUSTED FIELDS
        Dim ArrSYAdjNot14() As String = {"EstGrade_AcYrMin1", "EstGrade_AcYrMin2", "EstGrade_AcYrMin3", "EstPoints_AcYrMin1", "EstPoints_AcYrMin2", "EstPoints_AcYrMin3", "EstGradeInflated_AcYrMin3", "EstGradeInflated_AcYrMin2", "EstGradeInflated_AcYrMin1", "EstPoints_AcYrMin1", "EstPoints_AcYrMin2", "EstPoints_AcYrMin3"}
        ' Year-specific hide lists. 15/16 hides every earlier-year column and the orig/adj VA
        ' scores. 16/17 keeps the Min1 columns and the vs_Adj scores but hides Min2, Min3 and the
        ' vs_Orig scores. 17/18 hides only the Min3 columns.
        Dim ArrSYNotAdjNot14() As String = {"VAScore_vs_Orig", "VAScore_vs_Adj", "EnrolmentGradeVAScore_vs_Orig", "EnrolmentGradeVAScore_vs_Adj", "VAScore_vs_Orig", "VAScore_vs_Adj", "EnrolmentGradeVAScore_vs_Orig", "EnrolmentGradeVAScore_vs_Adj"}
        Dim ArrSYAdjNot1516() As String = {"EstGrade_AcYrMin2", "EstGrade_AcYrMin3", "EstPoints_AcYrMin2", "EstPoints_AcYrMin3", "EstGradeInflated_AcYrMin3", "EstGradeInflated_AcYrMin2", "EstPoints_AcYrMin2", "EstPoints_AcYrMin3"}
        Dim ArrSYNotAdjNot1516() As String = {"VAScore_vs_Orig", "EnrolmentGradeVAScore_vs_Orig", "VAScore_vs_Orig", "EnrolmentGradeVAScore_vs_Orig"}
        Dim ArrSYAdjNot1617() As String = {"EstGrade_AcYrMin3", "EstPoints_AcYrMin3", "EstGradeInflated_AcYrMin3", "EstPoints_AcYrMin3"}

        ' The match is on the exact SelectedValue text. Any other year, later ones included, adds
        ' nothing from these lists and leaves the earlier stages' result as it is.
        Dim SY As String = cboAcademicYearID.SelectedValue.ToString
        Select Case SY
            Case "15/16"
                For Each strColumn As String In ArrSYAdjNot14
                    TotalHiddenCols = TotalHiddenCols.Concat(New String() {strColumn}).ToArray()
                Next
                For Each strColumn As String In ArrSYNotAdjNot14
                    TotalHiddenCols = TotalHiddenCols.Concat(New String() {strColumn}).ToArray()
                Next
            Case "16/17"
                For Each strColumn As String In ArrSYAdjNot1516
                    TotalHiddenCols = TotalHiddenCols.Concat(New String() {strColumn}).ToArray()
                Next
                For Each strColumn As String In ArrSYNotAdjNot1516
                    TotalHiddenCols = TotalHiddenCols.Concat(New String() {strColumn}).ToArray()
                Next

            Case "17/18"
                For Each strColumn As String In ArrSYAdjNot1617
                    TotalHiddenCols = TotalHiddenCols.Concat(New String() {strColumn}).ToArray()
                Next
        End Select

        'Hide the adjusted and not adjusted fields when inflated grades are switched on
        If InflateChkd = True Then
            ' When flag 7 is set, the plain earlier-year estimates and the orig/adj VA scores are
            ' hidden in every year, whatever the checkboxes say. Because this stage only adds
            ' names, ticking Show Estimated Grades cannot bring EstGrade_AcYrMin1 back while the
            ' flag is on.
            For Each strColumn As String In AdjustedList
                TotalHiddenCols = TotalHiddenCols.Concat(New String() {strColumn}).ToArray()
            Next
            For Each strColumn As String In NotAdjustedList
                TotalHiddenCols = TotalHiddenCols.Concat(New String() {strColumn}).ToArray()
            Next
        End If

        ' When flag 26 is off, the two national banding columns go into
        ' ColumnsToIncludeinSQLbutNotDisplay; when it is on, an empty array is passed instead.
        ' They are kept separate from TotalHiddenCols.
        Dim NBFields As String() = {"IYMostRecent_vs_RecentTarget_NationalBanding", "EnrolmentGradeVAScore_vs_MostRecent_NationalBanding"}
        Dim NoNBFields = New String() {}
        If NBChkd = False Then
            ExtendedDataGridView1.ColumnsToIncludeinSQLbutNotDisplay = NBFields
        Else
            ExtendedDataGridView1.ColumnsToIncludeinSQLbutNotDisplay = NoNBFields
        End If

        ' Flag 25 and the Adjusted flag are passed straight to the grid, and the grid reads them
        ' itself when it draws.
        ExtendedDataGridView1.ShowNationalColourCoding = NA_Chkd
        ExtendedDataGridView1.ShowOrigAdj = Adjusted
        ExtendedDataGridView1.ColumnsToHide = TotalHiddenCols
        ExtendedDataGridView1.RetainFilterFields = True
        ExtendedDataGridView1.ShowbtnFilter()
        ExtendedDataGridView1.DataViewName = "sp_Student_Est_Act_VAColumnList"
        ExtendedDataGridView1.DefaultSortOrder = "Surname ASC, Forenames ASC, StudentRef ASC"
        ' Binding comes last, after the hide list, sort order and view name are all set, and loads
        ' the default saved view filter for DataViewName.
        ExtendedDataGridView1.Bind_and_LoadDefaultSavedViewFilter()
    End Sub
#End Region

#Region "Column Replacement Text"

    ''' <summary>
    ''' Builds pairs of system column name and header text, one pair per inner list. The 44 inner
    ''' lists (indexes 0 to 43) must match the highest index filled below; a new pair needs both a
    ''' higher loop bound and a new index. Year headers use the selected year and the three years
    ''' before it. User-defined headers use the loaded display names, which are empty for unnamed
    ''' slots; PopulateGrid hides those columns anyway.
    ''' </summary>
    Private Function ColumnHeaderReplacementTextArrayList() As List(Of List(Of String))

        Dim arrL2 As New List(Of List(Of String))
        ' Each inner list must exist before the Add calls below put two strings into it.
        For i As Integer = 0 To 43
            arrL2.Add(New List(Of String))
        Next

        'Find the previous academic years by subtracting from the selected year's AcademicYearNo.
        Dim strPrevAcYr As String
        ' Years are found by AcademicYearNo, not by parsing the ID text. For example, if the
        ' selected year has AcademicYearNo 10, the three lookups return the IDs whose numbers are
        ' 9, 8 and 7. When no row matches, whatever GetSingleSQLStringValue returns goes between
        ' the header brackets.
        Dim strPrevAcYr2 As String
        Dim strSelectedAcYrID As String
        ' This holds the selected year itself. The three lookups find the years
        ' whose AcademicYearNo is 1, 2 and 3 lower.
        strSelectedAcYrID = cboAcademicYearID.SelectedValue.ToString

        ' The selected ID is quoted by doubling single quotes, the same way PopulateGrid builds
        ' its where clause.
        strPrevAcYr = SQLData.GetSingleSQLStringValue("SELECT AcademicYear.AcademicYearID FROM AcademicYear
                                                    WHERE AcademicYear.AcademicYearNo = (SELECT AcademicYearNo - 1 FROM AcademicYear WHERE AcademicYearID = '" & Replace(strSelectedAcYrID, "'", "''") & "')")

        strPrevAcYr2 = SQLData.GetSingleSQLStringValue("SELECT AcademicYear.AcademicYearID FROM AcademicYear
                                                    WHERE AcademicYear.AcademicYearNo = (SELECT AcademicYearNo - 2 FROM AcademicYear WHERE AcademicYearID = '" & Replace(strSelectedAcYrID, "'", "''") & "')")

        ' The third earlier year labels the Min3 columns with "<=", so their header reads as that
        ' year or earlier.
        Dim strAcYrMinusThree As String = SQLData.GetSingleSQLStringValue("SELECT AcademicYear.AcademicYearID FROM AcademicYear
                                                    WHERE AcademicYear.AcademicYearNo = (SELECT AcademicYearNo - 3 FROM AcademicYear WHERE AcademicYearID = '" & Replace(strSelectedAcYrID, "'", "''") & "')")

        ' Columns with "(Final)" in the header carry the selected year's final values; the plain
        ' selected-year columns at indexes 26 to 29 get the same year without that suffix.
        arrL2(0).Add("EstPoints_L3VAStu")
        arrL2(0).Add("Est (" & strSelectedAcYrID & ") (Final)")
        arrL2(1).Add("EstGrade_L3VAStu")
        arrL2(1).Add("Est G (" & strSelectedAcYrID & ") (Final)")
        arrL2(2).Add("EstPoints_AcYrMin1")
        arrL2(2).Add("Est (" & strPrevAcYr & ")")
        arrL2(3).Add("EstPoints_AcYrMin2")
        arrL2(3).Add("Est (" & strPrevAcYr2 & ")")
        arrL2(4).Add("EstPoints_AcYrMin3")
        arrL2(4).Add("Est (<=" & strAcYrMinusThree & ")")

        arrL2(5).Add("EstGrade_AcYrMin1")
        arrL2(5).Add("Est G (" & strPrevAcYr & ")")
        arrL2(6).Add("EstGrade_AcYrMin2")
        arrL2(6).Add("Est G (" & strPrevAcYr2 & ")")
        arrL2(7).Add("EstGrade_AcYrMin3")
        arrL2(7).Add("Est G (<=" & strAcYrMinusThree & ")")

        arrL2(8).Add("EstGradeInflated_AcYrMin1")
        arrL2(8).Add("Est G+ (" & strPrevAcYr & ")")
        arrL2(9).Add("EstGradeInflated_AcYrMin2")
        arrL2(9).Add("Est G+ (" & strPrevAcYr2 & ")")
        arrL2(10).Add("EstGradeInflated_AcYrMin3")
        arrL2(10).Add("Est G+ (<=" & strAcYrMinusThree & ")")

        arrL2(11).Add("ActPoints_L3VAStu")
        arrL2(11).Add("Act (" & strSelectedAcYrID & ") (Final)")
        arrL2(12).Add("ActGrade_L3VAStu")
        arrL2(12).Add("Act G (" & strSelectedAcYrID & ") (Final)")
        arrL2(13).Add("VAScore_L3VAStu")
        arrL2(13).Add("VA (" & strSelectedAcYrID & ") (Final)")

        ' User-defined columns get their display name as header text, so the grid shows, for
        ' example, House instead of EnrolmentUserDefinedString1.
        arrL2(14).Add("EnrolmentUserDefinedString1")
        arrL2(14).Add(EnrolmentUserDefinedString1)
        arrL2(15).Add("EnrolmentUserDefinedString2")
        arrL2(15).Add(EnrolmentUserDefinedString2)
        arrL2(16).Add("EnrolmentUserDefinedString3")
        arrL2(16).Add(EnrolmentUserDefinedString3)
        arrL2(17).Add("EnrolmentUserDefinedString4")
        arrL2(17).Add(EnrolmentUserDefinedString4)
        arrL2(18).Add("EnrolmentUserDefinedNumber")
        arrL2(18).Add(EnrolmentUserDefinedNumber)
        arrL2(19).Add("EnrolmentUserDefinedDate")
        arrL2(19).Add(EnrolmentUserDefinedDate)

        arrL2(20).Add("StudentUserDefinedString1")
        arrL2(20).Add(StudentUserDefinedString1)
        arrL2(21).Add("StudentUserDefinedString2")
        arrL2(21).Add(StudentUserDefinedString2)
        arrL2(22).Add("StudentUserDefinedString3")
        arrL2(22).Add(StudentUserDefinedString3)
        arrL2(23).Add("StudentUserDefinedString4")
        arrL2(23).Add(StudentUserDefinedString4)
        arrL2(24).Add("StudentUserDefinedNumber")
        arrL2(24).Add(StudentUserDefinedNumber)
        arrL2(25).Add("StudentUserDefinedDate")
        arrL2(25).Add(StudentUserDefinedDate)

        'Code for Est Grade/Points (AcYr) VA (AcYR)
        arrL2(26).Add("EstPoints_AcYr")
        ' The four selected-year columns at indexes 26 to 29, hidden or shown by
        ' chkAcYrGradesPoints in PopulateGrid.
        arrL2(26).Add("Est (" & strSelectedAcYrID & ")")
        arrL2(27).Add("EstGrade_AcYr")
        arrL2(27).Add("Est G (" & strSelectedAcYrID & ")")
        arrL2(28).Add("EstGradeInflated_AcYr")
        arrL2(28).Add("Est G+ (" & strSelectedAcYrID & ")")
        arrL2(29).Add("EnrolmentGradeVAScore_vs_AcYr")
        arrL2(29).Add("Enrol VA (" & strSelectedAcYrID & ")")

        'Additional User Defined Fields
        'Enrolment
        arrL2(30).Add("EnrolmentUserDefinedString5")
        ' Additional enrolment slots at indexes 30 to 34, in the same name/header order as the
        ' first set.
        arrL2(30).Add(EnrolmentUserDefinedString5)
        arrL2(31).Add("EnrolmentUserDefinedString6")
        arrL2(31).Add(EnrolmentUserDefinedString6)
        arrL2(32).Add("EnrolmentUserDefinedString7")
        arrL2(32).Add(EnrolmentUserDefinedString7)
        arrL2(33).Add("EnrolmentUserDefinedString8")
        arrL2(33).Add(EnrolmentUserDefinedString8)
        arrL2(34).Add("EnrolmentUserDefinedNumber2")
        arrL2(34).Add(EnrolmentUserDefinedNumber2)

        'Student
        arrL2(35).Add("StudentUserDefinedString5")
        arrL2(35).Add(StudentUserDefinedString5)
        arrL2(36).Add("StudentUserDefinedString6")
        arrL2(36).Add(StudentUserDefinedString6)
        arrL2(37).Add("StudentUserDefinedString7")
        arrL2(37).Add(StudentUserDefinedString7)
        arrL2(38).Add("StudentUserDefinedString8")
        arrL2(38).Add(StudentUserDefinedString8)
        arrL2(39).Add("StudentUserDefinedNumber2")
        arrL2(39).Add(StudentUserDefinedNumber2)

        'Course
        arrL2(40).Add("CourseUserDefinedString1")
        ' Course slots take the last four indexes, 40 to 43, which is why the loop above runs to
        ' 43.
        arrL2(40).Add(CourseUserDefinedString1)
        arrL2(41).Add("CourseUserDefinedString2")
        arrL2(41).Add(CourseUserDefinedString2)
        arrL2(42).Add("CourseUserDefinedString3")
        arrL2(42).Add(CourseUserDefinedString3)
        arrL2(43).Add("CourseUserDefinedString4")
        arrL2(43).Add(CourseUserDefinedString4)

        'Return Array List
        Return (arrL2)

    End Function
#End Region

#Region "Regular Subroutines"
    ''' <summary>
    ''' Fills the year combo from visible AcademicYear rows in their [Order] sequence, then selects
    ''' the current year as the database computes it. If ConnectionOK is false, nothing is loaded
    ''' and no message is shown.
    ''' </summary>
    Private Sub Load_cboAcademicYearID()
        Dim dbConn As New DBConnectionString
        Dim connectionString As String = dbConn.DatabaseConnectionString

        ' The whole load sits inside one Try. A failing query, or a current-year value that is not
        ' in the list, goes to the catch and stops the checkbox text update below.
        If dbConn.ConnectionOK = True Then
            Try
                'get the data from the database servers
                Dim sql As String = "SELECT AcademicYearID FROM AcademicYear WHERE Visible = 1 ORDER BY [Order] "
                Dim currentAcademicYear As String

                ' The reader is fully loaded into the DataTable inside the Using blocks, so the
                ' combo keeps its rows after the connection closes.
                Using conn As New SqlConnection(connectionString)
                    conn.Open()
                    Using cmd As New SqlCommand(sql, conn)
                        Dim rdr As SqlDataReader = cmd.ExecuteReader()
                        Dim dtAcademicYear As New DataTable
                        dtAcademicYear.Load(rdr)
                        ' ValueMember and DisplayMember are set before DataSource so that, once
                        ' bound, SelectedValue is the AcademicYearID text used everywhere else.
                        cboAcademicYearID.ValueMember = "AcademicYearID"
                        cboAcademicYearID.DisplayMember = "AcademicYearID"

                        cboAcademicYearID.DataSource = dtAcademicYear
                    End Using
                End Using

                'Set the combobox value to the current academic year.
                currentAcademicYear = SQLData.GetSingleSQLStringValue("SELECT dbo.GetAcademicYearFromDate(GetDate())")
                ' Preselection is skipped only when the database returns no current year; the
                ' combo then stays on whichever row binding selected first.
                If Not String.IsNullOrWhiteSpace(currentAcademicYear) Then
                    cboAcademicYearID.SelectedValue = currentAcademicYear
                End If
                'Change the Checkbox name to the current year.
                chkAcYrGradesPoints.Text = "Show " & currentAcademicYear & " Points/Grades"

            Catch ex As Exception
                ErrMsgbox.Show("There was a problem connecting to the SQL Server Database." + vbNewLine + ex.Message, ex.StackTrace)
            Finally
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Moves the chosen display name from the add combo to the remove combo, which makes the column
    ''' visible, since FieldsToHide hides everything still in the add combo. The grid is then
    ''' rebuilt. PopulateGrid runs without ValidateAcYr here, so with no year selected it throws and
    ''' the catch shows the error.
    ''' </summary>
    Private Sub btnAddColumn_Click(sender As System.Object, e As System.EventArgs) Handles btnAddColumn.Click
        Try
            ' Text that the user has typed and then cleared can leave an item selected; clearing
            ' the selection makes an empty box a no-op.
            If cboAddColumn.Text = "" Then
                cboAddColumn.SelectedItem = Nothing
            End If
            ' Only a real selection is moved; typed text that matches no item leaves SelectedItem
            ' as Nothing and nothing happens.
            If Not IsNothing(cboAddColumn.SelectedItem) Then
                Dim item As String = cboAddColumn.SelectedItem.ToString
                cboAddColumn.Items.Remove(item)
                cboRemoveColumn.Items.Add(item)

                'sorted
                cboRemoveColumn.Sorted = True
                cboAddColumn.Sorted = True

                cboAddColumn.SelectedItem = Nothing
                cboAddColumn.Text = ""

                'Refresh the datagrid
                PopulateGrid()
            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Mirror of btnAddColumn_Click: moving an item back to the add combo hides that column on the
    ''' next PopulateGrid. It handles the event named tnRemoveColumn.Click.
    ''' </summary>
    Private Sub btnRemoveColumn_Click(sender As System.Object, e As System.EventArgs) Handles tnRemoveColumn.Click
        Try
            If cboRemoveColumn.Text = "" Then
                cboRemoveColumn.SelectedItem = Nothing
            End If
            If Not IsNothing(cboRemoveColumn.SelectedItem) Then
                Dim item As String = cboRemoveColumn.SelectedItem.ToString
                cboRemoveColumn.Items.Remove(item)
                cboAddColumn.Items.Add(item)

                'sorted
                cboRemoveColumn.Sorted = True
                cboAddColumn.Sorted = True

                cboRemoveColumn.SelectedItem = Nothing
                cboRemoveColumn.Text = ""

                'refresh datagrid
                PopulateGrid()
            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Returns every item still in the add combo as a column to hide, in combo order. Empty combo
    ''' gives an empty array, so nothing is hidden at this stage.
    ''' </summary>
    Private Function FieldsToHide() As String()

        'The fields still listed in the Add combo box are hidden.
        Dim ArrColumnsToHide() As String = {}

        For i As Integer = 0 To cboAddColumn.Items.Count - 1

            ' A Year item is hidden under the column name Duration instead of Year. Year starts in
            ' the remove combo, so this only applies after the user has removed it.
            If cboAddColumn.Items(i).ToString = "Year" Then
                ArrColumnsToHide = ArrColumnsToHide.Concat(New String() {"Duration"}).ToArray
            Else
                ArrColumnsToHide = ArrColumnsToHide.Concat(New String() {cboAddColumn.Items(i).ToString}).ToArray
            End If

        Next
        Return ArrColumnsToHide
    End Function

    ''' <summary>
    ''' Loads every user-defined display name into the form's fields. It then fills the add combo
    ''' with optional columns, the remove combo with default columns and both target-grade combos
    ''' with exportable fields. It must run before the first PopulateGrid, because the mapping there
    ''' compares combo items with these fields.
    ''' </summary>
    Private Sub PopulateCombos()
        '//////////////////////
        'gets User Defined Field Names
        'Populate combobox ( cboAddColumn and cboRemoveColumn)
        ' also populates the two combo's at the bottom for exporting data ( cboTargetGrade1 & cboTargetGrade2)

        EnrolmentUserDefinedString1 = SQLData.GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName FROM UserDefinedFields WHERE TableName = 'Enrolment' AND SystemName = 'UserDefinedString1'")
        ' Each lookup is one query per slot, filtered by table and system name; a slot with no row
        ' leaves the field empty or Nothing, and both are treated as unnamed.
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

        'Additional UDFs
        'Enrolment
        EnrolmentUserDefinedString5 = SQLData.GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName FROM UserDefinedFields WHERE TableName = 'Enrolment' AND SystemName = 'UserDefinedString5'")
        EnrolmentUserDefinedString6 = SQLData.GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName FROM UserDefinedFields WHERE TableName = 'Enrolment' AND SystemName = 'UserDefinedString6'")
        EnrolmentUserDefinedString7 = SQLData.GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName FROM UserDefinedFields WHERE TableName = 'Enrolment' AND SystemName = 'UserDefinedString7'")
        EnrolmentUserDefinedString8 = SQLData.GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName FROM UserDefinedFields WHERE TableName = 'Enrolment' AND SystemName = 'UserDefinedString8'")
        EnrolmentUserDefinedNumber2 = SQLData.GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName FROM UserDefinedFields WHERE TableName = 'Enrolment' AND SystemName = 'UserDefinedNumber2'")

        'Student
        StudentUserDefinedString5 = SQLData.GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName FROM UserDefinedFields WHERE TableName = 'Student' AND SystemName = 'UserDefinedString5'")
        StudentUserDefinedString6 = SQLData.GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName FROM UserDefinedFields WHERE TableName = 'Student' AND SystemName = 'UserDefinedString6'")
        StudentUserDefinedString7 = SQLData.GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName FROM UserDefinedFields WHERE TableName = 'Student' AND SystemName = 'UserDefinedString7'")
        StudentUserDefinedString8 = SQLData.GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName FROM UserDefinedFields WHERE TableName = 'Student' AND SystemName = 'UserDefinedString8'")
        StudentUserDefinedNumber2 = SQLData.GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName FROM UserDefinedFields WHERE TableName = 'Student' AND SystemName = 'UserDefinedNumber2'")

        'Course
        CourseUserDefinedString1 = SQLData.GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName FROM UserDefinedFields WHERE TableName = 'Course' AND SystemName = 'UserDefinedString1'")
        CourseUserDefinedString2 = SQLData.GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName FROM UserDefinedFields WHERE TableName = 'Course' AND SystemName = 'UserDefinedString2'")
        CourseUserDefinedString3 = SQLData.GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName FROM UserDefinedFields WHERE TableName = 'Course' AND SystemName = 'UserDefinedString3'")
        CourseUserDefinedString4 = SQLData.GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName FROM UserDefinedFields WHERE TableName = 'Course' AND SystemName = 'UserDefinedString4'")

        '//////////////////////
        'Array containing fields that we would like user to be able to add to the grid
        Dim AddFieldsArr() As String = {"QualificationDescription", "WholeQualID", "CA_LearningAimTitle", "CA_LearningAimRef", "AB", "DC", "ABAcronym", "DCName", "DCType", "GradeRange", "StartDate", "PlannedEndDate", "ActualEndDate", "CompletionDescription",
                                        EnrolmentUserDefinedString1, EnrolmentUserDefinedString2, EnrolmentUserDefinedString3, EnrolmentUserDefinedString4, EnrolmentUserDefinedNumber,
            EnrolmentUserDefinedDate,
            EnrolmentUserDefinedString5, EnrolmentUserDefinedString6, EnrolmentUserDefinedString7, EnrolmentUserDefinedString8, EnrolmentUserDefinedNumber2,
            "CourseTitle", "DOB", "EthnicityCode", "EthnicityDefinition", "Gender", "TutorGroupCode",
            StudentUserDefinedString1, StudentUserDefinedString2, StudentUserDefinedString3, StudentUserDefinedString4, StudentUserDefinedNumber, StudentUserDefinedDate,
            StudentUserDefinedString5, StudentUserDefinedString6, StudentUserDefinedString7, StudentUserDefinedString8, StudentUserDefinedNumber2,
            CourseUserDefinedString1, CourseUserDefinedString2, CourseUserDefinedString3, CourseUserDefinedString4,
            "LLDDandHealthProblemCode", "LLDDandHealthProblemDefinition", "FreeSchoolMeal", "AgeOn31Aug", "WDNumDaysAfterStart", "IsGraded", "InScope", "CollegeMapped", "MappingInfo",
            "CA_QualTypeDescription", "TeachingGroupCode", "TeachingGroupTitle", "NVQLevel", "PersonalTargetGrade", "OutcomeID", "OutcomeDescription", "TargetFrozenAcademicYearID", "CountOfMappedQOE",
            "CollegeStructure", "MostRecentNationalDataYear"}

        ' Sorting puts the fixed names and the user-defined display names in one alphabetical
        ' list. Unnamed slots are skipped when the combo is filled, so they never appear.
        Array.Sort(AddFieldsArr)

        ' Fields shown by default, listed in the Remove combo when the list is populated.
        Dim RmvFieldsArr() As String = {"LearningAimRef", "LearningAimTitle", "Size", "Year", "Cohort", "CourseCode", "VA_Type", "StudentAcYrID", "CompletionID"}

        ' Two user-defined slots with the same display name both go in, which gives duplicate
        ' combo items; PopulateGrid's mapping loop handles them.
        For Each strColumn As String In AddFieldsArr
            If Not String.IsNullOrWhiteSpace(strColumn) Then
                cboAddColumn.Items.Add(strColumn)
            End If
        Next
        ' These default columns start in the remove combo, so they are visible on the first
        ' populate; anything not listed here or in AddFieldsArr is never hidden by the combo
        ' stage.
        For Each strColumn As String In RmvFieldsArr
            If Not String.IsNullOrWhiteSpace(strColumn) Then
                cboRemoveColumn.Items.Add(strColumn)
            End If
        Next

        Array.Sort(RmvFieldsArr)

        ' Fields that can be exported as target grades.
        Dim RemoveFieldsToLoad As String() = {"MostRecentCollegeEstGradeInflated", "MostRecentCollegeEstGrade", EnrolmentUserDefinedString1, EnrolmentUserDefinedString2, EnrolmentUserDefinedString3, EnrolmentUserDefinedString4, EnrolmentUserDefinedString5, EnrolmentUserDefinedString6, EnrolmentUserDefinedString7, EnrolmentUserDefinedString8}

        ' Export choices are the two most recent college grades plus the eight enrolment string
        ' slots; blank slots are skipped below, and both target combos get the same list.
        Array.Sort(RemoveFieldsToLoad)

        For Each strColumn As String In RemoveFieldsToLoad
            If Not String.IsNullOrWhiteSpace(strColumn) Then

                cboTargetGrade1.Items.Add(strColumn)
                cboTargetGrade2.Items.Add(strColumn)

            End If
        Next

    End Sub

    ''' <summary>
    ''' Exports up to two target-grade columns through the grid. Each choice is turned from a
    ''' display name into a system name, "Blank" stands for no choice, and at least one real choice
    ''' is required. Export also requires CourseCode to be among the displayed columns.
    ''' </summary>
    Private Sub btnExport_Click(sender As System.Object, e As System.EventArgs) Handles btnExport.Click
        Try

            Dim Target1 As String = ""
            Dim Target2 As String = ""

            ' An unselected combo becomes the literal "Blank", which the grid's export receives as
            ' is.
            If Not IsNothing(cboTargetGrade1.SelectedItem) Then
                Target1 = cboTargetGrade1.SelectedItem.ToString
            Else
                Target1 = "Blank"
            End If

            If Not IsNothing(cboTargetGrade2.SelectedItem) Then
                Target2 = cboTargetGrade2.SelectedItem.ToString
            Else
                Target2 = "Blank"
            End If

            ' code to rename user defined fields when they're used at this screen.
            If Target1 = EnrolmentUserDefinedString1 Then
                ' Only enrolment string slots 1 to 8 are mapped, matching the export list from
                ' PopulateCombos; the most recent grade choices are already system names and pass
                ' through.
                Target1 = "EnrolmentUserDefinedString1"
            End If
            If Target1 = EnrolmentUserDefinedString2 Then
                Target1 = "EnrolmentUserDefinedString2"
            End If
            If Target1 = EnrolmentUserDefinedString3 Then
                Target1 = "EnrolmentUserDefinedString3"
            End If
            If Target1 = EnrolmentUserDefinedString4 Then
                Target1 = "EnrolmentUserDefinedString4"
            End If
            ' Additional
            If Target1 = EnrolmentUserDefinedString5 Then
                Target1 = "EnrolmentUserDefinedString5"
            End If
            If Target1 = EnrolmentUserDefinedString6 Then
                Target1 = "EnrolmentUserDefinedString6"
            End If
            If Target1 = EnrolmentUserDefinedString7 Then
                Target1 = "EnrolmentUserDefinedString7"
            End If
            If Target1 = EnrolmentUserDefinedString8 Then
                Target1 = "EnrolmentUserDefinedString8"
            End If

            If Target2 = EnrolmentUserDefinedString1 Then
                Target2 = "EnrolmentUserDefinedString1"
            End If
            If Target2 = EnrolmentUserDefinedString2 Then
                Target2 = "EnrolmentUserDefinedString2"
            End If
            If Target2 = EnrolmentUserDefinedString3 Then
                Target2 = "EnrolmentUserDefinedString3"
            End If
            If Target2 = EnrolmentUserDefinedString4 Then
                Target2 = "EnrolmentUserDefinedString4"
            End If
            ' Additional
            If Target2 = EnrolmentUserDefinedString5 Then
                Target2 = "EnrolmentUserDefinedString5"
            End If
            If Target2 = EnrolmentUserDefinedString6 Then
                Target2 = "EnrolmentUserDefinedString6"
            End If
            If Target2 = EnrolmentUserDefinedString7 Then
                Target2 = "EnrolmentUserDefinedString7"
            End If
            If Target2 = EnrolmentUserDefinedString8 Then
                Target2 = "EnrolmentUserDefinedString8"
            End If

            ' Exit Sub here still runs the Finally below, which only resets the cursor.
            If Target1 = "Blank" And Target2 = "Blank" Then
                MessageBox.Show("At least one Target Grade must be selected", "OneGrade")
                Exit Sub
            End If



            ' FindString matches the first item that starts with the text, ignoring case, and
            ' returns -1 when none does; so CourseCode must be in the remove combo, which means
            ' displayed, for the export to run.
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

            ' find string in combo box then export.
            If cboRemoveColumn.FindString("CourseCode") >= 0 Then
                'Export data using the information in the combo box

                ExtendedDataGridView1.ExporttoCSV_TargetGrades(Target1, Target2)
            Else
                MsgBox("In order to export, you must add the CourseCode to the grid.", MsgBoxStyle.Information, "Export")
            End If

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        Finally
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        End Try

    End Sub
#End Region

#Region "Information box details"
    ''' <summary>
    ''' Static help text; it reads nothing from the form.
    ''' </summary>
    Private Sub ImgInformation_Click(sender As System.Object, e As System.EventArgs) Handles ImgInformation.Click
        MsgBox("Use the Import facility to import Progress Grades for one or more of the In Year Points.", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, GlobalVariables.ApplicationName)
    End Sub

    ''' <summary>
    ''' Shows when the summary table was last built. An empty or missing value from
    ''' SummaryTablePopulateTime gives the "not created yet" text, since Len of Nothing or "" is 0.
    ''' </summary>
    Private Sub LoadSummaryTime()
        Dim SummaryTime As String = ""
        SummaryTime = SQLData.GetSingleSQLStringValue("SELECT EstActVA FROM SummaryTablePopulateTime")

        ' Any non-empty value is shown as returned, with no date formatting.
        If Len(SummaryTime) < 1 Then
            SummaryTime = "(No summary created yet)"
        Else
            SummaryTime = "Last Updated:" & SummaryTime
        End If
        LblSummariseData.Text = SummaryTime
    End Sub
#End Region

    ''' <summary>
    ''' Keeps the checkbox label in step with the chosen year. Convert.ToString turns a Nothing
    ''' SelectedValue into an empty string, so this does not throw while the combo is being bound.
    ''' </summary>
    Private Sub cboAcademicYearID_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cboAcademicYearID.SelectedIndexChanged
        Dim st As String = Convert.ToString(cboAcademicYearID.SelectedValue)
        chkAcYrGradesPoints.Text = "Show " & st & " Points/Grades"

    End Sub

    ''' <summary>
    ''' Reports which kinds of data the summary includes, from five flags. Each shows Yes only when
    ''' its stored text is exactly "True", case included. Any failure is swallowed and no message
    ''' appears.
    ''' </summary>
    Private Sub ImgSummaryInfo_Click(sender As System.Object, e As System.EventArgs) Handles ImgSummaryInfo.Click
        Try
            Dim L3VA As String = SQLData.GetSingleSQLStringValue("SELECT Value FROM SystemSettingflag WHERE ID = 15")
            Dim CA As String = SQLData.GetSingleSQLStringValue("SELECT Value FROM SystemSettingflag WHERE ID = 16")
            Dim PassOnly As String = SQLData.GetSingleSQLStringValue("SELECT Value FROM SystemSettingflag WHERE ID = 6")
            Dim ofqual As String = SQLData.GetSingleSQLStringValue("SELECT Value FROM SystemSettingflag WHERE ID = 10")
            Dim NoGrade As String = SQLData.GetSingleSQLStringValue("SELECT Value FROM SystemSettingflag WHERE ID = 11")

            ' IIf evaluates both branches, which is harmless here because both are plain strings.
            MsgBox("The following Types of data will be summarised:" & vbNewLine &
                   "L3VA - " & vbTab & vbTab & vbTab & IIf(L3VA = "True", "Yes", "No") & vbNewLine &
                   "CA - " & vbTab & vbTab & vbTab & IIf(CA = "True", "Yes", "No") & vbNewLine &
                   "Pass Only- " & vbTab & vbTab & IIf(PassOnly = "True", "Yes", "No") & vbNewLine &
                   "Ofqual Graded - " & vbTab & vbTab & IIf(ofqual = "True", "Yes", "No") & vbNewLine &
                   "NoGrade - " & vbTab & vbTab & IIf(NoGrade = "True", "Yes", "No") & vbNewLine &
                   vbNewLine & "Definitions can be found on the Home screen." & vbNewLine &
                   "The Types of data to be summarised can be changed using the System Settings - Flags screen from System Maintenance on the Main Menu.",
                   MsgBoxStyle.Information + MsgBoxStyle.OkOnly, GlobalVariables.ApplicationName)

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Applies the L3VA preset through DefaultFilter, then makes sure each filtered column is
    ''' displayed by moving it to the remove combo if it is not there already. Without that move,
    ''' PopulateGrid would hide columns the filter depends on. The clauses must stay in step with
    ''' the text in ImgRulesInformation_Click.
    ''' </summary>
    Private Sub btnRulesL3VA_Click(sender As System.Object, e As System.EventArgs) Handles btnRulesL3VA.Click
        Try
            ' Each entry is a SQL condition string passed as is to DefaultFilter; how they are
            ' combined is up to the grid.
            Dim ArrWhereClause As New ArrayList
            ArrWhereClause.Add("CompletionID IN (1,2)")  '1 Completed, 2 Continuing
            ArrWhereClause.Add("AgeOn31Aug IN (16,17,18)")
            ArrWhereClause.Add("VA_Type = 'L3VA'")
            ExtendedDataGridView1.DefaultFilter(ArrWhereClause)

            'add the below to remove from combo box
            If cboRemoveColumn.FindString("CompletionID") = -1 Then
                ' Remove does nothing if the item is not in the add combo, so running the rules
                ' twice does not fail.
                cboRemoveColumn.Items.Add("CompletionID")
                cboAddColumn.Items.Remove("CompletionID")
            End If
            If cboRemoveColumn.FindString("AgeOn31Aug") = -1 Then
                cboRemoveColumn.Items.Add("AgeOn31Aug")
                cboAddColumn.Items.Remove("AgeOn31Aug")
            End If
            If cboRemoveColumn.FindString("VA_Type") = -1 Then
                cboRemoveColumn.Items.Add("VA_Type")
                cboAddColumn.Items.Remove("VA_Type")
            End If
            PopulateGrid()

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Applies the CA preset the same way as the L3VA one. It adds Withdrawn (3) to the completion
    ''' codes, requires IsGraded, and keeps withdrawn rows only when WDNumDaysAfterStart is NULL or
    ''' at least 42. All five filtered columns are moved into view before the grid is rebuilt.
    ''' </summary>
    Private Sub btnRulesCA_Click(sender As System.Object, e As System.EventArgs) Handles btnRulesCA.Click
        Try
            Dim ArrWhereClause As New ArrayList
            ArrWhereClause.Add("CompletionID IN (1,2,3)")  '1 Completed, 2 Continuing, 3 Withdrawn
            ArrWhereClause.Add("AgeOn31Aug IN (16,17,18)")
            ArrWhereClause.Add("IsGraded = 'Yes'")
            ArrWhereClause.Add("VA_Type = 'CA'")
            ' The parentheses keep the OR inside this one condition when the grid joins it with
            ' the others.
            ArrWhereClause.Add("(WDNumDaysAfterStart IS NULL  OR WDNumDaysAfterStart>=42)") ' Include Withdrawn after 42 days rule
            ExtendedDataGridView1.DefaultFilter(ArrWhereClause)

            'add the below to remove from combo box
            If cboRemoveColumn.FindString("CompletionID") = -1 Then
                cboRemoveColumn.Items.Add("CompletionID")
                cboAddColumn.Items.Remove("CompletionID")
            End If
            If cboRemoveColumn.FindString("AgeOn31Aug") = -1 Then
                cboRemoveColumn.Items.Add("AgeOn31Aug")
                cboAddColumn.Items.Remove("AgeOn31Aug")
            End If
            If cboRemoveColumn.FindString("IsGraded") = -1 Then
                cboRemoveColumn.Items.Add("IsGraded")
                cboAddColumn.Items.Remove("IsGraded")
            End If
            If cboRemoveColumn.FindString("WDNumDaysAfterStart") = -1 Then
                cboRemoveColumn.Items.Add("WDNumDaysAfterStart")
                cboAddColumn.Items.Remove("WDNumDaysAfterStart")
            End If
            If cboRemoveColumn.FindString("VA_Type") = -1 Then
                cboRemoveColumn.Items.Add("VA_Type")
                cboAddColumn.Items.Remove("VA_Type")
            End If
            PopulateGrid()

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Help text that repeats the two rules buttons' filters by hand; a change to either clause
    ''' list needs the same change here.
    ''' </summary>
    Private Sub ImgRulesInformation_Click(sender As System.Object, e As System.EventArgs) Handles ImgRulesInformation.Click
        MsgBox("L3VA Rules applies the following filter:" & vbNewLine &
               "CompletionID IN (1,2) [Complete / Continuing]." & vbNewLine &
               "AgeOn31Aug IN (16,17,18)" & vbNewLine &
               "VAType = L3VA" & vbNewLine &
               vbNewLine &
               "CA Rules applies the following filter:" & vbNewLine &
               "CompletionID IN (1,2,3) [Complete / Continuing / Withdrawn]." & vbNewLine &
               "WDNumDaysAfterStart IS NULL OR WDNumDaysAfterStart>=42 [Include withdrawn after 42 days]" & vbNewLine &
               "AgeOn31Aug IN (16,17,18)" & vbNewLine &
                "IsGraded = Yes" & vbNewLine &
               "VAType = CA",
               MsgBoxStyle.Information + MsgBoxStyle.OkOnly, GlobalVariables.ApplicationName)
        Exit Sub
    End Sub

    ''' <summary>
    ''' Static export help; it states the same CourseCode rule that btnExport_Click enforces.
    ''' </summary>
    Private Sub infoExport_Click(sender As Object, e As EventArgs) Handles infoExport.Click
        MsgBox("You MUST display the CourseCode in the grid to Export Targets." & vbNewLine &
               "You MUST display the Most Recent Pts/Grades." & vbNewLine &
               "To Export Most recent College Est. Grade, Click 'Show Estimated Grades'." & vbNewLine &
               "To Export Most recent Inflated Est. Grade, Click 'Show Inflated Estimated Grades'." & vbNewLine &
               "To Export other fields in the drop down box, display them by Adding the Columns." & vbNewLine &
               vbNewLine &
               "Before using the file to import data into ProMonitor, remove any empty lines at the bottom of the file.",
        MsgBoxStyle.Information + MsgBoxStyle.OkOnly, GlobalVariables.ApplicationName)
    End Sub

    ''' <summary>
    ''' Rebuilds the summary table through sp_populate_EstActVA, for the selected year only or, when
    ''' the box is unticked, with an empty year parameter. It shows a timed popup from system
    ''' settings, reindexes, runs the procedure and refreshes the last-updated label. After the
    ''' short awaits, the database work runs on the UI thread, so the form does not respond until it
    ''' ends.
    ''' </summary>
    Private Async Sub btnSummarise_Click(sender As System.Object, e As System.EventArgs) Handles btnSummarise.Click
        Dim AcYR As String = ""
        Dim NoYearSelected As Boolean = False

        ' With no year selected, the user is told and NoYearSelected skips all the work below;
        ' AcYR stays empty when the box is unticked.
        If chkSummariseSelectedYearOnly.Checked = True Then
            If IsNothing(cboAcademicYearID.SelectedValue) = True Then
                MsgBox("Please select an Academic Year", MsgBoxStyle.Information, GlobalVariables.ApplicationName)
                NoYearSelected = True
            Else
                AcYR = cboAcademicYearID.SelectedValue.ToString
            End If
        End If

        'code to show the popup with the following await command delaying the summary population until it is actually visible to the user.
        Await Task.Delay(50)

        ' The 50 ms await above lets the message box or button click repaint before the long work
        ' starts.
        If Not NoYearSelected Then
            ' the system settings hold the message to show and the length in seconds of time to keep it on display
            Dim SummarisePopupMessage As String = ""
            Dim SummarisePopupTimer As Integer = 0

            ' Setting 75 supplies the popup text and setting 76 its duration in seconds; COALESCE
            ' falls back to the default value when none is set.
            SummarisePopupMessage = SQLData.GetSingleSQLStringValue("SELECT COALESCE(SystemSettingValue, DefaultValue) FROM SystemSettingValue WHERE SystemSettingID = 75")
            SummarisePopupTimer = SQLData.GetSingleSQLIntegerValue("SELECT COALESCE(SystemSettingValue, DefaultValue) FROM SystemSettingValue WHERE SystemSettingID = 76")

            ' A duration of 0 or less shows no popup. Otherwise it sits above the button: for
            ' example, a 30-pixel-high button gives a y offset of -45, and a setting of 5 keeps it
            ' for 5000 ms.
            If SummarisePopupTimer > 0 Then
                ToolTipSummarise.Show(SummarisePopupMessage, btnSummarise, 0, CInt(-(btnSummarise.Height * 1.5)), SummarisePopupTimer * 1000)
            End If

            ' A second short await lets the popup paint before ReIndexDatabase and the procedure
            ' block the UI thread.
            Await Task.Delay(50)

            ' code for the default summarisation.
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

            ' Reindexing runs outside the Try below, so an exception from it is not caught in this
            ' handler.
            SQLData.ReIndexDatabase()


            'Code to Populate the Summary Table
            Dim SummaryPopulateResults As String = ""

            'sql connection string
            Dim dbConnString As New DBConnectionString
            Dim connectionString As String = dbConnString.DatabaseConnectionString

            'sql connect to database
            Using sqlConn As New SqlClient.SqlConnection(connectionString)
                Try

                    sqlConn.Open()
                    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

                    ' The year is passed as a parameter rather than pasted into the SQL text. The
                    ' timeout comes from the connection settings, because the procedure can run
                    ' longer than the command default.
                    Using sqlCmd As New SqlClient.SqlCommand("EXEC sp_populate_EstActVA @AcademicYearID", sqlConn)
                        sqlCmd.CommandTimeout = dbConnString.Timeout
                        sqlCmd.CommandType = CommandType.Text
                        sqlCmd.Parameters.AddWithValue("@AcademicYearID", AcYR)
                        ' The scalar result is converted to String implicitly; a DBNull or other
                        ' value that does not convert throws and goes to the catch.
                        SummaryPopulateResults = sqlCmd.ExecuteScalar()
                    End Using

                    ' Only a result longer than one character is checked, and it must begin with
                    ' "SUCCESS:" at position 1. For example, "ERROR: ..." shows the message and
                    ' exits, while an empty result counts as success.
                    If Len(SummaryPopulateResults) > 1 Then
                        If InStr(1, SummaryPopulateResults, "SUCCESS:") <> 1 Then
                            ErrMsgbox.Show("There was a problem Populating the Summary data table" + vbNewLine + SummaryPopulateResults, SummaryPopulateResults)
                            Exit Sub
                        End If
                    End If

                Catch ex As Exception
                    ' After a caught exception the method continues, so LoadSummaryTime still
                    ' runs; the Exit Sub on a failed result above skips it.
                    ErrMsgbox.Show("There was a problem Populating the Summary data table" + vbNewLine + ex.Message, ex.StackTrace)
                Finally
                    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                End Try
            End Using

            ' Refreshes the label from SummaryTablePopulateTime, which shows the new time only if
            ' the procedure updated it.
            LoadSummaryTime()
        End If

        ' Resets the cursor on every path that reaches the end, including the no-year path, which
        ' never set it.
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

    End Sub

End Class
