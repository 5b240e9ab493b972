''' <summary>
''' Shows the view vEngMatLearningAimProgressGrades_Reference in a borderless grid with no footer,
''' and names EngMatProgressGrades_Details as its details form. Unlike EngMatProgress, it sorts only
''' by LearningAimRef ascending, with no ordering by year. BindGrid is called after all the settings
''' are made.
''' </summary>
Public Class EngMatProgressGrades

    Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        Dim ColList As New DataSourceColumnSpecification

        Me.ExtendedDataGridView1.DataSource = "vEngMatLearningAimProgressGrades_Reference"
        Me.ExtendedDataGridView1.ColumnArrayList = ColList.vEngMatLearningAimProgressGrades_ReferenceColumnList
        Me.ExtendedDataGridView1.DefaultSortOrder = "LearningAimRef ASC"
        Me.ExtendedDataGridView1.ColorCells = True
        Me.ExtendedDataGridView1.DetailsForm = "EngMatProgressGrades_Details"
        Me.ExtendedDataGridView1.ParentGridForm = Me
        Me.ExtendedDataGridView1.BorderStyle = BorderStyle.None
        Me.ExtendedDataGridView1.ShowFooter = False

        Me.ExtendedDataGridView1.BindGrid()

     
    End Sub

End Class
