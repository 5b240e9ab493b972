''' <summary>
''' Shows English and maths entry learning aims grouped by qualification and grade in a configured
''' grid. The constructor binds the grid, then sets an information label from a system setting flag.
''' The invalid-grades checkbox rebuilds the grid's where clause and rebinds through
''' ApplyCheckboxFilter.
''' </summary>
Public Class EngMatStudentQOEByQualandGrade

    Private UDFString1 As String
    Private UDFString2 As String
    Private UDFString3 As String
    Private UDFString4 As String
    Private UDFNumber As String
    Private UDFDate As String

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        Try
            Dim dataSourceColumnSpecificationList As New DataSourceColumnSpecification
            ExtendedDataGridView1.DataSource = "vEngMatStudentEntryLearningAimByQualandGrade"
            ExtendedDataGridView1.ColumnArrayList = dataSourceColumnSpecificationList.vEngMatStudentEntryLearningAimByQualandGradeColumnList
            ExtendedDataGridView1.DetailsForm = "EngMatStudentQOEByQualandGrade_Details"
            ExtendedDataGridView1.ParentGridForm = Me
            ExtendedDataGridView1.BorderStyle = BorderStyle.None

            ' Most recent academic year first, then by qualification title and grade.
            ExtendedDataGridView1.DefaultSortOrder = "AcademicYearID DESC, Title ASC, Grade ASC"

            ExtendedDataGridView1.ColorCells = True
            ExtendedDataGridView1.BindGrid()

            ' Runs after BindGrid, so a label failure cannot stop the grid from loading.
            LoadInformationLabel()

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try

    End Sub

    Public Sub GridRefresh()
        ExtendedDataGridView1.RefreshGrid()
    End Sub

    Private Sub LoadInformationLabel()
        '-------------------------------------------- Build Details Label --------------------------------------------------
        Try
            ' The flag's string value is implicitly converted to Boolean. If the query or the
            ' conversion throws, the empty Catch leaves the label text unchanged.
            Dim ReturnVal As Boolean = SQLData.GetSingleSQLStringValue("SELECT [Value] FROM SystemSettingFlag WHERE [ID] = 22")
            If ReturnVal = True Then
                lblSystemSetting_PointsInfo.Text = "The Summary is using the new English/Maths Points scheme from 19/20 onwards (System Setting)"
            Else
                lblSystemSetting_PointsInfo.Text = "The Summary is using the old English/Maths Points scheme prior to 19/20 (System Setting)"
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub ChkShowInvalidGrades_CheckedChanged(sender As Object, e As EventArgs) Handles ChkShowInvalidGrades.CheckedChanged
        ApplyCheckboxFilter()
    End Sub

    ''' <summary>
    ''' Starting from "1=1" lets the optional condition be appended with AND regardless of whether
    ''' it is present. When the box is unchecked, the clause stays "1=1", which shows every row.
    ''' </summary>
    Private Sub ApplyCheckboxFilter()
        Try
            Dim WhereClause As String = "1=1"

            If ChkShowInvalidGrades.Checked = True Then
                WhereClause = WhereClause & " AND ValidGrade = 'Red'"
            Else
                WhereClause = WhereClause & ""
            End If

            ' The clause is set before ClearFilter and BindGrid so the rebinding picks it up.
            ExtendedDataGridView1.WhereClause = WhereClause
            ExtendedDataGridView1.ClearFilter()
            ExtendedDataGridView1.BindGrid()
            ExtendedDataGridView1.RefreshGrid()

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub
End Class
