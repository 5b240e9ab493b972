''' <summary>
''' Sets up a grid over the vL3VAStudent view and binds it as the form is built: it sorts newest
''' academic year first, colours cells, shows a footer and opens L3VAStudent_Details for a row. A
''' checkbox switches between all rows and only rows with an empty StudentRef.
''' </summary>
Public Class L3VAStudent

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        Dim cData As New DataSourceColumnSpecification
        ExtendedDataGridView1.DataSource = "vL3VAStudent"
        ExtendedDataGridView1.ColumnArrayList = cData.vL3VAStudentColumnList
        ExtendedDataGridView1.DefaultSortOrder = "AcademicYearID DESC, Surname ASC, Forenames ASC, Gender ASC, QualificationName ASC, SubjectName ASC"
        ExtendedDataGridView1.ColorCells = True
        ExtendedDataGridView1.DetailsForm = "L3VAStudent_Details"
        ExtendedDataGridView1.ParentGridForm = Me
        ExtendedDataGridView1.BorderStyle = BorderStyle.None
        ExtendedDataGridView1.ShowFooter = True
        ExtendedDataGridView1.BindGrid()

    End Sub

    Private Sub chkShowUnmapped_CheckedChanged(sender As Object, e As EventArgs) Handles chkShowUnmapped.CheckedChanged
        Dim alFilter As New ArrayList

        If chkShowUnmapped.Checked = True Then alFilter.Add("StudentRef = ''")
        ' The old filter is cleared before the new list is applied. Unchecking therefore applies
        ' an empty list and shows every row again, instead of leaving the StudentRef filter in
        ' place.
        ExtendedDataGridView1.ClearFilter()
        ExtendedDataGridView1.DefaultFilter(alFilter)
        ExtendedDataGridView1.ApplyFilter()

    End Sub
End Class
