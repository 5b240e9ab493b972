''' <summary>
''' Sets up and binds a grid over vL3VAStudent_Mapping_Information, sorted by Information first and
''' then newest academic year and name, with a details form and cell colouring. Any failure is shown
''' in an error box instead of being thrown.
''' </summary>
Public Class L3VAStudentMappingInformation

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Try
            Dim cData As New DataSourceColumnSpecification
            ExtendedDataGridView1.DataSource = "vL3VAStudent_Mapping_Information"
            ExtendedDataGridView1.ColumnArrayList = cData.vL3VAStudent_Mapping_InformationColumnList
            ExtendedDataGridView1.DefaultSortOrder = "Information ASC, AcademicYearID DESC, Surname ASC, Forenames ASC"
            ExtendedDataGridView1.DetailsForm = "L3VAStudentMappingInformation_Details"
            ExtendedDataGridView1.ParentGridForm = Me
            ExtendedDataGridView1.BorderStyle = BorderStyle.None
            ExtendedDataGridView1.ColorCells = True
            ExtendedDataGridView1.BindGrid()

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try

    End Sub

End Class
