''' <summary>
''' Shows vLearningAimReferenceData in a grid, highest LearningAimRef first, with a wait cursor
''' shown during setup.
''' </summary>
Public Class LearningAim

    Public Sub New()
        InitializeComponent()
        setcursor()
        Try
            Dim dsci As New DataSourceColumnSpecification

            ExtendedDataGridView1.DataSource = "vLearningAimReferenceData"
            ExtendedDataGridView1.ColumnArrayList = dsci.vLearningAimReferenceDataColumnList
            ExtendedDataGridView1.DefaultSortOrder = "LearningAimRef DESC"

            ExtendedDataGridView1.DetailsForm = "LearningAim_Details"
            ExtendedDataGridView1.ParentGridForm = Me

            ExtendedDataGridView1.BorderStyle = BorderStyle.None

            ExtendedDataGridView1.BindGrid()

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        Finally
            ' Runs on success or failure, undoing the wait cursor set by setcursor.
            Cursor.Current = Cursors.Default
        End Try

    End Sub
    ''' <summary>
    ''' The cursor change runs before the first Await, so it takes effect before the constructor
    ''' continues.
    ''' </summary>
    Async Sub setcursor()

        Cursor.Current = Cursors.WaitCursor
        Await Task.Delay(50)

    End Sub
End Class
