''' <summary>
''' Shows vCA_QualType_Grade_Reference rows in a grid, using CAQualTypeGrade_Details as the details
''' form.
''' </summary>
Public Class CAQualTypeGrade
    Public Sub New()
        InitializeComponent()
        Try
            Dim ds As New DataSourceColumnSpecification

            ExtendedDataGridView1.DataSource = "vCA_QualType_Grade_Reference"
            ExtendedDataGridView1.ColumnArrayList = ds.vCA_QualType_Grade_ReferenceColumnList
            ' Two-key sort: rows that share a QualTypeCode are ordered by GradeNo, so grades 1, 2
            ' and 3 of one type sit together.
            ExtendedDataGridView1.DefaultSortOrder = "QualTypeCode ASC, GradeNo ASC"

            ExtendedDataGridView1.DetailsForm = "CAQualTypeGrade_Details"

            ExtendedDataGridView1.ParentGridForm = Me
            ExtendedDataGridView1.BorderStyle = BorderStyle.None

            ExtendedDataGridView1.BindGrid()

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)

        End Try


    End Sub
End Class
