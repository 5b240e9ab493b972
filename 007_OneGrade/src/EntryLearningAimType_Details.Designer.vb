<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class EntryLearningAimType_Details
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.Panelbtns = New System.Windows.Forms.Panel()
        Me.lblSaveInfo = New System.Windows.Forms.Label()
        Me.btnSaveandClose = New System.Windows.Forms.Button()
        Me.btnAddAnother = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnNext = New System.Windows.Forms.Button()
        Me.btnBack = New System.Windows.Forms.Button()
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.txtTitle = New System.Windows.Forms.TextBox()
        Me.lblGCSE = New System.Windows.Forms.Label()
        Me.chkGCSE = New System.Windows.Forms.CheckBox()
        Me.chkIsObsolete = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblIsObsolete = New System.Windows.Forms.Label()
        Me.Panelbtns.SuspendLayout()
        Me.SuspendLayout()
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
        Me.Panelbtns.Location = New System.Drawing.Point(0, 106)
        Me.Panelbtns.Margin = New System.Windows.Forms.Padding(2)
        Me.Panelbtns.Name = "Panelbtns"
        Me.Panelbtns.Size = New System.Drawing.Size(509, 61)
        Me.Panelbtns.TabIndex = 13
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
        'btnSaveandClose
        '
        Me.btnSaveandClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSaveandClose.BackColor = System.Drawing.Color.SteelBlue
        Me.btnSaveandClose.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSaveandClose.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnSaveandClose.Location = New System.Drawing.Point(333, 14)
        Me.btnSaveandClose.Margin = New System.Windows.Forms.Padding(2)
        Me.btnSaveandClose.Name = "btnSaveandClose"
        Me.btnSaveandClose.Size = New System.Drawing.Size(93, 29)
        Me.btnSaveandClose.TabIndex = 7
        Me.btnSaveandClose.Text = "Save && Close"
        Me.btnSaveandClose.UseVisualStyleBackColor = False
        '
        'btnAddAnother
        '
        Me.btnAddAnother.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAddAnother.BackColor = System.Drawing.Color.SteelBlue
        Me.btnAddAnother.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnAddAnother.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnAddAnother.Location = New System.Drawing.Point(236, 14)
        Me.btnAddAnother.Margin = New System.Windows.Forms.Padding(2)
        Me.btnAddAnother.Name = "btnAddAnother"
        Me.btnAddAnother.Size = New System.Drawing.Size(93, 29)
        Me.btnAddAnother.TabIndex = 6
        Me.btnAddAnother.Text = "Add Another"
        Me.btnAddAnother.UseVisualStyleBackColor = False
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.BackColor = System.Drawing.Color.SteelBlue
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnCancel.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnCancel.Location = New System.Drawing.Point(430, 14)
        Me.btnCancel.Margin = New System.Windows.Forms.Padding(2)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(67, 29)
        Me.btnCancel.TabIndex = 8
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
        Me.btnNext.TabIndex = 5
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
        Me.btnBack.TabIndex = 4
        Me.btnBack.Text = "< Back"
        Me.btnBack.UseVisualStyleBackColor = False
        '
        'lblTitle
        '
        Me.lblTitle.AutoSize = True
        Me.lblTitle.Location = New System.Drawing.Point(12, 12)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(27, 13)
        Me.lblTitle.TabIndex = 35
        Me.lblTitle.Text = "Title"
        '
        'txtTitle
        '
        Me.txtTitle.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtTitle.Location = New System.Drawing.Point(93, 10)
        Me.txtTitle.Name = "txtTitle"
        Me.txtTitle.Size = New System.Drawing.Size(378, 20)
        Me.txtTitle.TabIndex = 1
        '
        'lblGCSE
        '
        Me.lblGCSE.AutoSize = True
        Me.lblGCSE.Location = New System.Drawing.Point(12, 49)
        Me.lblGCSE.Name = "lblGCSE"
        Me.lblGCSE.Size = New System.Drawing.Size(42, 13)
        Me.lblGCSE.TabIndex = 37
        Me.lblGCSE.Text = "GCSE?"
        '
        'chkGCSE
        '
        Me.chkGCSE.AutoSize = True
        Me.chkGCSE.Location = New System.Drawing.Point(93, 48)
        Me.chkGCSE.Name = "chkGCSE"
        Me.chkGCSE.Size = New System.Drawing.Size(15, 14)
        Me.chkGCSE.TabIndex = 2
        Me.chkGCSE.UseVisualStyleBackColor = True
        '
        'chkIsObsolete
        '
        Me.chkIsObsolete.AutoSize = True
        Me.chkIsObsolete.Location = New System.Drawing.Point(93, 77)
        Me.chkIsObsolete.Name = "chkIsObsolete"
        Me.chkIsObsolete.Size = New System.Drawing.Size(15, 14)
        Me.chkIsObsolete.TabIndex = 2
        Me.chkIsObsolete.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 78)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(0, 13)
        Me.Label1.TabIndex = 39
        '
        'lblIsObsolete
        '
        Me.lblIsObsolete.AutoSize = True
        Me.lblIsObsolete.Location = New System.Drawing.Point(12, 79)
        Me.lblIsObsolete.Name = "lblIsObsolete"
        Me.lblIsObsolete.Size = New System.Drawing.Size(55, 13)
        Me.lblIsObsolete.TabIndex = 40
        Me.lblIsObsolete.Text = "Obsolete?"
        '
        'EntryLearningAimType_Details
        '
        Me.AcceptButton = Me.btnSaveandClose
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(509, 167)
        Me.Controls.Add(Me.lblIsObsolete)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.chkIsObsolete)
        Me.Controls.Add(Me.chkGCSE)
        Me.Controls.Add(Me.lblGCSE)
        Me.Controls.Add(Me.lblTitle)
        Me.Controls.Add(Me.Panelbtns)
        Me.Controls.Add(Me.txtTitle)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "EntryLearningAimType_Details"
        Me.ShowIcon = False
        Me.Text = "Entry Learning Aim Type Details"
        Me.Panelbtns.ResumeLayout(False)
        Me.Panelbtns.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Panelbtns As System.Windows.Forms.Panel
    Friend WithEvents btnNext As System.Windows.Forms.Button
    Friend WithEvents btnBack As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents txtTitle As System.Windows.Forms.TextBox
    Friend WithEvents lblGCSE As System.Windows.Forms.Label
    Friend WithEvents chkGCSE As System.Windows.Forms.CheckBox
    Friend WithEvents btnAddAnother As System.Windows.Forms.Button
    Friend WithEvents btnSaveandClose As System.Windows.Forms.Button
    Friend WithEvents chkIsObsolete As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblIsObsolete As System.Windows.Forms.Label
    Friend WithEvents lblSaveInfo As System.Windows.Forms.Label
End Class
