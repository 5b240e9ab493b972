' Form that lists the latest import information in a grid bound when the form is built and sorted
' newest first. Callers can impose a default filter and show a note about where the screen was
' opened from, which also reveals a button that clears both.
Imports ValnoRa

Public Class ImportLatestInformation

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Try
            ' The grid's source, columns, sort and owning form are all set before BindGrid, which
            ' is called last.
            Dim DSS As New DataSourceColumnSpecification
            ExtendedDataGridView1.DataSource = "vImport_LatestInformation"
            ExtendedDataGridView1.ColumnArrayList = DSS.vImport_LatestInformationColumnList
            ExtendedDataGridView1.DefaultSortOrder = "ImportDate DESC"
            ExtendedDataGridView1.ParentGridForm = Me
            ExtendedDataGridView1.BorderStyle = BorderStyle.None
            ExtendedDataGridView1.BindGrid()

        Catch ex As Exception
            ' Setup errors are shown in a message box and not rethrown, so construction still
            ' completes.
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try

    End Sub

    Public Sub ApplyDefaultFiltertoGrid(ByVal filterarray As ArrayList)
        ExtendedDataGridView1.Refresh()
        ' The grid's filter is cleared before the new default is set and applied.
        ExtendedDataGridView1.ClearFilter()
        ExtendedDataGridView1.DefaultFilter(filterarray)
        ExtendedDataGridView1.ApplyFilter()
    End Sub


    Public Sub ShowInformation(ByVal Info As String)
        Me.txtInfo.Visible = True
        Me.txtInfo.Text = "This screen was opened from: " & Info
        Me.btnClearFilter.Visible = True
    End Sub

    ''' <summary>
    ''' Undoes what ShowInformation and a filter set up: clears the grid filter, blanks the note,
    ''' hides the button and returns focus to the grid.
    ''' </summary>
    Private Sub ClearFilter()
        ExtendedDataGridView1.ClearFilter()
        txtInfo.Text = ""
        btnClearFilter.Visible = False
        ExtendedDataGridView1.Focus()
    End Sub


    Private Sub btnClearFilter_Click(sender As Object, e As EventArgs) Handles btnClearFilter.Click
        ClearFilter()
    End Sub
End Class
