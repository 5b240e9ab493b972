<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class GradingScheme_Ofqual_Details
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
        Me.lblSaveInfo = New System.Windows.Forms.Label()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnNext = New System.Windows.Forms.Button()
        Me.btnBack = New System.Windows.Forms.Button()
        Me.txtAltGrade1 = New System.Windows.Forms.TextBox()
        Me.lblAltGrade1 = New System.Windows.Forms.Label()
        Me.lblGradingScheme = New System.Windows.Forms.Label()
        Me.txtGradingScheme = New System.Windows.Forms.TextBox()
        Me.lblGrade = New System.Windows.Forms.Label()
        Me.txtGrade = New System.Windows.Forms.TextBox()
        Me.txtAltGrade2 = New System.Windows.Forms.TextBox()
        Me.lblAltGrade2 = New System.Windows.Forms.Label()
        Me.txtAltGrade3 = New System.Windows.Forms.TextBox()
        Me.lblAltGrade3 = New System.Windows.Forms.Label()
        Me.Panelbtns.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panelbtns
        '
        Me.Panelbtns.Controls.Add(Me.lblSaveInfo)
        Me.Panelbtns.Controls.Add(Me.btnSave)
        Me.Panelbtns.Controls.Add(Me.btnCancel)
        Me.Panelbtns.Controls.Add(Me.btnNext)
        Me.Panelbtns.Controls.Add(Me.btnBack)
        Me.Panelbtns.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panelbtns.Location = New System.Drawing.Point(0, 143)
        Me.Panelbtns.Margin = New System.Windows.Forms.Padding(2)
        Me.Panelbtns.Name = "Panelbtns"
        Me.Panelbtns.Size = New System.Drawing.Size(587, 61)
        Me.Panelbtns.TabIndex = 13
        '
        'lblSaveInfo
        '
        Me.lblSaveInfo.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblSaveInfo.AutoSize = True
        Me.lblSaveInfo.BackColor = System.Drawing.Color.Transparent
        Me.lblSaveInfo.ForeColor = System.Drawing.Color.Green
        Me.lblSaveInfo.Location = New System.Drawing.Point(165, 22)
        Me.lblSaveInfo.Name = "lblSaveInfo"
        Me.lblSaveInfo.Size = New System.Drawing.Size(50, 13)
        Me.lblSaveInfo.TabIndex = 49
        Me.lblSaveInfo.Text = "SaveInfo"
        Me.lblSaveInfo.Visible = False
        '
        'btnSave
        '
        Me.btnSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSave.BackColor = System.Drawing.Color.SteelBlue
        Me.btnSave.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSave.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnSave.Location = New System.Drawing.Point(411, 14)
        Me.btnSave.Margin = New System.Windows.Forms.Padding(2)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(93, 29)
        Me.btnSave.TabIndex = 15
        Me.btnSave.Text = "Save && Close"
        Me.btnSave.UseVisualStyleBackColor = False
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.BackColor = System.Drawing.Color.SteelBlue
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnCancel.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnCancel.Location = New System.Drawing.Point(508, 14)
        Me.btnCancel.Margin = New System.Windows.Forms.Padding(2)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(67, 29)
        Me.btnCancel.TabIndex = 14
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = False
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
        Me.btnNext.TabIndex = 11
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
        Me.btnBack.TabIndex = 10
        Me.btnBack.Text = "< Back"
        Me.btnBack.UseVisualStyleBackColor = False
        '
        'txtAltGrade1
        '
        Me.txtAltGrade1.Location = New System.Drawing.Point(149, 64)
        Me.txtAltGrade1.Name = "txtAltGrade1"
        Me.txtAltGrade1.Size = New System.Drawing.Size(91, 20)
        Me.txtAltGrade1.TabIndex = 3
        '
        'lblAltGrade1
        '
        Me.lblAltGrade1.AutoSize = True
        Me.lblAltGrade1.Location = New System.Drawing.Point(19, 67)
        Me.lblAltGrade1.Name = "lblAltGrade1"
        Me.lblAltGrade1.Size = New System.Drawing.Size(60, 13)
        Me.lblAltGrade1.TabIndex = 0
        Me.lblAltGrade1.Text = "Alt Grade 1"
        '
        'lblGradingScheme
        '
        Me.lblGradingScheme.AutoSize = True
        Me.lblGradingScheme.Location = New System.Drawing.Point(19, 14)
        Me.lblGradingScheme.Name = "lblGradingScheme"
        Me.lblGradingScheme.Size = New System.Drawing.Size(86, 13)
        Me.lblGradingScheme.TabIndex = 45
        Me.lblGradingScheme.Text = "Grading Scheme"
        '
        'txtGradingScheme
        '
        Me.txtGradingScheme.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtGradingScheme.Location = New System.Drawing.Point(149, 12)
        Me.txtGradingScheme.Name = "txtGradingScheme"
        Me.txtGradingScheme.ReadOnly = True
        Me.txtGradingScheme.Size = New System.Drawing.Size(426, 20)
        Me.txtGradingScheme.TabIndex = 1
        '
        'lblGrade
        '
        Me.lblGrade.AutoSize = True
        Me.lblGrade.Location = New System.Drawing.Point(19, 40)
        Me.lblGrade.Name = "lblGrade"
        Me.lblGrade.Size = New System.Drawing.Size(36, 13)
        Me.lblGrade.TabIndex = 47
        Me.lblGrade.Text = "Grade"
        '
        'txtGrade
        '
        Me.txtGrade.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtGrade.Location = New System.Drawing.Point(149, 38)
        Me.txtGrade.Name = "txtGrade"
        Me.txtGrade.ReadOnly = True
        Me.txtGrade.Size = New System.Drawing.Size(426, 20)
        Me.txtGrade.TabIndex = 2
        '
        'txtAltGrade2
        '
        Me.txtAltGrade2.Location = New System.Drawing.Point(149, 90)
        Me.txtAltGrade2.Name = "txtAltGrade2"
        Me.txtAltGrade2.Size = New System.Drawing.Size(91, 20)
        Me.txtAltGrade2.TabIndex = 4
        '
        'lblAltGrade2
        '
        Me.lblAltGrade2.AutoSize = True
        Me.lblAltGrade2.Location = New System.Drawing.Point(19, 93)
        Me.lblAltGrade2.Name = "lblAltGrade2"
        Me.lblAltGrade2.Size = New System.Drawing.Size(60, 13)
        Me.lblAltGrade2.TabIndex = 48
        Me.lblAltGrade2.Text = "Alt Grade 2"
        '
        'txtAltGrade3
        '
        Me.txtAltGrade3.Location = New System.Drawing.Point(149, 116)
        Me.txtAltGrade3.Name = "txtAltGrade3"
        Me.txtAltGrade3.Size = New System.Drawing.Size(91, 20)
        Me.txtAltGrade3.TabIndex = 5
        '
        'lblAltGrade3
        '
        Me.lblAltGrade3.AutoSize = True
        Me.lblAltGrade3.Location = New System.Drawing.Point(19, 119)
        Me.lblAltGrade3.Name = "lblAltGrade3"
        Me.lblAltGrade3.Size = New System.Drawing.Size(60, 13)
        Me.lblAltGrade3.TabIndex = 50
        Me.lblAltGrade3.Text = "Alt Grade 3"
        '
        'GradingScheme_Ofqual_Details
        '
        Me.AcceptButton = Me.btnSave
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(587, 204)
        Me.Controls.Add(Me.txtAltGrade3)
        Me.Controls.Add(Me.lblAltGrade3)
        Me.Controls.Add(Me.txtAltGrade2)
        Me.Controls.Add(Me.lblAltGrade2)
        Me.Controls.Add(Me.lblGrade)
        Me.Controls.Add(Me.txtGrade)
        Me.Controls.Add(Me.lblGradingScheme)
        Me.Controls.Add(Me.txtGradingScheme)
        Me.Controls.Add(Me.txtAltGrade1)
        Me.Controls.Add(Me.lblAltGrade1)
        Me.Controls.Add(Me.Panelbtns)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "GradingScheme_Ofqual_Details"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Ofqual Grading Scheme Grade Details"
        Me.Panelbtns.ResumeLayout(False)
        Me.Panelbtns.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Panelbtns As System.Windows.Forms.Panel
    Friend WithEvents btnNext As System.Windows.Forms.Button
    Friend WithEvents btnBack As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents txtAltGrade1 As System.Windows.Forms.TextBox
    Friend WithEvents lblAltGrade1 As System.Windows.Forms.Label
    Friend WithEvents lblGradingScheme As System.Windows.Forms.Label
    Friend WithEvents txtGradingScheme As System.Windows.Forms.TextBox
    Friend WithEvents lblSaveInfo As System.Windows.Forms.Label
    Friend WithEvents lblGrade As System.Windows.Forms.Label
    Friend WithEvents txtGrade As System.Windows.Forms.TextBox
    Friend WithEvents txtAltGrade2 As System.Windows.Forms.TextBox
    Friend WithEvents lblAltGrade2 As System.Windows.Forms.Label
    Friend WithEvents txtAltGrade3 As System.Windows.Forms.TextBox
    Friend WithEvents lblAltGrade3 As System.Windows.Forms.Label
End Class
