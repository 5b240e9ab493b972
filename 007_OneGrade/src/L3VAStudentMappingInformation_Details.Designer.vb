<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class L3VAStudentMappingInformation_Details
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
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.lblNoRecsInformation = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtStudentName = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtCurrentQualification = New System.Windows.Forms.TextBox()
        Me.btnAssignLearningAim = New System.Windows.Forms.Button()
        Me.ExtendedDataGridView1 = New OneGrade.ExtendedDataGridView()
        Me.lblStudentMappingInformation = New System.Windows.Forms.Label()
        Me.lblSaveInfo = New System.Windows.Forms.Label()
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
        Me.Panelbtns.Location = New System.Drawing.Point(0, 313)
        Me.Panelbtns.Margin = New System.Windows.Forms.Padding(2)
        Me.Panelbtns.Name = "Panelbtns"
        Me.Panelbtns.Size = New System.Drawing.Size(763, 61)
        Me.Panelbtns.TabIndex = 13
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnClose.BackColor = System.Drawing.Color.SteelBlue
        Me.btnClose.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnClose.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnClose.Location = New System.Drawing.Point(679, 14)
        Me.btnClose.Margin = New System.Windows.Forms.Padding(2)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(67, 29)
        Me.btnClose.TabIndex = 11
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
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.lblSaveInfo)
        Me.GroupBox1.Controls.Add(Me.lblNoRecsInformation)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.txtStudentName)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.txtCurrentQualification)
        Me.GroupBox1.Controls.Add(Me.btnAssignLearningAim)
        Me.GroupBox1.Controls.Add(Me.ExtendedDataGridView1)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 9)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(734, 288)
        Me.GroupBox1.TabIndex = 25
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Assign the Qualification to the correct enrolment record"
        '
        'lblNoRecsInformation
        '
        Me.lblNoRecsInformation.AutoSize = True
        Me.lblNoRecsInformation.Location = New System.Drawing.Point(7, 257)
        Me.lblNoRecsInformation.Name = "lblNoRecsInformation"
        Me.lblNoRecsInformation.Size = New System.Drawing.Size(394, 13)
        Me.lblNoRecsInformation.TabIndex = 40
        Me.lblNoRecsInformation.Text = "There are no enrolment records for this student to map the L3VAStudent record to."
        Me.lblNoRecsInformation.Visible = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(13, 21)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(78, 13)
        Me.Label2.TabIndex = 39
        Me.Label2.Text = "Student Name:"
        '
        'txtStudentName
        '
        Me.txtStudentName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtStudentName.Location = New System.Drawing.Point(224, 19)
        Me.txtStudentName.Name = "txtStudentName"
        Me.txtStudentName.ReadOnly = True
        Me.txtStudentName.Size = New System.Drawing.Size(497, 20)
        Me.txtStudentName.TabIndex = 38
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(13, 52)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(205, 13)
        Me.Label1.TabIndex = 37
        Me.Label1.Text = "Qualification for currently selected  record:"
        '
        'txtCurrentQualification
        '
        Me.txtCurrentQualification.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtCurrentQualification.Location = New System.Drawing.Point(224, 50)
        Me.txtCurrentQualification.Name = "txtCurrentQualification"
        Me.txtCurrentQualification.ReadOnly = True
        Me.txtCurrentQualification.Size = New System.Drawing.Size(497, 20)
        Me.txtCurrentQualification.TabIndex = 36
        '
        'btnAssignLearningAim
        '
        Me.btnAssignLearningAim.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnAssignLearningAim.BackColor = System.Drawing.Color.SteelBlue
        Me.btnAssignLearningAim.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnAssignLearningAim.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnAssignLearningAim.Location = New System.Drawing.Point(10, 249)
        Me.btnAssignLearningAim.Margin = New System.Windows.Forms.Padding(2)
        Me.btnAssignLearningAim.Name = "btnAssignLearningAim"
        Me.btnAssignLearningAim.Size = New System.Drawing.Size(135, 29)
        Me.btnAssignLearningAim.TabIndex = 33
        Me.btnAssignLearningAim.Text = "Assign Learning Aim"
        Me.btnAssignLearningAim.UseVisualStyleBackColor = False
        '
        'ExtendedDataGridView1
        '
        Me.ExtendedDataGridView1.BackColor = System.Drawing.SystemColors.Control
        Me.ExtendedDataGridView1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ExtendedDataGridView1.ColorCells = False
        Me.ExtendedDataGridView1.ColumnArrayList = Nothing
        Me.ExtendedDataGridView1.ColumnsToHide = Nothing
        Me.ExtendedDataGridView1.DataSource = Nothing
        Me.ExtendedDataGridView1.DataSourceType = ""
        Me.ExtendedDataGridView1.DefaultSortOrder = ""
        Me.ExtendedDataGridView1.DetailsForm = Nothing
        Me.ExtendedDataGridView1.FooterFields = ""
        Me.ExtendedDataGridView1.FrozenColumns = 0
        Me.ExtendedDataGridView1.Location = New System.Drawing.Point(10, 92)
        Me.ExtendedDataGridView1.Margin = New System.Windows.Forms.Padding(2)
        Me.ExtendedDataGridView1.Name = "ExtendedDataGridView1"
        Me.ExtendedDataGridView1.ParentGridForm = Nothing
        Me.ExtendedDataGridView1.ReplacementHeaderTextColumnArrayList = Nothing
        Me.ExtendedDataGridView1.ShowFooter = False
        Me.ExtendedDataGridView1.Size = New System.Drawing.Size(711, 146)
        Me.ExtendedDataGridView1.TabIndex = 31
        Me.ExtendedDataGridView1.WhereClause = ""
        '
        'lblStudentMappingInformation
        '
        Me.lblStudentMappingInformation.AutoSize = True
        Me.lblStudentMappingInformation.Location = New System.Drawing.Point(145, 9)
        Me.lblStudentMappingInformation.Name = "lblStudentMappingInformation"
        Me.lblStudentMappingInformation.Size = New System.Drawing.Size(427, 13)
        Me.lblStudentMappingInformation.TabIndex = 27
        Me.lblStudentMappingInformation.Text = "Please use the L3VA Student && Mapping screen to map a Student to the selected re" &
    "cord."
        Me.lblStudentMappingInformation.Visible = False
        '
        'lblSaveInfo
        '
        Me.lblSaveInfo.AutoSize = True
        Me.lblSaveInfo.BackColor = System.Drawing.Color.Transparent
        Me.lblSaveInfo.ForeColor = System.Drawing.Color.Green
        Me.lblSaveInfo.Location = New System.Drawing.Point(150, 257)
        Me.lblSaveInfo.Name = "lblSaveInfo"
        Me.lblSaveInfo.Size = New System.Drawing.Size(50, 13)
        Me.lblSaveInfo.TabIndex = 41
        Me.lblSaveInfo.Text = "SaveInfo"
        Me.lblSaveInfo.Visible = False
        '
        'L3VAStudentMappingInformation_Details
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(763, 374)
        Me.Controls.Add(Me.lblStudentMappingInformation)
        Me.Controls.Add(Me.Panelbtns)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "L3VAStudentMappingInformation_Details"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "L3VAStudent Details"
        Me.Panelbtns.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout

End Sub
    Friend WithEvents Panelbtns As System.Windows.Forms.Panel
    Friend WithEvents btnNext As System.Windows.Forms.Button
    Friend WithEvents btnBack As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents ExtendedDataGridView1 As ExtendedDataGridView
    Friend WithEvents btnAssignLearningAim As Button
    Friend WithEvents Label1 As Label
    Friend WithEvents txtCurrentQualification As TextBox
    Friend WithEvents Label2 As Label
    Friend WithEvents txtStudentName As TextBox
    Friend WithEvents lblNoRecsInformation As Label
    Friend WithEvents lblStudentMappingInformation As Label
    Friend WithEvents lblSaveInfo As Label
End Class
