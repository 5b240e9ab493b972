<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class DeltaImportData
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' When disposing is False the call comes from the finalizer, and other managed objects
            ' must not be touched then. components stays Nothing until the designer adds a
            ' component that needs it.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' This runs in Finally so the base form still releases its window handle and resources
            ' even if disposing the component list throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' These tables are form-level fields, so they keep their contents between separate event
    ''' handlers.
    ''' </summary>
    Private mdt As DataTable
    Private mdt_StronglyTyped As DataTable

    Private dgviewcell As DataGridViewCell

End Class
