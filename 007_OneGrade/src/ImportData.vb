' Designer-generated half of a Windows Forms import form, declaring the controls and private
' fields the other partial class works with. Dispose releases the designer's component container
' before the base form.
Imports System.Data.Common


<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class ImportData
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes the base Dispose run even if releasing the components throws.
        Try
            ' Components are released only on explicit disposal; the container stays Nothing if no
            ' component was ever added.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets Handles clauses in the other partial class bind to these controls' events.
    ''' </summary>
    Friend WithEvents lblEnrolmentImportMessage As Label
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents btnDetails As Button
    Friend WithEvents LblSummariseData As Label
    Friend WithEvents btnSummarise As Button
    Friend WithEvents lblImportDetails As Label
    Friend WithEvents rbUnit As RadioButton
    Friend WithEvents rbQualificationUnit As RadioButton
    Friend WithEvents rbQualExpiry As RadioButton
    Friend WithEvents btnNextAfterMultiCourse As Button
    Friend WithEvents ToolTipSummarise As ToolTip

    '---------------------------------------------------------------------------------------------------
    '      PRIVATE VARIABLES
    '---------------------------------------------------------------------------------------------------

    Private m_ImportSpec As List(Of List(Of String))

    ''' <summary>
    ''' Both tables start as Nothing, so code reading them must run after they are assigned.
    ''' </summary>
    Private mdt As DataTable
    Private mdt_StronglyTyped As DataTable

    Private dgviewcell As DataGridViewCell

End Class
