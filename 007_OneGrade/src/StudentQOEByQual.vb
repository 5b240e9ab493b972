''' <summary>
''' Shows the vStudentQOEByQual view in a grid sorted by newest academic year and then by descending
''' student count, set up once in the constructor with no year restriction. A checkbox handler
''' rebuilds the filter list each time, adding the missing aim type title or grade condition only
''' when checked, then clears, sets and applies it so unchecking restores all rows.
''' </summary>
Public Class StudentQOEByQual
    Sub New()
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Try
            Cursor.Current = Cursors.WaitCursor
            Dim dscs As New DataSourceColumnSpecification
            With ExtendedDataGridView1
                .DataSource = "vStudentQOEByQual"
                .ColumnArrayList = dscs.vStudentQOEByQualColumnList
                .DefaultSortOrder = "AcademicYearID DESC, CountOfStudents DESC"
                .DetailsForm = "StudentQOEByQual_Details"
                .ParentGridForm = Me
                .BorderStyle = BorderStyle.None
                .BindGrid()
            End With
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    Private Sub chkShowUnmapped_CheckedChanged(sender As Object, e As EventArgs) Handles chkShowUnmapped.CheckedChanged
        Dim filterarray As New ArrayList

        If chkShowUnmapped.Checked Then filterarray.Add("(EntryLearningAimTypeTitle = '' OR Grade = '')")

        ExtendedDataGridView1.ClearFilter()
        ExtendedDataGridView1.DefaultFilter(filterarray)
        ExtendedDataGridView1.ApplyFilter()
    End Sub
End Class
