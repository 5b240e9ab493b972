''' <summary>
''' Shows vQualificationLookup rows in a grid, using Qualification_Details as the details form.
''' </summary>
Public Class Qualification
    Public Sub New()
        InitializeComponent()
        Try
            Dim dsci As New DataSourceColumnSpecification

            ExtendedDataGridView1.DataSource = "vQualificationLookup"
            ExtendedDataGridView1.ColumnArrayList = dsci.vQualificationLookupColumnList

            ' Highest AcademicYearID first, then descriptions alphabetically within each year, so
            ' every year 2 row comes before any year 1 row whatever its description.
            ExtendedDataGridView1.DefaultSortOrder = "AcademicYearID DESC, QualificationDescription ASC"

            ExtendedDataGridView1.DetailsForm = "Qualification_Details"
            ExtendedDataGridView1.ParentGridForm = Me

            ExtendedDataGridView1.BorderStyle = BorderStyle.None

            ExtendedDataGridView1.BindGrid()

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)

        End Try

    End Sub


End Class
