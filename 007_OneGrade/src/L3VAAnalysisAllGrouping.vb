' Shows grouped estimated-versus-actual and value-added figures for one academic year, split by up
' to four grouping fields the user picks in order, with optional saved filter views and groups of
' columns the user can switch on or off. The constructor fills the year, grouping and saved-view
' combos and reads the setting flags that later decide which columns are hidden. btnPopulateGrid
' checks the year and the grouping order, then PopulateGrid builds the argument text for
' sp_EstActVA_Grouping, stores it in mParamList and binds the grid. The Excel export runs the
' procedure again with that stored text into dt_mem, so it shows what the last populate asked for.
' btnSummarise runs the procedure that rebuilds the summary data and then refreshes the
' last-updated label.
Imports Microsoft.Office.Interop
Imports System.Data.Sql
Imports System.Data.SqlClient

Public Class L3VAAnalysisAllGrouping

    ''' <summary>
    ''' These fields hold the display captions of the user-defined fields for Enrolment, Student and
    ''' Course, loaded by PopulateCombos. The captions are offered as grouping choices, and
    ''' PopulateGrid turns a chosen caption back into its system field name before sending it to the
    ''' procedure. An unconfigured field keeps whatever the lookup returned, and blank entries are
    ''' left out of the combos.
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

    Dim CourseUserDefinedString1 As String = ""
    Dim CourseUserDefinedString2 As String = ""
    Dim CourseUserDefinedString3 As String = ""
    Dim CourseUserDefinedString4 As String = ""

    ''' <summary>
    ''' Master list of grouping choices, built and sorted in PopulateCombos. Maintaincbolists
    ''' rebuilds a combo from it each time that combo drops down, and uses it to check whether
    ''' another combo's current text is a real choice. It can hold blank entries for unconfigured
    ''' user-defined fields, so every reader skips or removes blanks.
    ''' </summary>
    Dim L3VAAnalysisGroupingList() As String
    ''' <summary>
    ''' Read once in the constructor from a setting flag. It is passed to the grid, and FieldsToHide
    ''' uses it: when it is False, the Orig and Adj VA columns for enrolment, DfE and in-year data
    ''' are hidden even when their section is ticked.
    ''' </summary>
    Dim mShowOrig_Adj As Boolean = False
    ''' <summary>
    ''' Read once in the constructor. When True, FieldsToHide adds the prior-year estimate columns
    ''' and the Orig/Adj VA columns to the hidden list, whatever the checkboxes say.
    ''' </summary>
    Dim ShowMostRecentOnly As Boolean = False
    ''' <summary>
    ''' Argument text from the last PopulateGrid call, for example '16/17','CourseCode','Gender'
    ''' followed by fixed literals for the unused levels and then the saved-view ID. BindforMSExcel
    ''' adds it straight after the procedure name. Before the first populate it is empty, so the
    ''' export runs the procedure with no arguments.
    ''' </summary>
    Dim mParamList As String = ""
    ' for excel


    Dim dt_mem As DataTable

    ''' <summary>
    ''' The setup runs in order. The year combo is filled and set to the current year.
    ''' PopulateCombos loads the user-defined captions that PopulateGrid and the DropDown handlers
    ''' later compare against. Then the summary time and the saved views are loaded, and the two
    ''' flags are read. All of it sits in one Try, so if any step throws, the steps after it are
    ''' skipped and only the error box shows.
    ''' </summary>
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        Try

            Load_cboAcademicYearID()

            PopulateCombos()

            LoadSummaryTime()

            Load_cboSavedView("sp_Student_Est_Act_VAColumnList")

            ' The flag value comes back as a string and is converted to Boolean on assignment.
            ' Text that cannot be converted throws, and the Catch below reports it.
            mShowOrig_Adj = SQLData.GetSingleSQLStringValue("SELECT [Value] FROM SystemSettingFlag WHERE [ID] = 3")
            ShowMostRecentOnly = SQLData.GetSingleSQLStringValue("SELECT [Value] FROM SystemSettingFlag WHERE [ID] = 7")
            Dim ToolTipNewAcYrGroup As New ToolTip()
            ToolTipNewAcYrGroup.SetToolTip(btnPopulateGrid, "Show data in the main grid depending on the options chosen.")

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub
    ''' <summary>
    ''' Reloads the saved-view list from the database, so views saved since the form opened can be
    ''' chosen without reopening the form.
    ''' </summary>
    Private Sub btnRefresh_Click(sender As Object, e As EventArgs) Handles btnRefresh.Click
        Try

            'populate cbo list
            Load_cboSavedView("sp_Student_Est_Act_VAColumnList")
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try

    End Sub
    ''' <summary>
    ''' Each grouping combo adds a bit to IntCounter (1, 2, 4 and 8) only when it has a selected
    ''' item whose text equals the combo's text. Typed text that does not match a chosen item
    ''' therefore counts as no selection. Only 1, 3, 7 and 15 are accepted, which are the totals
    ''' where levels are filled from level 1 with no gap. For example, levels 1 and 2 give 3 and
    ''' pass, while levels 1 and 3 give 5 and are rejected with the message below.
    ''' </summary>
    Private Sub btnPopulateGrid_Click(sender As Object, e As EventArgs) Handles btnPopulateGrid.Click
        Try
            Dim IntCounter As Integer = 0

            'workaround for the bug - SelectedIndex value remains as the last selected one the when text has been deleted on the combo text box
            If cboGrouping1.Text = "" Then cboGrouping1.SelectedItem = Nothing
            If cboGrouping2.Text = "" Then cboGrouping2.SelectedItem = Nothing
            If cboGrouping3.Text = "" Then cboGrouping3.SelectedItem = Nothing
            If cboGrouping4.Text = "" Then cboGrouping4.SelectedItem = Nothing

            ' The SelectedItem null check comes first so that ToString is never called on Nothing.
            ' AndAlso skips the text comparison when nothing is selected.
            If Not IsNothing(cboGrouping1.SelectedItem) AndAlso cboGrouping1.Text = cboGrouping1.SelectedItem.ToString Then
                IntCounter += 1
            End If
            If Not IsNothing(cboGrouping2.SelectedItem) AndAlso cboGrouping2.Text = cboGrouping2.SelectedItem.ToString Then
                IntCounter += 2
            End If
            If Not IsNothing(cboGrouping3.SelectedItem) AndAlso cboGrouping3.Text = cboGrouping3.SelectedItem.ToString Then
                IntCounter += 4
            End If
            If Not IsNothing(cboGrouping4.SelectedItem) AndAlso cboGrouping4.Text = cboGrouping4.SelectedItem.ToString Then
                IntCounter += 8
            End If

            ' The academic year is checked before the grouping order. ValidateAcYr is called again
            ' in the Else branch to get the message text, so both calls read the same combo state.
            If Len(ValidateAcYr) = 0 Then

                ' make sure that the selected combo values are sequencial and don't miss out any level in the middle.
                If (IntCounter = 1) Or
                   (IntCounter = 3) Or
                   (IntCounter = 7) Or
                   (IntCounter = 15) Then
                    PopulateGrid()
                Else
                    MsgBox("Please ensure that you select groupings sequentially." + vbCrLf + "e.g. for a 2 level analysis, select grouping levels 1 and 2 only", MsgBoxStyle.Information, GlobalVariables.ApplicationName)
                End If

            Else
                MsgBox(ValidateAcYr, MsgBoxStyle.Information, GlobalVariables.ApplicationName)
            End If

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Returns an empty string when a non-blank academic year is selected, and the same prompt text
    ''' when SelectedValue is Nothing or only whitespace. Callers treat any non-empty result as a
    ''' failure and show it to the user.
    ''' </summary>
    Private Function ValidateAcYr() As String

        Dim StrErr As String = ""

        If IsNothing(cboAcademicYearID.SelectedValue) Then
            StrErr += "Please select an Academic Year from the list."
        ElseIf String.IsNullOrWhiteSpace(cboAcademicYearID.SelectedValue.ToString) Then
            StrErr += "Please select an Academic Year from the list."
        End If

        Return StrErr
    End Function

    ''' <summary>
    ''' Builds the comma-separated argument text for sp_EstActVA_Grouping in a fixed order: the
    ''' quoted year, four grouping arguments, then the saved-view ID. It saves that text in
    ''' mParamList, sets up the grid's data, sort, header, hidden-column and colouring options, and
    ''' binds last. Every value is read from the controls at the moment of the call, so changing a
    ''' checkbox or combo has no effect until the grid is populated again.
    ''' </summary>
    Private Sub PopulateGrid()
        Dim ParamList As String = ""
        ' Apostrophes in the year are doubled before it is wrapped in quotes, so the value stays
        ' one SQL string literal inside the argument text.
        ParamList = "'" & cboAcademicYearID.SelectedValue.ToString.Replace("'", "''") & "'"
        Dim LocalGrouping1 As String = ""
        Dim LocalGrouping2 As String = ""
        Dim LocalGrouping3 As String = ""
        Dim LocalGrouping4 As String = ""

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

        ' Always four entries, one per grouping level, with an empty string for any level that has
        ' no selection. Index 0 to 3 stays tied to levels 1 to 4, and the parameter step below
        ' relies on that.
        Dim selectedValues() As String = {}
        selectedValues = selectedValues.Concat(New String() {LocalGrouping1}).ToArray
        selectedValues = selectedValues.Concat(New String() {LocalGrouping2}).ToArray
        selectedValues = selectedValues.Concat(New String() {LocalGrouping3}).ToArray
        selectedValues = selectedValues.Concat(New String() {LocalGrouping4}).ToArray

        Dim intCnt As Integer = 0

        ' Each chosen caption is swapped for the system name of the user-defined field it matches,
        ' and "AcYrs Spanned" becomes Duration. Built-in names such as Gender match none of the
        ' captions and pass through unchanged. The checks run in sequence on the already-replaced
        ' value, so when two captions are equal, the last matching check decides the name. The
        ' loop writes the result back by position using intCnt.
        For Each Selval In selectedValues

            If Selval = StudentUserDefinedString1 Then Selval = "StudentUserDefinedString1"
            If Selval = StudentUserDefinedString2 Then Selval = "StudentUserDefinedString2"
            If Selval = StudentUserDefinedString3 Then Selval = "StudentUserDefinedString3"
            If Selval = StudentUserDefinedString4 Then Selval = "StudentUserDefinedString4"
            If Selval = StudentUserDefinedNumber Then Selval = "StudentUserDefinedNumber"
            If Selval = StudentUserDefinedDate Then Selval = "StudentUserDefinedDate"

            If Selval = EnrolmentUserDefinedString1 Then Selval = "EnrolmentUserDefinedString1"
            If Selval = EnrolmentUserDefinedString2 Then Selval = "EnrolmentUserDefinedString2"
            If Selval = EnrolmentUserDefinedString3 Then Selval = "EnrolmentUserDefinedString3"
            If Selval = EnrolmentUserDefinedString4 Then Selval = "EnrolmentUserDefinedString4"
            If Selval = EnrolmentUserDefinedNumber Then Selval = "EnrolmentUserDefinedNumber"
            If Selval = EnrolmentUserDefinedDate Then Selval = "EnrolmentUserDefinedDate"

            If Selval = StudentUserDefinedString5 Then Selval = "StudentUserDefinedString5"
            If Selval = StudentUserDefinedString6 Then Selval = "StudentUserDefinedString6"
            If Selval = StudentUserDefinedString7 Then Selval = "StudentUserDefinedString7"
            If Selval = StudentUserDefinedString8 Then Selval = "StudentUserDefinedString8"
            If Selval = StudentUserDefinedNumber2 Then Selval = "StudentUserDefinedNumber2"

            If Selval = EnrolmentUserDefinedString5 Then Selval = "EnrolmentUserDefinedString5"
            If Selval = EnrolmentUserDefinedString6 Then Selval = "EnrolmentUserDefinedString6"
            If Selval = EnrolmentUserDefinedString7 Then Selval = "EnrolmentUserDefinedString7"
            If Selval = EnrolmentUserDefinedString8 Then Selval = "EnrolmentUserDefinedString8"
            If Selval = EnrolmentUserDefinedNumber2 Then Selval = "EnrolmentUserDefinedNumber2"

            If Selval = CourseUserDefinedString1 Then Selval = "CourseUserDefinedString1"
            If Selval = CourseUserDefinedString2 Then Selval = "CourseUserDefinedString2"
            If Selval = CourseUserDefinedString3 Then Selval = "CourseUserDefinedString3"
            If Selval = CourseUserDefinedString4 Then Selval = "CourseUserDefinedString4"

            If Selval = "AcYrs Spanned" Then Selval = "Duration"

            selectedValues(intCnt) = Selval
            intCnt = intCnt + 1

        Next

        ' A grouping argument is added only for a level whose combo has a selection, quoted with
        ' its apostrophes doubled. An unselected level gets a fixed literal instead of its array
        ' entry, so whatever the mapping loop did to an empty entry is never sent. Level 1 is
        ' always selected here, because btnPopulateGrid only calls this method when the total is
        ' odd.
        If Not IsNothing(cboGrouping1.SelectedItem) Then
            ParamList += ",'" & selectedValues(0).Replace("'", "''") & "'"
        End If
        If Not IsNothing(cboGrouping2.SelectedItem) Then
            ParamList += ",'" & selectedValues(1).Replace("'", "''") & "'"
        Else
            ParamList += ",''''''"
        End If
        If Not IsNothing(cboGrouping3.SelectedItem) Then
            ParamList += ",'" & selectedValues(2).Replace("'", "''") & "'"
        Else
            ParamList += ",''''''"
        End If
        If Not IsNothing(cboGrouping4.SelectedItem) Then
            ParamList += ",'" & selectedValues(3).Replace("'", "''") & "'"
        Else
            ParamList += ",''''''"
        End If

        ' The saved-view ID goes in unquoted as the last argument. It is 0 for the synthetic
        ' no-filter row from Load_cboSavedView. Example: year 16/17, groupings CourseCode and
        ' Gender, and view 0 give '16/17','CourseCode','Gender', two fixed literals, then 0.
        ParamList += "," & cboSavedView.SelectedValue & ""
        ' Kept for BindforMSExcel, which must send the same arguments as the grid now showing.
        mParamList = ParamList

        Dim DataSourceSpec = New DataSourceColumnSpecification


        ' The grid gets the procedure name with the argument text attached and is told the source
        ' is a stored procedure. The sort order uses the Grouping1–Grouping4 columns, and the
        ' where clause repeats the selected year, quoted the same way as in the argument text.
        ExtendedDataGridView1.DataSource = "sp_EstActVA_Grouping" & ParamList
        ExtendedDataGridView1.DataSourceType = "Stored Procedure"
        ExtendedDataGridView1.DefaultSortOrder = "AcademicYearID DESC, Grouping1 ASC, Grouping2 ASC, Grouping3 ASC, Grouping4 ASC"
        ExtendedDataGridView1.WhereClause = "AcademicYearID = '" & cboAcademicYearID.SelectedValue.ToString.Replace("'", "''") & "'"
        ExtendedDataGridView1.ShowOrigAdj = mShowOrig_Adj
        ExtendedDataGridView1.DetailsForm = "L3VAAnalysisAllGrouping_Details"
        ExtendedDataGridView1.ParentGridForm = Me

        ' The column list comes from DataSourceColumnSpecification. The header replacements and
        ' hidden columns set next refer to these columns by name.
        ExtendedDataGridView1.ColumnArrayList = DataSourceSpec.EstActVA_GroupingColumnList
        ExtendedDataGridView1.HeaderFontSize = 6.5
        ExtendedDataGridView1.ShowFooter = True
        ExtendedDataGridView1.BorderStyle = BorderStyle.None
        ExtendedDataGridView1.ColorCells = True

        ' Renames Grouping1–Grouping4 to the chosen captions and labels the year-based columns
        ' with real academic-year IDs.
        ExtendedDataGridView1.ReplacementHeaderTextColumnArrayList = ColumnHeaderReplacementTextArrayList()

        ' Rebuilt on every populate from the current checkbox states and the year, so the hidden
        ' set always matches the options at the time of binding.
        ExtendedDataGridView1.ColumnsToHide = FieldsToHide()

        Dim L3VA_ShowNationalColourCoding As Boolean = False

        ' Unlike mShowOrig_Adj, this flag is read again on every populate, so a change to the
        ' setting takes effect the next time the grid is populated.
        L3VA_ShowNationalColourCoding = SQLData.GetSingleSQLStringValue("SELECT [Value] FROM SystemSettingFlag WHERE [ID] = 25") 'Show National Column Flag


        ' When this flag is False, the two national-banding columns are still requested but not
        ' displayed. Otherwise an empty array is assigned, which clears any list left on the grid
        ' by an earlier populate.
        If SQLData.GetSingleSQLStringValue("SELECT [Value] FROM SystemSettingFlag WHERE [ID] = 26") = False Then 'Show National Column Flag

            Dim GridColumnsString() As String = {"GroupingIYMostRecent_vs_RecentTarget_NationalBanding", _
                                                  "GroupingEnrolmentGradeVAScore_vs_MostRecent_NationalBanding"}


            ExtendedDataGridView1.ColumnsToIncludeinSQLbutNotDisplay = GridColumnsString

        Else

            Dim GridColumnsString() As String = {}
            ExtendedDataGridView1.ColumnsToIncludeinSQLbutNotDisplay = GridColumnsString

        End If


        ExtendedDataGridView1.ShowNationalColourCoding = L3VA_ShowNationalColourCoding
        ' Binding comes last so the grid reads every property set above.
        ExtendedDataGridView1.BindGrid()

    End Sub

    ''' <summary>
    ''' Fills the year combo with visible academic years in the database's Order column sequence,
    ''' using AcademicYearID as both value and display text. It then selects the year the database
    ''' function returns for today, when that result is not blank. If the connection check fails,
    ''' the combo stays empty, and ValidateAcYr then blocks populating.
    ''' </summary>
    Private Sub Load_cboAcademicYearID()

        Dim MyConnection As New DBConnectionString
        Dim ConnStr As String = MyConnection.DatabaseConnectionString
        Dim rs As DataTable

        If MyConnection.ConnectionOK = True Then
            Try

                Dim strSQL As String

                strSQL = "SELECT AcademicYearID FROM AcademicYear WHERE Visible = 1 ORDER BY [Order] "

                Using connection As New SqlConnection(ConnStr)
                    connection.Open()
                    Using command As New SqlCommand(strSQL, connection)
                        Dim dr As SqlDataReader = command.ExecuteReader()
                        rs = New DataTable()
                        rs.Load(dr)
                        ' The value and display members are set before DataSource, so the combo
                        ' binds to the AcademicYearID column as soon as the table is attached.
                        cboAcademicYearID.ValueMember = "AcademicYearID"
                        cboAcademicYearID.DisplayMember = "AcademicYearID"
                        cboAcademicYearID.DataSource = rs
                    End Using
                End Using

                ' The current year comes from a database function and is applied only when it is
                ' not blank, leaving the default selection otherwise.
                Dim CurrentYear As String = SQLData.GetSingleSQLStringValue("SELECT dbo.GetAcademicYearFromDate(GetDate())")
                If Not String.IsNullOrWhiteSpace(CurrentYear) Then cboAcademicYearID.SelectedValue = CurrentYear

            Catch Myerror As Exception
                ErrMsgbox.Show("There was a problem connecting to the SQL Server Database." & vbCrLf & Myerror.Message, Myerror.StackTrace)
            Finally

            End Try
        End If
    End Sub
    ''' <summary>
    ''' Returns 18 pairs. Each pair's first entry is a grid column name and its second entry is the
    ''' header text to show for it. The first four pairs turn Grouping1–Grouping4 into the chosen
    ''' captions, or blank for unused levels. The rest label the estimate, actual and VA columns
    ''' with the selected year or with the three years before it. Adding a pair means raising the
    ''' loop bound below, because each Item(n) must already exist before text is added to it.
    ''' </summary>
    Private Function ColumnHeaderReplacementTextArrayList() As List(Of List(Of String))
        ' first set up a two dimentional array. Text to look for is the 2nd dimention.

        Dim TextArrayList As New List(Of List(Of String))
        For i As Integer = 0 To 17     'number is preset. that's the number of time lists we should expect to add.
            TextArrayList.Add(New List(Of String)())
        Next


        ' Nov 2017 changed from 'Prior 1 to 1 Year Prior' to support subsuquent acyrs
        TextArrayList.Item(0).Add("Grouping1")
        ' The header shows the caption exactly as chosen in the combo, not the system name
        ' PopulateGrid sends to the procedure.
        If Not IsNothing(cboGrouping1.SelectedItem) Then
            TextArrayList.Item(0).Add(cboGrouping1.SelectedItem.ToString)
        Else
            TextArrayList.Item(0).Add("")
        End If

        TextArrayList.Item(1).Add("Grouping2")
        If Not IsNothing(cboGrouping2.SelectedItem) Then
            TextArrayList.Item(1).Add(cboGrouping2.SelectedItem.ToString)
        Else
            TextArrayList.Item(1).Add("")
        End If

        TextArrayList.Item(2).Add("Grouping3")
        If Not IsNothing(cboGrouping3.SelectedItem) Then
            TextArrayList.Item(2).Add(cboGrouping3.SelectedItem.ToString)
        Else
            TextArrayList.Item(2).Add("")
        End If

        TextArrayList.Item(3).Add("Grouping4")
        If Not IsNothing(cboGrouping4.SelectedItem) Then
            TextArrayList.Item(3).Add(cboGrouping4.SelectedItem.ToString)
        Else
            TextArrayList.Item(3).Add("")
        End If

        Dim selectedAcYr As String
        Dim Year1, Year2, Year3 As String
        ' Year1 to Year3 are the AcademicYearIDs whose AcademicYearNo is 1, 2 and 3 less than the
        ' selected year's. For example, if the selected year has number 20, Year2 is the ID of the
        ' row numbered 18. Each lookup quotes the selected year with its apostrophes doubled.
        selectedAcYr = cboAcademicYearID.SelectedValue.ToString
        Year1 = SQLData.GetSingleSQLStringValue("SELECT AcademicYear.AcademicYearID FROM AcademicYear
                                                    WHERE AcademicYear.AcademicYearNo = (SELECT AcademicYearNo - 1 FROM AcademicYear WHERE AcademicYearID = '" & selectedAcYr.Replace("'", "''") & "')")
        Year2 = SQLData.GetSingleSQLStringValue("SELECT AcademicYear.AcademicYearID FROM AcademicYear
                                                    WHERE AcademicYear.AcademicYearNo = (SELECT AcademicYearNo - 2 FROM AcademicYear WHERE AcademicYearID = '" & selectedAcYr.Replace("'", "''") & "')")
        Year3 = SQLData.GetSingleSQLStringValue("SELECT AcademicYear.AcademicYearID FROM AcademicYear
                                                    WHERE AcademicYear.AcademicYearNo = (SELECT AcademicYearNo - 3 FROM AcademicYear WHERE AcademicYearID = '" & selectedAcYr.Replace("'", "''") & "')")
        TextArrayList.Item(4).Add("GroupingEstPoints_L3VAStu")
        ' Columns ending in L3VAStu are labelled with the selected year plus "(Final)". The plain
        ' AcYr columns lower down get the same year without that suffix, which keeps the two sets
        ' apart in the header row.
        TextArrayList.Item(4).Add("Est (" & selectedAcYr & ") (Final)") 'current Acyr - Final

        TextArrayList.Item(5).Add("GroupingEstPoints_AcYrMin1")
        TextArrayList.Item(5).Add("Est (" & Year1 & ")") 'current Acyr - 1

        TextArrayList.Item(6).Add("GroupingEstPoints_AcYrMin2")
        TextArrayList.Item(6).Add("Est (" & Year2 & ")") 'current Acyr - 2

        TextArrayList.Item(7).Add("GroupingEstPoints_AcYrMin3")
        ' The minus-3 headers put "<=" before Year3, and the minus-1 and minus-2 headers show
        ' their year alone.
        TextArrayList.Item(7).Add("Est (<=" & Year3 & ")") 'current Acyr - 3

        TextArrayList.Item(8).Add("GroupingActPoints_L3VAStu")
        TextArrayList.Item(8).Add("Act (" & selectedAcYr & ") (Final)") 'Act of the current Acyr

        TextArrayList.Item(9).Add("GroupingVAScore_L3VAStu")
        TextArrayList.Item(9).Add("VA (" & selectedAcYr & ") (Final)") 'VA of the current Acyr Final

        TextArrayList.Item(10).Add("GroupingEstGrade_AcYrMin1")
        TextArrayList.Item(10).Add("Est G (" & Year1 & ")") 'Current Acyr - 1

        TextArrayList.Item(11).Add("GroupingEstGrade_AcYrMin2")
        TextArrayList.Item(11).Add("Est G (" & Year2 & ")") 'Current Acyr - 2

        TextArrayList.Item(12).Add("GroupingEstGrade_AcYrMin3")
        TextArrayList.Item(12).Add("Est G (<=" & Year3 & ")") 'Current Acyr - 3

        TextArrayList.Item(13).Add("GroupingEstGrade_L3VAStu")
        TextArrayList.Item(13).Add("Est G (" & selectedAcYr & ") (Final)") 'Est of the current Acyr - Final

        TextArrayList.Item(14).Add("GroupingActGrade_L3VAStu")
        TextArrayList.Item(14).Add("Act G (" & selectedAcYr & ") (Final)") 'Act of the current Acyr

        TextArrayList.Item(15).Add("GroupingEnrolmentGradeVAScore_vs_AcYr")
        TextArrayList.Item(15).Add("Enrol VA (" & selectedAcYr & ")") 'Enrol VA of the current Acyr

        TextArrayList.Item(16).Add("GroupingEstPoints_AcYr")
        TextArrayList.Item(16).Add("Est (" & selectedAcYr & ")") 'Est of the current Acyr

        TextArrayList.Item(17).Add("GroupingEstGrade_AcYr")
        TextArrayList.Item(17).Add("Est G (" & selectedAcYr & ")") 'Est Grade of the current Acyr

        Return TextArrayList

    End Function
    ''' <summary>
    ''' Builds the array of column names the grid should hide by adding names one rule at a time.
    ''' Unused grouping levels, the ShowMostRecentOnly flag, the selected year and each option
    ''' checkbox each add their own group. Rules overlap, so a name can be added more than once; for
    ''' example, GroupingEnrolmentGradeVAScore_vs_AcYr is added both by the enrolment checkbox and
    ''' by the academic-year checkbox. Nothing is ever taken out of the list, so a column is shown
    ''' only when no rule hides it.
    ''' </summary>
    Private Function FieldsToHide() As String()
        Dim GridColumnsString() As String = {}

        ' A grouping column is hidden when its combo has nothing selected. With two levels chosen,
        ' Grouping3 and Grouping4 are hidden.
        If IsNothing(cboGrouping1.SelectedItem) Then
            GridColumnsString = GridColumnsString.Concat(New String() {"Grouping1"}).ToArray
        End If

        If IsNothing(cboGrouping2.SelectedItem) Then
            GridColumnsString = GridColumnsString.Concat(New String() {"Grouping2"}).ToArray
        End If
        If IsNothing(cboGrouping3.SelectedItem) Then
            GridColumnsString = GridColumnsString.Concat(New String() {"Grouping3"}).ToArray
        End If
        If IsNothing(cboGrouping4.SelectedItem) Then
            GridColumnsString = GridColumnsString.Concat(New String() {"Grouping4"}).ToArray
        End If

        'Hide the column if the Show Most RecentOnly  flag is true
        Dim GroupingEstimates() As String = {"GroupingEstGrade_AcYrMin1",              'Est - Final Acyr - 1 - GradeValue  
                                             "GroupingEstGrade_AcYrMin2",              'Est - Final Acyr - 2 - GradeValue   
                                             "GroupingEstGrade_AcYrMin3",              'Est - Final Acyr - 3 - GradeValue
                                             "GroupingEstPoints_AcYrMin1",            'Est - Final Acyr - 1 - Points 
                                             "GroupingEstPoints_AcYrMin2",            'Est - Final Acyr - 2 - Points 
                                             "GroupingEstPoints_AcYrMin3"}            'Est - Final Acyr - 3 - Points
        Dim GroupingVAFinal() As String = {"GroupingVAScore_vs_Orig",
                                           "GroupingVAScore_vs_Adj",
                                           "GroupingEnrolmentGradeVAScore_vs_Orig",
                                           "GroupingEnrolmentGradeVAScore_vs_Adj",
                                           "GroupingVAScore_vs_Orig",
                                           "GroupingVAScore_vs_Adj",
                                           "GroupingEnrolmentGradeVAScore_vs_Orig",
                                           "GroupingEnrolmentGradeVAScore_vs_Adj"
            }

        ' The flag hides the prior-year estimate columns and the Orig/Adj VA columns before any
        ' checkbox is looked at, and no later rule can bring them back.
        If ShowMostRecentOnly = True Then
            For Each item In GroupingEstimates
                GridColumnsString = GridColumnsString.Concat(New String() {item}).ToArray
            Next

            For Each item In GroupingVAFinal
                GridColumnsString = GridColumnsString.Concat(New String() {item}).ToArray
            Next

        End If

        ' Three year-specific lists follow, and the Select Case below picks which one to hide.
        ' 15/16 hides all three prior-year estimates and every Orig/Adj column. 16/17 hides the
        ' minus-2 and minus-3 estimates and the Adj columns. 17/18 hides only the minus-3
        ' estimates.
        Dim GroupingFinalMinus3 As String() = {"GroupingEstGrade_AcYrMin1", _
                                               "GroupingEstGrade_AcYrMin2", _
                                               "GroupingEstGrade_AcYrMin3", _
                                               "GroupingEstPoints_AcYrMin1", _
                                               "GroupingEstPoints_AcYrMin2", _
                                               "GroupingEstPoints_AcYrMin3", _
                                               "GroupingVAScore_vs_Orig", _
                                               "GroupingVAScore_vs_Adj", _
                                               "GroupingEnrolmentGradeVAScore_vs_Orig", _
                                               "GroupingEnrolmentGradeVAScore_vs_Adj", _
                                               "GroupingIYMostRecent_vs_Orig", _
                                               "GroupingIYMostRecent_vs_Adj"}

        Dim GroupingFinalMinus2And3 As String() = {"GroupingEstGrade_AcYrMin2", _
                                               "GroupingEstGrade_AcYrMin3", _
                                               "GroupingEstPoints_AcYrMin2", _
                                               "GroupingEstPoints_AcYrMin3", _
                                               "GroupingVAScore_vs_Adj", _
                                               "GroupingEnrolmentGradeVAScore_vs_Adj", _
                                               "GroupingIYMostRecent_vs_Adj"}

        Dim GroupingFinalMinus3_Only As String() = {"GroupingEstGrade_AcYrMin3", _
                                               "GroupingEstPoints_AcYrMin3"}

        ' The year is matched as exact text. Any year other than the three listed falls through
        ' and adds nothing here.
        Select Case cboAcademicYearID.SelectedValue.ToString

            Case "15/16"

                For Each ite As String In GroupingFinalMinus3
                    GridColumnsString = GridColumnsString.Concat(New String() {ite}).ToArray
                Next

            Case "16/17"

                For Each ite As String In GroupingFinalMinus2And3
                    GridColumnsString = GridColumnsString.Concat(New String() {ite}).ToArray
                Next

            Case "17/18"

                For Each ite As String In GroupingFinalMinus3_Only
                    GridColumnsString = GridColumnsString.Concat(New String() {ite}).ToArray
                Next

        End Select

        'Hide the column if the ShowEnrolmentGradePoints flag is unticked
        Dim GroupingEnrolmentGradeNPoints As String() = {"GroupingEnrolmentGrade",
                                           "GroupingEnrolmentPoints",
                                           "GroupingEnrolmentGradeVAScore_vs_MostRecent",
                                           "GroupingEnrolmentGradeVAScore_vs_MostRecent_NationalBanding",
                                           "CountofEnrolsWithEnrolmentPoints",
                                           "GroupingEnrolmentAboveEstGradeNo",
                                           "GroupingEnrolmentBelowEstGradeNo",
                                           "GroupingEnrolmentEqualEstGradeNo"}

        ' The enrolment STDEVP column is controlled by two settings: hidden with the enrolment
        ' section, or hidden by chkSD when the section is shown.
        Dim GroupingEnrolmentVAFinal() As String = {"EnrolmentGradeVA_MostRecent_STDEVP"}

        Dim GroupingEnrolmentVA As String() = {"GroupingEnrolmentGradeVAScore_vs_Orig",
                                           "GroupingEnrolmentGradeVAScore_vs_Adj"}

        ' Hidden when either chkShowEnrolmentGradePoints or chkAcYrGradesPoints is unticked, so it
        ' shows only when both are ticked.
        Dim GroupingEnrolmentVAAcYr As String() = {"GroupingEnrolmentGradeVAScore_vs_AcYr"}

        'Hide the column if the ShowDfEVA flag is unticked
        Dim GroupingDfEVANPoints As String() = {"GroupingQOEPoints_Final",
                                                "GroupingQOEPoints_GCSE_Final",
                                                "GroupingEstPoints_L3VAStu",
                                                "GroupingEstGrade_L3VAStu",
                                                "GroupingActPoints_L3VAStu",
                                                "GroupingActGrade_L3VAStu",
                                                "GroupingVAScore_L3VAStu",
                                                "GroupingVAScore_vs_MostRecent",
                                                "CountofEnrolsWithDfEVA"}

        ' The Orig/Adj VA columns for the DfE section. Unlike the enrolment and in-year sections,
        ' this section has no STDEVP column for chkSD to hide.
        Dim GroupingVA As String() = {"GroupingVAScore_vs_Orig",
                                      "GroupingVAScore_vs_Adj"}

        Dim GroupingEstAcYr As String() = {"GroupingEstPoints_AcYr", "GroupingEstGrade_AcYr"}

        'GROUPING 1
        Dim GroupingIY As String() = {"CountofIYEnrol",
                                      "GroupingIYMostRecentGrade",
                                      "GroupingIYMostRecentPoints",
                                      "GroupingIYMostRecent_vs_RecentTarget",
                                      "GroupingIYMostRecent_vs_RecentTarget_NationalBanding",
                                      "GroupingIYMostRecentAboveEstGradeNo",
                                      "GroupingIYMostRecentBelowEstGradeNo",
                                      "GroupingIYMostRecentEqualEstGradeNo"}

        ' The in-year Orig/Adj columns follow the same rule as the enrolment ones: hidden with the
        ' IY section, or by mShowOrig_Adj when the section is shown.
        Dim GroupingIYVAOrigAdj As String() = {"GroupingIYMostRecent_vs_Orig",
                                              "GroupingIYMostRecent_vs_Adj"}

        ' Each in-year section and each of points 1 to 12 has its own single STDEVP column, and
        ' only chkSD hides it while that section is shown.
        Dim GroupingIYVAFinal As String() = {"IYMostRecentVA_STDEVP"}

        'GROUPING 2
        Dim GroupingIYPoint1 As String() = {"CountofIYEnrolPoint1",
                                            "GroupingPoint1Grade",
                                            "GroupingPoint1Points",
                                            "GroupingPoint1_vs_RecentTarget",
                                            "GroupingIYPoint1AboveEstGradeNo",
                                            "GroupingIYPoint1BelowEstGradeNo",
                                            "GroupingIYPoint1EqualEstGradeNo"}
        Dim GroupingIYVAFinalPoint1 As String() = {"IY1VA_STDEVP"}

        'GROUPING 3
        Dim GroupingIYPoint2 As String() = {"CountofIYEnrolPoint2",
                                              "GroupingPoint2Grade",
                                              "GroupingPoint2Points",
                                              "GroupingPoint2_vs_RecentTarget",
                                              "GroupingIYPoint2AboveEstGradeNo",
                                              "GroupingIYPoint2BelowEstGradeNo",
                                              "GroupingIYPoint2EqualEstGradeNo"}

        Dim GroupingIYVAFinalPoint2 As String() = {"IY2VA_STDEVP"}

        'GROUPING 4
        Dim GroupingIYPoint3 As String() = {"CountofIYEnrolPoint3",
                                                  "GroupingPoint3Grade",
                                                  "GroupingPoint3Points",
                                                  "GroupingPoint3_vs_RecentTarget",
                                                  "GroupingIYPoint3AboveEstGradeNo",
                                                  "GroupingIYPoint3BelowEstGradeNo",
                                                  "GroupingIYPoint3EqualEstGradeNo"}

        Dim GroupingIYVAFinalPoint3 As String() = {"IY3VA_STDEVP"}

        'GROUPING 5
        Dim GroupingIYPoint4 As String() = {"CountofIYEnrolPoint4",
                                                  "GroupingPoint4Grade",
                                                  "GroupingPoint4Points",
                                                  "GroupingPoint4_vs_RecentTarget",
                                                  "GroupingIYPoint4AboveEstGradeNo",
                                                  "GroupingIYPoint4BelowEstGradeNo",
                                                  "GroupingIYPoint4EqualEstGradeNo"}

        Dim GroupingIYVAFinalPoint4 As String() = {"IY4VA_STDEVP"}

        'GROUPING 6
        Dim GroupingIYPoint5 As String() = {"CountofIYEnrolPoint5",
                                                  "GroupingPoint5Grade",
                                                  "GroupingPoint5Points",
                                                  "GroupingPoint5_vs_RecentTarget",
                                                  "GroupingIYPoint5AboveEstGradeNo",
                                                  "GroupingIYPoint5BelowEstGradeNo",
                                                  "GroupingIYPoint5EqualEstGradeNo"}

        Dim GroupingIYVAFinalPoint5 As String() = {"IY5VA_STDEVP"}

        'GROUPING 7
        Dim GroupingIYPoint6 As String() = {"CountofIYEnrolPoint6",
                                                     "GroupingPoint6Grade",
                                                     "GroupingPoint6Points",
                                                     "GroupingPoint6_vs_RecentTarget",
                                                     "GroupingIYPoint6AboveEstGradeNo",
                                                     "GroupingIYPoint6BelowEstGradeNo",
                                                     "GroupingIYPoint6EqualEstGradeNo"}

        Dim GroupingIYVAFinalPoint6 As String() = {"IY6VA_STDEVP"}

        'GROUPING 8
        Dim GroupingIYPoint7 As String() = {"CountofIYEnrolPoint7",
                                                    "GroupingPoint7Grade",
                                                    "GroupingPoint7Points",
                                                    "GroupingPoint7_vs_RecentTarget",
                                                    "GroupingIYPoint7AboveEstGradeNo",
                                                    "GroupingIYPoint7BelowEstGradeNo",
                                                    "GroupingIYPoint7EqualEstGradeNo"}

        Dim GroupingIYVAFinalPoint7 As String() = {"IY7VA_STDEVP"}

        'GROUPING 9
        Dim GroupingIYPoint8 As String() = {"CountofIYEnrolPoint8",
                                            "GroupingPoint8Grade",
                                            "GroupingPoint8Points",
                                            "GroupingPoint8_vs_RecentTarget",
                                            "GroupingIYPoint8AboveEstGradeNo",
                                            "GroupingIYPoint8BelowEstGradeNo",
                                            "GroupingIYPoint8EqualEstGradeNo"}

        Dim GroupingIYVAFinalPoint8 As String() = {"IY8VA_STDEVP"}

        'GROUPING 10
        Dim GroupingIYPoint9 As String() = {"CountofIYEnrolPoint9",
                                            "GroupingPoint9Grade",
                                            "GroupingPoint9Points",
                                            "GroupingPoint9_vs_RecentTarget",
                                            "GroupingIYPoint9AboveEstGradeNo",
                                            "GroupingIYPoint9BelowEstGradeNo",
                                            "GroupingIYPoint9EqualEstGradeNo"}

        Dim GroupingIYVAFinalPoint9 As String() = {"IY9VA_STDEVP"}

        'GROUPING 11
        Dim GroupingIYPoint10 As String() = {"CountofIYEnrolPoint10",
                                            "GroupingPoint10Grade",
                                            "GroupingPoint10Points",
                                            "GroupingPoint10_vs_RecentTarget",
                                            "GroupingIYPoint10AboveEstGradeNo",
                                            "GroupingIYPoint10BelowEstGradeNo",
                                            "GroupingIYPoint10EqualEstGradeNo"}

        Dim GroupingIYVAFinalPoint10 As String() = {"IY10VA_STDEVP"}

        'GROUPING 12
        Dim GroupingIYPoint11 As String() = {"CountofIYEnrolPoint11",
                                            "GroupingPoint11Grade",
                                            "GroupingPoint11Points",
                                            "GroupingPoint11_vs_RecentTarget",
                                            "GroupingIYPoint11AboveEstGradeNo",
                                            "GroupingIYPoint11BelowEstGradeNo",
                                            "GroupingIYPoint11EqualEstGradeNo"}

        Dim GroupingIYVAFinalPoint11 As String() = {"IY11VA_STDEVP"}

        'GROUPING 13
        Dim GroupingIYPoint12 As String() = {"CountofIYEnrolPoint12",
                                            "GroupingPoint12Grade",
                                            "GroupingPoint12Points",
                                            "GroupingPoint12_vs_RecentTarget",
                                            "GroupingIYPoint12AboveEstGradeNo",
                                            "GroupingIYPoint12BelowEstGradeNo",
                                            "GroupingIYPoint12EqualEstGradeNo"}

        Dim GroupingIYVAFinalPoint12 As String() = {"IY12VA_STDEVP"}

        ' With the enrolment section unticked, all of its columns are hidden, including its
        ' Orig/Adj and STDEVP columns. With it ticked, the Orig/Adj pair is hidden when
        ' mShowOrig_Adj is False, and the STDEVP column is hidden when chkSD is unticked. For
        ' example, section ticked, flag False and chkSD unticked hide exactly those three columns.
        If chkShowEnrolmentGradePoints.Checked = False Then
            For Each item As String In GroupingEnrolmentGradeNPoints
                GridColumnsString = GridColumnsString.Concat(New String() {item}).ToArray
            Next

            For Each item As String In GroupingEnrolmentVAAcYr
                GridColumnsString = GridColumnsString.Concat(New String() {item}).ToArray
            Next

            For Each item As String In GroupingEnrolmentVA
                GridColumnsString = GridColumnsString.Concat(New String() {item}).ToArray
            Next

            For Each item As String In GroupingEnrolmentVAFinal
                GridColumnsString = GridColumnsString.Concat(New String() {item}).ToArray
            Next

        Else
            If mShowOrig_Adj = False Then

                For Each item As String In GroupingEnrolmentVA
                    GridColumnsString = GridColumnsString.Concat(New String() {item}).ToArray
                Next
            End If

            If chkSD.Checked = False Then

                For Each item As String In GroupingEnrolmentVAFinal
                    GridColumnsString = GridColumnsString.Concat(New String() {item}).ToArray
                Next
            End If

        End If

        ' With the DfE section unticked, its point and count columns and its Orig/Adj VA pair are
        ' hidden. With it ticked, only mShowOrig_Adj can still hide the pair.
        If chkShowDfEVA.Checked = False Then

            For Each item As String In GroupingDfEVANPoints
                GridColumnsString = GridColumnsString.Concat(New String() {item}).ToArray
            Next

            For Each item As String In GroupingVA
                GridColumnsString = GridColumnsString.Concat(New String() {item}).ToArray
            Next
        Else
            If mShowOrig_Adj = False Then

                For Each item As String In GroupingVA
                    GridColumnsString = GridColumnsString.Concat(New String() {item}).ToArray
                Next
            End If
        End If


        ' Unticking this box hides the current-year estimate points and grade columns, and also
        ' the current-year enrolment VA column.
        If chkAcYrGradesPoints.Checked = False Then
            For Each item As String In GroupingEstAcYr
                GridColumnsString = GridColumnsString.Concat(New String() {item}).ToArray
            Next
            For Each item As String In GroupingEnrolmentVAAcYr
                GridColumnsString = GridColumnsString.Concat(New String() {item}).ToArray
            Next
        End If

        ' The in-year section follows the enrolment pattern: unticked hides everything in it, and
        ' ticked still lets mShowOrig_Adj and chkSD hide the Orig/Adj pair and the STDEVP column.
        If chkIY.Checked = False Then
            For Each item As String In GroupingIY
                GridColumnsString = GridColumnsString.Concat(New String() {item}).ToArray
            Next

            For Each item As String In GroupingIYVAOrigAdj
                GridColumnsString = GridColumnsString.Concat(New String() {item}).ToArray
            Next

            For Each item As String In GroupingIYVAFinal
                GridColumnsString = GridColumnsString.Concat(New String() {item}).ToArray
            Next
        Else
            If mShowOrig_Adj = False Then

                For Each item As String In GroupingIYVAOrigAdj
                    GridColumnsString = GridColumnsString.Concat(New String() {item}).ToArray
                Next
            End If

            If chkSD.Checked = False Then

                For Each item As String In GroupingIYVAFinal
                    GridColumnsString = GridColumnsString.Concat(New String() {item}).ToArray
                Next
            End If
        End If

        'GROUPING 2
        If chkPoint1.Checked = False Then
            ' Points 1 to 12 each follow one pattern. An unticked point hides its count, grade,
            ' points, target and above/equal/below columns plus its STDEVP column. A ticked point
            ' hides only its STDEVP column, and only when chkSD is unticked. Orig/Adj settings
            ' play no part for the points.
            For Each item As String In GroupingIYPoint1
                GridColumnsString = GridColumnsString.Concat(New String() {item}).ToArray
            Next

            For Each item As String In GroupingIYVAFinalPoint1
                GridColumnsString = GridColumnsString.Concat(New String() {item}).ToArray
            Next
        Else
            If chkSD.Checked = False Then

                For Each item As String In GroupingIYVAFinalPoint1
                    GridColumnsString = GridColumnsString.Concat(New String() {item}).ToArray
                Next
            End If
        End If

        ' Same pattern as point 1, with point 2's own columns and its own checkbox, repeated
        ' through to point 12 below.
        If chkPoint2.Checked = False Then
            For Each item As String In GroupingIYPoint2
                GridColumnsString = GridColumnsString.Concat(New String() {item}).ToArray
            Next

            For Each item As String In GroupingIYVAFinalPoint2
                GridColumnsString = GridColumnsString.Concat(New String() {item}).ToArray
            Next
        Else
            If chkSD.Checked = False Then

                For Each item As String In GroupingIYVAFinalPoint2
                    GridColumnsString = GridColumnsString.Concat(New String() {item}).ToArray
                Next
            End If
        End If

        If chkPoint3.Checked = False Then
            For Each item As String In GroupingIYPoint3
                GridColumnsString = GridColumnsString.Concat(New String() {item}).ToArray
            Next

            For Each item As String In GroupingIYVAFinalPoint3
                GridColumnsString = GridColumnsString.Concat(New String() {item}).ToArray
            Next
        Else
            If chkSD.Checked = False Then

                For Each item As String In GroupingIYVAFinalPoint3
                    GridColumnsString = GridColumnsString.Concat(New String() {item}).ToArray
                Next
            End If
        End If

        If chkPoint4.Checked = False Then
            For Each item As String In GroupingIYPoint4
                GridColumnsString = GridColumnsString.Concat(New String() {item}).ToArray
            Next

            For Each item As String In GroupingIYVAFinalPoint4
                GridColumnsString = GridColumnsString.Concat(New String() {item}).ToArray
            Next
        Else
            If chkSD.Checked = False Then

                For Each item As String In GroupingIYVAFinalPoint4
                    GridColumnsString = GridColumnsString.Concat(New String() {item}).ToArray
                Next
            End If
        End If

        If chkPoint5.Checked = False Then
            For Each item As String In GroupingIYPoint5
                GridColumnsString = GridColumnsString.Concat(New String() {item}).ToArray
            Next

            For Each item As String In GroupingIYVAFinalPoint5
                GridColumnsString = GridColumnsString.Concat(New String() {item}).ToArray
            Next
        Else
            If chkSD.Checked = False Then

                For Each item As String In GroupingIYVAFinalPoint5
                    GridColumnsString = GridColumnsString.Concat(New String() {item}).ToArray
                Next
            End If
        End If

        If chkPoint6.Checked = False Then
            For Each item As String In GroupingIYPoint6
                GridColumnsString = GridColumnsString.Concat(New String() {item}).ToArray
            Next

            For Each item As String In GroupingIYVAFinalPoint6
                GridColumnsString = GridColumnsString.Concat(New String() {item}).ToArray
            Next
        Else
            If chkSD.Checked = False Then

                For Each item As String In GroupingIYVAFinalPoint6
                    GridColumnsString = GridColumnsString.Concat(New String() {item}).ToArray
                Next
            End If
        End If

        If chkPoint7.Checked = False Then
            For Each item As String In GroupingIYPoint7
                GridColumnsString = GridColumnsString.Concat(New String() {item}).ToArray
            Next

            For Each item As String In GroupingIYVAFinalPoint7
                GridColumnsString = GridColumnsString.Concat(New String() {item}).ToArray
            Next
        Else
            If chkSD.Checked = False Then

                For Each item As String In GroupingIYVAFinalPoint7
                    GridColumnsString = GridColumnsString.Concat(New String() {item}).ToArray
                Next
            End If
        End If

        If chkPoint8.Checked = False Then
            For Each item As String In GroupingIYPoint8
                GridColumnsString = GridColumnsString.Concat(New String() {item}).ToArray
            Next

            For Each item As String In GroupingIYVAFinalPoint8
                GridColumnsString = GridColumnsString.Concat(New String() {item}).ToArray
            Next
        Else
            If chkSD.Checked = False Then

                For Each item As String In GroupingIYVAFinalPoint8
                    GridColumnsString = GridColumnsString.Concat(New String() {item}).ToArray
                Next
            End If
        End If

        If chkPoint9.Checked = False Then
            For Each item As String In GroupingIYPoint9
                GridColumnsString = GridColumnsString.Concat(New String() {item}).ToArray
            Next

            For Each item As String In GroupingIYVAFinalPoint9
                GridColumnsString = GridColumnsString.Concat(New String() {item}).ToArray
            Next
        Else
            If chkSD.Checked = False Then

                For Each item As String In GroupingIYVAFinalPoint9
                    GridColumnsString = GridColumnsString.Concat(New String() {item}).ToArray
                Next
            End If
        End If

        If chkPoint10.Checked = False Then
            For Each item As String In GroupingIYPoint10
                GridColumnsString = GridColumnsString.Concat(New String() {item}).ToArray
            Next

            For Each item As String In GroupingIYVAFinalPoint10
                GridColumnsString = GridColumnsString.Concat(New String() {item}).ToArray
            Next
        Else
            If chkSD.Checked = False Then

                For Each item As String In GroupingIYVAFinalPoint10
                    GridColumnsString = GridColumnsString.Concat(New String() {item}).ToArray
                Next
            End If
        End If

        If chkPoint11.Checked = False Then
            For Each item As String In GroupingIYPoint11
                GridColumnsString = GridColumnsString.Concat(New String() {item}).ToArray
            Next

            For Each item As String In GroupingIYVAFinalPoint11
                GridColumnsString = GridColumnsString.Concat(New String() {item}).ToArray
            Next
        Else
            If chkSD.Checked = False Then

                For Each item As String In GroupingIYVAFinalPoint11
                    GridColumnsString = GridColumnsString.Concat(New String() {item}).ToArray
                Next
            End If
        End If

        If chkPoint12.Checked = False Then
            For Each item As String In GroupingIYPoint12
                GridColumnsString = GridColumnsString.Concat(New String() {item}).ToArray
            Next

            For Each item As String In GroupingIYVAFinalPoint12
                GridColumnsString = GridColumnsString.Concat(New String() {item}).ToArray
            Next
        Else
            If chkSD.Checked = False Then

                For Each item As String In GroupingIYVAFinalPoint12
                    GridColumnsString = GridColumnsString.Concat(New String() {item}).ToArray
                Next
            End If
        End If
        ' The result is assigned to the grid's ColumnsToHide in PopulateGrid.
        Return GridColumnsString
    End Function
    ''' <summary>
    ''' Each user-defined caption is read with its own query on UserDefinedFields, using the table
    ''' name and system field name. The master list then mixes fixed column names with these
    ''' captions and is sorted, so captions sit in alphabetical order among the built-in names.
    ''' Blank captions stay in the array but are not added to any combo. The same items go into all
    ''' four combos, and the first level defaults to CourseCode.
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

        ' The order written here does not matter, because Array.Sort reorders the list before it
        ' is used.
        L3VAAnalysisGroupingList = New String() _
        {
                "Gender",
                "Ethnicity",
                "LLDDandHealthProblem",
                "QualificationCodeandName",
                "SubjectCodeandName",
                "Qualification", 'if you add change this do not forget to change the constant values in CreateWhereClause in Summary screen
                "Size",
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
                "LearningAimTitle",
                "CourseCode",
                "CourseTitle",
                "TeachingGroupCode",
                StudentUserDefinedString1,
                StudentUserDefinedString2,
                StudentUserDefinedString3,
                StudentUserDefinedString4,
                StudentUserDefinedNumber,
                StudentUserDefinedDate,
                "CompletionDescription",
                "AgeOn31Aug",
                "CA_LearningAimTitle",
                "CA_LearningAimRef",
                "AB",
                "ABAcronym",
                "DC",
                "DCName",
                "DCType",
                StudentUserDefinedString5,
                StudentUserDefinedString6,
                StudentUserDefinedString7,
                StudentUserDefinedString8,
                StudentUserDefinedNumber2,
                CourseUserDefinedString1,
                CourseUserDefinedString2,
                CourseUserDefinedString3,
                CourseUserDefinedString4,
                "NVQLevel",
                "AcYrs Spanned"
                }

        Array.Sort(L3VAAnalysisGroupingList)

        ' The drop-down is sized to the full list length, blanks included.
        cboGrouping1.MaxDropDownItems = L3VAAnalysisGroupingList.Length

        For Each item In L3VAAnalysisGroupingList
            If Not String.IsNullOrWhiteSpace(item) Then
                cboGrouping1.Items.Add(item)
                cboGrouping2.Items.Add(item)
                cboGrouping3.Items.Add(item)
                cboGrouping4.Items.Add(item)
            End If
        Next
        ' This sets the default text for level 1. btnPopulateGrid counts it only when the combo's
        ' selected item equals this text.
        cboGrouping1.Text = "CourseCode"

    End Sub
    ''' <summary>
    ''' Each DropDown handler rebuilds its own combo's list just before it opens, so a field chosen
    ''' at another level is not offered again.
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
    ''' Records each combo's current choice, but only when its text equals its selected item and
    ''' that value is in the master list; otherwise the recorded value stays empty. It then clears
    ''' the given combo, refills it from the full master list, and removes the other three combos'
    ''' choices from it. Removing an empty string or an item that is not in the list has no effect.
    ''' For example, opening level 2 while levels 1 and 3 hold CourseCode and Gender leaves both of
    ''' those out of level 2's list.
    ''' </summary>
    Private Sub Maintaincbolists(cbo As ComboBox)

        'That will find the other criterias and collect it in temp variables
        Dim cbo1 As String = ""
        Dim cbo2 As String = ""
        Dim cbo3 As String = ""
        Dim cbo4 As String = ""

        For Each Cri As String In L3VAAnalysisGroupingList
            ' Scanning the master list means a typed value that is not a listed choice is never
            ' recorded, so it is never removed from the combo being rebuilt.
            If cboGrouping1.Text = Cri.ToString And cboGrouping1.SelectedItem = Cri.ToString Then cbo1 = cboGrouping1.Text
        Next
        For Each Cri As String In L3VAAnalysisGroupingList
            If cboGrouping2.Text = Cri.ToString And cboGrouping2.SelectedItem = Cri.ToString Then cbo2 = cboGrouping2.Text
        Next
        For Each Cri As String In L3VAAnalysisGroupingList
            If cboGrouping3.Text = Cri.ToString And cboGrouping3.SelectedItem = Cri.ToString Then cbo3 = cboGrouping3.Text
        Next
        For Each Cri As String In L3VAAnalysisGroupingList
            If cboGrouping4.Text = Cri.ToString And cboGrouping4.SelectedItem = Cri.ToString Then cbo4 = cboGrouping4.Text
        Next

        'Clear  the Cbo list
        cbo.Items.Clear()

        'Rebuild the Cbo again from the original array
        For Each Gep As String In L3VAAnalysisGroupingList
            cbo.Items.Add(Gep)

        Next

        'Remove all the values that are already in other cbos
        If cbo.Name = cboGrouping1.Name Then
            cbo.Items.Remove(cbo2)
            cbo.Items.Remove(cbo3)
            cbo.Items.Remove(cbo4)
        End If

        If cbo.Name = cboGrouping2.Name Then
            cbo.Items.Remove(cbo1)
            cbo.Items.Remove(cbo3)
            cbo.Items.Remove(cbo4)
        End If

        If cbo.Name = cboGrouping3.Name Then
            cbo.Items.Remove(cbo1)
            cbo.Items.Remove(cbo2)
            cbo.Items.Remove(cbo4)
        End If

        If cbo.Name = cboGrouping4.Name Then
            cbo.Items.Remove(cbo1)
            cbo.Items.Remove(cbo2)
            cbo.Items.Remove(cbo3)
        End If

        'Remove blank items from Summarised lists
        For intCnt As Integer = cboGrouping1.Items.Count - 1 To 0 Step -1
            If String.IsNullOrWhiteSpace(cboGrouping1.Items(intCnt)) Then cboGrouping1.Items.RemoveAt(intCnt)
        Next

        For intCnt As Integer = cboGrouping2.Items.Count - 1 To 0 Step -1
            If String.IsNullOrWhiteSpace(cboGrouping2.Items(intCnt)) Then cboGrouping2.Items.RemoveAt(intCnt)
        Next

        For intCnt As Integer = cboGrouping3.Items.Count - 1 To 0 Step -1
            If String.IsNullOrWhiteSpace(cboGrouping3.Items(intCnt)) Then cboGrouping3.Items.RemoveAt(intCnt)
        Next

        For intCnt As Integer = cboGrouping4.Items.Count - 1 To 0 Step -1
            If String.IsNullOrWhiteSpace(cboGrouping4.Items(intCnt)) Then cboGrouping4.Items.RemoveAt(intCnt)
        Next

    End Sub
    ''' <summary>
    ''' Shows the stored time of the last summary run. An empty or missing value shows the
    ''' placeholder text, because Len of Nothing is 0.
    ''' </summary>
    Private Sub LoadSummaryTime()
        'load the time of the last summary

        Dim SummaryTime As String = ""

        SummaryTime = SQLData.GetSingleSQLStringValue("SELECT EstActVA FROM SummaryTablePopulateTime")
        If Len(SummaryTime) < 1 Then
            SummaryTime = "(No summary created yet)"
        Else
            SummaryTime = "Last Updated:" & SummaryTime
        End If

        LblSummariseData.Text = SummaryTime


    End Sub
    ''' <summary>
    ''' Reads five setting flags as text and shows each as Yes only when the text is exactly "True".
    ''' Any other value, including an empty one, shows No.
    ''' </summary>
    Private Sub ImgSummaryInfo_Click(sender As Object, e As EventArgs) Handles ImgSummaryInfo.Click
        Try

            Dim IncludeQual As String = SQLData.GetSingleSQLStringValue("SELECT Value FROM SystemSettingflag WHERE ID = 15")
            Dim IncludeCA As String = SQLData.GetSingleSQLStringValue("SELECT Value FROM SystemSettingflag WHERE ID = 16")
            Dim IncludeOfqual As String = SQLData.GetSingleSQLStringValue("SELECT Value FROM SystemSettingflag WHERE ID = 6")
            Dim IncludeOfqualprev As String = SQLData.GetSingleSQLStringValue("SELECT Value FROM SystemSettingflag WHERE ID = 10")
            Dim IncludeNoGrade As String = SQLData.GetSingleSQLStringValue("SELECT Value FROM SystemSettingflag WHERE ID = 11")

            MsgBox("The following Types of data will be summarised:" & vbCrLf & _
                   "L3VA - " & vbTab & vbTab & vbTab & IIf(IncludeQual = "True", "Yes", "No") & vbCrLf & _
                   "CA - " & vbTab & vbTab & vbTab & IIf(IncludeCA = "True", "Yes", "No") & vbCrLf & _
                   "Pass Only- " & vbTab & vbTab & IIf(IncludeOfqual = "True", "Yes", "No") & vbCrLf & _
                   "Ofqual Graded - " & vbTab & vbTab & IIf(IncludeOfqualprev = "True", "Yes", "No") & vbCrLf & _
                   "NoGrade - " & vbTab & vbTab & IIf(IncludeNoGrade = "True", "Yes", "No") & vbCrLf & vbCrLf & _
                   "Definitions can be found on the Home screen." & vbCrLf & _
                   "The Types of data to be summarised can be changed using the System Settings - Flags screen from System Maintenance on the Main Menu.", MsgBoxStyle.Information, GlobalVariables.ApplicationName)

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Loads the saved views for the given data view name through a parameterised query, keeping
    ''' only positive IDs. A row with ID 0 is added by the UNION so that a no-filter choice always
    ''' exists. Its name begins with a space, which sorts it ahead of the other names under ORDER
    ''' BY. PopulateGrid sends the selected ID as the last procedure argument.
    ''' </summary>
    Private Sub Load_cboSavedView(ByVal DataViewName As String)

        Dim MyConnection As New DBConnectionString
        Dim ConnStr As String = MyConnection.DatabaseConnectionString
        Dim rs As DataTable

        If MyConnection.ConnectionOK = True Then
            Try


                Dim strSQL As String

                strSQL = "SELECT ID, Name FROM System_SavedView WHERE DataViewName = @DataViewName AND ID > 0 UNION SELECT 0 AS ID , ' [No Filter Applied]' AS Name ORDER BY [Name]"

                Using connection As New SqlConnection(ConnStr)
                    connection.Open()
                    Using command As New SqlCommand(strSQL, connection)
                        command.Parameters.AddWithValue("@DataViewName", DataViewName)
                        Dim dr As SqlDataReader = command.ExecuteReader()
                        rs = New DataTable()
                        rs.Load(dr)
                        cboSavedView.ValueMember = "ID"
                        cboSavedView.DisplayMember = "Name"
                        cboSavedView.DataSource = rs
                    End Using
                End Using

            Catch Myerror As Exception
                ErrMsgbox.Show("There was a problem loading the list of Saved Views." & vbCrLf & Myerror.Message, Myerror.StackTrace)
            Finally

            End Try
        End If
    End Sub

    ''' <summary>
    ''' Filter expressions are loaded only for a real saved view, that is, an ID above 0. The
    ''' description is then looked up by the same ID. The message starts with fixed text, and the
    ''' expression list and the description are each added only when they are non-empty. With the
    ''' no-filter row selected, normally just the fixed text is shown.
    ''' </summary>
    Private Sub ImgRulesInformation_Click(sender As Object, e As EventArgs) Handles ImgRulesInformation.Click
        Try
            Dim DataViewFilterArraylist As ArrayList = Nothing
            If Not IsNothing(cboSavedView.SelectedValue) AndAlso cboSavedView.SelectedValue > 0 Then
                DataViewFilterArraylist = Load_FilterArray(cboSavedView.SelectedValue)
            End If
            Dim FilterList As String = ""
            If Not IsNothing(DataViewFilterArraylist) AndAlso DataViewFilterArraylist.Count > 0 Then

                For Each item In DataViewFilterArraylist
                    FilterList += item & vbCrLf
                Next

            End If
            Dim FilterDescription As String = ""
            ' The selected ID is put directly into the query text, so this lookup expects
            ' SelectedValue to hold the numeric ID from the saved-view table.
            FilterDescription = SQLData.GetSingleSQLStringValue("SELECT DataViewDescription FROM System_SavedView WHERE ID = " & cboSavedView.SelectedValue & " ")
            Dim TotalText As String = ""
            TotalText = "The Filter Selection is a set of Filters that have been saved from the 'Estimated vs Actual Analysis' screen."
            If Len(FilterList) > 0 Then TotalText += vbCrLf + vbCrLf + "The currently selected filter is:" & vbCrLf & vbCrLf + FilterList
            If Len(FilterDescription) > 0 Then TotalText += vbCrLf + vbCrLf + FilterDescription

            MsgBox(TotalText, MsgBoxStyle.Information, GlobalVariables.ApplicationName)

        Catch ex As Exception
            ErrMsgbox.Show("There was a problem retrieving the Filter List from the database." & vbCrLf & ex.Message, ex.StackTrace)
        End Try
    End Sub
    ''' <summary>
    ''' Returns the Expression text of every filter row for the given saved view, in the order the
    ''' reader returns them. The list is empty when there are no rows, when the connection check
    ''' fails, or when the query throws; in the last case the error is reported first.
    ''' </summary>
    Private Function Load_FilterArray(ByVal SavedViewID As String) As ArrayList

        Dim FilterArrayList As New ArrayList
        Dim MyConnection As New DBConnectionString
        Dim ConnStr As String = MyConnection.DatabaseConnectionString

        If MyConnection.ConnectionOK = True Then
            Try
                Dim strSQL As String
                strSQL = "SELECT ID, Expression FROM System_SavedView_Filter WHERE SavedViewID = @SavedViewID "

                Using connection As New SqlConnection(ConnStr)
                    connection.Open()
                    Using command As New SqlCommand(strSQL, connection)
                        command.Parameters.AddWithValue("@SavedViewID", SavedViewID)
                        Dim dr As SqlDataReader = command.ExecuteReader()
                        Dim rs As New DataTable()
                        rs.Load(dr)
                        If rs.Rows.Count > 0 Then
                            For Each itemrow In rs.Rows
                                ' Column 1 is Expression, because the query selects ID first.
                                FilterArrayList.Add(itemrow.itemarray(1).ToString)
                            Next

                        End If
                    End Using
                End Using
            Catch ex As Exception
                ErrMsgbox.Show("There was a problem retrieving the Filter List from the database." & vbCrLf & ex.Message, ex.StackTrace)
            Finally

            End Try
        End If

        Return FilterArrayList
    End Function
    ''' <summary>
    ''' Opens a new visible Excel workbook and reruns the last populate's procedure call into
    ''' dt_mem. It writes the shown fields from Load_ColumnArray as headers in row 1, then one data
    ''' row per result row from row 2, and finally a totals row of ratios. A result column is
    ''' written only if its name appears in the field list, and it goes under that field's header
    ''' position, so the field list controls both which columns appear and their order.
    ''' </summary>
    Private Sub btnMSExcel_Click(sender As Object, e As EventArgs) Handles btnMSExcel.Click

        ' Creating the excel
        Dim xlsApp As Excel.Application
        Dim NewWb As Microsoft.Office.Interop.Excel.Workbook
        xlsApp = New Microsoft.Office.Interop.Excel.Application
        NewWb = xlsApp.Workbooks.Add
        xlsApp.Visible = True

        Dim worksheet As Microsoft.Office.Interop.Excel.Worksheet = NewWb.Sheets("Sheet1")

        ' Must run before dt_mem is read. If it fails, dt_mem still holds the table from an
        ' earlier export, or Nothing if there was none.
        BindforMSExcel()
        Dim dt As DataTable = dt_mem


        Dim column As DataColumn, row As DataRow
        Dim c = 0, r As Integer = 0
        Dim bExists As Boolean = False

        Dim ColHeader As New DataTable
        ColHeader = Load_ColumnArray()


        'Print the fields that we are pulling to the Excel file for ever row
        For Each dr In ColHeader.Rows
            ' Header positions run 1, 2, 3 and so on, in the field list's row order. The data loop
            ' below finds a column's position by searching the same rows in the same order.
            c = c + 1
            xlsApp.Cells(1, c) = dr.itemarray(0).ToString
        Next

        Dim i As Integer = dt.Rows.Count

        'Array to hide
        FieldsToHide()

        ' now insert data
        For Each row In dt.Rows
            ' Data starts on row 2. Within a row, each cell goes under the header of the same name
            ' in the field list, and only columns named in the field list are kept.
            r = r + 1
            ' c is reset for every result column, then counted up through the field list until the
            ' names match. For example, with a field list of Grouping1 and then CountofIYEnrol, a
            ' CountofIYEnrol value goes into column 2 of sheet row r+1. bExists is cleared after
            ' each column so that one match does not carry over to the next.
            c = 0
            For Each column In dt.Columns
                c = 0
                For Each drC As DataRow In ColHeader.Rows
                    c = c + 1
                    If column.ColumnName.ToString = drC.itemarray(0).ToString Then
                        bExists = True
                        Exit For
                    End If
                Next
                If bExists Then
                    xlsApp.Cells(r + 1, c) = row(column.ColumnName)
                End If
                bExists = False
            Next
        Next


        ' Header row 1 and data rows 2 to r+1 leave r+2 as the first free row. With 10 result
        ' rows, data fills rows 2 to 11 and the totals go in row 12. Only fields with a non-empty
        ' Dividend get a total; a DBNull Dividend becomes an empty string and is skipped.
        c = 0
        For Each dr In ColHeader.Rows

            c = c + 1

            If Len(dr.itemarray(1).ToString) > 0 Then
                ' The Dividend and Divisor entries name columns of dt_mem. The total is the ratio
                ' of their sums over the whole result, not a sum of per-row ratios.
                xlsApp.Cells(r + 2, c) = ColA_divide_ColB(dr.itemarray(1), dr.itemarray(2))

            End If
        Next

        ' Column widths are fitted after all cells are written, so the totals row is included in
        ' the sizing.
        worksheet.Columns.AutoFit()

    End Sub
    ''' <summary>
    ''' Returns the export field list: name, Dividend and Divisor for each row with ShowField = 1.
    ''' The export's column order follows the row order of this result. On a failed connection check
    ''' or an error it returns an empty table, and the export then writes no headers and no data
    ''' cells.
    ''' </summary>
    Private Function Load_ColumnArray() As DataTable

        Dim ColSelectedList As New ArrayList

        Dim MyConnection As New DBConnectionString
        Dim ConnStr As String = MyConnection.DatabaseConnectionString
        Dim rs As New DataTable

        If MyConnection.ConnectionOK = True Then
            Try
                Dim strSQL As String
                strSQL = "SELECT FieldName, Dividend, Divisor FROM EstActVA_Grouping_Excel_FieldList WHERE ShowField = 1 "

                Using connection As New SqlConnection(ConnStr)
                    connection.Open()
                    Using command As New SqlCommand(strSQL, connection)
                        Dim dr As SqlDataReader = command.ExecuteReader()
                        rs.Load(dr)
                    End Using
                End Using
            Catch ex As Exception
                ErrMsgbox.Show("There was a problem retrieving the Filter List from the database." & vbCrLf & ex.Message, ex.StackTrace)
            Finally

            End Try
        End If

        Return rs

    End Function
    ''' <summary>
    ''' Runs the same procedure call as the grid, built as text from mParamList, and keeps the
    ''' filled table in dt_mem for the export and for ColA_divide_ColB. No CommandTimeout is set
    ''' here, so the command's default timeout applies, unlike the summary run, which uses the
    ''' configured one.
    ''' </summary>
    Private Sub BindforMSExcel()

        Dim MyConnectionString As New DBConnectionString
        Dim ConnStr As String = MyConnectionString.DatabaseConnectionString

        If MyConnectionString.ConnectionOK Then
            Try
                Using connection As New SqlConnection(ConnStr)
                    Using command As New SqlCommand("EXEC sp_EstActVA_Grouping" & mParamList, connection)
                        command.CommandType = CommandType.Text
                        Using da As New SqlDataAdapter(command)
                            Using DataTable As New DataTable()
                                da.Fill(DataTable)

                                dt_mem = DataTable
                            End Using
                        End Using
                    End Using

                End Using
            Catch ex As Exception
                ErrMsgbox.Show("There was a problem with binding the datasource." & vbCrLf & ex.Message, ex.StackTrace)
            End Try
        End If

    End Sub
    ''' <summary>
    ''' Adds up two named dt_mem columns over the rows where both values are non-null, then divides
    ''' the totals. It returns the quotient rounded to 2 places, or "n/a" when the divisor total is
    ''' zero or negative. For example, A values 3, 5 and null with B values 2, 4 and 1 skip the
    ''' third row and give 8/6, shown as 1.33. Math.Round on a Decimal uses banker's rounding, so
    ''' 0.125 becomes 0.12.
    ''' </summary>
    Private Function ColA_divide_ColB(ColumnA As String, ColumnB As String) As String
        'for excel
        Dim ColA_total As Decimal = 0
        Dim ColB_total As Decimal = 0
        Dim i As Integer
        Dim quotient As String
        'Add up the values for columns A and B
        For i = 0 To dt_mem.Rows.Count - 1
            If Not (IsDBNull(dt_mem.Rows(i)(ColumnA)) Or IsDBNull(dt_mem.Rows(i)(ColumnB))) Then
                ColA_total = ColA_total + Convert.ToDecimal(dt_mem.Rows(i)(ColumnA))
                ColB_total = ColB_total + Convert.ToDecimal(dt_mem.Rows(i)(ColumnB))
            End If
        Next

        'now create sum as number to 2 dec place unless = 0, return n/a
        If ColB_total > 0 Then
            quotient = Math.Round(ColA_total / ColB_total, 2).ToString
        Else
            quotient = "n/a"
        End If

        Return quotient

    End Function

    ''' <summary>
    ''' With chkSummariseSelectedYearOnly ticked, a year must be selected and is passed to the
    ''' procedure. Otherwise CurrentAcYear stays an empty string and is passed as is. The
    ''' procedure's scalar result decides whether an error box appears. The summary time label is
    ''' reloaded afterwards unless the result was a failure text, in which case Exit Sub skips the
    ''' reload.
    ''' </summary>
    Private Async Sub btnSummarise_Click(sender As Object, e As EventArgs) Handles btnSummarise.Click
        'run the summary process
        Dim CurrentAcYear As String = ""
        Dim ExitSub As Boolean = False

        If chkSummariseSelectedYearOnly.Checked Then
            If IsNothing(cboAcademicYearID.SelectedValue) Then
                MsgBox("Please select an Academic Year", MsgBoxStyle.Information, GlobalVariables.ApplicationName)
                ExitSub = True
            Else
                CurrentAcYear = cboAcademicYearID.SelectedValue.ToString
            End If
        End If
        ' Awaiting a short delay hands control back to the message loop once. The synchronous
        ' database work below then continues on the UI thread.
        Await Task.Delay(50)
        If ExitSub = False Then
            Dim ToolTipMessage = ""
            Dim ToolTipDisplayTime = 0

            ' The tooltip text and its display time in seconds come from settings, each taking the
            ' override value when set and the default otherwise. A time of 0 or less shows no
            ' tooltip. A time of 10 becomes 10000 ms, and a 30-pixel-high button places the tip 45
            ' pixels above it.
            ToolTipMessage = SQLData.GetSingleSQLStringValue("SELECT COALESCE(SystemSettingValue, DefaultValue) FROM SystemSettingValue WHERE SystemSettingID = 75")
            ToolTipDisplayTime = SQLData.GetSingleSQLIntegerValue("SELECT COALESCE(SystemSettingValue, DefaultValue) FROM SystemSettingValue WHERE SystemSettingID = 76")

            If ToolTipDisplayTime > 0 Then ToolTipSummarise.Show(ToolTipMessage, btnSummarise, 0, -(btnSummarise.Height * 1.5), ToolTipDisplayTime * 1000)
            Dim MyException As String = ""
            Dim MyConnection As New DBConnectionString
            Dim ConnStr As String = MyConnection.DatabaseConnectionString
            Using conn = New SqlClient.SqlConnection(ConnStr)
                Try

                    Cursor.Current = Cursors.WaitCursor
                    conn.Open()

                    Using cmd As New SqlClient.SqlCommand("EXEC sp_populate_EstActVA @AcademicYearID", conn)
                        With cmd
                            ' This uses the configured timeout from DBConnectionString, since the
                            ' summary procedure can run well past the command's default limit.
                            .CommandTimeout = MyConnection.Timeout
                            .CommandType = CommandType.Text
                            .Parameters.AddWithValue("@AcademicYearID", CurrentAcYear)
                            ' ExecuteScalar returns the first column of the first row. The
                            ' procedure's message is read from it as text.
                            MyException = .ExecuteScalar
                        End With
                    End Using

                    ' The result counts as a failure only when it is longer than one character and
                    ' does not start with "SUCCESS:". InStr is 1-based, so a match at position 1
                    ' means the prefix is there. "SUCCESS: done" passes; any other message is
                    ' shown. Exit Sub then skips LoadSummaryTime, while Finally still restores the
                    ' cursor and the Using block closes the connection.
                    If Len(MyException) > 1 AndAlso InStr(1, MyException, "SUCCESS:") <> 1 Then
                        ErrMsgbox.Show("There was a problem Populating the Summary data table" & vbCrLf & MyException, MyException)
                        Exit Sub
                    End If

                Catch ex As Exception
                    ' After an exception, execution carries on past the Using block, so
                    ' LoadSummaryTime still runs and shows whatever time is stored.
                    ErrMsgbox.Show("There was a problem Populating the Summary data table" & vbCrLf & ex.Message, ex.StackTrace)

                Finally
                    Cursor.Current = Cursors.Default
                End Try
            End Using

            ' Reloaded so the label shows the time the summary process just recorded.
            LoadSummaryTime()

        End If

    End Sub

End Class
