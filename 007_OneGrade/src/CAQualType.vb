''' <summary>
''' Shows CA_QualType rows in a grid sorted by QualTypeCode, with CAQualType_Details as the details
''' form.
''' </summary>
Public Class CAQualType


    Public Sub New()
        InitializeComponent()
        Try
            Dim dscs As New DataSourceColumnSpecification

            ExtendedDataGridView1.DataSource = "CA_QualType"
            ExtendedDataGridView1.ColumnArrayList = dscs.CA_QualTypeColumnList
            ExtendedDataGridView1.DefaultSortOrder = "QualTypeCode ASC"
            ExtendedDataGridView1.DetailsForm = "CAQualType_Details"

            ExtendedDataGridView1.ParentGridForm = Me

            ExtendedDataGridView1.BorderStyle = BorderStyle.None

            ExtendedDataGridView1.BindGrid()

        Catch ex As Exception
            ' Any setup or binding error is shown with its stack trace rather than thrown from the
            ' constructor.
            ErrMsgbox.Show(ex.Message, ex.StackTrace)

        End Try

    End Sub


End Class
