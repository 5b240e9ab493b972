''' <summary>
''' Shows the "vSystemSettingValue_WinGUI" data source in a grid with its matching column list, ID
''' ascending sort and the "SystemSettingValue_Details" form name. Every grid setting is assigned in
''' the constructor before BindGrid runs.
''' </summary>
Public Class SystemSettingValue
    Sub New()
        ' This call is required by the designer.
        InitializeComponent()

        Dim dscs As New DataSourceColumnSpecification


        ExtendedDataGridView1.DataSource = "vSystemSettingValue_WinGUI"
        ExtendedDataGridView1.ColumnArrayList = dscs.vSystemSettingValue_WinGUIColumnList
        ExtendedDataGridView1.DefaultSortOrder = "ID ASC"
        ExtendedDataGridView1.DetailsForm = "SystemSettingValue_Details" 'Form name
        ExtendedDataGridView1.ParentGridForm = Me
        ExtendedDataGridView1.BorderStyle = BorderStyle.None
        ExtendedDataGridView1.BindGrid()
    End Sub

End Class
