Imports OneGrade
Namespace Global.OneGrade
Public Class OGPErrorLog
    ''' <summary>
    ''' Every grid property is set first and BindGrid is called last, so the grid binds with its
    ''' table, columns and sort already in place.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        Try
            Dim MyDataSourceColumnSpecification As New DataSourceColumnSpecification
            ExtendedDataGridView1.DataSource = "OGP_ErrorLog"
            ExtendedDataGridView1.ColumnArrayList = MyDataSourceColumnSpecification.OGPErrorLogColumnList
            ' Lists the newest errors first.
            ExtendedDataGridView1.DefaultSortOrder = "ErrorWhen DESC"
            ' Given as a string that matches the OGPErrorLog_Details class name.
            ExtendedDataGridView1.DetailsForm = "OGPErrorLog_Details"
            ' The details form reads its selected record from this grid, and moves through the
            ' records with it.
            ExtendedDataGridView1.ParentGridForm = Me
            ExtendedDataGridView1.BorderStyle = BorderStyle.None
            ExtendedDataGridView1.BindGrid()
        Catch ex As Exception
            ' Errors are reported rather than rethrown, so the form is still built.
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub
End Class
End Namespace
