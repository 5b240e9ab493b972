Imports System.Data.OleDb

''' <summary>
''' Lists subjects from the SubjectLookup view sorted by SubjectCode; unlike the grading scheme
''' screen, no details form is set.
''' </summary>
Public Class Subject

    Public Sub New()


        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Try
            Dim DSC As New DataSourceColumnSpecification
            'NOTE: Can't use ExtendedDataGridView1.DataBindGrid since the Subject table is not being used but rather a lookup view
            ExtendedDataGridView1.DataSource = "SubjectLookup"
            ExtendedDataGridView1.ColumnArrayList = DSC.SubjectLookupColumnList
            ExtendedDataGridView1.DefaultSortOrder = "SubjectCode ASC"
            ExtendedDataGridView1.ParentGridForm = Me
            ExtendedDataGridView1.BorderStyle = BorderStyle.None
            ' Bound last, once source, columns and sort order are all in place.
            ExtendedDataGridView1.BindGrid()
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub
End Class
