' Shows DfE three-year English or Maths progress rows for the chosen claim years in an
' ExtendedDataGridView, and can rebuild the summary tables behind them. The constructor fills the
' year list and the subject combo, then reads the labels set for the student user-defined fields
' into this class's fields; PopulateGrid and the header replacement list later use those labels.
' PopulateGrid builds an IN clause from the selected years and picks the table and column list by
' subject. It then works out the hidden columns from the Add combo, the unnamed user-defined
' fields and the DfE checkbox, and binds the grid. Moving an entry between the Add and Remove
' combos rebuilds the grid at once. The Summarise button runs the populate procedure and then
' refreshes the status labels.
Imports System.Data.SqlClient

Public Class EngMatDfE3YrAnalysis

    ''' <summary>
    ''' Display labels of the student user-defined fields, set by PopulateCombos. A blank label
    ''' marks a field with no name, and PopulateGrid always hides that column. The Number and Date
    ''' entries hold labels too, so they are strings.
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
    ''' Sets up the lists and labels but binds no grid; rows appear only through the Show button or
    ''' an Add/Remove click. One try covers every step, so an exception in one step skips all the
    ''' steps after it.
    ''' </summary>
    Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        Try
            Load_ListClaimYear()

            Load_cboEngMatType()

            ' Must run before any PopulateGrid call, because the grid's hidden columns and header
            ' text are built from the labels this call loads.
            PopulateCombos()

            LoadSummaryTime()

            LoadInformationLabel()

            Dim ToolTip1 As New ToolTip()
            ToolTip1.SetToolTip(btnPopulateGrid, "Show data in the main grid depending on the options chosen.")


        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try


    End Sub

    ''' <summary>
    ''' Returns an empty string when at least one year is selected, otherwise the prompt text. The
    ''' years are joined only to test that the result has some length.
    ''' </summary>
    Private Function ValidateAcYr() As String
        Dim strAnswer As String = ""
        Dim strClaimYear As String = ""

        'Check 1 Exam Year is selected
        For Each dvw As DataRowView In ListClaimYear.SelectedItems
            strClaimYear = strClaimYear + dvw("ClaimYear")
        Next
        If Len(strClaimYear) = 0 Then
            strAnswer = strAnswer & "Please select an Academic Year from the list."
        End If

        Return strAnswer

    End Function


    ''' <summary>
    ''' A null SelectedValue and a blank one give different prompts; any other value passes and
    ''' returns an empty string.
    ''' </summary>
    Private Function ValidateEngMatType() As String
        Dim strAnswer As String = ""

        If IsNothing(cboEngMat.SelectedValue) Then
            strAnswer = strAnswer & "Please select English / Maths from the list."
        ElseIf String.IsNullOrWhiteSpace(cboEngMat.SelectedValue.ToString) Then
            strAnswer = strAnswer & "Please select English / Maths Year from the list."
        Else
        End If

        Return strAnswer

    End Function


    Private Sub LoadInformationLabel()
        Try
            ' The setting's string value is converted to Boolean. If the query or the conversion
            ' throws, the empty Catch leaves the label text unchanged.
            Dim SystemSetting_ENG_MAT_POINTS_2019 As Boolean = SQLData.GetSingleSQLStringValue("SELECT [Value] FROM SystemSettingFlag WHERE [ID] = 22")

            If SystemSetting_ENG_MAT_POINTS_2019 = True Then
                Me.lblSystemSetting_PointsInfo.Text = "The Summary is using the new English/Maths Points scheme from 19/20 onwards (System Setting)"
            Else
                Me.lblSystemSetting_PointsInfo.Text = "The Summary is using the old English/Maths Points scheme prior to 19/20 (System Setting)"
            End If

        Catch ex As Exception

        End Try
    End Sub


    Private Sub btnPopulateGrid_Click(sender As Object, e As EventArgs) Handles btnPopulateGrid.Click
        Try
            ' VB's And does not short-circuit, so both validators run here. Both run again for the
            ' message, so if only one fails, its text shares the box with an empty line.
            If Len(ValidateAcYr) = 0 And Len(ValidateEngMatType) = 0 Then

                PopulateGrid()


            Else
                MsgBox(ValidateAcYr() & vbNewLine & ValidateEngMatType, MsgBoxStyle.Information, GlobalVariables.ApplicationName)
            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Can also be reached from the Add/Remove buttons without validation. That is why it returns
    ''' early when no year is selected, and why any subject other than "Maths" falls to the English
    ''' table.
    ''' </summary>
    Private Sub PopulateGrid()

        Dim strOverallWHERE As String = ""
        Dim strClaimYear As String = ""

        For Each dvw As DataRowView In ListClaimYear.SelectedItems
            ' Builds a quoted, comma-separated list. Two selected years A and B give "'A','B'"
            ' once the trailing comma is cut. The Show button checks that a year is selected; with
            ' none (Add or Remove column before Show) no grid is built.
            strClaimYear = strClaimYear + "'" + CStr(dvw("ClaimYear")) + "'" + ","
        Next
        If Len(strClaimYear) = 0 Then Exit Sub
        ' Mid keeps every character but the last, so the trailing comma is dropped.
        strClaimYear = Mid(strClaimYear, 1, Len(strClaimYear) - 1)

        strClaimYear = "IN (" + strClaimYear + ")"

        strOverallWHERE = strClaimYear
        Dim SDGCA As New DataSourceColumnSpecification

        If cboEngMat.SelectedValue = "Maths" Then
            ExtendedDataGridView1.DataSource = "EngMat_Maths_DfE_3_Year"
        Else
            ExtendedDataGridView1.DataSource = "EngMat_English_DfE_3_Year"
        End If

        ' With years A and B selected, the filter becomes " ClaimYear IN ('A','B')". The table
        ' name and the column list below are both chosen by the same subject test, so the two stay
        ' in step.
        ExtendedDataGridView1.WhereClause = " ClaimYear " + strOverallWHERE
        ExtendedDataGridView1.DetailsForm = "EngMatDfE3YrAnalysis_Details"
        ' The grid opens EngMatDfE3YrAnalysis_Details for detail views and can report back through
        ' this form.
        ExtendedDataGridView1.ParentGridForm = Me 'Set the parent form so the summary grid can show a report from it.

        If cboEngMat.SelectedValue = "Maths" Then
            ExtendedDataGridView1.ColumnArrayList = SDGCA.EngMat_Maths_DfE_3_YearColumnList
        Else
            ExtendedDataGridView1.ColumnArrayList = SDGCA.EngMat_English_DfE_3_YearColumnList
        End If

        ExtendedDataGridView1.ColorCells = True
        ExtendedDataGridView1.HeaderFontSize = 6.5
        ExtendedDataGridView1.ShowFooter = True
        ExtendedDataGridView1.BorderStyle = BorderStyle.None
        ' The header replacement pairs each system column name with its current label, so labels
        ' must already be loaded.
        ExtendedDataGridView1.ReplacementHeaderTextColumnArrayList = ColumnHeaderReplacementTextArrayList()

        Dim ColumnsToHide As String() = {}

        ' Every column still in the Add list is hidden. The grid uses system column names, so a
        ' user-defined label is translated back to its system name. If two fields share a label,
        ' each entry takes the first system name not already hidden.
        For Each field As String In FieldsToHide()
            If field = StudentUserDefinedString1 AndAlso Not ColumnsToHide.Contains("StudentUserDefinedString1") Then field = "StudentUserDefinedString1"
            If field = StudentUserDefinedString2 AndAlso Not ColumnsToHide.Contains("StudentUserDefinedString2") Then field = "StudentUserDefinedString2"
            If field = StudentUserDefinedString3 AndAlso Not ColumnsToHide.Contains("StudentUserDefinedString3") Then field = "StudentUserDefinedString3"
            If field = StudentUserDefinedString4 AndAlso Not ColumnsToHide.Contains("StudentUserDefinedString4") Then field = "StudentUserDefinedString4"
            If field = StudentUserDefinedNumber AndAlso Not ColumnsToHide.Contains("StudentUserDefinedNumber") Then field = "StudentUserDefinedNumber"
            If field = StudentUserDefinedDate AndAlso Not ColumnsToHide.Contains("StudentUserDefinedDate") Then field = "StudentUserDefinedDate"

            If field = StudentUserDefinedString5 AndAlso Not ColumnsToHide.Contains("StudentUserDefinedString5") Then field = "StudentUserDefinedString5"
            If field = StudentUserDefinedString6 AndAlso Not ColumnsToHide.Contains("StudentUserDefinedString6") Then field = "StudentUserDefinedString6"
            If field = StudentUserDefinedString7 AndAlso Not ColumnsToHide.Contains("StudentUserDefinedString7") Then field = "StudentUserDefinedString7"
            If field = StudentUserDefinedString8 AndAlso Not ColumnsToHide.Contains("StudentUserDefinedString8") Then field = "StudentUserDefinedString8"
            If field = StudentUserDefinedNumber2 AndAlso Not ColumnsToHide.Contains("StudentUserDefinedNumber2") Then field = "StudentUserDefinedNumber2"

            ' Arrays are fixed in size, so each Concat builds a new array with the field appended.
            ColumnsToHide = ColumnsToHide.Concat(New String() {field}).ToArray
        Next

        ' A field with a blank label never reached the Add combo, because PopulateCombos skips
        ' blanks. These lines hide such fields explicitly, and because none of them was in the Add
        ' list, no name is added twice.
        If StudentUserDefinedString1 = "" Then ColumnsToHide = ColumnsToHide.Concat(New String() {"StudentUserDefinedString1"}).ToArray
        If StudentUserDefinedString2 = "" Then ColumnsToHide = ColumnsToHide.Concat(New String() {"StudentUserDefinedString2"}).ToArray
        If StudentUserDefinedString3 = "" Then ColumnsToHide = ColumnsToHide.Concat(New String() {"StudentUserDefinedString3"}).ToArray
        If StudentUserDefinedString4 = "" Then ColumnsToHide = ColumnsToHide.Concat(New String() {"StudentUserDefinedString4"}).ToArray
        If StudentUserDefinedNumber = "" Then ColumnsToHide = ColumnsToHide.Concat(New String() {"StudentUserDefinedNumber"}).ToArray
        If StudentUserDefinedDate = "" Then ColumnsToHide = ColumnsToHide.Concat(New String() {"StudentUserDefinedDate"}).ToArray

        If StudentUserDefinedString5 = "" Then ColumnsToHide = ColumnsToHide.Concat(New String() {"StudentUserDefinedString5"}).ToArray
        If StudentUserDefinedString6 = "" Then ColumnsToHide = ColumnsToHide.Concat(New String() {"StudentUserDefinedString6"}).ToArray
        If StudentUserDefinedString7 = "" Then ColumnsToHide = ColumnsToHide.Concat(New String() {"StudentUserDefinedString7"}).ToArray
        If StudentUserDefinedString8 = "" Then ColumnsToHide = ColumnsToHide.Concat(New String() {"StudentUserDefinedString8"}).ToArray
        If StudentUserDefinedNumber2 = "" Then ColumnsToHide = ColumnsToHide.Concat(New String() {"StudentUserDefinedNumber2"}).ToArray

        ' These DfE progress and points columns are hidden as a group unless chkShowDfEInfo is
        ' ticked. The checkbox is read only when the grid is rebuilt.
        Dim DfEInfoColumns = {"DfE3Yr_Progress", "DfE3Yr_Progress_Year", "DFE3Yr_Progress_StudentInMeasure", "College_vs_DfE_Progress", "DfE3Yr_BaselinePoints", "DfE3Yr_HighestPoints"}


        If chkShowDfEInfo.Checked = False Then
            For Each field As String In DfEInfoColumns
                ColumnsToHide = ColumnsToHide.Concat(New String() {field}).ToArray
            Next
        End If

        ' The final list is the Add-combo entries under their system names, plus the unnamed
        ' user-defined fields, plus the DfE group when the box is unticked. For example, with
        ' nothing moved and the box unticked, every optional column is hidden except EngMatType.
        ExtendedDataGridView1.ColumnsToHide = ColumnsToHide

        ExtendedDataGridView1.RetainFilterFields = True

        ' Ties on surname and forenames fall back to StudentRef, which keeps the row order stable.
        ExtendedDataGridView1.DefaultSortOrder = "Surname ASC, Forenames ASC, StudentRef ASC"

        ExtendedDataGridView1.ShowFooter = True

        ' Every grid property above has to be set before this call, because this is the point
        ' where the grid is built.
        ExtendedDataGridView1.BindGrid()

    End Sub


    ''' <summary>
    ''' Builds 11 two-item lists, each holding a system column name and then its label. Every pair
    ''' is included even when the label is blank.
    ''' </summary>
    Private Function ColumnHeaderReplacementTextArrayList() As List(Of List(Of String))


        Dim ReplacementList = New List(Of List(Of String))
        For x As Integer = 0 To 10
            ReplacementList.Add(New List(Of String))
        Next

        ReplacementList(0).Add("StudentUserDefinedString1")
        ReplacementList(0).Add(StudentUserDefinedString1)
        ReplacementList(1).Add("StudentUserDefinedString2")
        ReplacementList(1).Add(StudentUserDefinedString2)
        ReplacementList(2).Add("StudentUserDefinedString3")
        ReplacementList(2).Add(StudentUserDefinedString3)
        ReplacementList(3).Add("StudentUserDefinedString4")
        ReplacementList(3).Add(StudentUserDefinedString4)
        ReplacementList(4).Add("StudentUserDefinedString5")
        ReplacementList(4).Add(StudentUserDefinedString5)
        ReplacementList(5).Add("StudentUserDefinedString6")
        ReplacementList(5).Add(StudentUserDefinedString6)
        ReplacementList(6).Add("StudentUserDefinedString7")
        ReplacementList(6).Add(StudentUserDefinedString7)
        ReplacementList(7).Add("StudentUserDefinedString8")
        ReplacementList(7).Add(StudentUserDefinedString8)
        ReplacementList(8).Add("StudentUserDefinedNumber")
        ReplacementList(8).Add(StudentUserDefinedNumber)
        ReplacementList(9).Add("StudentUserDefinedNumber2")
        ReplacementList(9).Add(StudentUserDefinedNumber2)
        ReplacementList(10).Add("StudentUserDefinedDate")
        ReplacementList(10).Add(StudentUserDefinedDate)

        Return ReplacementList
    End Function

    ''' <summary>
    ''' Gives the union of distinct claim years from the English and Maths tables, sorted. If the
    ''' connection check fails, the list stays empty, so ValidateAcYr always returns its prompt.
    ''' </summary>
    Private Sub Load_ListClaimYear()

        Dim DBConnectionStringObject As New DBConnectionString
        Dim connectionString As String = DBConnectionStringObject.DatabaseConnectionString
        If DBConnectionStringObject.ConnectionOK = False Then Exit Sub

        Try

            Dim sqlQuery As String
            sqlQuery = "SELECT DISTINCT ClaimYear FROM EngMat_English_DfE_3_Year " & _
            "UNION " & _
            "SELECT DISTINCT ClaimYear FROM EngMat_Maths_DfE_3_Year " & _
            "ORDER BY ClaimYear"


            Using dbConnection As SqlConnection = New SqlConnection(connectionString)
                dbConnection.Open()
                Using dbCommand As SqlCommand = New SqlCommand(sqlQuery, dbConnection)
                    Dim sqlReader As SqlDataReader = dbCommand.ExecuteReader()
                    Dim myTable As New DataTable
                    myTable.Load(sqlReader)

                    ' ValueMember and DisplayMember are set before DataSource, so the binding uses
                    ' the ClaimYear column as soon as the data arrives. ValidateAcYr and
                    ' PopulateGrid read that column from each selected DataRowView.
                    ListClaimYear.ValueMember = "ClaimYear"
                    ListClaimYear.DisplayMember = "ClaimYear"
                    ListClaimYear.DataSource = myTable
                End Using
            End Using

        Catch ex As Exception
            ErrMsgbox.Show("There was a problem connecting to the SQL Server Database." & vbNewLine & ex.Message, ex.StackTrace)
        Finally

        End Try

    End Sub


    Private Sub Load_cboEngMatType()

        Dim DBConnectionStringObject As New DBConnectionString
        Dim connectionString As String = DBConnectionStringObject.DatabaseConnectionString
        If DBConnectionStringObject.ConnectionOK = False Then Exit Sub

        Dim DefaultEngMatType As String

        Try

            Dim sqlQuery As String
            ' The query only returns the two literal subject names; no table is read.
            sqlQuery = "SELECT 'English' AS EngMatType UNION SELECT 'Maths' "


            Using dbConnection As SqlConnection = New SqlConnection(connectionString)
                dbConnection.Open()
                Using dbCommand As SqlCommand = New SqlCommand(sqlQuery, dbConnection)
                    Dim sqlReader As SqlDataReader = dbCommand.ExecuteReader()
                    Dim myTable As New DataTable
                    myTable.Load(sqlReader)

                    cboEngMat.ValueMember = "EngMatType"
                    cboEngMat.DisplayMember = "EngMatType"
                    cboEngMat.DataSource = myTable
                End Using
            End Using

            DefaultEngMatType = "English"
            ' Selecting English by default lets ValidateEngMatType pass without any user action.
            cboEngMat.SelectedValue = DefaultEngMatType


        Catch ex As Exception
            ErrMsgbox.Show("There was a problem connecting to the SQL Server Database." & vbNewLine & ex.Message, ex.StackTrace)
        Finally

        End Try

    End Sub

    ''' <summary>
    ''' The Add combo lists the columns that are currently hidden, so moving an entry into the
    ''' Remove combo makes that column visible after the rebuild.
    ''' </summary>
    Private Sub btnAddColumn_Click(sender As Object, e As EventArgs) Handles btnAddColumn.Click
        Try
            ' Clearing the selection when the text is empty stops a stale selection from being
            ' moved after the user has erased the box.
            If cboAddColumn.Text = "" Then cboAddColumn.SelectedItem = Nothing
            If IsNothing(cboAddColumn.SelectedItem) = False Then
                Dim strItem As String = cboAddColumn.SelectedItem.ToString
                cboAddColumn.Items.Remove(strItem)
                cboRemoveColumn.Items.Add(strItem)
                ' Sorted is set again after each insert so that both lists stay in alphabetical
                ' order.
                cboRemoveColumn.Sorted = True
                cboAddColumn.Sorted = True
                cboAddColumn.SelectedItem = Nothing
                cboAddColumn.Text = ""
                PopulateGrid()
            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Does the reverse of the Add click: the chosen entry goes back to the Add combo, so
    ''' PopulateGrid hides that column again.
    ''' </summary>
    Private Sub btnRemoveColumn_Click(sender As Object, e As EventArgs) Handles tnRemoveColumn.Click
        Try
            If cboRemoveColumn.Text = "" Then cboRemoveColumn.SelectedItem = Nothing
            If IsNothing(cboRemoveColumn.SelectedItem) = False Then
                Dim strItem As String = cboRemoveColumn.SelectedItem.ToString
                cboRemoveColumn.Items.Remove(strItem)
                cboAddColumn.Items.Add(strItem)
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
    ''' Takes a fresh copy of the Add combo's entries as strings, in their displayed order, each
    ''' time PopulateGrid runs.
    ''' </summary>
    Private Function FieldsToHide() As String()
        Dim strSelectedItems As String() = {}
        For i As Integer = 0 To cboAddColumn.Items.Count - 1
            strSelectedItems = strSelectedItems.Concat(New String() {cboAddColumn.Items(i).ToString}).ToArray
        Next
        Return strSelectedItems
    End Function

    Private Sub PopulateCombos()
        '******** Populate "To hide" list before SQL gets run.
        StudentUserDefinedString1 = SQLData.GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName FROM UserDefinedFields WHERE TableName = 'Student' AND SystemName = 'UserDefinedString1'")
        ' Each query reads the label for one system field of the Student table. The mapping in
        ' PopulateGrid relies on each field's name here being the system name with "Student" in
        ' front.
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

        'Populate the "Add" and "Remove" combo boxes:
        Dim AddRemoveArray() As String = {"DOB", "EthnicityCode", "EthnicityDefinition", "Gender", "TutorGroupCode",
                                          StudentUserDefinedString1, StudentUserDefinedString2, StudentUserDefinedString3, StudentUserDefinedString4,
                                          StudentUserDefinedString5, StudentUserDefinedString6, StudentUserDefinedString7, StudentUserDefinedString8,
                                          StudentUserDefinedNumber, StudentUserDefinedNumber2,
                                          StudentUserDefinedDate,
                                          "LLDDandHealthProblemCode", "LLDDandHealthProblemDefinition", "FreeSchoolMeal",
                                          "Exempt_DiffDisab",
                                          "Exempt_Overseas",
                                          "Exempt_LessThan150Hrs"}


        Array.Sort(AddRemoveArray)

        For Each cboColumn As String In AddRemoveArray
            ' Blank or whitespace labels are skipped, so unnamed user-defined fields can never be
            ' added to the grid.
            If String.IsNullOrWhiteSpace(cboColumn) = False Then cboAddColumn.Items.Add(cboColumn)
        Next


        ' EngMatType starts in the Remove combo, which means it is visible by default; it can be
        ' moved into the Add combo to hide it.
        Dim RemoveArray() As String = {"EngMatType"}

        For Each cboColumn As String In RemoveArray
            If String.IsNullOrWhiteSpace(cboColumn) = False Then cboRemoveColumn.Items.Add(cboColumn)
        Next
        Array.Sort(RemoveArray)

    End Sub

    Private Sub LoadSummaryTime()

        Dim strSummaryTime As String = ""
        ' Reads the last populate time for the EngMat summary; an empty result means no summary
        ' has been built yet.
        strSummaryTime = SQLData.GetSingleSQLStringValue("SELECT EngMat FROM SummaryTablePopulateTime")

        If Len(strSummaryTime) < 1 Then
            strSummaryTime = "(No summary created yet)"
        Else
            strSummaryTime = "Last Updated:" + strSummaryTime
        End If

        LblSummariseData.Text = strSummaryTime

    End Sub

    ''' <summary>
    ''' Async is used only for the short delay. All the work after the await runs on the UI thread
    ''' and holds it until the procedure returns.
    ''' </summary>
    Private Async Sub btnSummarise_Click(sender As Object, e As EventArgs) Handles btnSummarise.Click

        Dim ToolTipText As String = ""
        Dim userDefinedSeconds As Integer = 0

        '@SystemSetting_SimpleMessageSystemInfo
        ToolTipText = SQLData.GetSingleSQLStringValue("SELECT COALESCE(SystemSettingValue, DefaultValue) FROM SystemSettingValue WHERE SystemSettingID = 75")
        ' Settings 75 and 76 give the tooltip text and how many seconds it stays up; a value of
        ' zero turns the tooltip off.
        userDefinedSeconds = SQLData.GetSingleSQLIntegerValue("SELECT COALESCE(SystemSettingValue, DefaultValue) FROM SystemSettingValue WHERE SystemSettingID = 76")

        If userDefinedSeconds > 0 Then 'If it is 0 then don't show a message
            ' The tooltip sits above the button by one and a half button heights and stays for the
            ' setting in milliseconds. For example, a 30-pixel button and 5 seconds give a y
            ' offset of -45 and 5000 ms.
            ToolTipSummarise.Show(ToolTipText, Me.btnSummarise, 0, -btnSummarise.Height * 1.5, userDefinedSeconds * 1000)
        End If

        ' The await gives the message loop time to paint the tooltip before the blocking reindex
        ' and procedure call begin.
        Await Task.Delay(50)

        Cursor.Current = Cursors.WaitCursor
        ' The database reindex runs before the populate procedure, on the UI thread.
        SQLData.ReIndexDatabase()

        Dim ReturnMessage As String = ""

        Dim DBConnectionStringObject As New DBConnectionString
        Dim connectionString As String = DBConnectionStringObject.DatabaseConnectionString

        Using dbConnectionMain As SqlConnection = New SqlConnection(connectionString)

            Try

                dbConnectionMain.Open()
                Cursor.Current = Cursors.WaitCursor

                Using cmd As New SqlCommand("EXEC sp_EngMat_Run_Populate_Summary_Tables", dbConnectionMain)
                    ' The timeout comes from the connection settings, because the populate
                    ' procedure can outlast the default command timeout.
                    cmd.CommandTimeout = DBConnectionStringObject.Timeout()
                    cmd.CommandType = CommandType.Text
                    ReturnMessage = cmd.ExecuteScalar
                End Using

                ' Only a message longer than one character is checked. A result starting with
                ' "SUCCESS:" counts as success (InStr returns 1), and any other text is shown as
                ' an error.
                If Len(ReturnMessage) > 1 Then
                    If InStr(1, ReturnMessage, "SUCCESS:") = 1 Then
                        'i.e. SUCCESS

                    Else
                        ErrMsgbox.Show("There was a problem Populating the Summary data table" & vbCrLf & ReturnMessage, ReturnMessage)
                        ' Exit Sub skips refreshing the labels, but the Finally still resets the
                        ' cursor. An exception caught below does not exit, so the labels are
                        ' refreshed after it.
                        Exit Sub
                    End If

                End If

            Catch ex As Exception
                ErrMsgbox.Show("There was a problem Populating the Summary data table" & vbCrLf & ex.Message, ex.StackTrace)
            Finally
                Cursor.Current = Cursors.Default
            End Try
        End Using

        ' Refreshes the last-updated text and the points-scheme label, since the procedure may
        ' have changed either of them.
        LoadSummaryTime()
        LoadInformationLabel()
        Cursor.Current = Cursors.Default 'Set the mouse cursor back to default

    End Sub


End Class
