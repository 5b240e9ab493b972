''' <summary>
''' Lists cohorts only: no details form is set and the form has no New or Delete buttons.
''' </summary>
Public Class Cohort

    Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Try
            Dim DSC As New DataSourceColumnSpecification

            With Me.ExtendedDataGridView1
                .DataSource = "CohortLookup"
                .ColumnArrayList = DSC.CohortLookupColumnList
                .DefaultSortOrder = "CohortCode ASC"
                .ParentGridForm = Me
                .BorderStyle = BorderStyle.None
                .BindGrid()
            End With
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

End Class
