Imports OneGrade
Namespace Global.OneGrade
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class OGPErrorLog_Details
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Panelbtns = New System.Windows.Forms.Panel()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.btnNext = New System.Windows.Forms.Button()
        Me.btnBack = New System.Windows.Forms.Button()
        Me.lblDate = New System.Windows.Forms.Label()
        Me.txtDate = New System.Windows.Forms.TextBox()
        Me.lblUserName = New System.Windows.Forms.Label()
        Me.txtUserName = New System.Windows.Forms.TextBox()
        Me.lblCallingRoutine = New System.Windows.Forms.Label()
        Me.txtCallingRoutine = New System.Windows.Forms.TextBox()
        Me.lblErrorDetails = New System.Windows.Forms.Label()
        Me.txtErrorDetails = New System.Windows.Forms.TextBox()
        Me.lblCallstack = New System.Windows.Forms.Label()
        Me.txtCallStack = New System.Windows.Forms.TextBox()
        Me.Panelbtns.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panelbtns
        '
        Me.Panelbtns.Controls.Add(Me.btnClose)
        Me.Panelbtns.Controls.Add(Me.btnNext)
        Me.Panelbtns.Controls.Add(Me.btnBack)
        Me.Panelbtns.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panelbtns.Location = New System.Drawing.Point(0, 387)
        Me.Panelbtns.Margin = New System.Windows.Forms.Padding(2)
        Me.Panelbtns.Name = "Panelbtns"
        Me.Panelbtns.Size = New System.Drawing.Size(956, 61)
        Me.Panelbtns.TabIndex = 6
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnClose.BackColor = System.Drawing.Color.SteelBlue
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnClose.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnClose.Location = New System.Drawing.Point(861, 14)
        Me.btnClose.Margin = New System.Windows.Forms.Padding(2)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(67, 29)
        Me.btnClose.TabIndex = 10
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = False
        '
        'btnNext
        '
        Me.btnNext.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnNext.BackColor = System.Drawing.Color.SteelBlue
        Me.btnNext.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnNext.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnNext.Location = New System.Drawing.Point(93, 14)
        Me.btnNext.Margin = New System.Windows.Forms.Padding(2)
        Me.btnNext.Name = "btnNext"
        Me.btnNext.Size = New System.Drawing.Size(67, 29)
        Me.btnNext.TabIndex = 9
        Me.btnNext.Text = "Next >"
        Me.btnNext.UseVisualStyleBackColor = False
        '
        'btnBack
        '
        Me.btnBack.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnBack.BackColor = System.Drawing.Color.SteelBlue
        Me.btnBack.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnBack.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnBack.Location = New System.Drawing.Point(22, 14)
        Me.btnBack.Margin = New System.Windows.Forms.Padding(2)
        Me.btnBack.Name = "btnBack"
        Me.btnBack.Size = New System.Drawing.Size(67, 29)
        Me.btnBack.TabIndex = 8
        Me.btnBack.Text = "< Back"
        Me.btnBack.UseVisualStyleBackColor = False
        '
        'lblDate
        '
        Me.lblDate.AutoSize = True
        Me.lblDate.Location = New System.Drawing.Point(25, 25)
        Me.lblDate.Name = "lblDate"
        Me.lblDate.Size = New System.Drawing.Size(30, 13)
        Me.lblDate.TabIndex = 52
        Me.lblDate.Text = "Date"
        '
        'txtDate
        '
        Me.txtDate.Location = New System.Drawing.Point(107, 22)
        Me.txtDate.Name = "txtDate"
        Me.txtDate.Size = New System.Drawing.Size(210, 20)
        Me.txtDate.TabIndex = 1
        '
        'lblUserName
        '
        Me.lblUserName.AutoSize = True
        Me.lblUserName.Location = New System.Drawing.Point(25, 51)
        Me.lblUserName.Name = "lblUserName"
        Me.lblUserName.Size = New System.Drawing.Size(60, 13)
        Me.lblUserName.TabIndex = 54
        Me.lblUserName.Text = "User Name"
        '
        'txtUserName
        '
        Me.txtUserName.Location = New System.Drawing.Point(107, 48)
        Me.txtUserName.Name = "txtUserName"
        Me.txtUserName.Size = New System.Drawing.Size(210, 20)
        Me.txtUserName.TabIndex = 2
        '
        'lblCallingRoutine
        '
        Me.lblCallingRoutine.AutoSize = True
        Me.lblCallingRoutine.Location = New System.Drawing.Point(25, 77)
        Me.lblCallingRoutine.Name = "lblCallingRoutine"
        Me.lblCallingRoutine.Size = New System.Drawing.Size(78, 13)
        Me.lblCallingRoutine.TabIndex = 56
        Me.lblCallingRoutine.Text = "Calling Routine"
        '
        'txtCallingRoutine
        '
        Me.txtCallingRoutine.Location = New System.Drawing.Point(107, 74)
        Me.txtCallingRoutine.Multiline = True
        Me.txtCallingRoutine.Name = "txtCallingRoutine"
        Me.txtCallingRoutine.Size = New System.Drawing.Size(777, 44)
        Me.txtCallingRoutine.TabIndex = 3
        '
        'lblErrorDetails
        '
        Me.lblErrorDetails.AutoSize = True
        Me.lblErrorDetails.Location = New System.Drawing.Point(25, 139)
        Me.lblErrorDetails.Name = "lblErrorDetails"
        Me.lblErrorDetails.Size = New System.Drawing.Size(64, 13)
        Me.lblErrorDetails.TabIndex = 58
        Me.lblErrorDetails.Text = "Error Details"
        '
        'txtErrorDetails
        '
        Me.txtErrorDetails.Location = New System.Drawing.Point(107, 136)
        Me.txtErrorDetails.Multiline = True
        Me.txtErrorDetails.Name = "txtErrorDetails"
        Me.txtErrorDetails.Size = New System.Drawing.Size(777, 83)
        Me.txtErrorDetails.TabIndex = 4
        '
        'lblCallstack
        '
        Me.lblCallstack.AutoSize = True
        Me.lblCallstack.Location = New System.Drawing.Point(25, 239)
        Me.lblCallstack.Name = "lblCallstack"
        Me.lblCallstack.Size = New System.Drawing.Size(55, 13)
        Me.lblCallstack.TabIndex = 60
        Me.lblCallstack.Text = "Call Stack"
        '
        'txtCallStack
        '
        Me.txtCallStack.Location = New System.Drawing.Point(107, 236)
        Me.txtCallStack.Multiline = True
        Me.txtCallStack.Name = "txtCallStack"
        Me.txtCallStack.Size = New System.Drawing.Size(777, 134)
        Me.txtCallStack.TabIndex = 5
        '
        'OGPErrorLog_Details
        '
        Me.AcceptButton = Me.btnClose
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(956, 448)
        Me.Controls.Add(Me.lblCallstack)
        Me.Controls.Add(Me.txtCallStack)
        Me.Controls.Add(Me.lblErrorDetails)
        Me.Controls.Add(Me.txtErrorDetails)
        Me.Controls.Add(Me.lblCallingRoutine)
        Me.Controls.Add(Me.txtCallingRoutine)
        Me.Controls.Add(Me.lblUserName)
        Me.Controls.Add(Me.txtUserName)
        Me.Controls.Add(Me.lblDate)
        Me.Controls.Add(Me.txtDate)
        Me.Controls.Add(Me.Panelbtns)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "OGPErrorLog_Details"
        Me.ShowIcon = False
        Me.Text = "OGPErrorLog Details"
        Me.Panelbtns.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Panelbtns As System.Windows.Forms.Panel
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnNext As System.Windows.Forms.Button
    Friend WithEvents btnBack As System.Windows.Forms.Button
    Friend WithEvents lblDate As System.Windows.Forms.Label
    Friend WithEvents txtDate As System.Windows.Forms.TextBox
    Friend WithEvents lblUserName As System.Windows.Forms.Label
    Friend WithEvents txtUserName As System.Windows.Forms.TextBox
    Friend WithEvents lblCallingRoutine As System.Windows.Forms.Label
    Friend WithEvents txtCallingRoutine As System.Windows.Forms.TextBox
    Friend WithEvents lblErrorDetails As System.Windows.Forms.Label
    Friend WithEvents txtErrorDetails As System.Windows.Forms.TextBox
    Friend WithEvents lblCallstack As Label
    Friend WithEvents txtCallStack As TextBox
End Class
End Namespace
