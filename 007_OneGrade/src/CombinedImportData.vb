
' Holds the designer-managed part of a Windows Forms form: its disposal logic and its control
' fields. Disposal releases the designer's component container before the base form. The form also
' keeps two data tables, a grid cell reference and a progress timer as form-level state that its
' other members can share.
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.ComponentModel
Imports System.Threading

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class CombinedImportData
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes sure the base form is still disposed even if disposing the component
        ' container throws.
        Try
            ' The container is only disposed on explicit disposal, when disposing is True. It can
            ' be Nothing if no component required one.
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
    ''' WithEvents lets Handles clauses bind to these controls' events. Friend exposes the controls
    ''' to other code in the same assembly.
    ''' </summary>
    Friend WithEvents chkFriday As CheckBox
    Friend WithEvents chkTuesday As CheckBox
    Friend WithEvents chkSaturday As CheckBox
    Friend WithEvents chkWednesday As CheckBox
    Friend WithEvents Label9 As Label
    Friend WithEvents txtStartTime As DateTimePicker
    Friend WithEvents Label8 As Label
    Friend WithEvents txtEndDate As DateTimePicker
    Friend WithEvents Label7 As Label
    Friend WithEvents txtStartDate As DateTimePicker
    Friend WithEvents chkMonday As CheckBox
    Friend WithEvents btnNext As Button
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents btnSaveSchedule As Button
    Friend WithEvents LblSummariseData As Label
    Friend WithEvents btnSummariseEM As Button
    Friend WithEvents LblSummariseDataEM As Label
    Friend WithEvents lblSaveInformation As Label
    Friend WithEvents rbXLS As RadioButton
    Friend WithEvents ChkEnabled As CheckBox
    Friend WithEvents rbDeltaStudentInformationFlags As RadioButton
    Friend WithEvents rbDeltaStudentInterventions As RadioButton
    Friend WithEvents rbDeltaEnrolmentInformation As RadioButton
    Friend WithEvents rbDeltaStudentValues As RadioButton
    Friend WithEvents lblWeekNo As Label
    Friend WithEvents txtImportDateWeekNo As TextBox
    Friend WithEvents txtImportDateAcYr As TextBox
    Friend WithEvents lblDLLicenceInfo As Label
    Friend WithEvents lblEMLicenceInfo As Label
    Friend WithEvents lblVALicenceInfo As Label
    Friend WithEvents lblImportSpecs As LinkLabel
    Friend WithEvents btnNextAfterMultiCourse As Button
    Friend WithEvents rbStudentAttendanceByCourse As RadioButton
    Friend WithEvents rbStudentAttendanceByRegister As RadioButton
    Friend WithEvents rbStudentImage As RadioButton
    Friend WithEvents gb_FolderSettings As GroupBox
    Friend WithEvents txtFolderLocation As TextBox
    Friend WithEvents btnSelectFolderLocation As Button
    Friend WithEvents rbFolder As RadioButton
    Friend WithEvents ToolTipSummarise As ToolTip

    ''' <summary>
    ''' Dim at class level makes these fields Private, so only this class's members read or replace
    ''' these tables.
    ''' </summary>
    Dim m_VAdtDataSource As DataTable
    Dim m_EMdtDataSource As DataTable
    Dim dgviewcell As DataGridViewCell
    ''' <summary>
    ''' The New initializer creates the timer together with the form instance. A Windows Forms timer
    ''' raises Tick on the UI thread, so its handler can update controls directly.
    ''' </summary>
    Friend WithEvents TimerDisplay As New System.Windows.Forms.Timer 'to display the progress
End Class
