<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class StudentQOEByQual_Details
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(StudentQOEByQual_Details))
        Me.Panelbtns = New System.Windows.Forms.Panel()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.btnNext = New System.Windows.Forms.Button()
        Me.btnBack = New System.Windows.Forms.Button()
        Me.lblType = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cboEntryLearningAimTypeID = New System.Windows.Forms.ComboBox()
        Me.lblInformation = New System.Windows.Forms.Label()
        Me.lblInformation2 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtCurrentLearningAim = New System.Windows.Forms.TextBox()
        Me.btnAssign = New System.Windows.Forms.Button()
        Me.lblSaveInfo = New System.Windows.Forms.Label()
        Me.lblQOEDetailInfo = New System.Windows.Forms.Label()
        Me.lblGradeMappingInfo = New System.Windows.Forms.Label()
        Me.btnRemoveMapping = New System.Windows.Forms.Button()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.lblMappedGrade = New System.Windows.Forms.Label()
        Me.txtMappedGrade = New System.Windows.Forms.TextBox()
        Me.txtGrade = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.btnMapGrade = New System.Windows.Forms.Button()
        Me.cboSelectMappedGrade = New System.Windows.Forms.ComboBox()
        Me.cboAltGradeSaveLocation = New System.Windows.Forms.ComboBox()
        Me.ExtendedDataGridView1 = New OneGrade.ExtendedDataGridView()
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
        Me.Panelbtns.Location = New System.Drawing.Point(0, 474)
        Me.Panelbtns.Margin = New System.Windows.Forms.Padding(2)
        Me.Panelbtns.Name = "Panelbtns"
        Me.Panelbtns.Size = New System.Drawing.Size(884, 61)
        Me.Panelbtns.TabIndex = 13
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.BackColor = System.Drawing.Color.SteelBlue
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnClose.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnClose.Location = New System.Drawing.Point(805, 14)
        Me.btnClose.Margin = New System.Windows.Forms.Padding(2)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(67, 29)
        Me.btnClose.TabIndex = 14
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
        'lblType
        '
        Me.lblType.AutoSize = True
        Me.lblType.Location = New System.Drawing.Point(12, 81)
        Me.lblType.Name = "lblType"
        Me.lblType.Size = New System.Drawing.Size(31, 13)
        Me.lblType.TabIndex = 35
        Me.lblType.Text = "Type"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 78)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(0, 13)
        Me.Label1.TabIndex = 39
        '
        'cboEntryLearningAimTypeID
        '
        Me.cboEntryLearningAimTypeID.FormattingEnabled = True
        Me.cboEntryLearningAimTypeID.Location = New System.Drawing.Point(89, 78)
        Me.cboEntryLearningAimTypeID.Name = "cboEntryLearningAimTypeID"
        Me.cboEntryLearningAimTypeID.Size = New System.Drawing.Size(272, 21)
        Me.cboEntryLearningAimTypeID.TabIndex = 2
        '
        'lblInformation
        '
        Me.lblInformation.AutoSize = True
        Me.lblInformation.Location = New System.Drawing.Point(86, 113)
        Me.lblInformation.Name = "lblInformation"
        Me.lblInformation.Size = New System.Drawing.Size(213, 26)
        Me.lblInformation.TabIndex = 3
        Me.lblInformation.Text = "Note: This Entry Learning Aim Type cannot " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "be changed because it is a system setting." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'lblInformation2
        '
        Me.lblInformation2.AutoSize = True
        Me.lblInformation2.Location = New System.Drawing.Point(86, 150)
        Me.lblInformation2.Name = "lblInformation2"
        Me.lblInformation2.Size = New System.Drawing.Size(243, 39)
        Me.lblInformation2.TabIndex = 4
        Me.lblInformation2.Text = "Please note that changing the Learning Aim Type " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "will affect this Lea" &
    "rning Aim for all the " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "student QOE records." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 14)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(68, 13)
        Me.Label2.TabIndex = 43
        Me.Label2.Text = "Learning Aim"
        '
        'txtCurrentLearningAim
        '
        Me.txtCurrentLearningAim.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtCurrentLearningAim.Location = New System.Drawing.Point(89, 12)
        Me.txtCurrentLearningAim.Multiline = True
        Me.txtCurrentLearningAim.Name = "txtCurrentLearningAim"
        Me.txtCurrentLearningAim.ReadOnly = True
        Me.txtCurrentLearningAim.Size = New System.Drawing.Size(272, 57)
        Me.txtCurrentLearningAim.TabIndex = 1
        '
        'btnAssign
        '
        Me.btnAssign.BackColor = System.Drawing.Color.SteelBlue
        Me.btnAssign.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnAssign.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnAssign.Location = New System.Drawing.Point(85, 200)
        Me.btnAssign.Margin = New System.Windows.Forms.Padding(2)
        Me.btnAssign.Name = "btnAssign"
        Me.btnAssign.Size = New System.Drawing.Size(135, 29)
        Me.btnAssign.TabIndex = 3
        Me.btnAssign.Text = "Assign Type"
        Me.btnAssign.UseVisualStyleBackColor = False
        Me.btnAssign.Visible = False
        '
        'lblSaveInfo
        '
        Me.lblSaveInfo.AutoSize = True
        Me.lblSaveInfo.BackColor = System.Drawing.Color.Transparent
        Me.lblSaveInfo.ForeColor = System.Drawing.Color.Green
        Me.lblSaveInfo.Location = New System.Drawing.Point(225, 208)
        Me.lblSaveInfo.Name = "lblSaveInfo"
        Me.lblSaveInfo.Size = New System.Drawing.Size(50, 13)
        Me.lblSaveInfo.TabIndex = 46
        Me.lblSaveInfo.Text = "SaveInfo"
        Me.lblSaveInfo.Visible = False
        '
        'lblQOEDetailInfo
        '
        Me.lblQOEDetailInfo.AutoSize = True
        Me.lblQOEDetailInfo.Location = New System.Drawing.Point(374, 11)
        Me.lblQOEDetailInfo.Name = "lblQOEDetailInfo"
        Me.lblQOEDetailInfo.Size = New System.Drawing.Size(414, 13)
        Me.lblQOEDetailInfo.TabIndex = 48
        Me.lblQOEDetailInfo.Text = "Students with Quals on Entry for this Learning Aim and showing if the grade is ma" & _
    "pped:"
        '
        'lblGradeMappingInfo
        '
        Me.lblGradeMappingInfo.AutoSize = True
        Me.lblGradeMappingInfo.ForeColor = System.Drawing.Color.Green
        Me.lblGradeMappingInfo.Location = New System.Drawing.Point(503, 290)
        Me.lblGradeMappingInfo.Name = "lblGradeMappingInfo"
        Me.lblGradeMappingInfo.Size = New System.Drawing.Size(219, 13)
        Me.lblGradeMappingInfo.TabIndex = 65
        Me.lblGradeMappingInfo.Text = "The Grade Mapping was saved successfully."
        Me.lblGradeMappingInfo.Visible = False
        '
        'btnRemoveMapping
        '
        Me.btnRemoveMapping.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnRemoveMapping.BackColor = System.Drawing.Color.SteelBlue
        Me.btnRemoveMapping.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnRemoveMapping.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnRemoveMapping.Location = New System.Drawing.Point(394, 290)
        Me.btnRemoveMapping.Margin = New System.Windows.Forms.Padding(2)
        Me.btnRemoveMapping.Name = "btnRemoveMapping"
        Me.btnRemoveMapping.Size = New System.Drawing.Size(104, 29)
        Me.btnRemoveMapping.TabIndex = 6
        Me.btnRemoveMapping.Text = "Remove Mapping"
        Me.btnRemoveMapping.UseVisualStyleBackColor = False
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(17, 251)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(93, 13)
        Me.Label9.TabIndex = 62
        Me.Label9.Text = "Grade Mapping"
        '
        'lblMappedGrade
        '
        Me.lblMappedGrade.AutoSize = True
        Me.lblMappedGrade.Location = New System.Drawing.Point(19, 298)
        Me.lblMappedGrade.Name = "lblMappedGrade"
        Me.lblMappedGrade.Size = New System.Drawing.Size(242, 13)
        Me.lblMappedGrade.TabIndex = 64
        Me.lblMappedGrade.Text = "Mapped Grade for currently selected Entry record:"
        '
        'txtMappedGrade
        '
        Me.txtMappedGrade.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtMappedGrade.Location = New System.Drawing.Point(263, 296)
        Me.txtMappedGrade.Name = "txtMappedGrade"
        Me.txtMappedGrade.ReadOnly = True
        Me.txtMappedGrade.Size = New System.Drawing.Size(125, 20)
        Me.txtMappedGrade.TabIndex = 5
        '
        'txtGrade
        '
        Me.txtGrade.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtGrade.Location = New System.Drawing.Point(263, 270)
        Me.txtGrade.Name = "txtGrade"
        Me.txtGrade.ReadOnly = True
        Me.txtGrade.Size = New System.Drawing.Size(125, 20)
        Me.txtGrade.TabIndex = 4
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(19, 272)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(197, 13)
        Me.Label7.TabIndex = 63
        Me.Label7.Text = "Grade for currently selected Entry record"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.btnMapGrade)
        Me.GroupBox1.Controls.Add(Me.cboSelectMappedGrade)
        Me.GroupBox1.Controls.Add(Me.cboAltGradeSaveLocation)
        Me.GroupBox1.Location = New System.Drawing.Point(22, 330)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(635, 136)
        Me.GroupBox1.TabIndex = 66
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Visible = False
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(6, 16)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(526, 52)
        Me.Label6.TabIndex = 45
        Me.Label6.Text = resources.GetString("Label6.Text")
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(4, 79)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(153, 13)
        Me.Label4.TabIndex = 41
        Me.Label4.Text = "Map the Entry record Grade to:"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(4, 109)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(87, 13)
        Me.Label5.TabIndex = 42
        Me.Label5.Text = "and save this as:"
        '
        'btnMapGrade
        '
        Me.btnMapGrade.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnMapGrade.BackColor = System.Drawing.Color.SteelBlue
        Me.btnMapGrade.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnMapGrade.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnMapGrade.Location = New System.Drawing.Point(449, 101)
        Me.btnMapGrade.Margin = New System.Windows.Forms.Padding(2)
        Me.btnMapGrade.Name = "btnMapGrade"
        Me.btnMapGrade.Size = New System.Drawing.Size(104, 29)
        Me.btnMapGrade.TabIndex = 9
        Me.btnMapGrade.Text = "Map Grade"
        Me.btnMapGrade.UseVisualStyleBackColor = False
        '
        'cboSelectMappedGrade
        '
        Me.cboSelectMappedGrade.FormattingEnabled = True
        Me.cboSelectMappedGrade.Location = New System.Drawing.Point(163, 76)
        Me.cboSelectMappedGrade.Name = "cboSelectMappedGrade"
        Me.cboSelectMappedGrade.Size = New System.Drawing.Size(270, 21)
        Me.cboSelectMappedGrade.TabIndex = 7
        '
        'cboAltGradeSaveLocation
        '
        Me.cboAltGradeSaveLocation.FormattingEnabled = True
        Me.cboAltGradeSaveLocation.Location = New System.Drawing.Point(163, 106)
        Me.cboAltGradeSaveLocation.Name = "cboAltGradeSaveLocation"
        Me.cboAltGradeSaveLocation.Size = New System.Drawing.Size(270, 21)
        Me.cboAltGradeSaveLocation.TabIndex = 8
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
        Me.ExtendedDataGridView1.DataViewName = ""
        Me.ExtendedDataGridView1.DefaultSortOrder = ""
        Me.ExtendedDataGridView1.DetailsForm = Nothing
        Me.ExtendedDataGridView1.FooterFields = ""
        Me.ExtendedDataGridView1.FrozenColumns = 0
        Me.ExtendedDataGridView1.HeaderFontSize = New Decimal(0)
        Me.ExtendedDataGridView1.Location = New System.Drawing.Point(374, 29)
        Me.ExtendedDataGridView1.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.ExtendedDataGridView1.Name = "ExtendedDataGridView1"
        Me.ExtendedDataGridView1.ParentGridForm = Nothing
        Me.ExtendedDataGridView1.ReplacementHeaderTextColumnArrayList = Nothing
        Me.ExtendedDataGridView1.RetainFilterFields = False
        Me.ExtendedDataGridView1.ShowFooter = False
        Me.ExtendedDataGridView1.ShowOrigAdj = False
        Me.ExtendedDataGridView1.Size = New System.Drawing.Size(499, 200)
        Me.ExtendedDataGridView1.TabIndex = 20
        Me.ExtendedDataGridView1.WhereClause = ""
        '
        'StudentQOEByQual_Details
        '
        Me.AcceptButton = Me.btnAssign
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(884, 535)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.lblGradeMappingInfo)
        Me.Controls.Add(Me.btnRemoveMapping)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.lblMappedGrade)
        Me.Controls.Add(Me.txtMappedGrade)
        Me.Controls.Add(Me.txtGrade)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.lblQOEDetailInfo)
        Me.Controls.Add(Me.ExtendedDataGridView1)
        Me.Controls.Add(Me.lblSaveInfo)
        Me.Controls.Add(Me.btnAssign)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtCurrentLearningAim)
        Me.Controls.Add(Me.lblInformation2)
        Me.Controls.Add(Me.lblInformation)
        Me.Controls.Add(Me.cboEntryLearningAimTypeID)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lblType)
        Me.Controls.Add(Me.Panelbtns)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "StudentQOEByQual_Details"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Student QOE By Qual Details"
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
    Friend WithEvents lblType As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cboEntryLearningAimTypeID As System.Windows.Forms.ComboBox
    Friend WithEvents lblInformation As System.Windows.Forms.Label
    Friend WithEvents lblInformation2 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtCurrentLearningAim As System.Windows.Forms.TextBox
    Friend WithEvents btnAssign As System.Windows.Forms.Button
    Friend WithEvents lblSaveInfo As System.Windows.Forms.Label
    Friend WithEvents ExtendedDataGridView1 As OneGrade.ExtendedDataGridView
    Friend WithEvents lblQOEDetailInfo As System.Windows.Forms.Label
    Friend WithEvents lblGradeMappingInfo As System.Windows.Forms.Label
    Friend WithEvents btnRemoveMapping As System.Windows.Forms.Button
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents lblMappedGrade As System.Windows.Forms.Label
    Friend WithEvents txtMappedGrade As System.Windows.Forms.TextBox
    Friend WithEvents txtGrade As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents btnMapGrade As System.Windows.Forms.Button
    Friend WithEvents cboSelectMappedGrade As System.Windows.Forms.ComboBox
    Friend WithEvents cboAltGradeSaveLocation As System.Windows.Forms.ComboBox
End Class
