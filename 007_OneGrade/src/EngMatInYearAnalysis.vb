' A Windows Forms screen where the user picks an academic year, English or Maths, and an InYear or
' Cumulative start points option, then loads the matching in-year English/Maths view into
' ExtendedDataGridView1. The constructor fills the three option combos from small SQL queries. It
' also reads the student user-defined field names into the class fields and seeds the Add Column
' and Remove Column combos, then shows the last summary time and the points scheme label.
' PopulateGrid is the one place that rebuilds the grid's source, filter, column list and hidden
' columns. The populate button calls it after validation, and the add and remove column buttons
' call it after moving a name between the two combos. The summarise button runs a stored procedure
' that rebuilds the summary tables, then refreshes both labels.
Imports OneGrade
Imports System.Data.SqlClient

Namespace Global.OneGrade
Public Class EngMatInYearAnalysis

    ''' <summary>
    ''' These eleven fields hold the display names set for the student user-defined fields. They
    ''' start as empty strings and are overwritten by PopulateCombos. PopulateGrid uses them to
    ''' translate Add Column display names back to grid column names, and to hide any field that has
    ''' no name. ColumnHeaderReplacementTextArrayList pairs each one with its system column name for
    ''' the grid headers.
    ''' </summary>
    Private StudentUserDefinedString1 As String = ""
    Private StudentUserDefinedString2 As String = ""
    Private StudentUserDefinedString3 As String = ""
    Private StudentUserDefinedString4 As String = ""
    Private StudentUserDefinedNumber As String = ""
    Private StudentUserDefinedDate As String = ""
    Private StudentUserDefinedString5 As String = ""
    Private StudentUserDefinedString6 As String = ""
    Private StudentUserDefinedString7 As String = ""
    Private StudentUserDefinedString8 As String = ""
    Private StudentUserDefinedNumber2 As String = ""

    ''' <summary>
    ''' The load order matters. The combos must be bound before anything reads their SelectedValue,
    ''' and PopulateCombos must fill the user-defined name fields before PopulateGrid can run. The
    ''' grid is not bound here; it stays empty until the populate button is clicked.
    ''' </summary>
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        Try


            ' Each Load_cbo method catches its own exceptions and returns quietly when the
            ' connection check fails. A database problem here therefore leaves that combo empty
            ' and does not stop the later steps.
            Load_cboAcademicYearID()
            Load_cboEngMatType()
            Load_cboStartPointsOptions()
            ' An exception thrown from here onward jumps to the single Catch below. Any remaining
            ' steps, such as the summary time, the information label and the tooltip, are then
            ' skipped.
            PopulateCombos()

            LoadSummaryTime()

            LoadInformationLabel()

            ' The tooltip explains the populate button, since the grid only reflects the options
            ' after it is clicked.
            Dim ToolTip_Student_Populate = New ToolTip()

            ToolTip_Student_Populate.SetToolTip(btnPopulateGrid, "Show data in the main grid depending on the options chosen.")

        Catch ex As Exception
            ' Shows the exception message together with its stack trace, and the form still opens.
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Returns an empty string when a usable academic year is selected, otherwise the prompt text,
    ''' so callers test for length zero. The Nothing check must come first, because calling ToString
    ''' on a missing SelectedValue would throw. A selected value that is blank or whitespace gives
    ''' the same prompt.
    ''' </summary>
    Private Function ValidateAcYr() As String
        Dim strErrMsgTxt As String = ""

        If IsNothing(cboAcademicYearID.SelectedValue) Then
            strErrMsgTxt = strErrMsgTxt & "Please select an Academic Year from the list."
        ElseIf String.IsNullOrWhiteSpace(cboAcademicYearID.SelectedValue.ToString) Then
            strErrMsgTxt = strErrMsgTxt & "Please select an Academic Year from the list."
        End If

        Return strErrMsgTxt

    End Function

    ''' <summary>
    ''' Same pattern as ValidateAcYr, applied to the English / Maths combo. It returns an empty
    ''' string when a subject is selected.
    ''' </summary>
    Private Function ValidateEngMatType() As String
        Dim strErrMsgTxt As String = ""

        If IsNothing(cboEngMat.SelectedValue) Then
            strErrMsgTxt = strErrMsgTxt & "Please select English / Maths from the list."
        ElseIf String.IsNullOrWhiteSpace(cboEngMat.SelectedValue.ToString) Then
            strErrMsgTxt = strErrMsgTxt & "Please select English / Maths Year from the list."
        End If

        Return strErrMsgTxt

    End Function
    ''' <summary>
    ''' Same pattern for the start points combo. It returns the InYear / Cumulative prompt when no
    ''' usable value is selected.
    ''' </summary>
    Private Function ValidatecboStartPointsOptions() As String
        Dim strErrMsgTxt As String = ""

        If IsNothing(cboStartPointsOptions.SelectedValue) Then
            strErrMsgTxt = strErrMsgTxt & "Please select InYear / Cumulative from the list."
        ElseIf String.IsNullOrWhiteSpace(cboStartPointsOptions.SelectedValue.ToString) Then
            strErrMsgTxt = strErrMsgTxt & "Please select InYear / Cumulative from the list."
        End If

        Return strErrMsgTxt

    End Function

    ''' <summary>
    ''' Sets the points scheme label from the system setting flag with ID 22. A True value selects
    ''' the new scheme text; any other Boolean result selects the old scheme text.
    ''' </summary>
    Private Sub LoadInformationLabel()
        ' The Catch is empty. If the query fails or its string cannot be converted by CBool, the
        ' label keeps whatever text it had before.
        Try
            Dim SystemSettingWeightedGradesFlag As Boolean

            'Read the system setting flag to know which points scheme the summary uses
            SystemSettingWeightedGradesFlag = CBool(SQLData.GetSingleSQLStringValue("SELECT [Value] FROM SystemSettingFlag WHERE [ID] = 22"))

            If SystemSettingWeightedGradesFlag Then
                lblSystemSetting_PointsInfo.Text = "The Summary is using the new English/Maths Points scheme from 19/20 onwards (System Setting)"
            Else
                lblSystemSetting_PointsInfo.Text = "The Summary is using the old English/Maths Points scheme prior to 19/20 (System Setting)"
            End If

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' The grid is only populated when both the year and the subject pass validation. Otherwise
    ''' both validators run again to build the message, so one failing check produces its prompt
    ''' plus an empty line. The start points option is not validated here; PopulateGrid treats any
    ''' value other than "InYear" as cumulative.
    ''' </summary>
    Private Sub btnPopulateGrid_Click(sender As Object, e As EventArgs) Handles btnPopulateGrid.Click

        Try

            ' VB's And evaluates both validators even when the first already failed. This is
            ' harmless, because each validator only reads a combo.
            If Len(ValidateAcYr()) = 0 And Len(ValidateEngMatType()) = 0 Then
                PopulateGrid()
            Else
                MsgBox(ValidateAcYr() & vbNewLine &
               ValidateEngMatType(), MsgBoxStyle.Information, GlobalVariables.ApplicationName)
            End If

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds every grid setting from the current form state and binds last. It sets the source
    ''' view, the academic year filter, the column list and header replacements, then builds one
    ''' hidden-column array from the user's choices. Every rule below only appends to that array, so
    ''' the final list is the union of all hide rules.
    ''' </summary>
    Private Sub PopulateGrid()

        Dim strAcYrWhere As String = ""
        ' The selected year is wrapped in single quotes for the filter. A selected value Y becomes
        ' the clause " AcademicYearID = 'Y'".
        strAcYrWhere = "'" & cboAcademicYearID.SelectedValue.ToString & "'"

        Dim DataSourceColumnSpecification As New DataSourceColumnSpecification

        ' Any value other than "Maths", including "English", selects the English view. The choice
        ' of column list below must stay in step with this choice of view.
        If cboEngMat.SelectedValue = "Maths" Then
            ExtendedDataGridView1.DataSource = "EngMat_Maths_InYear"
        Else
            ExtendedDataGridView1.DataSource = "EngMat_English_InYear"
        End If
        ExtendedDataGridView1.WhereClause = " AcademicYearID = " & strAcYrWhere
        ExtendedDataGridView1.DetailsForm = "EngMatInYearAnalysis_Details"

        ExtendedDataGridView1.ParentGridForm = Me

        ' Pairs the column specification with the view chosen above. A Maths view must not be
        ' bound with the English column list, and the reverse.
        If cboEngMat.SelectedValue = "Maths" Then
            ExtendedDataGridView1.ColumnArrayList = DataSourceColumnSpecification.EngMat_Maths_InYearColumnList
        Else
            ExtendedDataGridView1.ColumnArrayList = DataSourceColumnSpecification.EngMat_English_InYearColumnList
        End If
        ExtendedDataGridView1.ColorCells = True
        ExtendedDataGridView1.HeaderFontSize = 6.5D
        ExtendedDataGridView1.ShowFooter = True
        ExtendedDataGridView1.BorderStyle = BorderStyle.None
        ' Supplies the system-name to display-name pairs, so user-defined columns show the names
        ' the user configured instead of StudentUserDefinedString1 and so on.
        ExtendedDataGridView1.ReplacementHeaderTextColumnArrayList = ColumnHeaderReplacementTextArrayList()

        'Columns to be excluded from the Grid depending on the Start Points option chosen
        Dim strArrayColumnsToExclude() As String = {"InitialStart", "CumulativeStartInfo", "CumulativeStartQOE_HighestGrade", "CumulativeStartQOE_HighestQualType", "CumulativeProgress", "CumulativeCappedProgress", "CumulativeMaxPotentialProgress"}
        ' The two arrays mirror each other. The first holds the cumulative start point columns,
        ' which are hidden when "InYear" is chosen. The second holds the in-year start point
        ' columns, which are hidden otherwise. The choice between them is made near the end of
        ' this method.
        Dim strArrayColumnsToExclude2() As String = {"StartPoints", "StartInfo", "StartQOE_HighestGrade", "StartQOE_HighestQualType", "Progress", "CappedProgress", "MaxPotentialProgress"}

        ' These enrolment count columns are hidden unless the Show Enrolment Info box is ticked.
        Dim strArrayEnrolmentInfoColumnsToExclude() As String = {"NumCont", "NumComp", "NumWD", "WDNumDays", "NumApproved"}
        ' These DfE progress columns are hidden unless the Show DfE Info box is ticked.
        Dim strArrayDfEInfoColumnsToExclude() As String = {"DfE3Yr_Progress", "DfE3Yr_Progress_Year", "DFE3Yr_Progress_StudentInMeasure", "College_vs_DfE_Progress", "DfE3Yr_BaselinePoints", "DfE3Yr_HighestPoints"}

        'Build the list of Columns to Hide
        Dim strArrayFieldsToHide() As String = {}

        'List of fields to be excluded by Default
        'If the user chooses to add them to the Grid they are removed from the Add Column list
        For Each strField As String In FieldsToHide()
            ' Each name still in the Add Column combo is a column the user has not added, so it is
            ' hidden. User-defined fields appear there under their display names, so each one is
            ' translated back to its system column name. The Contains check gives duplicate
            ' display names distinct columns. Example: if String1 and String2 are both named
            ' "Year", the first "Year" becomes StudentUserDefinedString1. The second skips String1
            ' because it is already listed and becomes StudentUserDefinedString2. Standard names
            ' such as "DOB" pass through unchanged.
            If strField = StudentUserDefinedString1 AndAlso Not strArrayFieldsToHide.Contains("StudentUserDefinedString1") Then
                strField = "StudentUserDefinedString1"
            End If
            If strField = StudentUserDefinedString2 AndAlso Not strArrayFieldsToHide.Contains("StudentUserDefinedString2") Then
                strField = "StudentUserDefinedString2"
            End If
            If strField = StudentUserDefinedString3 AndAlso Not strArrayFieldsToHide.Contains("StudentUserDefinedString3") Then
                strField = "StudentUserDefinedString3"
            End If
            If strField = StudentUserDefinedString4 AndAlso Not strArrayFieldsToHide.Contains("StudentUserDefinedString4") Then
                strField = "StudentUserDefinedString4"
            End If
            If strField = StudentUserDefinedNumber AndAlso Not strArrayFieldsToHide.Contains("StudentUserDefinedNumber") Then
                strField = "StudentUserDefinedNumber"
            End If
            If strField = StudentUserDefinedDate AndAlso Not strArrayFieldsToHide.Contains("StudentUserDefinedDate") Then
                strField = "StudentUserDefinedDate"
            End If
            If strField = StudentUserDefinedString5 AndAlso Not strArrayFieldsToHide.Contains("StudentUserDefinedString5") Then
                strField = "StudentUserDefinedString5"
            End If
            If strField = StudentUserDefinedString6 AndAlso Not strArrayFieldsToHide.Contains("StudentUserDefinedString6") Then
                strField = "StudentUserDefinedString6"
            End If
            If strField = StudentUserDefinedString7 AndAlso Not strArrayFieldsToHide.Contains("StudentUserDefinedString7") Then
                strField = "StudentUserDefinedString7"
            End If
            If strField = StudentUserDefinedString8 AndAlso Not strArrayFieldsToHide.Contains("StudentUserDefinedString8") Then
                strField = "StudentUserDefinedString8"
            End If
            If strField = StudentUserDefinedNumber2 AndAlso Not strArrayFieldsToHide.Contains("StudentUserDefinedNumber2") Then
                strField = "StudentUserDefinedNumber2"
            End If
            ' Concat followed by ToArray builds a new array for each appended name. This is the
            ' same idiom used for every append in this method.
            strArrayFieldsToHide = strArrayFieldsToHide.Concat({strField}).ToArray
        Next

        ' A user-defined field with no configured name is never offered in the Add Column combo,
        ' so it is always hidden here. In VB a Nothing string also equals "", so a missing name
        ' lookup is hidden too.
        If StudentUserDefinedString1 = "" Then
            strArrayFieldsToHide = strArrayFieldsToHide.Concat({"StudentUserDefinedString1"}).ToArray
        End If
        If StudentUserDefinedString2 = "" Then
            strArrayFieldsToHide = strArrayFieldsToHide.Concat({"StudentUserDefinedString2"}).ToArray
        End If
        If StudentUserDefinedString3 = "" Then
            strArrayFieldsToHide = strArrayFieldsToHide.Concat({"StudentUserDefinedString3"}).ToArray
        End If
        If StudentUserDefinedString4 = "" Then
            strArrayFieldsToHide = strArrayFieldsToHide.Concat({"StudentUserDefinedString4"}).ToArray
        End If
        If StudentUserDefinedNumber = "" Then
            strArrayFieldsToHide = strArrayFieldsToHide.Concat({"StudentUserDefinedNumber"}).ToArray
        End If
        If StudentUserDefinedDate = "" Then
            strArrayFieldsToHide = strArrayFieldsToHide.Concat({"StudentUserDefinedDate"}).ToArray
        End If
        If StudentUserDefinedString5 = "" Then
            strArrayFieldsToHide = strArrayFieldsToHide.Concat({"StudentUserDefinedString5"}).ToArray
        End If
        If StudentUserDefinedString6 = "" Then
            strArrayFieldsToHide = strArrayFieldsToHide.Concat({"StudentUserDefinedString6"}).ToArray
        End If
        If StudentUserDefinedString7 = "" Then
            strArrayFieldsToHide = strArrayFieldsToHide.Concat({"StudentUserDefinedString7"}).ToArray
        End If
        If StudentUserDefinedString8 = "" Then
            strArrayFieldsToHide = strArrayFieldsToHide.Concat({"StudentUserDefinedString8"}).ToArray
        End If
        If StudentUserDefinedNumber2 = "" Then
            strArrayFieldsToHide = strArrayFieldsToHide.Concat({"StudentUserDefinedNumber2"}).ToArray
        End If

        ' Unticked means all five enrolment columns join the hidden list. Ticked adds nothing, so
        ' those columns follow the view's own column list.
        If chkShowEnrolmentInfo.Checked = False Then
            For Each strColumn As String In strArrayEnrolmentInfoColumnsToExclude
                strArrayFieldsToHide = strArrayFieldsToHide.Concat({strColumn}).ToArray
            Next
        End If

        ' Same rule for the DfE columns, controlled by chkShowDfEInfo.
        If chkShowDfEInfo.Checked = False Then
            For Each strColumn As String In strArrayDfEInfoColumnsToExclude
                strArrayFieldsToHide = strArrayFieldsToHide.Concat({strColumn}).ToArray
            Next
        End If

        'Personalised checks based on user choice of Fields to Show / Hide
        'Is Point1 to be Shown
        If ChkPoint1.Checked = False Then
            ' Each numbered point follows the same rule. Unticked hides its points column and both
            ' of its progress columns. Ticked shows the points column and exactly one progress
            ' column: the in-year one for "InYear", the cumulative one otherwise. Example: with
            ' Point1 ticked and "Cumulative" selected, IYProgress1 is hidden, while IYPoints1 and
            ' CumulativeIYProgress1 stay visible.
            strArrayFieldsToHide = strArrayFieldsToHide.Concat({"IYPoints1"}).ToArray
            strArrayFieldsToHide = strArrayFieldsToHide.Concat({"IYProgress1"}).ToArray
            strArrayFieldsToHide = strArrayFieldsToHide.Concat({"CumulativeIYProgress1"}).ToArray
        Else
            'Is the options set to InYear Start Point or Cumulative Start Point
            If cboStartPointsOptions.SelectedValue = "InYear" Then
                'Hide the Cumulative if InYear chosen
                strArrayFieldsToHide = strArrayFieldsToHide.Concat({"CumulativeIYProgress1"}).ToArray
            Else
                ' Reached for "Cumulative" and for any other value, including Nothing, because the
                ' test above only matches "InYear" exactly.
                strArrayFieldsToHide = strArrayFieldsToHide.Concat({"IYProgress1"}).ToArray
            End If
        End If

        'Is Point2 to be Shown
        If chkPoint2.Checked = False Then
            ' Point 2 repeats the point 1 rule using the columns suffixed 2.
            strArrayFieldsToHide = strArrayFieldsToHide.Concat({"IYPoints2"}).ToArray
            strArrayFieldsToHide = strArrayFieldsToHide.Concat({"IYProgress2"}).ToArray
            strArrayFieldsToHide = strArrayFieldsToHide.Concat({"CumulativeIYProgress2"}).ToArray
        Else
            'Is the options set to InYear Start Point or Cumulative Start Point
            If cboStartPointsOptions.SelectedValue = "InYear" Then
                'Hide the Cumulative if InYear chosen
                strArrayFieldsToHide = strArrayFieldsToHide.Concat({"CumulativeIYProgress2"}).ToArray
            Else
                strArrayFieldsToHide = strArrayFieldsToHide.Concat({"IYProgress2"}).ToArray
            End If
        End If

        'Is Point3 to be Shown
        If chkPoint3.Checked = False Then
            strArrayFieldsToHide = strArrayFieldsToHide.Concat({"IYPoints3"}).ToArray
            strArrayFieldsToHide = strArrayFieldsToHide.Concat({"IYProgress3"}).ToArray
            strArrayFieldsToHide = strArrayFieldsToHide.Concat({"CumulativeIYProgress3"}).ToArray
        Else
            'Is the options set to InYear Start Point or Cumulative Start Point
            If cboStartPointsOptions.SelectedValue = "InYear" Then
                'Hide the Cumulative if InYear chosen
                strArrayFieldsToHide = strArrayFieldsToHide.Concat({"CumulativeIYProgress3"}).ToArray
            Else
                strArrayFieldsToHide = strArrayFieldsToHide.Concat({"IYProgress3"}).ToArray
            End If
        End If

        'Is Point4 to be Shown
        If chkPoint4.Checked = False Then
            ' Points 4 to 12 use the same three-column pattern. Only the checkbox and the numeric
            ' suffix change from block to block.
            strArrayFieldsToHide = strArrayFieldsToHide.Concat({"IYPoints4"}).ToArray
            strArrayFieldsToHide = strArrayFieldsToHide.Concat({"IYProgress4"}).ToArray
            strArrayFieldsToHide = strArrayFieldsToHide.Concat({"CumulativeIYProgress4"}).ToArray
        Else
            'Is the options set to InYear Start Point or Cumulative Start Point
            If cboStartPointsOptions.SelectedValue = "InYear" Then
                'Hide the Cumulative if InYear chosen
                strArrayFieldsToHide = strArrayFieldsToHide.Concat({"CumulativeIYProgress4"}).ToArray
            Else
                strArrayFieldsToHide = strArrayFieldsToHide.Concat({"IYProgress4"}).ToArray
            End If
        End If

        'Is Point5 to be Shown
        If chkPoint5.Checked = False Then
            strArrayFieldsToHide = strArrayFieldsToHide.Concat({"IYPoints5"}).ToArray
            strArrayFieldsToHide = strArrayFieldsToHide.Concat({"IYProgress5"}).ToArray
            strArrayFieldsToHide = strArrayFieldsToHide.Concat({"CumulativeIYProgress5"}).ToArray
        Else
            'Is the options set to InYear Start Point or Cumulative Start Point
            If cboStartPointsOptions.SelectedValue = "InYear" Then
                'Hide the Cumulative if InYear chosen
                strArrayFieldsToHide = strArrayFieldsToHide.Concat({"CumulativeIYProgress5"}).ToArray
            Else
                strArrayFieldsToHide = strArrayFieldsToHide.Concat({"IYProgress5"}).ToArray
            End If
        End If

        'Is Point6 to be Shown
        If chkPoint6.Checked = False Then
            strArrayFieldsToHide = strArrayFieldsToHide.Concat({"IYPoints6"}).ToArray
            strArrayFieldsToHide = strArrayFieldsToHide.Concat({"IYProgress6"}).ToArray
            strArrayFieldsToHide = strArrayFieldsToHide.Concat({"CumulativeIYProgress6"}).ToArray
        Else
            'Is the options set to InYear Start Point or Cumulative Start Point
            If cboStartPointsOptions.SelectedValue = "InYear" Then
                'Hide the Cumulative if InYear chosen
                strArrayFieldsToHide = strArrayFieldsToHide.Concat({"CumulativeIYProgress6"}).ToArray
            Else
                strArrayFieldsToHide = strArrayFieldsToHide.Concat({"IYProgress6"}).ToArray
            End If
        End If

        'Is Point7 to be Shown
        If chkPoint7.Checked = False Then
            strArrayFieldsToHide = strArrayFieldsToHide.Concat({"IYPoints7"}).ToArray
            strArrayFieldsToHide = strArrayFieldsToHide.Concat({"IYProgress7"}).ToArray
            strArrayFieldsToHide = strArrayFieldsToHide.Concat({"CumulativeIYProgress7"}).ToArray
        Else
            'Is the options set to InYear Start Point or Cumulative Start Point
            If cboStartPointsOptions.SelectedValue = "InYear" Then
                'Hide the Cumulative if InYear chosen
                strArrayFieldsToHide = strArrayFieldsToHide.Concat({"CumulativeIYProgress7"}).ToArray
            Else
                strArrayFieldsToHide = strArrayFieldsToHide.Concat({"IYProgress7"}).ToArray
            End If
        End If

        'Is Point8 to be Shown
        If chkPoint8.Checked = False Then
            strArrayFieldsToHide = strArrayFieldsToHide.Concat({"IYPoints8"}).ToArray
            strArrayFieldsToHide = strArrayFieldsToHide.Concat({"IYProgress8"}).ToArray
            strArrayFieldsToHide = strArrayFieldsToHide.Concat({"CumulativeIYProgress8"}).ToArray
        Else
            'Is the options set to InYear Start Point or Cumulative Start Point
            If cboStartPointsOptions.SelectedValue = "InYear" Then
                'Hide the Cumulative if InYear chosen
                strArrayFieldsToHide = strArrayFieldsToHide.Concat({"CumulativeIYProgress8"}).ToArray
            Else
                strArrayFieldsToHide = strArrayFieldsToHide.Concat({"IYProgress8"}).ToArray
            End If
        End If

        'Is Point9 to be Shown
        If chkPoint9.Checked = False Then
            strArrayFieldsToHide = strArrayFieldsToHide.Concat({"IYPoints9"}).ToArray
            strArrayFieldsToHide = strArrayFieldsToHide.Concat({"IYProgress9"}).ToArray
            strArrayFieldsToHide = strArrayFieldsToHide.Concat({"CumulativeIYProgress9"}).ToArray
        Else
            'Is the options set to InYear Start Point or Cumulative Start Point
            If cboStartPointsOptions.SelectedValue = "InYear" Then
                'Hide the Cumulative if InYear chosen
                strArrayFieldsToHide = strArrayFieldsToHide.Concat({"CumulativeIYProgress9"}).ToArray
            Else
                strArrayFieldsToHide = strArrayFieldsToHide.Concat({"IYProgress9"}).ToArray
            End If
        End If

        'Is Point10 to be Shown
        If chkPoint10.Checked = False Then
            strArrayFieldsToHide = strArrayFieldsToHide.Concat({"IYPoints10"}).ToArray
            strArrayFieldsToHide = strArrayFieldsToHide.Concat({"IYProgress10"}).ToArray
            strArrayFieldsToHide = strArrayFieldsToHide.Concat({"CumulativeIYProgress10"}).ToArray
        Else
            'Is the options set to InYear Start Point or Cumulative Start Point
            If cboStartPointsOptions.SelectedValue = "InYear" Then
                'Hide the Cumulative if InYear chosen
                strArrayFieldsToHide = strArrayFieldsToHide.Concat({"CumulativeIYProgress10"}).ToArray
            Else
                strArrayFieldsToHide = strArrayFieldsToHide.Concat({"IYProgress10"}).ToArray
            End If
        End If

        'Is Point11 to be Shown
        If chkPoint11.Checked = False Then
            strArrayFieldsToHide = strArrayFieldsToHide.Concat({"IYPoints11"}).ToArray
            strArrayFieldsToHide = strArrayFieldsToHide.Concat({"IYProgress11"}).ToArray
            strArrayFieldsToHide = strArrayFieldsToHide.Concat({"CumulativeIYProgress11"}).ToArray
        Else
            'Is the options set to InYear Start Point or Cumulative Start Point
            If cboStartPointsOptions.SelectedValue = "InYear" Then
                'Hide the Cumulative if InYear chosen
                strArrayFieldsToHide = strArrayFieldsToHide.Concat({"CumulativeIYProgress11"}).ToArray
            Else
                strArrayFieldsToHide = strArrayFieldsToHide.Concat({"IYProgress11"}).ToArray
            End If
        End If

        'Is Point12 to be Shown
        If chkPoint12.Checked = False Then
            ' Point 12 is the last numbered point. The block below applies the same rule to the
            ' MostRecent columns.
            strArrayFieldsToHide = strArrayFieldsToHide.Concat({"IYPoints12"}).ToArray
            strArrayFieldsToHide = strArrayFieldsToHide.Concat({"IYProgress12"}).ToArray
            strArrayFieldsToHide = strArrayFieldsToHide.Concat({"CumulativeIYProgress12"}).ToArray
        Else
            'Is the options set to InYear Start Point or Cumulative Start Point
            If cboStartPointsOptions.SelectedValue = "InYear" Then
                'Hide the Cumulative if InYear chosen
                strArrayFieldsToHide = strArrayFieldsToHide.Concat({"CumulativeIYProgress12"}).ToArray
            Else
                strArrayFieldsToHide = strArrayFieldsToHide.Concat({"IYProgress12"}).ToArray
            End If
        End If

        'Is PointLatest to be Shown
        If chkPointLatest.Checked = False Then
            ' The latest-point checkbox controls the MostRecent points column and its two progress
            ' columns with the same InYear/Cumulative choice as the numbered points.
            strArrayFieldsToHide = strArrayFieldsToHide.Concat({"IYPointsMostRecent"}).ToArray
            strArrayFieldsToHide = strArrayFieldsToHide.Concat({"IYProgressMostRecent"}).ToArray
            strArrayFieldsToHide = strArrayFieldsToHide.Concat({"CumulativeIYProgressMostRecent"}).ToArray
        Else
            'Is the options set to InYear Start Point or Cumulative Start Point
            If cboStartPointsOptions.SelectedValue = "InYear" Then
                'Hide the Cumulative if InYear chosen
                strArrayFieldsToHide = strArrayFieldsToHide.Concat({"CumulativeIYProgressMostRecent"}).ToArray
            Else
                strArrayFieldsToHide = strArrayFieldsToHide.Concat({"IYProgressMostRecent"}).ToArray
            End If
        End If

        'Use the Start Points option to exclude the Cumulative Start Point Fields if InYear chosen
        If cboStartPointsOptions.SelectedValue = "InYear" Then
            For Each strColumn As String In strArrayColumnsToExclude
                strArrayFieldsToHide = strArrayFieldsToHide.Concat({strColumn}).ToArray
            Next
        Else
            'Cumulative chosen therefore Exclude the InYear Start Point Fields
            For Each strColumn As String In strArrayColumnsToExclude2
                strArrayFieldsToHide = strArrayFieldsToHide.Concat({strColumn}).ToArray
            Next
        End If


        ' The whole accumulated list is handed to the grid in one assignment, after every rule has
        ' added its names.
        ExtendedDataGridView1.ColumnsToHide = strArrayFieldsToHide
        ExtendedDataGridView1.RetainFilterFields = True
        ' Rows are ordered by surname, then forenames, then student reference, so students with
        ' the same name keep a stable order.
        ExtendedDataGridView1.DefaultSortOrder = "Surname ASC, Forenames ASC, StudentRef ASC"
        ' BindGrid must stay last, so that it reads every property set above, including the hidden
        ' columns.
        ExtendedDataGridView1.BindGrid()

    End Sub

    ''' <summary>
    ''' Returns eleven two-item lists, each holding a system column name followed by that field's
    ''' configured display name. The function name is used as the result variable. The loop must
    ''' create exactly as many inner lists as the index pairs filled below, 0 through 10; otherwise
    ''' the Add calls go out of range.
    ''' </summary>
    Private Function ColumnHeaderReplacementTextArrayList() As Generic.List(Of Generic.List(Of String))

        ColumnHeaderReplacementTextArrayList = New Generic.List(Of Generic.List(Of String))

        ' index2 runs 0 to 10 inclusive, giving the 11 inner lists used by indexes 0 to 10 below.
        For index2 = 0 To 10
            ColumnHeaderReplacementTextArrayList.Add(New Generic.List(Of String))
        Next

        ColumnHeaderReplacementTextArrayList(0).Add("StudentUserDefinedString1")
        ColumnHeaderReplacementTextArrayList(0).Add(StudentUserDefinedString1)
        ColumnHeaderReplacementTextArrayList(1).Add("StudentUserDefinedString2")
        ColumnHeaderReplacementTextArrayList(1).Add(StudentUserDefinedString2)
        ColumnHeaderReplacementTextArrayList(2).Add("StudentUserDefinedString3")
        ColumnHeaderReplacementTextArrayList(2).Add(StudentUserDefinedString3)
        ColumnHeaderReplacementTextArrayList(3).Add("StudentUserDefinedString4")
        ColumnHeaderReplacementTextArrayList(3).Add(StudentUserDefinedString4)
        ColumnHeaderReplacementTextArrayList(4).Add("StudentUserDefinedNumber")
        ColumnHeaderReplacementTextArrayList(4).Add(StudentUserDefinedNumber)
        ColumnHeaderReplacementTextArrayList(5).Add("StudentUserDefinedDate")
        ColumnHeaderReplacementTextArrayList(5).Add(StudentUserDefinedDate)
        ColumnHeaderReplacementTextArrayList(6).Add("StudentUserDefinedString5")
        ColumnHeaderReplacementTextArrayList(6).Add(StudentUserDefinedString5)
        ColumnHeaderReplacementTextArrayList(7).Add("StudentUserDefinedString6")
        ColumnHeaderReplacementTextArrayList(7).Add(StudentUserDefinedString6)
        ColumnHeaderReplacementTextArrayList(8).Add("StudentUserDefinedString7")
        ColumnHeaderReplacementTextArrayList(8).Add(StudentUserDefinedString7)
        ColumnHeaderReplacementTextArrayList(9).Add("StudentUserDefinedString8")
        ColumnHeaderReplacementTextArrayList(9).Add(StudentUserDefinedString8)
        ColumnHeaderReplacementTextArrayList(10).Add("StudentUserDefinedNumber2")
        ColumnHeaderReplacementTextArrayList(10).Add(StudentUserDefinedNumber2)

    End Function

    ''' <summary>
    ''' Binds the year combo to the visible academic years, ordered by the Order column. It then
    ''' tries to preselect the current year returned by the database function
    ''' GetAcademicYearFromDate.
    ''' </summary>
    Private Sub Load_cboAcademicYearID()

        Dim objDBConnectionString As DBConnectionString = New DBConnectionString

        Dim strSQLConnectionString As String = objDBConnectionString.DatabaseConnectionString
        ' When the connection check fails, the sub returns without a message. The combo stays
        ' empty, and ValidateAcYr will then reject a populate attempt.
        If Not (objDBConnectionString.ConnectionOK) Then
            'Unable to connect to database.
            Exit Sub
        End If

        Try

            Dim strSQLCode As String = "SELECT AcademicYearID FROM AcademicYear " &
                                       "WHERE Visible = 1 " &
                                       "ORDER BY [Order] "

            Using objSQLConnection As SqlConnection = New SqlConnection(strSQLConnectionString)
                objSQLConnection.Open()
                Using objSQLCommand As SqlCommand = New SqlCommand(strSQLCode, objSQLConnection)
                    Dim objSQLDataReader As SqlDataReader = objSQLCommand.ExecuteReader
                    Dim dtbl_SQLData As DataTable = New DataTable
                    dtbl_SQLData.Load(objSQLDataReader)
                    ' Value and display both use AcademicYearID, so the text shown is the exact
                    ' string used in PopulateGrid's filter.
                    cboAcademicYearID.ValueMember = "AcademicYearID"
                    cboAcademicYearID.DisplayMember = "AcademicYearID"
                    cboAcademicYearID.DataSource = dtbl_SQLData
                End Using
            End Using

            ' Preselection is skipped when the function returns a blank value, which leaves the
            ' combo's default selection.
            Dim CurrentAcademicYear As String = SQLData.GetSingleSQLStringValue("SELECT dbo.GetAcademicYearFromDate(GetDate())")
            If Not (String.IsNullOrWhiteSpace(CurrentAcademicYear)) Then
                cboAcademicYearID.SelectedValue = CurrentAcademicYear
            End If

        Catch ex As Exception
            ' Any failure while querying or binding is reported with the exception message and
            ' stack trace, and the combo may be left unbound.
            Dim msg As String = "There was a problem connecting to the SQL Server Database." & vbCrLf _
            & ex.Message
            ErrMsgbox.Show(msg, ex.StackTrace)
        Finally
        End Try

    End Sub

    ''' <summary>
    ''' Fills the subject combo from a literal query that yields the rows "English" and "Maths",
    ''' then selects English. PopulateGrid compares the selected value with "Maths", so these
    ''' literals and that comparison must stay in step.
    ''' </summary>
    Private Sub Load_cboEngMatType()

        Dim objDBConnectionString As DBConnectionString = New DBConnectionString

        Dim strSQLConnectionString As String = objDBConnectionString.DatabaseConnectionString
        If Not (objDBConnectionString.ConnectionOK) Then
            'Unable to connect to database.
            Exit Sub
        End If

        Try

            Dim strSQLCode As String = "SELECT 'English' AS EngMatType UNION SELECT 'Maths' "

            Using objSQLConnection As SqlConnection = New SqlConnection(strSQLConnectionString)
                objSQLConnection.Open()
                Using objSQLCommand As SqlCommand = New SqlCommand(strSQLCode, objSQLConnection)
                    Dim objSQLDataReader As SqlDataReader = objSQLCommand.ExecuteReader
                    Dim dtbl_SQLData As DataTable = New DataTable
                    dtbl_SQLData.Load(objSQLDataReader)
                    cboEngMat.ValueMember = "EngMatType"
                    cboEngMat.DisplayMember = "EngMatType"
                    cboEngMat.DataSource = dtbl_SQLData
                End Using
            End Using


            ' English is the default subject.
            Dim DefaultEngMatType As String = "English"
            ' Selecting English by default means ValidateEngMatType passes when the form first
            ' opens, as long as the bind succeeded.
            cboEngMat.SelectedValue = DefaultEngMatType

        Catch ex As Exception
            Dim msg As String = "There was a problem connecting to the SQL Server Database." & vbCrLf _
            & ex.Message
            ErrMsgbox.Show(msg, ex.StackTrace)
        Finally
        End Try

    End Sub

    ''' <summary>
    ''' Fills the start points combo with two rows. The value column holds "InYear" or "Cumulative",
    ''' which PopulateGrid tests; the description column is the text the user sees.
    ''' </summary>
    Private Sub Load_cboStartPointsOptions()

        Dim objDBConnectionString As DBConnectionString = New DBConnectionString

        Dim strSQLConnectionString As String = objDBConnectionString.DatabaseConnectionString
        If Not (objDBConnectionString.ConnectionOK) Then
            'Unable to connect to database.
            Exit Sub
        End If

        Try

            Dim strSQLCode As String = "SELECT 'InYear' AS StartPointOption, 'InYear - Start Points for this AcademicYear' AS Description UNION SELECT 'Cumulative', 'Cumulative - Start Points when student started college' "

            Using objSQLConnection As SqlConnection = New SqlConnection(strSQLConnectionString)
                objSQLConnection.Open()
                Using objSQLCommand As SqlCommand = New SqlCommand(strSQLCode, objSQLConnection)
                    Dim objSQLDataReader As SqlDataReader = objSQLCommand.ExecuteReader
                    Dim dtbl_SQLData As DataTable = New DataTable
                    dtbl_SQLData.Load(objSQLDataReader)
                    cboStartPointsOptions.ValueMember = "StartPointOption"
                    ' ValueMember and DisplayMember differ here, so SelectedValue returns the
                    ' short code rather than the longer description.
                    cboStartPointsOptions.DisplayMember = "Description"
                    cboStartPointsOptions.DataSource = dtbl_SQLData
                End Using
            End Using


            ' Cumulative is the default. With no change by the user, PopulateGrid therefore hides
            ' the in-year start point columns and the in-year progress columns.
            Dim StartPointsOptions As String = "Cumulative"
            cboStartPointsOptions.SelectedValue = StartPointsOptions

        Catch ex As Exception
            Dim msg As String = "There was a problem connecting to the SQL Server Database." & vbCrLf _
            & ex.Message
            ErrMsgbox.Show(msg, ex.StackTrace)
        Finally
        End Try

    End Sub

    ''' <summary>
    ''' Moves the chosen name from the Add Column combo to the Remove Column combo, then rebuilds
    ''' the grid. FieldsToHide reads only the Add Column combo, so taking a name out of it makes
    ''' that column visible.
    ''' </summary>
    Private Sub btnAddColumn_Click(sender As Object, e As EventArgs) Handles btnAddColumn.Click
        Try


            ' A cleared text box also clears the selection, so clearing the text means nothing is
            ' moved.
            If cboAddColumn.Text = "" Then
                cboAddColumn.SelectedItem = Nothing
            End If
            If Not (IsNothing(cboAddColumn.SelectedItem)) Then
                Dim strColumnName As String = cboAddColumn.SelectedItem.ToString
                ' Items.Remove takes out the first matching item only. If two user-defined fields
                ' share a display name, one click moves just one copy.
                cboAddColumn.Items.Remove(strColumnName)
                cboRemoveColumn.Items.Add(strColumnName)
                ' Re-sorting both lists keeps them alphabetical after the move.
                cboRemoveColumn.Sorted = True
                cboAddColumn.Sorted = True
                cboAddColumn.SelectedItem = Nothing
                cboAddColumn.Text = ""
                ' The grid is rebuilt immediately, with the current combo selections.
                PopulateGrid()
            End If

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' The reverse of the add button. The name returns to the Add Column combo, so FieldsToHide
    ''' hides that column on the rebuild. "EngMatType" starts in this Remove Column list, so it is
    ''' visible until the user removes it here.
    ''' </summary>
    Private Sub btnRemoveColumn_Click(sender As Object, e As EventArgs) Handles tnRemoveColumn.Click
        Try

            If cboRemoveColumn.Text = "" Then
                cboRemoveColumn.SelectedItem = Nothing
            End If
            If Not (IsNothing(cboRemoveColumn.SelectedItem)) Then
                Dim strColumnName As String = cboRemoveColumn.SelectedItem.ToString
                ' As with adding, only the first matching item is removed when names are
                ' duplicated.
                cboRemoveColumn.Items.Remove(strColumnName)
                cboAddColumn.Items.Add(strColumnName)
                cboRemoveColumn.Sorted = True
                cboAddColumn.Sorted = True
                cboRemoveColumn.SelectedItem = Nothing
                cboRemoveColumn.Text = ""
                PopulateGrid()
            End If

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Returns every item currently in the Add Column combo as a string, in the combo's order. An
    ''' empty combo gives an empty array. User-defined entries are display names, which PopulateGrid
    ''' translates back to system names.
    ''' </summary>
    Private Function FieldsToHide() As String()

        Dim strToHideArray() As String = {}
        For int1 = 0 To cboAddColumn.Items.Count - 1
            strToHideArray = strToHideArray.Concat({cboAddColumn.Items.Item(int1).ToString}).ToArray
        Next

        Return strToHideArray

    End Function

    ''' <summary>
    ''' Loads the configured display names for the eleven student user-defined fields. It then fills
    ''' the Add Column combo with standard optional columns plus those names. Names that are blank
    ''' or missing are skipped, so an unnamed field can never be added; PopulateGrid hides it
    ''' instead. Each call appends more items, so the combos assume this runs once, from the
    ''' constructor.
    ''' </summary>
    Private Sub PopulateCombos()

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

        'Columns that can be added from the Full Dataset
        Dim strArrayColumnsToAdd() As String = {"DOB", "EthnicityCode", "EthnicityDefinition", "Gender",
                "TutorGroupCode", StudentUserDefinedString1, StudentUserDefinedString2, StudentUserDefinedString3, StudentUserDefinedString4, StudentUserDefinedNumber, StudentUserDefinedDate,
                StudentUserDefinedString5, StudentUserDefinedString6, StudentUserDefinedString7, StudentUserDefinedString8, StudentUserDefinedNumber2,
                "LLDDandHealthProblemCode", "LLDDandHealthProblemDefinition",
                "FreeSchoolMeal", "Exempt_DiffDisab", "Exempt_Overseas", "Exempt_LessThan150Hrs"}
        ' The list is sorted before it is added, so the Add Column combo starts in alphabetical
        ' order. The add and remove buttons keep both combos sorted afterwards.
        Array.Sort(strArrayColumnsToAdd)
        For Each strSex As String In strArrayColumnsToAdd
            If Not (String.IsNullOrWhiteSpace(strSex)) Then
                cboAddColumn.Items.Add(strSex)
            End If
        Next

        'Columns that can be Removed from the current Grid View
        Dim strArrayColumnsToRemove() As String = {"EngMatType"}
        ' EngMatType is the only column that starts as removable, so it is shown by default until
        ' the user moves it to the Add Column list.
        For Each strSex As String In strArrayColumnsToRemove
            If Not (String.IsNullOrWhiteSpace(strSex)) Then
                cboRemoveColumn.Items.Add(strSex)
            End If
        Next

        Array.Sort(strArrayColumnsToRemove)

    End Sub

    ''' <summary>
    ''' Shows when the English/Maths summary was last populated. The stored value is appended
    ''' directly after "Last Updated:" with no space.
    ''' </summary>
    Private Sub LoadSummaryTime()

        Dim strSummaryTime As String = ""

        strSummaryTime = SQLData.GetSingleSQLStringValue("SELECT EngMat FROM SummaryTablePopulateTime")

        ' Len returns 0 for both Nothing and "", so a missing value and an empty value both show
        ' the "no summary" placeholder.
        If Len(strSummaryTime) < 1 Then
            strSummaryTime = "(No summary created yet)"
        Else
            strSummaryTime = "Last Updated:" & strSummaryTime
        End If

        LblSummariseData.Text = strSummaryTime

    End Sub

    ''' <summary>
    ''' Shows a fixed hint pointing the user to the English / Maths Import facility for loading
    ''' progress grades.
    ''' </summary>
    Private Sub ImgInformation_Click(sender As Object, e As EventArgs) Handles ImgInformation.Click
        MsgBox("Use the English / Maths Import facility to import Progress Grades for one or more of the In Year Points.", MsgBoxStyle.Information, GlobalVariables.ApplicationName)
    End Sub

    ''' <summary>
    ''' Runs on the UI thread. It may first show a configurable tooltip, then reindexes the database
    ''' and executes the summary stored procedure, and finally refreshes the summary time and points
    ''' scheme labels. The labels are not refreshed when the procedure returns an error string,
    ''' because that path exits early. When the procedure throws, the error is shown and the labels
    ''' are still refreshed.
    ''' </summary>
    Private Async Sub btnSummarise_Click(sender As Object, e As EventArgs) Handles btnSummarise.Click
        'Button loads for the user to then summarise all the Eng & Maths In Year Data
        Dim strMessage As String = ""
        ' This holds a display time in seconds, read from setting 76. It is converted to
        ' milliseconds for the tooltip below.
        Dim intDisplayMessage As Integer = 0

        ' Setting 75 supplies the tooltip text. COALESCE falls back to the default value when no
        ' value has been set.
        strMessage = SQLData.GetSingleSQLStringValue("SELECT COALESCE(SystemSettingValue, DefaultValue) FROM SystemSettingValue WHERE SystemSettingID = 75")
        intDisplayMessage = SQLData.GetSingleSQLIntegerValue("SELECT COALESCE(SystemSettingValue, DefaultValue) FROM SystemSettingValue WHERE SystemSettingID = 76")

        If intDisplayMessage > 0 Then
            ' The tooltip sits above the button by one and a half button heights and stays for N
            ' seconds. Example: N = 5 and a button height of 30 give a vertical offset of -45 and
            ' a duration of 5000 ms. A value of zero or less shows no tooltip.
            ToolTipSummarise.Show(strMessage, btnSummarise, 0, CInt(-(btnSummarise.Height * 1.5)), intDisplayMessage * 1000)
        End If

        ' The short await yields to the message loop, so the tooltip and the wait cursor can paint
        ' before the blocking database work that follows.
        Await Task.Delay(50)

        Cursor.Current = Cursors.WaitCursor

        SQLData.ReIndexDatabase()

        Dim strError As String = ""

        Dim objDBConnectionString As DBConnectionString = New DBConnectionString

        Dim strSQLConnectionString As String = objDBConnectionString.DatabaseConnectionString

        Using objSQLConnection As SqlConnection = New SqlConnection(strSQLConnectionString)
            Try
                objSQLConnection.Open()
                Cursor.Current = Cursors.WaitCursor

                Using objSQLCommand As SqlCommand = New SqlCommand("EXEC sp_EngMat_Run_Populate_Summary_Tables", objSQLConnection)
                    ' The command uses the configured timeout from DBConnectionString instead of
                    ' the SqlCommand default.
                    objSQLCommand.CommandTimeout = objDBConnectionString.Timeout
                    objSQLCommand.CommandType = CommandType.Text
                    ' ExecuteScalar returns the first column of the first row that the procedure
                    ' produces. That value is converted to a string for the check below.
                    strError = objSQLCommand.ExecuteScalar
                End Using

                ' The result counts as a failure only when it is longer than one character and
                ' does not start with "SUCCESS:". InStr is 1-based, so "SUCCESS: done" gives 1 and
                ' passes, while "Error..." gives 0 and is reported. An empty result is treated as
                ' success.
                If Len(strError) > 1 Then
                    If InStr(1, strError, "SUCCESS:") <> 1 Then
                        ErrMsgbox.Show("There was a problem Populating the Summary data table" & vbCrLf _
                                     & strError, strError)
                        ' Exit Sub still runs the Finally block, so the cursor is reset even
                        ' though the label refresh below is skipped.
                        Exit Sub
                    End If
                End If

            Catch ex As Exception
                ' An exception is reported here but does not leave the sub, so execution continues
                ' to the label refresh.
                ErrMsgbox.Show("There was a problem Populating the Summary data table" & vbCrLf _
                                     & ex.Message, ex.StackTrace)
            Finally
                Cursor.Current = Cursors.Default

            End Try
        End Using

        ' Reloads both labels from the database, so the user sees the new summary time and the
        ' current points scheme setting.
        LoadSummaryTime()
        LoadInformationLabel()

        Cursor.Current = Cursors.Default

    End Sub
End Class
End Namespace
