<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DeltaCategoryBanding_Details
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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblMin = New System.Windows.Forms.Label()
        Me.txtMin = New System.Windows.Forms.TextBox()
        Me.lblMax = New System.Windows.Forms.Label()
        Me.txtMax = New System.Windows.Forms.TextBox()
        Me.lblScore = New System.Windows.Forms.Label()
        Me.txtScore = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.btnDeltaCategoryRefresh = New System.Windows.Forms.Button()
        Me.btnDeltaCategory = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cboDeltaCategory = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.btnBack = New System.Windows.Forms.Button()
        Me.btnNext = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnAddAnother = New System.Windows.Forms.Button()
        Me.btnSaveandClose = New System.Windows.Forms.Button()
        Me.lblSaveInfo = New System.Windows.Forms.Label()
        Me.Panelbtns = New System.Windows.Forms.Panel()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.lblDeltaScoreName = New System.Windows.Forms.Label()
        Me.txtDeltaScoreName = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Panelbtns.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 78)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(0, 13)
        Me.Label1.TabIndex = 39
        '
        'lblMin
        '
        Me.lblMin.AutoSize = True
        Me.lblMin.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMin.ForeColor = System.Drawing.Color.DarkGreen
        Me.lblMin.Location = New System.Drawing.Point(12, 90)
        Me.lblMin.Name = "lblMin"
        Me.lblMin.Size = New System.Drawing.Size(91, 13)
        Me.lblMin.TabIndex = 7
        Me.lblMin.Text = "Minimum Value"
        '
        'txtMin
        '
        Me.txtMin.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtMin.Location = New System.Drawing.Point(125, 88)
        Me.txtMin.Name = "txtMin"
        Me.txtMin.Size = New System.Drawing.Size(282, 20)
        Me.txtMin.TabIndex = 6
        '
        'lblMax
        '
        Me.lblMax.AutoSize = True
        Me.lblMax.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMax.ForeColor = System.Drawing.Color.DarkGreen
        Me.lblMax.Location = New System.Drawing.Point(12, 116)
        Me.lblMax.Name = "lblMax"
        Me.lblMax.Size = New System.Drawing.Size(94, 13)
        Me.lblMax.TabIndex = 9
        Me.lblMax.Text = "Maximum Value"
        '
        'txtMax
        '
        Me.txtMax.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtMax.Location = New System.Drawing.Point(125, 114)
        Me.txtMax.Name = "txtMax"
        Me.txtMax.Size = New System.Drawing.Size(282, 20)
        Me.txtMax.TabIndex = 7
        '
        'lblScore
        '
        Me.lblScore.AutoSize = True
        Me.lblScore.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblScore.ForeColor = System.Drawing.Color.DarkGreen
        Me.lblScore.Location = New System.Drawing.Point(12, 38)
        Me.lblScore.Name = "lblScore"
        Me.lblScore.Size = New System.Drawing.Size(74, 13)
        Me.lblScore.TabIndex = 5
        Me.lblScore.Text = "Delta Score"
        '
        'txtScore
        '
        Me.txtScore.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtScore.Location = New System.Drawing.Point(125, 36)
        Me.txtScore.Name = "txtScore"
        Me.txtScore.Size = New System.Drawing.Size(282, 20)
        Me.txtScore.TabIndex = 4
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(108, 12)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(11, 13)
        Me.Label8.TabIndex = 143
        Me.Label8.Text = "*"
        '
        'btnDeltaCategoryRefresh
        '
        Me.btnDeltaCategoryRefresh.BackColor = System.Drawing.Color.SteelBlue
        Me.btnDeltaCategoryRefresh.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnDeltaCategoryRefresh.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnDeltaCategoryRefresh.Image = My.Resources.Resources.refresh
        Me.btnDeltaCategoryRefresh.Location = New System.Drawing.Point(442, 9)
        Me.btnDeltaCategoryRefresh.Margin = New System.Windows.Forms.Padding(2)
        Me.btnDeltaCategoryRefresh.Name = "btnDeltaCategoryRefresh"
        Me.btnDeltaCategoryRefresh.Size = New System.Drawing.Size(21, 21)
        Me.btnDeltaCategoryRefresh.TabIndex = 3
        Me.btnDeltaCategoryRefresh.Text = "..."
        Me.btnDeltaCategoryRefresh.UseVisualStyleBackColor = False
        '
        'btnDeltaCategory
        '
        Me.btnDeltaCategory.BackColor = System.Drawing.Color.SteelBlue
        Me.btnDeltaCategory.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnDeltaCategory.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnDeltaCategory.Location = New System.Drawing.Point(412, 9)
        Me.btnDeltaCategory.Margin = New System.Windows.Forms.Padding(2)
        Me.btnDeltaCategory.Name = "btnDeltaCategory"
        Me.btnDeltaCategory.Size = New System.Drawing.Size(26, 21)
        Me.btnDeltaCategory.TabIndex = 2
        Me.btnDeltaCategory.Text = "..."
        Me.btnDeltaCategory.UseVisualStyleBackColor = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(12, 13)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(91, 13)
        Me.Label3.TabIndex = 139
        Me.Label3.Text = "Delta Category"
        '
        'cboDeltaCategory
        '
        Me.cboDeltaCategory.FormattingEnabled = True
        Me.cboDeltaCategory.Location = New System.Drawing.Point(125, 9)
        Me.cboDeltaCategory.Name = "cboDeltaCategory"
        Me.cboDeltaCategory.Size = New System.Drawing.Size(282, 21)
        Me.cboDeltaCategory.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(108, 38)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(11, 13)
        Me.Label2.TabIndex = 144
        Me.Label2.Text = "*"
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
        Me.btnBack.TabIndex = 11
        Me.btnBack.Text = "< Back"
        Me.btnBack.UseVisualStyleBackColor = False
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
        Me.btnNext.TabIndex = 12
        Me.btnNext.Text = "Next >"
        Me.btnNext.UseVisualStyleBackColor = False
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.BackColor = System.Drawing.Color.SteelBlue
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnCancel.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnCancel.Location = New System.Drawing.Point(460, 14)
        Me.btnCancel.Margin = New System.Windows.Forms.Padding(2)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(67, 29)
        Me.btnCancel.TabIndex = 17
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = False
        '
        'btnAddAnother
        '
        Me.btnAddAnother.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAddAnother.BackColor = System.Drawing.Color.SteelBlue
        Me.btnAddAnother.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnAddAnother.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnAddAnother.Location = New System.Drawing.Point(266, 14)
        Me.btnAddAnother.Margin = New System.Windows.Forms.Padding(2)
        Me.btnAddAnother.Name = "btnAddAnother"
        Me.btnAddAnother.Size = New System.Drawing.Size(93, 29)
        Me.btnAddAnother.TabIndex = 15
        Me.btnAddAnother.Text = "Add Another"
        Me.btnAddAnother.UseVisualStyleBackColor = False
        '
        'btnSaveandClose
        '
        Me.btnSaveandClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSaveandClose.BackColor = System.Drawing.Color.SteelBlue
        Me.btnSaveandClose.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSaveandClose.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnSaveandClose.Location = New System.Drawing.Point(363, 14)
        Me.btnSaveandClose.Margin = New System.Windows.Forms.Padding(2)
        Me.btnSaveandClose.Name = "btnSaveandClose"
        Me.btnSaveandClose.Size = New System.Drawing.Size(93, 29)
        Me.btnSaveandClose.TabIndex = 16
        Me.btnSaveandClose.Text = "Save && Close"
        Me.btnSaveandClose.UseVisualStyleBackColor = False
        '
        'lblSaveInfo
        '
        Me.lblSaveInfo.AutoSize = True
        Me.lblSaveInfo.BackColor = System.Drawing.Color.Transparent
        Me.lblSaveInfo.ForeColor = System.Drawing.Color.Green
        Me.lblSaveInfo.Location = New System.Drawing.Point(243, -1)
        Me.lblSaveInfo.Name = "lblSaveInfo"
        Me.lblSaveInfo.Size = New System.Drawing.Size(50, 13)
        Me.lblSaveInfo.TabIndex = 48
        Me.lblSaveInfo.Text = "SaveInfo"
        Me.lblSaveInfo.Visible = False
        '
        'Panelbtns
        '
        Me.Panelbtns.Controls.Add(Me.lblSaveInfo)
        Me.Panelbtns.Controls.Add(Me.btnSaveandClose)
        Me.Panelbtns.Controls.Add(Me.btnAddAnother)
        Me.Panelbtns.Controls.Add(Me.btnCancel)
        Me.Panelbtns.Controls.Add(Me.btnNext)
        Me.Panelbtns.Controls.Add(Me.btnBack)
        Me.Panelbtns.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panelbtns.Location = New System.Drawing.Point(0, 201)
        Me.Panelbtns.Margin = New System.Windows.Forms.Padding(2)
        Me.Panelbtns.Name = "Panelbtns"
        Me.Panelbtns.Size = New System.Drawing.Size(539, 61)
        Me.Panelbtns.TabIndex = 10
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Location = New System.Drawing.Point(284, 174)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(243, 13)
        Me.Label26.TabIndex = 145
        Me.Label26.Text = "(Bold - Required, Green - Numeric, * - Unique Key)"
        '
        'lblDeltaScoreName
        '
        Me.lblDeltaScoreName.AutoSize = True
        Me.lblDeltaScoreName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDeltaScoreName.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDeltaScoreName.Location = New System.Drawing.Point(12, 64)
        Me.lblDeltaScoreName.Name = "lblDeltaScoreName"
        Me.lblDeltaScoreName.Size = New System.Drawing.Size(94, 13)
        Me.lblDeltaScoreName.TabIndex = 146
        Me.lblDeltaScoreName.Text = "Delta Score Name"
        '
        'txtDeltaScoreName
        '
        Me.txtDeltaScoreName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtDeltaScoreName.Location = New System.Drawing.Point(125, 62)
        Me.txtDeltaScoreName.Name = "txtDeltaScoreName"
        Me.txtDeltaScoreName.Size = New System.Drawing.Size(282, 20)
        Me.txtDeltaScoreName.TabIndex = 5
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(413, 64)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(54, 13)
        Me.Label4.TabIndex = 209
        Me.Label4.Text = "(50 chars)"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(125, 137)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(322, 26)
        Me.Label5.TabIndex = 212
        Me.Label5.Text = "Note: If you change the Score, Min or Max Values, " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Recalculate Delta Scores (on the" &
    " Delta Category Bandings screen)"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(413, 36)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(117, 26)
        Me.Label6.TabIndex = 213
        Me.Label6.Text = "(integer (whole number)" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "between 0 and 100)"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(413, 88)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(80, 26)
        Me.Label7.TabIndex = 214
        Me.Label7.Text = "(number to 2 " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "decimal places)"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(413, 114)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(80, 26)
        Me.Label9.TabIndex = 215
        Me.Label9.Text = "(number to 2 " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "decimal places)"
        '
        'DeltaCategoryBanding_Details
        '
        Me.AcceptButton = Me.btnSaveandClose
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(539, 262)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.lblDeltaScoreName)
        Me.Controls.Add(Me.txtDeltaScoreName)
        Me.Controls.Add(Me.Label26)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.btnDeltaCategoryRefresh)
        Me.Controls.Add(Me.btnDeltaCategory)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.cboDeltaCategory)
        Me.Controls.Add(Me.lblScore)
        Me.Controls.Add(Me.txtScore)
        Me.Controls.Add(Me.lblMax)
        Me.Controls.Add(Me.txtMax)
        Me.Controls.Add(Me.lblMin)
        Me.Controls.Add(Me.txtMin)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Panelbtns)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DeltaCategoryBanding_Details"
        Me.ShowIcon = False
        Me.Text = "Delta Category Banding Details"
        Me.Panelbtns.ResumeLayout(False)
        Me.Panelbtns.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub


    Friend WithEvents Label1 As Label
    Friend WithEvents lblMin As Label
    Friend WithEvents txtMin As TextBox
    Friend WithEvents lblMax As Label
    Friend WithEvents txtMax As TextBox
    Friend WithEvents lblScore As Label
    Friend WithEvents txtScore As TextBox
    Friend WithEvents Label8 As Label
    Friend WithEvents btnDeltaCategoryRefresh As Button
    Friend WithEvents btnDeltaCategory As Button
    Friend WithEvents Label3 As Label
    Friend WithEvents cboDeltaCategory As ComboBox
    Friend WithEvents Label2 As Label
    Friend WithEvents btnBack As Button
    Friend WithEvents btnNext As Button
    Friend WithEvents btnCancel As Button
    Friend WithEvents btnAddAnother As Button
    Friend WithEvents btnSaveandClose As Button
    Friend WithEvents lblSaveInfo As Label
    Friend WithEvents Panelbtns As Panel
    Friend WithEvents Label26 As Label
    Friend WithEvents lblDeltaScoreName As Label
    Friend WithEvents txtDeltaScoreName As TextBox
    Friend WithEvents Label4 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents Label7 As Label
    Friend WithEvents Label9 As Label
End Class
