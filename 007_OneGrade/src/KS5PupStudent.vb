' Shows the vKS5Pup view in a sortable, colour-coded grid that opens KS5PupStudent_Details for a
' row, and lets the user restrict it to rows with a blank StudentRef.
Imports System.Data.SqlClient
Imports System.Data.OleDb

Public Class KS5PupStudent

    Sub New()
        InitializeComponent()

        Dim dscSpecs As DataSourceColumnSpecification = New DataSourceColumnSpecification

        Me.ExtendedDataGridView1.DataSource = "vKS5Pup"
        Me.ExtendedDataGridView1.ColumnArrayList = dscSpecs.vKS5PupColumnList
        ' Puts the newest academic year first, then orders pupils by name within each year.
        Me.ExtendedDataGridView1.DefaultSortOrder = "AcademicYearID DESC, Surname ASC, Forename ASC, Gender ASC"
        Me.ExtendedDataGridView1.ColorCells = True
        Me.ExtendedDataGridView1.DetailsForm = "KS5PupStudent_Details"
        Me.ExtendedDataGridView1.ParentGridForm = Me
        Me.ExtendedDataGridView1.BorderStyle = BorderStyle.None
        Me.ExtendedDataGridView1.ShowFooter = False
        ' Binding comes last, after the source, columns and sort order are set.
        Me.ExtendedDataGridView1.BindGrid()

    End Sub

    Private Sub chkShowUnmapped_CheckedChanged(sender As Object, e As EventArgs) Handles chkShowUnmapped.CheckedChanged

        Dim arlWFilters As New ArrayList

        ' When unchecked, the list stays empty, so an empty default filter is passed.
        If chkShowUnmapped.Checked Then
            arlWFilters.Add("StudentRef = ''")
        End If

        ' The old filter is cleared before the new default is set and applied.
        ExtendedDataGridView1.ClearFilter()
        ExtendedDataGridView1.DefaultFilter(arlWFilters)
        ExtendedDataGridView1.ApplyFilter()

    End Sub

End Class
