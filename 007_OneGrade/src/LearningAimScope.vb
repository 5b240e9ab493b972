''' <summary>
''' Binds the vLearningAim_Scope view to the shared grid control once, in the constructor, with its
''' column list, a LearningAimRef sort and no filter; any setup or binding error is shown through
''' ErrMsgBox.
''' </summary>
Public Class LearningAimScope
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        Try

            'DataGrid
            Dim DSCS As New DataSourceColumnSpecification
            ExtendedDataGridView1.DataSource = "vLearningAim_Scope"
            ExtendedDataGridView1.ColumnArrayList = DSCS.vLearningAim_ScopeColumnList
            ExtendedDataGridView1.DefaultSortOrder = "LearningAimRef ASC"
            ExtendedDataGridView1.ParentGridForm = Me
            ExtendedDataGridView1.BorderStyle = BorderStyle.None

            ExtendedDataGridView1.BindGrid()

        Catch ex As Exception
            ErrMsgBox.Show(ex.Message, ex.StackTrace)
        End Try

    End Sub
End Class
