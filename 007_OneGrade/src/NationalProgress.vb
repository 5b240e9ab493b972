''' <summary>
''' Shows the NationalProgress source in a grid, which the constructor configures and then binds.
''' </summary>
Public Class NationalProgress

    Public Sub New()
        InitializeComponent()
        Try
            Dim coldata As New DataSourceColumnSpecification
            ExtendedDataGridView1.DataSource = "NationalProgress"
            ExtendedDataGridView1.ColumnArrayList = coldata.NationalProgressColumnList
            ExtendedDataGridView1.DefaultSortOrder = "AcademicYearID ASC, CohortName ASC, LowerLimit DESC, UpperLimit DESC"
            ExtendedDataGridView1.ParentGridForm = Me
            ExtendedDataGridView1.BorderStyle = BorderStyle.None
            ExtendedDataGridView1.BindGrid()
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub
End Class
