''' <summary>
''' Sets up a form whose grid lists attendance and punctuality per course from a database view,
''' sorted by newest academic year, then surname, forenames and course code; any setup error is
''' shown in an error box.
''' </summary>
Public Class StudentAttendanceByCourse
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        Try
            Dim dcs As New DataSourceColumnSpecification
            ExtendedDataGridView1.DataSource = "vILP_AttendancePunctualityByCourseCode"
            ExtendedDataGridView1.ColumnArrayList = dcs.ILP_AttendancePunctualityByCourseColumnList
            ExtendedDataGridView1.DefaultSortOrder = "AcademicYearID DESC, Surname, Forenames, CourseCode"
            ExtendedDataGridView1.ParentGridForm = Me
            ExtendedDataGridView1.BorderStyle = BorderStyle.None
            ExtendedDataGridView1.BindGrid()
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        Finally
        End Try

    End Sub

End Class
