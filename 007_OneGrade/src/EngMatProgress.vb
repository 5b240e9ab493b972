''' <summary>
''' Shows the view vEngMatDistinctLearningAimProgress in a borderless grid with no footer, sorted by
''' AcademicYearID descending and then by LearningAimRef ascending. The grid is set up after
''' InitializeComponent, and BindGrid is called only once every setting is in place.
''' </summary>
Public Class EngMatProgress

    Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        Dim ColList As New DataSourceColumnSpecification

        Me.ExtendedDataGridView1.DataSource = "vEngMatDistinctLearningAimProgress"
        Me.ExtendedDataGridView1.ColumnArrayList = ColList.vEngMatDistinctLearningAimProgressColumnList
        Me.ExtendedDataGridView1.DefaultSortOrder = "AcademicYearID DESC, LearningAimRef ASC"
        Me.ExtendedDataGridView1.ColorCells = True
        Me.ExtendedDataGridView1.ParentGridForm = Me
        Me.ExtendedDataGridView1.BorderStyle = BorderStyle.None
        Me.ExtendedDataGridView1.ShowFooter = False

        Me.ExtendedDataGridView1.BindGrid()

    End Sub

End Class
