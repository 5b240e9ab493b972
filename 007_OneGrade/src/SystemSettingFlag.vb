''' <summary>
''' Shows the "SystemSettingFlag" data source in a grid. The constructor sets the grid's data
''' source, column list from DataSourceColumnSpecification, ID ascending sort, details form name,
''' parent form and border, then calls BindGrid last.
''' </summary>
Public Class SystemSettingFlag
    Sub New()
        ' This call is required by the designer.
        InitializeComponent()

        Dim dscs As New DataSourceColumnSpecification


        ExtendedDataGridView1.DataSource = "SystemSettingFlag"
        ExtendedDataGridView1.ColumnArrayList = dscs.SystemSettingFlagColumnList
        ExtendedDataGridView1.DefaultSortOrder = "ID ASC"
        ExtendedDataGridView1.DetailsForm = "SystemSettingFlag_Details" 'Form name
        ExtendedDataGridView1.ParentGridForm = Me
        ExtendedDataGridView1.BorderStyle = BorderStyle.None
        ExtendedDataGridView1.BindGrid()
    End Sub

End Class
