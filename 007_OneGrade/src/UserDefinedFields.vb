Public Class UserDefinedFields
    Public Sub New
        ' This call is required by the designer.
        InitializeComponent()

        Dim dscs As New DataSourceColumnSpecification

        ' Add any initialization after the InitializeComponent() call.

        With Me.ExtendedDataGridView1
            .DataSource = "UserDefinedFields"
            .ColumnArrayList = dscs.UserDefinedFieldsColumnList
            ' Rows list by ID, lowest first.
            .DefaultSortOrder = "ID ASC"
            .DetailsForm = "UserDefinedFields_Details"
            .ParentGridForm = Me
            ' Replaces the FixedSingle border set in the designer.
            .BorderStyle = BorderStyle.None
            .BindGrid()
        End With
    End Sub
End Class
