''' <summary>
''' Sets up the form's extended grid to list the AcademicYear data source with its specified
''' columns, sorted by AcademicYearNo, and names AcademicYear_Details as its details form.
''' </summary>
Public Class AcademicYear
    Public Sub New()
        Me.InitializeComponent()

        Dim DataSourceColumnSpecification As New DataSourceColumnSpecification

        With Me.ExtendedDataGridView1
            .DataSource = "AcademicYear"
            .ColumnArrayList = DataSourceColumnSpecification.AcademicYearColumnList
            .DefaultSortOrder = "AcademicYearNo ASC"
            .DetailsForm = "AcademicYear_Details"
            .ParentGridForm = Me
            .BorderStyle = BorderStyle.None
            ' This is called after every property is set, so binding sees the source, columns and
            ' sort order assigned above.
            .BindGrid()
        End With

    End Sub

End Class
