''' <summary>
''' Sets up the grid to show the qualification code and grade lookup, sorted by QualNo then GradeNo,
''' with a details form, then binds it.
''' </summary>
Public Class QualificationCodeGrade

    Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Try
            Dim dsca As DataSourceColumnSpecification = New DataSourceColumnSpecification()
            ExtendedDataGridView1.DataSource = "vQualificationCodeGradeLookup"
            ExtendedDataGridView1.ColumnArrayList = dsca.vQualificationCodeGradeLookupColumnList
            ExtendedDataGridView1.DefaultSortOrder = "QualNo ASC, GradeNo ASC"
            ExtendedDataGridView1.DetailsForm = "QualificationCodeGrade_Details"
            ExtendedDataGridView1.ParentGridForm = Me
            ExtendedDataGridView1.BorderStyle = BorderStyle.None
            ' Binding runs after every setting is in place, and any failure goes to an error box
            ' instead of leaving the constructor.
            ExtendedDataGridView1.BindGrid()
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try

    End Sub

End Class
