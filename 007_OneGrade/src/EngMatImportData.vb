<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class EngMatImportData
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes sure the base Form is disposed even if disposing the component
        ' container throws.
        Try
            ' When disposing is False the call comes from the finalizer, so managed objects such
            ' as the container must not be touched. The container may also be Nothing.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' This runs on both the disposing and finalizer paths, so the base class always
            ' releases its window handle and its own resources.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents btnDetails As System.Windows.Forms.Button
    Friend WithEvents LblSummariseData As System.Windows.Forms.Label
    Friend WithEvents btnSummarise As System.Windows.Forms.Button
    Friend WithEvents lblImportDetails As System.Windows.Forms.Label
    Friend WithEvents btnNextAfterMultiCourse As System.Windows.Forms.Button
    Friend WithEvents ToolTipSummarise As System.Windows.Forms.ToolTip

    ''' <summary>
    ''' This is a nested list of strings with no fixed schema here. Check how the list is filled
    ''' before relying on its order or length.
    ''' </summary>
    Private m_ImportSpec As List(Of List(Of String))    'To hold the import specification 
    ''' <summary>
    ''' Kept separate from the strongly typed table below, so the staging rows can hold values that
    ''' would not yet fit typed columns.
    ''' </summary>
    Private mdt As DataTable                            'Staging table
    Private mdt_StronglyTyped As DataTable              'Strongly typed data table for later use
    Private dgviewcell As DataGridViewCell

End Class
