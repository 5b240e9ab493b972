''' <summary>
''' Sets up the form's grid in the constructor to show CA_GenericCollege_National with its listed
''' columns, sorted by AcademicYearID ascending and linked to a details form, then binds it; setup
''' errors go to ErrMsgbox.
''' </summary>
Public Class CollegeGenericTarget
    Public Sub New()
        InitializeComponent()

        Try
            Dim DSCS As New DataSourceColumnSpecification
            ExtendedDataGridView1.DataSource = "CA_GenericCollege_National"
            ExtendedDataGridView1.ColumnArrayList = DSCS.CA_GenericCollege_NationalColumnList
            ExtendedDataGridView1.DefaultSortOrder = "AcademicYearID ASC"
            ExtendedDataGridView1.DetailsForm = "CollegeGenericTarget_Details"
            ExtendedDataGridView1.ParentGridForm = Me

            ExtendedDataGridView1.BorderStyle = BorderStyle.None
            ExtendedDataGridView1.BindGrid()
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub
End Class
