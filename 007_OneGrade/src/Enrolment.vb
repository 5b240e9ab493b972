' Shows enrolments in an extended data grid, narrowed to the academic year chosen in a combo box,
' with optional filters for unmapped rows and invalid grades. The constructor fills the year combo
' and selects the current year, reads the user-defined field labels from the database, and then
' binds the grid. The labels set both the replacement header text and the list of hidden columns,
' so they must be loaded before any bind. Changing the year rebuilds the grid and reapplies the
' checkbox filters. The synchronise button runs a chain of mapping procedures and then refreshes
' the grid.
Option Explicit On
Option Strict On
Imports System.Data.SqlClient

Public Class Enrolment

    'User defined field names (e.g. Group 1)are initialised from the live database rather than XML file
    Private UDFString1 As String
    Private UDFString2 As String
    Private UDFString3 As String
    Private UDFString4 As String
    Private UDFNumber As String
    Private UDFString5 As String
    Private UDFString6 As String
    Private UDFString7 As String
    Private UDFString8 As String
    Private UDFNumber2 As String
    Private UDFDate As String

    Public Sub New()
        InitializeComponent()

        ' The wait cursor stays on for all three loading steps and is reset in Finally, even if
        ' one of them throws.
        Cursor.Current = Cursors.WaitCursor

        Try
            ' The order matters: LoadGrid reads the combo's SelectedValue and the UDF labels, so
            ' both must be set first. An exception in any step skips the steps after it.
            Call Load_cboAcademicYearID()
            Call GetUDFs()
            Call LoadGrid()
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)

        Finally
            Cursor.Current = Cursors.Default
        End Try

    End Sub

    Private Sub LoadGrid()
        Try
            Dim strSQLAcademicYearID As String = ""

            ' With no selection, for example when the connection check failed and the combo was
            ' never filled, the where clause stays empty and every year is shown.
            If IsNothing(cboAcademicYearID.SelectedValue) Then
                strSQLAcademicYearID = ""
            Else
                ' The value is quoted as a string literal, so a selected value X gives the clause
                ' " AcademicYearID = 'X'".
                strSQLAcademicYearID = "'" & cboAcademicYearID.SelectedValue.ToString & "'"
            End If

            Dim objcoldefs As New DataSourceColumnSpecification
            With ExtendedDataGridView1
                .DataSource = "vEnrolment"
                .ColumnArrayList = objcoldefs.vEnrolmentColumnList

                ' Built from the current UDF labels, so the headers show the database names rather
                ' than the system column names.
                .ReplacementHeaderTextColumnArrayList = ColumnHeaderReplacementTextArrayList()
                .DetailsForm = "Enrolment_Details"
                'DetailsForm only inserts the icon, Details is also required for detail form to re-direct after update
                If Len(strSQLAcademicYearID) = 0 Then
                    .WhereClause = ""
                Else
                    .WhereClause = " AcademicYearID = " & strSQLAcademicYearID
                End If

                .ParentGridForm = Me
                .BorderStyle = BorderStyle.None
                ' Computed from the UDF labels and the Ofqual checkbox; chkOfqual_CheckedChanged
                ' recomputes it without reloading the year.
                .ColumnsToHide = FieldsToHide()


                .DefaultSortOrder = "AcademicYearID DESC, Surname ASC, Forenames ASC, StudentRef ASC, LearningAimRefTitle ASC"

                .ColorCells = True
                .ShowbtnFilter()
                .RetainFilterFields = True

                .DataViewName = "vEnrolmentColumnList"
                ' All the properties above are set before BindGrid, which binds the grid with
                ' them.
                .BindGrid()
            End With

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Re-reads the grid's data using the settings already in place; the synchronise button calls
    ''' it after the mapping procedures.
    ''' </summary>
    Public Sub GridRefresh()
        ExtendedDataGridView1.RefreshGrid()
    End Sub

    ''' <summary>
    ''' The grid is rebuilt for the new year and the checkbox criteria are then applied again to the
    ''' newly bound grid. Exceptions here are caught, and the cursor is still reset.
    ''' </summary>
    Private Sub cboAcademicYearID_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles cboAcademicYearID.SelectionChangeCommitted
        Try
            Cursor.Current = Cursors.WaitCursor

            Call LoadGrid()
            Call ApplyCheckboxFilter()
        Catch ex As Exception

        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    Private Sub chkShowUnmapped_CheckedChanged(sender As Object, e As EventArgs) Handles chkShowUnmapped.CheckedChanged
        Call ApplyCheckboxFilter()
    End Sub

    Private Sub ChkShowInvalidGrades_CheckedChanged(sender As Object, e As EventArgs) Handles ChkShowInvalidGrades.CheckedChanged
        Call ApplyCheckboxFilter()
    End Sub

    ''' <summary>
    ''' Collects criteria from the two checkboxes: one checked gives one or two entries, both
    ''' checked gives three. The old filter is cleared before the new criteria are set and applied,
    ''' so unticking both leaves the grid unfiltered.
    ''' </summary>
    Private Sub ApplyCheckboxFilter()
        Try
            Cursor.Current = Cursors.WaitCursor

            Dim strCriteriaArrayList As New ArrayList

            If chkShowUnmapped.Checked Then
                ' A row counts as unmapped when these mapping columns hold an empty string.
                strCriteriaArrayList.Add("WholeQualID = ''")
                strCriteriaArrayList.Add("CA_LearningAimRef = ''")
            End If

            If ChkShowInvalidGrades.Checked Then
                strCriteriaArrayList.Add("LookupGrade = 'Invalid'")
            End If

            ExtendedDataGridView1.ClearFilter()
            ExtendedDataGridView1.DefaultFilter(strCriteriaArrayList)
            ExtendedDataGridView1.ApplyFilter()
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        Finally
            Cursor.Current = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' Fills the year combo from visible AcademicYear rows ordered by [Order]. If ConnectionOK is
    ''' false, nothing is loaded and no message is shown.
    ''' </summary>
    Private Sub Load_cboAcademicYearID()
        Dim cls As New DBConnectionString
        Dim strConnection = cls.DatabaseConnectionString

        If cls.ConnectionOK Then
            Try
                Dim strSQL As String = _
                    "SELECT AcademicYearID FROM AcademicYear" & _
                    " WHERE Visible = 1" & _
                    " ORDER BY [Order] "

                Dim DefaultAcademicYear As String
                'Fill field with values from SQL query
                Using sqlCon As New SqlConnection(strConnection)
                    sqlCon.Open()
                    Using sqlCmd As New SqlCommand(strSQL, sqlCon)
                        ' The reader is read into a DataTable so the combo can bind to it after
                        ' the connection closes. Value and display use the same column, so the
                        ' shown text is the value put into the grid filter.
                        Dim dr As SqlDataReader = sqlCmd.ExecuteReader()
                        Dim dt As New DataTable()
                        dt.Load(dr)
                        cboAcademicYearID.ValueMember = "AcademicYearID"
                        cboAcademicYearID.DisplayMember = "AcademicYearID"
                        cboAcademicYearID.DataSource = dt
                    End Using
                End Using

                'retrieve current ac year
                DefaultAcademicYear = SQLData.GetSingleSQLStringValue("SELECT dbo.GetAcademicYearFromDate(GetDate())")

                'select current AcademicYearID
                If Not String.IsNullOrWhiteSpace(DefaultAcademicYear) Then
                    ' The current year comes from a database function applied to today's date. It
                    ' is applied only when non-blank; otherwise the combo keeps the selection it
                    ' got from binding.
                    cboAcademicYearID.SelectedValue = DefaultAcademicYear
                End If
            Catch ex As Exception
                ErrMsgbox.Show("There was a problem connecting to the SQL Server Database." & vbCrLf &
                                ex.Message,
                                ex.StackTrace)
            Finally

            End Try
        End If

    End Sub

    ''' <summary>
    ''' Runs one query per user-defined column against UserDefinedFields for the Enrolment table,
    ''' giving eleven labels in all.
    ''' </summary>
    Private Sub GetUDFs()

        UDFString1 = SQLData.GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName FROM UserDefinedFields WHERE TableName = 'Enrolment' AND SystemName = 'UserDefinedString1'")
        UDFString2 = SQLData.GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName FROM UserDefinedFields WHERE TableName = 'Enrolment' AND SystemName = 'UserDefinedString2'")
        UDFString3 = SQLData.GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName FROM UserDefinedFields WHERE TableName = 'Enrolment' AND SystemName = 'UserDefinedString3'")
        UDFString4 = SQLData.GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName FROM UserDefinedFields WHERE TableName = 'Enrolment' AND SystemName = 'UserDefinedString4'")
        UDFNumber = SQLData.GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName FROM UserDefinedFields WHERE TableName = 'Enrolment' AND SystemName = 'UserDefinedNumber'")
        UDFDate = SQLData.GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName FROM UserDefinedFields WHERE TableName = 'Enrolment' AND SystemName = 'UserDefinedDate'")

        UDFString5 = SQLData.GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName FROM UserDefinedFields WHERE TableName = 'Enrolment' AND SystemName = 'UserDefinedString5'")
        UDFString6 = SQLData.GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName FROM UserDefinedFields WHERE TableName = 'Enrolment' AND SystemName = 'UserDefinedString6'")
        UDFString7 = SQLData.GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName FROM UserDefinedFields WHERE TableName = 'Enrolment' AND SystemName = 'UserDefinedString7'")
        UDFString8 = SQLData.GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName FROM UserDefinedFields WHERE TableName = 'Enrolment' AND SystemName = 'UserDefinedString8'")
        UDFNumber2 = SQLData.GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName FROM UserDefinedFields WHERE TableName = 'Enrolment' AND SystemName = 'UserDefinedNumber2'")

    End Sub

    ''' <summary>
    ''' Returns eleven two-item lists, each holding a system column name and its label. For example,
    ''' a label "Group 1" stored for UserDefinedString1 gives the pair ("UserDefinedString1", "Group
    ''' 1").
    ''' </summary>
    Private Function ColumnHeaderReplacementTextArrayList() As List(Of List(Of String))
        Dim objColumnHeaderReplacementText As New List(Of List(Of String)) From {New List(Of String),
                                                                                 New List(Of String),
                                                                                 New List(Of String),
                                                                                 New List(Of String),
                                                                                 New List(Of String),
                                                                                 New List(Of String),
                                                                                 New List(Of String),
                                                                                 New List(Of String),
                                                                                 New List(Of String),
                                                                                 New List(Of String),
                                                                                 New List(Of String)}

        objColumnHeaderReplacementText(0).Add("UserDefinedString1")
        objColumnHeaderReplacementText(0).Add(UDFString1)
        objColumnHeaderReplacementText(1).Add("UserDefinedString2")
        objColumnHeaderReplacementText(1).Add(UDFString2)
        objColumnHeaderReplacementText(2).Add("UserDefinedString3")
        objColumnHeaderReplacementText(2).Add(UDFString3)
        objColumnHeaderReplacementText(3).Add("UserDefinedString4")
        objColumnHeaderReplacementText(3).Add(UDFString4)
        objColumnHeaderReplacementText(4).Add("UserDefinedNumber")
        objColumnHeaderReplacementText(4).Add(UDFNumber)
        objColumnHeaderReplacementText(5).Add("UserDefinedDate")
        objColumnHeaderReplacementText(5).Add(UDFDate)
        objColumnHeaderReplacementText(6).Add("UserDefinedString5")
        objColumnHeaderReplacementText(6).Add(UDFString5)
        objColumnHeaderReplacementText(7).Add("UserDefinedString6")
        objColumnHeaderReplacementText(7).Add(UDFString6)
        objColumnHeaderReplacementText(8).Add("UserDefinedString7")
        objColumnHeaderReplacementText(8).Add(UDFString7)
        objColumnHeaderReplacementText(9).Add("UserDefinedString8")
        objColumnHeaderReplacementText(9).Add(UDFString8)
        objColumnHeaderReplacementText(10).Add("UserDefinedNumber2")
        objColumnHeaderReplacementText(10).Add(UDFNumber2)

        Return objColumnHeaderReplacementText
    End Function

    ''' <summary>
    ''' Starts empty and appends the system name of each user-defined column whose label is empty,
    ''' then the three Ofqual columns when chkOfqual is unticked. For example, with only UDFString1
    ''' labelled and the box unticked, the result holds 10 + 3 = 13 names.
    ''' </summary>
    Private Function FieldsToHide() As String()
        Dim strReturnArray As String() = {}

        If Len(UDFString1) = 0 Then strReturnArray = strReturnArray.Concat({"UserDefinedString1"}).ToArray()
        If Len(UDFString2) = 0 Then strReturnArray = strReturnArray.Concat({"UserDefinedString2"}).ToArray()
        If Len(UDFString3) = 0 Then strReturnArray = strReturnArray.Concat({"UserDefinedString3"}).ToArray()
        If Len(UDFString4) = 0 Then strReturnArray = strReturnArray.Concat({"UserDefinedString4"}).ToArray()
        If Len(UDFNumber) = 0 Then strReturnArray = strReturnArray.Concat({"UserDefinedNumber"}).ToArray()
        If Len(UDFDate) = 0 Then strReturnArray = strReturnArray.Concat({"UserDefinedDate"}).ToArray()
        If Len(UDFString5) = 0 Then strReturnArray = strReturnArray.Concat({"UserDefinedString5"}).ToArray()
        If Len(UDFString6) = 0 Then strReturnArray = strReturnArray.Concat({"UserDefinedString6"}).ToArray()
        If Len(UDFString7) = 0 Then strReturnArray = strReturnArray.Concat({"UserDefinedString7"}).ToArray()
        If Len(UDFString8) = 0 Then strReturnArray = strReturnArray.Concat({"UserDefinedString8"}).ToArray()
        If Len(UDFNumber2) = 0 Then strReturnArray = strReturnArray.Concat({"UserDefinedNumber2"}).ToArray()

        Dim OfqualColunms As String() = {"OfqualGradingScale", "OfqualGLH", "OfqualSize"}
        If Not chkOfqual.Checked Then
            For Each strCol In OfqualColunms
                strReturnArray = strReturnArray.Concat({strCol}).ToArray()
            Next
        End If

        Return strReturnArray
    End Function

    ''' <summary>
    ''' The steps run in a fixed order, each only while every earlier one returned an empty
    ''' message; a message stops the chain and is shown. The grid refreshes in every case.
    ''' </summary>
    Private Sub btnSynchroniseMappings_Click(sender As Object, e As EventArgs) Handles btnSynchroniseMappings.Click

        Try
            Cursor.Current = Cursors.WaitCursor

            ' Each EnrolmentMapping call returns a message string, and an empty string means the
            ' step succeeded.
            Dim strErrMsg As String = ""

            strErrMsg = _
                EnrolmentMapping.Run_sp_Run_MapEnrolmentwithQualID_forallAcYrs()

            If Len(strErrMsg) = 0 Then
                strErrMsg = _
                    EnrolmentMapping.Run_sp_Run_MapEnrolmentwithGrade_forallAcYrs()
            End If

            If Len(strErrMsg) = 0 Then
                strErrMsg = EnrolmentMapping.Run_sp_Run_MapEnrolmentwithCA_LearningAim_forallAcYrs()
            End If

            If Len(strErrMsg) = 0 Then
                strErrMsg = EnrolmentMapping.Run_sp_Run_MapEnrolmentwithGradeCA_forallAcYrs()
            End If

            If Len(strErrMsg) = 0 Then
                strErrMsg = EnrolmentMapping.Run_sp_PopulateEnrolment_VAScope()
            End If

            ' The same message is passed as both the text and the details argument.
            If Len(strErrMsg) <> 0 Then ErrMsgbox.Show(strErrMsg, strErrMsg)


            ' Runs after the chain, whether it stopped on a message or finished, so any mappings
            ' already written are shown.
            Call GridRefresh()

        Catch ex As Exception
            ' An exception thrown by a mapping step jumps here and skips GridRefresh.
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        Finally
            Cursor.Current = Cursors.Default
        End Try

    End Sub

    Private Sub ImgOfqualInformation_Click(sender As Object, e As EventArgs) Handles ImgOfqualInformation.Click
        Try
            ' Explains where the three Ofqual columns come from, including the fallback to MaxGLH
            ' when GLH is missing.
            MsgBox("Grading Scale, GLH (where GLH is not supplied, MaxGLH is used) and Size taken from Ofqual published information.", MsgBoxStyle.Information, GlobalVariables.ApplicationName)
        Catch ex As Exception
            ErrMsgbox.Show("There was a problem opening the Information message." & vbCrLf & ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Only the hidden-column list changes, so the grid is re-bound with its existing where clause
    ''' and the year filter is kept. The checkbox criteria are then applied again after the bind.
    ''' </summary>
    Private Sub chkOfqual_CheckedChanged(sender As Object, e As EventArgs) Handles chkOfqual.CheckedChanged
        Try
            Cursor.Current = Cursors.WaitCursor

            ExtendedDataGridView1.ColumnsToHide = FieldsToHide()
            ExtendedDataGridView1.BindGrid()
            Call ApplyCheckboxFilter()
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub

End Class
