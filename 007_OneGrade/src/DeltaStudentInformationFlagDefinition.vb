Public Class DeltaStudentInformationFlagDefinition
    Public Property FormMode As Integer
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Try
            Dim dgwSpecifyColumnsNeeded = New DataSourceColumnSpecification
            'Set data source and bind grid
            ExtendedDataGridView1.DataSource = "Delta_Student_InformationFlag_Definition"
            ExtendedDataGridView1.ColumnArrayList = dgwSpecifyColumnsNeeded.DeltaStudentInformationFlagDefinitionColumnList
            ' Flag definitions are listed by identifier.
            ExtendedDataGridView1.DefaultSortOrder = "ID ASC"
            ExtendedDataGridView1.DetailsForm = "DeltaStudentInformationFlagDefinition_Details"
            ExtendedDataGridView1.ParentGridForm = Me
            ' Replaces the designer's FixedSingle border.
            ExtendedDataGridView1.BorderStyle = BorderStyle.None
            ExtendedDataGridView1.BindGrid()

        Catch ex As Exception
            ' The error is shown and swallowed, so the window still opens even when the grid fails
            ' to bind.
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try

    End Sub
End Class
