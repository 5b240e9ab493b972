' Shows the import history in a grid. The constructor points ExtendedDataGridView1 at
' vImportHistory, gives it the column list from DataSourceColumnSpecification and newest-first
' ImportDate sorting, then calls BindGrid.
Imports System.Data.SqlClient

Public Class ImportHistory

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.

        Try
            Dim dsCols As DataSourceColumnSpecification = New DataSourceColumnSpecification
            With Me.ExtendedDataGridView1
                .DataSource = "vImportHistory"
                .ColumnArrayList = dsCols.vImportHistoryColumnList
                .DefaultSortOrder = "ImportDate DESC"
                .ParentGridForm = Me
                .BorderStyle = BorderStyle.None
                .BindGrid()
            End With
        Catch ex As Exception
            Call ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

End Class
