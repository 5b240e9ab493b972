''' <summary>
''' Sets up the form's grid to show rows from "vEngMatKS5Pup" with a given column list, default sort
''' and details form, then binds it.
''' </summary>
Public Class EngMatKS5Pup
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Dim DSCS As New DataSourceColumnSpecification
        ExtendedDataGridView1.DataSource = "vEngMatKS5Pup"
        ExtendedDataGridView1.ColumnArrayList = DSCS.vEngMatKS5PupColumnList

        ' Lists the newest academic year first, then orders by surname, forename and gender.
        ExtendedDataGridView1.DefaultSortOrder = "AcademicYearID DESC, Surname ASC, Forename ASC, Gender ASC"
        ExtendedDataGridView1.ColorCells = True
        ExtendedDataGridView1.DetailsForm = "EngMatKS5Pup_Details"
        ExtendedDataGridView1.ParentGridForm = Me
        ExtendedDataGridView1.BorderStyle = BorderStyle.None
        ExtendedDataGridView1.ShowFooter = True
        ExtendedDataGridView1.ShowFooter = False
        ' Called last, after every setting above has been assigned.
        ExtendedDataGridView1.BindGrid()

    End Sub

End Class
