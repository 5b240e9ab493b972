Public Class DeltaAcYrWeek1StartDate
    Public Property FormMode As Integer
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        Try
            Dim dgwSpecifyColumnsNeeded = New DataSourceColumnSpecification
            'Set data source and bind grid
            ExtendedDataGridView1.DataSource = "Delta_AcYrWeek1StartDate"
            ExtendedDataGridView1.ColumnArrayList = dgwSpecifyColumnsNeeded.DeltaAcYrWeek1StartDateColumnList
            ' Lists the newest week-one start date first.
            ExtendedDataGridView1.DefaultSortOrder = "StartDate DESC"
            ExtendedDataGridView1.DetailsForm = "DeltaAcYrWeek1StartDate_Details"
            ExtendedDataGridView1.ParentGridForm = Me
            ExtendedDataGridView1.BorderStyle = BorderStyle.None
            ExtendedDataGridView1.BindGrid()

        Catch ex As Exception
            ' Errors are shown but not rethrown, so this window still opens even if setup or
            ' binding fails.
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try

    End Sub

End Class
