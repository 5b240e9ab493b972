<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CAQualTypeGrade_Details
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
        Me.txtAlternativeGrade2 = New System.Windows.Forms.TextBox()
        Me.lblAlternateGrade2 = New System.Windows.Forms.Label()
        Me.lblQualificationCode = New System.Windows.Forms.Label()
        Me.txtQualificationCode_Grade = New System.Windows.Forms.TextBox()
        Me.lblnote = New System.Windows.Forms.Label()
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
        'txtAlternativeGrade2
        '
        Me.txtAlternativeGrade2.Location = New System.Drawing.Point(168, 50)
        Me.txtAlternativeGrade2.Name = "txtAlternativeGrade2"
        Me.txtAlternativeGrade2.Size = New System.Drawing.Size(72, 20)
        Me.txtAlternativeGrade2.TabIndex = 2
        '
        'lblAlternateGrade2
        '
        Me.lblAlternateGrade2.AutoSize = True
        Me.lblAlternateGrade2.Location = New System.Drawing.Point(19, 53)
        Me.lblAlternateGrade2.Name = "lblAlternateGrade2"
        Me.lblAlternateGrade2.Size = New System.Drawing.Size(90, 13)
        Me.lblAlternateGrade2.TabIndex = 0
        Me.lblAlternateGrade2.Text = "Alternate Grade 2"
        '
        'lblQualificationCode
        '
        Me.lblQualificationCode.AutoSize = True
        Me.lblQualificationCode.Location = New System.Drawing.Point(19, 14)
        Me.lblQualificationCode.Name = "lblQualificationCode"
        Me.lblQualificationCode.Size = New System.Drawing.Size(145, 13)
        Me.lblQualificationCode.TabIndex = 45
        Me.lblQualificationCode.Text = "Qualification Type and Grade"
        '
        'txtQualificationCode_Grade
        '
        Me.txtQualificationCode_Grade.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtQualificationCode_Grade.Location = New System.Drawing.Point(168, 12)
        Me.txtQualificationCode_Grade.Name = "txtQualificationCode_Grade"
        Me.txtQualificationCode_Grade.ReadOnly = True
        Me.txtQualificationCode_Grade.Size = New System.Drawing.Size(407, 20)
        Me.txtQualificationCode_Grade.TabIndex = 1
        '
        'lblnote
        '
        Me.lblnote.AutoSize = True
        Me.lblnote.Location = New System.Drawing.Point(19, 91)
        Me.lblnote.Name = "lblnote"
        Me.lblnote.Size = New System.Drawing.Size(274, 13)
        Me.lblnote.TabIndex = 46
        Me.lblnote.Text = "(You may only edit the Alternative Grade 2 for this Grade)"
        '
        'CAQualTypeGrade_Details
        '
        Me.AcceptButton = Me.btnSave
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(587, 204)
        Me.Controls.Add(Me.lblnote)
        Me.Controls.Add(Me.lblQualificationCode)
        Me.Controls.Add(Me.txtQualificationCode_Grade)
        Me.Controls.Add(Me.txtAlternativeGrade2)
        Me.Controls.Add(Me.lblAlternateGrade2)
        Me.Controls.Add(Me.Panelbtns)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "CAQualTypeGrade_Details"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "CA Qual Type Grade Details"
        Me.Panelbtns.ResumeLayout(False)
        Me.Panelbtns.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Panelbtns As Panel
    Friend WithEvents btnNext As Button
    Friend WithEvents btnBack As Button
    Friend WithEvents btnCancel As Button
    Friend WithEvents btnSave As Button
    Friend WithEvents txtAlternativeGrade2 As TextBox
    Friend WithEvents lblAlternateGrade2 As Label
    Friend WithEvents lblQualificationCode As Label
    Friend WithEvents txtQualificationCode_Grade As TextBox
    Friend WithEvents lblSaveInfo As Label
    Friend WithEvents lblnote As Label
End Class
