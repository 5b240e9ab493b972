Imports System.Data.DataTable
Imports System.Data.SqlClient
Imports System.ComponentModel
Imports System.Drawing.Drawing2D

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class ExtendedDataGridView
    Inherits System.Windows.Forms.UserControl

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents tb_Point11_vs_MostRecent As System.Windows.Forms.TextBox
    Friend WithEvents tb_Point10_vs_MostRecent As System.Windows.Forms.TextBox
    Friend WithEvents tb_Point9_vs_MostRecent As System.Windows.Forms.TextBox
    Friend WithEvents tb_Point12_Points As System.Windows.Forms.TextBox
    Friend WithEvents tb_Point11_Points As System.Windows.Forms.TextBox
    Friend WithEvents tb_Point10_Points As System.Windows.Forms.TextBox
    Friend WithEvents tb_Point9_Points As System.Windows.Forms.TextBox
    Friend WithEvents lblAppliedFilter As System.Windows.Forms.Label

    'this is the name of the arraylist column table from the database that references the column widths and names etc
    Private mDataSource As String
    ''' <summary>
    ''' Each outer entry is its own List(Of String), and nothing in the type makes the inner lists
    ''' the same length. Both fields are Nothing until assigned.
    ''' </summary>
    Private mcolumnarraylist As List(Of List(Of String))
    Private mReplacementHeaderTextcolumnarraylist As List(Of List(Of String))
    'this is the name of the Form to open when the Select is released
    Private mDetailsForm As String
    ''' <summary>
    ''' This is a plain reference to a form, not WithEvents, so no Handles clause can bind to its
    ''' events.
    ''' </summary>
    Private mParentGridForm As System.Windows.Forms.Form
    'This is the Where clause for the SQL so the data returned without parameters is the complete datatable
    'but when Parameters are passed this filters the view.
    'Is the datasource a SQLserver table or a view (example leadgenerators_review)
    'UID
    Private SelectedID As Integer
    ''' <summary>
    ''' Integer fields start at 0, and 0 is also the index of the first grid row. The default alone
    ''' cannot tell "no row yet" apart from "first row".
    ''' </summary>
    Private RowIndex As Integer

    ''' <summary>
    ''' Font constructors take the size as Single, so this Decimal has to be converted wherever it
    ''' sets a font size.
    ''' </summary>
    Private mHeaderFontSize As Decimal
    ''' <summary>
    ''' Both arrays are Nothing until assigned. Reading Length or looping over them before then
    ''' throws, and that is a different state from an empty array.
    ''' </summary>
    Private mColumnsToHide() As String
    Private mColumnsToIncludeinSQLbutNotDisplay() As String

    Private mRetainFilterFields As Boolean

    ''' <summary>
    ''' RaiseEvent does nothing when no handler is attached, so these events can be raised without
    ''' checking for subscribers. Handlers run synchronously on the raising thread, before the
    ''' statement after RaiseEvent runs.
    ''' </summary>
    Public Event ExtendedGridRowCountUpdate As ExtendedGridRowCountUpdateEventHandler
    Public Event ExtendedGridSelectionChanged As ExtendedGridSelectionChangedEventHandler
    Public Event ExtendedGridFilterCleared As ExtendedGridFilterClearedEventHandler
    Public Event ExtendedGridLastFilterRemoved As ExtendedGridLastFilterRemovedEventHandler
    Private dgviewcell As DataGridViewCell
    Private dgviewcolumnname As String

End Class
