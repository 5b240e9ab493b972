<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EngMatStudentQOE_Details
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(EngMatStudentQOE_Details))
        Me.Panelbtns = New System.Windows.Forms.Panel()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.btnNext = New System.Windows.Forms.Button()
        Me.btnBack = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtCurrentLearningAim = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtGrade = New System.Windows.Forms.TextBox()
        Me.txtMappedGrade = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cboSelectMappedGrade = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.cboAltGradeSaveLocation = New System.Windows.Forms.ComboBox()
        Me.btnMapGrade = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.lblSaveInfo = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.btnRemoveMapping = New System.Windows.Forms.Button()
        Me.lblRemoveMappingInfo = New System.Windows.Forms.Label()
        Me.Panelbtns.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panelbtns
        '
        Me.Panelbtns.Controls.Add(Me.btnClose)
        Me.Panelbtns.Controls.Add(Me.btnNext)
        Me.Panelbtns.Controls.Add(Me.btnBack)
        Me.Panelbtns.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panelbtns.Location = New System.Drawing.Point(0, 247)
        Me.Panelbtns.Margin = New System.Windows.Forms.Padding(2)
        Me.Panelbtns.Name = "Panelbtns"
        Me.Panelbtns.Size = New System.Drawing.Size(904, 61)
        Me.Panelbtns.TabIndex = 13
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnClose.BackColor = System.Drawing.Color.SteelBlue
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnClose.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnClose.Location = New System.Drawing.Point(812, 14)
        Me.btnClose.Margin = New System.Windows.Forms.Padding(2)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(67, 29)
        Me.btnClose.TabIndex = 22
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
        Me.btnNext.TabIndex = 21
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
        Me.btnBack.TabIndex = 20
        Me.btnBack.Text = "< Back"
        Me.btnBack.UseVisualStyleBackColor = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(232, 13)
        Me.Label1.TabIndex = 35
        Me.Label1.Text = "Learning Aim for currently selected Entry record:"
        '
        'txtCurrentLearningAim
        '
        Me.txtCurrentLearningAim.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtCurrentLearningAim.Location = New System.Drawing.Point(256, 10)
        Me.txtCurrentLearningAim.Name = "txtCurrentLearningAim"
        Me.txtCurrentLearningAim.ReadOnly = True
        Me.txtCurrentLearningAim.Size = New System.Drawing.Size(636, 20)
        Me.txtCurrentLearningAim.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 38)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(197, 13)
        Me.Label2.TabIndex = 36
        Me.Label2.Text = "Grade for currently selected Entry record"
        '
        'txtGrade
        '
        Me.txtGrade.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtGrade.Location = New System.Drawing.Point(256, 36)
        Me.txtGrade.Name = "txtGrade"
        Me.txtGrade.ReadOnly = True
        Me.txtGrade.Size = New System.Drawing.Size(125, 20)
        Me.txtGrade.TabIndex = 37
        '
        'txtMappedGrade
        '
        Me.txtMappedGrade.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtMappedGrade.Location = New System.Drawing.Point(641, 36)
        Me.txtMappedGrade.Name = "txtMappedGrade"
        Me.txtMappedGrade.ReadOnly = True
        Me.txtMappedGrade.Size = New System.Drawing.Size(125, 20)
        Me.txtMappedGrade.TabIndex = 38
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(397, 38)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(242, 13)
        Me.Label3.TabIndex = 39
        Me.Label3.Text = "Mapped Grade for currently selected Entry record:"
        '
        'cboSelectMappedGrade
        '
        Me.cboSelectMappedGrade.FormattingEnabled = True
        Me.cboSelectMappedGrade.Location = New System.Drawing.Point(165, 88)
        Me.cboSelectMappedGrade.Name = "cboSelectMappedGrade"
        Me.cboSelectMappedGrade.Size = New System.Drawing.Size(270, 21)
        Me.cboSelectMappedGrade.TabIndex = 40
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(6, 91)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(153, 13)
        Me.Label4.TabIndex = 41
        Me.Label4.Text = "Map the Entry record Grade to:"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(6, 121)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(87, 13)
        Me.Label5.TabIndex = 42
        Me.Label5.Text = "and save this as:"
        '
        'cboAltGradeSaveLocation
        '
        Me.cboAltGradeSaveLocation.FormattingEnabled = True
        Me.cboAltGradeSaveLocation.Location = New System.Drawing.Point(165, 118)
        Me.cboAltGradeSaveLocation.Name = "cboAltGradeSaveLocation"
        Me.cboAltGradeSaveLocation.Size = New System.Drawing.Size(270, 21)
        Me.cboAltGradeSaveLocation.TabIndex = 43
        '
        'btnMapGrade
        '
        Me.btnMapGrade.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnMapGrade.BackColor = System.Drawing.Color.SteelBlue
        Me.btnMapGrade.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnMapGrade.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnMapGrade.Location = New System.Drawing.Point(454, 113)
        Me.btnMapGrade.Margin = New System.Windows.Forms.Padding(2)
        Me.btnMapGrade.Name = "btnMapGrade"
        Me.btnMapGrade.Size = New System.Drawing.Size(104, 29)
        Me.btnMapGrade.TabIndex = 23
        Me.btnMapGrade.Text = "Map Grade"
        Me.btnMapGrade.UseVisualStyleBackColor = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.lblSaveInfo)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.btnMapGrade)
        Me.GroupBox1.Controls.Add(Me.cboSelectMappedGrade)
        Me.GroupBox1.Controls.Add(Me.cboAltGradeSaveLocation)
        Me.GroupBox1.Location = New System.Drawing.Point(16, 75)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(863, 155)
        Me.GroupBox1.TabIndex = 45
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Visible = False
        '
        'lblSaveInfo
        '
        Me.lblSaveInfo.AutoSize = True
        Me.lblSaveInfo.ForeColor = System.Drawing.Color.Green
        Me.lblSaveInfo.Location = New System.Drawing.Point(563, 118)
        Me.lblSaveInfo.Name = "lblSaveInfo"
        Me.lblSaveInfo.Size = New System.Drawing.Size(219, 13)
        Me.lblSaveInfo.TabIndex = 46
        Me.lblSaveInfo.Text = "The Grade Mapping was saved successfully."
        Me.lblSaveInfo.Visible = False
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(6, 16)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(526, 65)
        Me.Label6.TabIndex = 45
        Me.Label6.Text = resources.GetString("Label6.Text")
        '
        'btnRemoveMapping
        '
        Me.btnRemoveMapping.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnRemoveMapping.BackColor = System.Drawing.Color.SteelBlue
        Me.btnRemoveMapping.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnRemoveMapping.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnRemoveMapping.Location = New System.Drawing.Point(789, 46)
        Me.btnRemoveMapping.Margin = New System.Windows.Forms.Padding(2)
        Me.btnRemoveMapping.Name = "btnRemoveMapping"
        Me.btnRemoveMapping.Size = New System.Drawing.Size(104, 29)
        Me.btnRemoveMapping.TabIndex = 47
        Me.btnRemoveMapping.Text = "Remove Mapping"
        Me.btnRemoveMapping.UseVisualStyleBackColor = False
        '
        'lblRemoveMappingInfo
        '
        Me.lblRemoveMappingInfo.AutoSize = True
        Me.lblRemoveMappingInfo.ForeColor = System.Drawing.Color.Green
        Me.lblRemoveMappingInfo.Location = New System.Drawing.Point(397, 63)
        Me.lblRemoveMappingInfo.Name = "lblRemoveMappingInfo"
        Me.lblRemoveMappingInfo.Size = New System.Drawing.Size(219, 13)
        Me.lblRemoveMappingInfo.TabIndex = 48
        Me.lblRemoveMappingInfo.Text = "The Grade Mapping was saved successfully."
        Me.lblRemoveMappingInfo.Visible = False
        '
        'EngMatStudentQOE_Details
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(904, 308)
        Me.Controls.Add(Me.lblRemoveMappingInfo)
        Me.Controls.Add(Me.btnRemoveMapping)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtMappedGrade)
        Me.Controls.Add(Me.txtGrade)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Panelbtns)
        Me.Controls.Add(Me.txtCurrentLearningAim)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "EngMatStudentQOE_Details"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "English / Maths Student QOE Details"
        Me.Panelbtns.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Panelbtns As System.Windows.Forms.Panel
    Friend WithEvents btnNext As System.Windows.Forms.Button
    Friend WithEvents btnBack As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtCurrentLearningAim As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtGrade As System.Windows.Forms.TextBox
    Friend WithEvents txtMappedGrade As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cboSelectMappedGrade As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents cboAltGradeSaveLocation As System.Windows.Forms.ComboBox
    Friend WithEvents btnMapGrade As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents lblSaveInfo As System.Windows.Forms.Label
    Friend WithEvents btnRemoveMapping As Button
    Friend WithEvents lblRemoveMappingInfo As Label
End Class
