''' <summary>
''' Sets up the form's grid in the constructor to list GradingScheme_Ofqual rows with a details
''' form, then binds it, much like the other grid forms.
''' </summary>
Public Class GradingScheme_Ofqual
    ''' <summary>
    ''' Holds FormMode, which is stored and returned as set; the constructor never reads it.
    ''' </summary>
    Private mFormMode As Integer
    Public Property FormMode() As Integer
        Get
            Return mFormMode
        End Get
        Set(ByVal value As Integer)
            mFormMode = value
        End Set
    End Property
    Public Sub New()

        InitializeComponent()

        Try
            Dim dsCS As New DataSourceColumnSpecification

            ExtendedDataGridView1.DataSource = "GradingScheme_Ofqual"
            ExtendedDataGridView1.ColumnArrayList = dsCS.GradingScheme_OfqualColumnList
            ' Groups rows by scheme in descending order, then lists each scheme's grades by
            ' GradeNo ascending.
            ExtendedDataGridView1.DefaultSortOrder = "OfqualGradingScheme DESC, GradeNo ASC"
            ExtendedDataGridView1.ParentGridForm = Me
            ExtendedDataGridView1.DetailsForm = "GradingScheme_Ofqual_Details"
            ExtendedDataGridView1.BorderStyle = BorderStyle.None
            ExtendedDataGridView1.BindGrid()
        Catch ex As Exception
            ' Shows the message and stack trace, so the form is still created even if grid setup
            ' fails.
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try

    End Sub

End Class
