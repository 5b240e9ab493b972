''' <summary>
''' Shows the view vEngMatLearningAimBaseGrades_Reference in a borderless grid with no footer,
''' sorted by LearningAimRef ascending, and names EngMatBaseGrades_Details as its details form.
''' After InitializeComponent, the constructor sets the view, its matching column list and the
''' display options, then calls BindGrid last.
''' </summary>
Public Class EngMatBaseGrades

    Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        Dim ColList As New DataSourceColumnSpecification

        Me.ExtendedDataGridView1.DataSource = "vEngMatLearningAimBaseGrades_Reference"
        Me.ExtendedDataGridView1.ColumnArrayList = ColList.vEngMatLearningAimBaseGrades_ReferenceColumnList
        Me.ExtendedDataGridView1.DefaultSortOrder = "LearningAimRef ASC"
        Me.ExtendedDataGridView1.ColorCells = True
        Me.ExtendedDataGridView1.DetailsForm = "EngMatBaseGrades_Details"
        Me.ExtendedDataGridView1.ParentGridForm = Me
        Me.ExtendedDataGridView1.BorderStyle = BorderStyle.None
        Me.ExtendedDataGridView1.ShowFooter = False

        Me.ExtendedDataGridView1.BindGrid()


    End Sub

End Class
