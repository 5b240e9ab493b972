''' <summary>
''' Shows QualificationCodeLookup rows in a grid in ascending QualificationCode order, using
''' QualificationCode_Details as the details form.
''' </summary>
Public Class QualificationCode

    Public Sub New()
        InitializeComponent()
        Try
            Dim dsci As New DataSourceColumnSpecification

            ExtendedDataGridView1.DataSource = "QualificationCodeLookup"
            ExtendedDataGridView1.ColumnArrayList = dsci.QualificationCodeLookupColumnList

            ExtendedDataGridView1.DefaultSortOrder = "QualificationCode ASC"

            ExtendedDataGridView1.DetailsForm = "QualificationCode_Details"
            ExtendedDataGridView1.ParentGridForm = Me

            ExtendedDataGridView1.BorderStyle = BorderStyle.None

            ExtendedDataGridView1.BindGrid()

        Catch ex As Exception
            ' Setup or binding failures are reported with their message and stack trace, and the
            ' form still finishes constructing.
            ErrMsgbox.Show(ex.Message, ex.StackTrace)

        End Try

    End Sub
End Class
