' A form that shows KS5 aim records in four grids. Each grid gets a view name, a matching column
' list from DataSourceColumnSpecification, a sort order and display options before BindGrid is
' called. The constructor binds the main grid first, then loads the three secondary grids. One
' checkbox narrows the main grid to rows with an empty StudentRef, and another switches the fourth
' grid between two views and rebinds it.
Option Strict Off

Public Class KS5AimStudent
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Dim dsc As New DataSourceColumnSpecification
        ' The view name and its column list are set as a pair, using the specification object
        ' created just above.
        ExtendedDataGridView1.DataSource = "vKS5AimStudent"
        ExtendedDataGridView1.ColumnArrayList = dsc.vKS5AimStudentColumnList
        ExtendedDataGridView1.DefaultSortOrder = "AcademicYearID DESC, Surname ASC, Forename ASC, Gender ASC"
        ExtendedDataGridView1.ColorCells = True
        ' Only the main grid names a details form; the three secondary grids leave it unset.
        ExtendedDataGridView1.DetailsForm = "KS5AimStudent_Details"
        ExtendedDataGridView1.ParentGridForm = Me
        ExtendedDataGridView1.BorderStyle = BorderStyle.None
        ExtendedDataGridView1.ShowFooter = True
        ExtendedDataGridView1.BindGrid()
        ' The L2 grid reads chkTCplusL2Other's current state here to choose its first view.
        LoadTechLevelGrid()
        LoadTechCertGrid()
        LoadL2VocOtherGrid()
    End Sub

    Private Sub chkShowUnmapped_CheckedChanged(sender As Object, e As EventArgs) Handles chkShowUnmapped.CheckedChanged
        Dim filters As New ArrayList
        ' When the box is unchecked the list stays empty, so the StudentRef condition is not
        ' passed on.
        If chkShowUnmapped.Checked Then
            filters.Add("StudentRef = ''")
        End If
        ' On every toggle the new list is passed between clearing and applying.
        ExtendedDataGridView1.ClearFilter()
        ExtendedDataGridView1.DefaultFilter(filters)
        ExtendedDataGridView1.ApplyFilter()
    End Sub

    Private Sub LoadTechLevelGrid()
        Dim dsc As New DataSourceColumnSpecification
        ExtendedDataGridViewTL.DataSource = "vKS5Aim_TechLevel"
        ExtendedDataGridViewTL.ColumnArrayList = dsc.vKS5Aim_TechLevelColumnList
        ExtendedDataGridViewTL.DefaultSortOrder = "AcademicYearID DESC, Surname ASC, Forename ASC, Gender ASC"
        ExtendedDataGridViewTL.ColorCells = True
        ExtendedDataGridViewTL.ParentGridForm = Me
        ExtendedDataGridViewTL.BorderStyle = BorderStyle.None
        ExtendedDataGridViewTL.ShowFooter = True
        ExtendedDataGridViewTL.BindGrid()
    End Sub

    Private Sub LoadTechCertGrid()
        Dim dsc As New DataSourceColumnSpecification
        ExtendedDataGridViewTC.DataSource = "vKS5Aim_TechCert"
        ExtendedDataGridViewTC.ColumnArrayList = dsc.vKS5Aim_TechCertColumnList
        ExtendedDataGridViewTC.DefaultSortOrder = "AcademicYearID DESC, Surname ASC, Forename ASC, Gender ASC"
        ExtendedDataGridViewTC.ColorCells = True
        ExtendedDataGridViewTC.ParentGridForm = Me
        ExtendedDataGridViewTC.BorderStyle = BorderStyle.None
        ExtendedDataGridViewTC.ShowFooter = True
        ExtendedDataGridViewTC.BindGrid()
    End Sub

    Private Sub LoadL2VocOtherGrid()
        Dim dsc As New DataSourceColumnSpecification
        ' DataSource and ColumnArrayList switch together, so the columns always match the chosen
        ' view.
        If chkTCplusL2Other.Checked Then
            ExtendedDataGridViewL2Voc.DataSource = "vKS5Aim_TechCert_plus_L2VocOther"
            ExtendedDataGridViewL2Voc.ColumnArrayList = dsc.vKS5Aim_TechCert_plus_L2VocOtherColumnList
        Else
            ExtendedDataGridViewL2Voc.DataSource = "vKS5Aim_L2VocOther"
            ExtendedDataGridViewL2Voc.ColumnArrayList = dsc.vKS5Aim_L2VocOtherColumnList
        End If
        ExtendedDataGridViewL2Voc.DefaultSortOrder = "AcademicYearID DESC, Surname ASC, Forename ASC, Gender ASC"
        ExtendedDataGridViewL2Voc.ColorCells = True
        ExtendedDataGridViewL2Voc.ParentGridForm = Me
        ExtendedDataGridViewL2Voc.BorderStyle = BorderStyle.None
        ExtendedDataGridViewL2Voc.ShowFooter = True
        ExtendedDataGridViewL2Voc.BindGrid()

    End Sub

    ''' <summary>
    ''' Each toggle reruns the whole load, which resets every property and rebinds the grid to the
    ''' chosen view.
    ''' </summary>
    Private Sub chkTCplusL2Other_CheckedChanged(sender As Object, e As EventArgs) Handles chkTCplusL2Other.CheckedChanged
        LoadL2VocOtherGrid()
    End Sub
End Class
