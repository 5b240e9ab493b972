' Sets up a form whose grid lists audit trail rows, newest AuditDate first. The constructor
' assigns the grid's source, columns and sort before calling BindGrid, shows a wait cursor during
' setup and reports any error in a message box.
#Region " Imports "

Imports System.Windows.Forms.DataVisualization.Charting
Imports ValnoRa

#End Region

Public Class MappingAuditTrail

#Region " Declarations "

#End Region

#Region " Constructors "

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        Try

            Cursor.Current = Cursors.WaitCursor

            Dim DSColumns As New DataSourceColumnSpecification

            ExtendedDataGridView1.DataSource = "AuditTrail"
            ExtendedDataGridView1.ColumnArrayList = DSColumns.AuditTrailColumnList
            ExtendedDataGridView1.DefaultSortOrder = "AuditDate DESC"
            ExtendedDataGridView1.ParentGridForm = Me
            ExtendedDataGridView1.BorderStyle = BorderStyle.None
            ExtendedDataGridView1.BindGrid()

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        Finally
            ' Runs on success or failure, so the wait cursor never stays on after construction.
            Cursor.Current = Cursors.Default
        End Try

    End Sub

#End Region

End Class
