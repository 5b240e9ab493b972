''' <summary>
''' Shows the vLearningAim_CA_National source in a grid, with the constructor setting the source,
''' columns, newest-year-first sort and parent form before binding it.
''' </summary>
Public Class CANational
    Public Sub New()
        InitializeComponent()
        Try
            Dim coldata As New DataSourceColumnSpecification
            ExtendedDataGridView1.DataSource = "vLearningAim_CA_National"
            ExtendedDataGridView1.ColumnArrayList = coldata.vLearningAim_CA_NationalColumnList
            ExtendedDataGridView1.DefaultSortOrder = "AcademicYearID DESC, CA_QualificationCode ASC"
            ExtendedDataGridView1.ParentGridForm = Me
            ExtendedDataGridView1.BorderStyle = BorderStyle.None
            ' Binding comes last, so it runs with every setting above already in place.
            ExtendedDataGridView1.BindGrid()
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub
End Class
