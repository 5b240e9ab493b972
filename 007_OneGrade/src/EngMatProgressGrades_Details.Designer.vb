<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EngMatProgressGrades_Details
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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtCurrentLearningAim = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtGrade = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.cboAltGradeSaveLocation = New System.Windows.Forms.ComboBox()
        Me.btnMapGrade = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtAltGrade = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.lblSaveInfo = New System.Windows.Forms.Label()
        Me.txtCappedPoints = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txtEngMatType = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtCappedPoints_from1920 = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.btnSaveDisplayInWeb = New System.Windows.Forms.Button()
        Me.chkDisplayInWeb = New System.Windows.Forms.CheckBox()
        Me.lblSaveInfoDisplayInWeb = New System.Windows.Forms.Label()
        Me.Panelbtns.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panelbtns
        '
        Me.Panelbtns.Controls.Add(Me.btnClose)
        Me.Panelbtns.Controls.Add(Me.btnNext)
        Me.Panelbtns.Controls.Add(Me.btnBack)
        Me.Panelbtns.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panelbtns.Location = New System.Drawing.Point(0, 205)
        Me.Panelbtns.Margin = New System.Windows.Forms.Padding(2)
        Me.Panelbtns.Name = "Panelbtns"
        Me.Panelbtns.Size = New System.Drawing.Size(899, 61)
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
        Me.Label1.Size = New System.Drawing.Size(71, 13)
        Me.Label1.TabIndex = 35
        Me.Label1.Text = "Learning Aim:"
        '
        'txtCurrentLearningAim
        '
        Me.txtCurrentLearningAim.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtCurrentLearningAim.Location = New System.Drawing.Point(84, 10)
        Me.txtCurrentLearningAim.Name = "txtCurrentLearningAim"
        Me.txtCurrentLearningAim.ReadOnly = True
        Me.txtCurrentLearningAim.Size = New System.Drawing.Size(795, 20)
        Me.txtCurrentLearningAim.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 38)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(39, 13)
        Me.Label2.TabIndex = 36
        Me.Label2.Text = "Grade:"
        '
        'txtGrade
        '
        Me.txtGrade.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtGrade.Location = New System.Drawing.Point(84, 36)
        Me.txtGrade.Name = "txtGrade"
        Me.txtGrade.ReadOnly = True
        Me.txtGrade.Size = New System.Drawing.Size(91, 20)
        Me.txtGrade.TabIndex = 2
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(13, 22)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(157, 13)
        Me.Label5.TabIndex = 42
        Me.Label5.Text = "The Grade above is mapped to:"
        '
        'cboAltGradeSaveLocation
        '
        Me.cboAltGradeSaveLocation.FormattingEnabled = True
        Me.cboAltGradeSaveLocation.Location = New System.Drawing.Point(172, 19)
        Me.cboAltGradeSaveLocation.Name = "cboAltGradeSaveLocation"
        Me.cboAltGradeSaveLocation.Size = New System.Drawing.Size(270, 21)
        Me.cboAltGradeSaveLocation.TabIndex = 11
        '
        'btnMapGrade
        '
        Me.btnMapGrade.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnMapGrade.BackColor = System.Drawing.Color.SteelBlue
        Me.btnMapGrade.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnMapGrade.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnMapGrade.Location = New System.Drawing.Point(338, 45)
        Me.btnMapGrade.Margin = New System.Windows.Forms.Padding(2)
        Me.btnMapGrade.Name = "btnMapGrade"
        Me.btnMapGrade.Size = New System.Drawing.Size(104, 29)
        Me.btnMapGrade.TabIndex = 13
        Me.btnMapGrade.Text = "Map Grade"
        Me.btnMapGrade.UseVisualStyleBackColor = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.txtAltGrade)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.lblSaveInfo)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.btnMapGrade)
        Me.GroupBox1.Controls.Add(Me.cboAltGradeSaveLocation)
        Me.GroupBox1.Location = New System.Drawing.Point(16, 62)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(678, 130)
        Me.GroupBox1.TabIndex = 10
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Visible = False
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(13, 85)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(401, 26)
        Me.Label6.TabIndex = 49
        Me.Label6.Text = "To change the Alternate Grade, edit text and press the ""Map Grade"" button." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "To remove the Alternate " &
    "Grade, remove the text and press the ""Map Grade"" button."
        '
        'txtAltGrade
        '
        Me.txtAltGrade.Location = New System.Drawing.Point(172, 47)
        Me.txtAltGrade.Name = "txtAltGrade"
        Me.txtAltGrade.Size = New System.Drawing.Size(138, 20)
        Me.txtAltGrade.TabIndex = 12
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(13, 50)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(84, 13)
        Me.Label4.TabIndex = 47
        Me.Label4.Text = "Alternate Grade:"
        '
        'lblSaveInfo
        '
        Me.lblSaveInfo.AutoSize = True
        Me.lblSaveInfo.ForeColor = System.Drawing.Color.Green
        Me.lblSaveInfo.Location = New System.Drawing.Point(447, 47)
        Me.lblSaveInfo.Name = "lblSaveInfo"
        Me.lblSaveInfo.Size = New System.Drawing.Size(219, 13)
        Me.lblSaveInfo.TabIndex = 46
        Me.lblSaveInfo.Text = "The Grade Mapping was saved successfully."
        Me.lblSaveInfo.Visible = False
        '
        'txtCappedPoints
        '
        Me.txtCappedPoints.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtCappedPoints.Location = New System.Drawing.Point(283, 36)
        Me.txtCappedPoints.Name = "txtCappedPoints"
        Me.txtCappedPoints.ReadOnly = True
        Me.txtCappedPoints.Size = New System.Drawing.Size(91, 20)
        Me.txtCappedPoints.TabIndex = 3
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(198, 38)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(79, 13)
        Me.Label7.TabIndex = 49
        Me.Label7.Text = "Capped Points:"
        '
        'txtEngMatType
        '
        Me.txtEngMatType.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtEngMatType.Location = New System.Drawing.Point(728, 36)
        Me.txtEngMatType.Name = "txtEngMatType"
        Me.txtEngMatType.ReadOnly = True
        Me.txtEngMatType.Size = New System.Drawing.Size(151, 20)
        Me.txtEngMatType.TabIndex = 5
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(688, 38)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(34, 13)
        Me.Label3.TabIndex = 51
        Me.Label3.Text = "Type:"
        '
        'txtCappedPoints_from1920
        '
        Me.txtCappedPoints_from1920.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtCappedPoints_from1920.Location = New System.Drawing.Point(554, 36)
        Me.txtCappedPoints_from1920.Name = "txtCappedPoints_from1920"
        Me.txtCappedPoints_from1920.ReadOnly = True
        Me.txtCappedPoints_from1920.Size = New System.Drawing.Size(91, 20)
        Me.txtCappedPoints_from1920.TabIndex = 4
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(414, 38)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(134, 13)
        Me.Label8.TabIndex = 53
        Me.Label8.Text = "Capped Points from 19/20:"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.lblSaveInfoDisplayInWeb)
        Me.GroupBox2.Controls.Add(Me.btnSaveDisplayInWeb)
        Me.GroupBox2.Controls.Add(Me.chkDisplayInWeb)
        Me.GroupBox2.Location = New System.Drawing.Point(728, 62)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(150, 100)
        Me.GroupBox2.TabIndex = 56
        Me.GroupBox2.TabStop = False
        '
        'btnSaveDisplayInWeb
        '
        Me.btnSaveDisplayInWeb.BackColor = System.Drawing.Color.SteelBlue
        Me.btnSaveDisplayInWeb.DialogResult = System.Windows.Forms.DialogResult.None
        Me.btnSaveDisplayInWeb.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSaveDisplayInWeb.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnSaveDisplayInWeb.Location = New System.Drawing.Point(24, 44)
        Me.btnSaveDisplayInWeb.Margin = New System.Windows.Forms.Padding(2)
        Me.btnSaveDisplayInWeb.Name = "btnSaveDisplayInWeb"
        Me.btnSaveDisplayInWeb.Size = New System.Drawing.Size(67, 29)
        Me.btnSaveDisplayInWeb.TabIndex = 16
        Me.btnSaveDisplayInWeb.Text = "Save"
        Me.btnSaveDisplayInWeb.UseVisualStyleBackColor = False
        '
        'chkDisplayInWeb
        '
        Me.chkDisplayInWeb.AutoSize = True
        Me.chkDisplayInWeb.Location = New System.Drawing.Point(24, 21)
        Me.chkDisplayInWeb.Name = "chkDisplayInWeb"
        Me.chkDisplayInWeb.Size = New System.Drawing.Size(104, 17)
        Me.chkDisplayInWeb.TabIndex = 15
        Me.chkDisplayInWeb.Text = "Display In Web?"
        Me.chkDisplayInWeb.UseVisualStyleBackColor = True
        '
        'lblSaveInfoDisplayInWeb
        '
        Me.lblSaveInfoDisplayInWeb.AutoSize = True
        Me.lblSaveInfoDisplayInWeb.ForeColor = System.Drawing.Color.Green
        Me.lblSaveInfoDisplayInWeb.Location = New System.Drawing.Point(21, 75)
        Me.lblSaveInfoDisplayInWeb.Name = "lblSaveInfoDisplayInWeb"
        Me.lblSaveInfoDisplayInWeb.Size = New System.Drawing.Size(101, 13)
        Me.lblSaveInfoDisplayInWeb.TabIndex = 58
        Me.lblSaveInfoDisplayInWeb.Text = "Saved successfully."
        Me.lblSaveInfoDisplayInWeb.Visible = False
        '
        'EngMatProgressGrades_Details
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(899, 266)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.txtCappedPoints_from1920)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.txtEngMatType)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtCappedPoints)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.txtGrade)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Panelbtns)
        Me.Controls.Add(Me.txtCurrentLearningAim)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "EngMatProgressGrades_Details"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "English / Maths Progress Grades Details"
        Me.Panelbtns.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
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
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents cboAltGradeSaveLocation As System.Windows.Forms.ComboBox
    Friend WithEvents btnMapGrade As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents lblSaveInfo As System.Windows.Forms.Label
    Friend WithEvents txtCappedPoints As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtEngMatType As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtAltGrade As System.Windows.Forms.TextBox
    Friend WithEvents txtCappedPoints_from1920 As TextBox
    Friend WithEvents Label8 As Label
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents lblSaveInfoDisplayInWeb As Label
    Friend WithEvents btnSaveDisplayInWeb As Button
    Friend WithEvents chkDisplayInWeb As CheckBox
End Class
