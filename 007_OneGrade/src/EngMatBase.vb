''' <summary>
''' Shows the view vEngMatDistinctLearningAimBase in a borderless grid with no footer, sorted by
''' LearningAimRef ascending. The constructor sets the view name, its column list and the display
''' settings first, and calls BindGrid last.
''' </summary>
Public Class EngMatBase

    Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        Dim ColList As New DataSourceColumnSpecification

        Me.ExtendedDataGridView1.DataSource = "vEngMatDistinctLearningAimBase"
        Me.ExtendedDataGridView1.ColumnArrayList = ColList.vEngMatDistinctLearningAimBaseColumnList
        Me.ExtendedDataGridView1.DefaultSortOrder = "LearningAimRef ASC"
        Me.ExtendedDataGridView1.ColorCells = True
        Me.ExtendedDataGridView1.ParentGridForm = Me
        Me.ExtendedDataGridView1.BorderStyle = BorderStyle.None
        Me.ExtendedDataGridView1.ShowFooter = False

        Me.ExtendedDataGridView1.BindGrid()


    End Sub

End Class
