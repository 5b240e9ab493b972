Public Class InYearGradeSettings
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        Dim dscs As New DataSourceColumnSpecification

        ' Add any initialization after the InitializeComponent() call.
        With Me.ExtendedDataGridView1
            .DataSource = "InYearGradeSetting"
            .ColumnArrayList = dscs.InYearGradeSettingColumnList
            ' Newest academic year first; within one year, settings run by InYearGradeID
            ' ascending.
            .DefaultSortOrder = "AcademicYearID DESC, InYearGradeID ASC"
            .DetailsForm = "InYearGradeSettings_Details"
            .ParentGridForm = Me
            ' Replaces the FixedSingle border set in the designer.
            .BorderStyle = BorderStyle.None
            .BindGrid()
        End With


    End Sub

End Class
