<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EngMatEnrolment_Details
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(EngMatEnrolment_Details))
        Me.Panelbtns = New System.Windows.Forms.Panel()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.btnNext = New System.Windows.Forms.Button()
        Me.btnBack = New System.Windows.Forms.Button()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.Enrolments = New System.Windows.Forms.TabPage()
        Me.lblRemoveMappingInfo = New System.Windows.Forms.Label()
        Me.btnRemoveMapping = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.lblSaveInfo = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.btnMapGrade = New System.Windows.Forms.Button()
        Me.cboSelectMappedGrade = New System.Windows.Forms.ComboBox()
        Me.cboAltGradeSaveLocation = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtMappedGrade = New System.Windows.Forms.TextBox()
        Me.txtEnrolmentGrade = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtCurrentLearningAim = New System.Windows.Forms.TextBox()
        Me.QualsOnEntry = New System.Windows.Forms.TabPage()
        Me.chkShowAllQOE = New System.Windows.Forms.CheckBox()
        Me.ExtendedDataGridView2 = New OneGrade.ExtendedDataGridView()
        Me.Panelbtns.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.Enrolments.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.QualsOnEntry.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panelbtns
        '
        Me.Panelbtns.Controls.Add(Me.btnClose)
        Me.Panelbtns.Controls.Add(Me.btnNext)
        Me.Panelbtns.Controls.Add(Me.btnBack)
        Me.Panelbtns.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panelbtns.Location = New System.Drawing.Point(0, 274)
        Me.Panelbtns.Margin = New System.Windows.Forms.Padding(2)
        Me.Panelbtns.Name = "Panelbtns"
        Me.Panelbtns.Size = New System.Drawing.Size(927, 61)
        Me.Panelbtns.TabIndex = 13
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnClose.BackColor = System.Drawing.Color.SteelBlue
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnClose.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnClose.Location = New System.Drawing.Point(836, 14)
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
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.Enrolments)
        Me.TabControl1.Controls.Add(Me.QualsOnEntry)
        Me.TabControl1.Location = New System.Drawing.Point(12, 12)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(907, 254)
        Me.TabControl1.TabIndex = 48
        '
        'Enrolments
        '
        Me.Enrolments.Controls.Add(Me.lblRemoveMappingInfo)
        Me.Enrolments.Controls.Add(Me.btnRemoveMapping)
        Me.Enrolments.Controls.Add(Me.GroupBox1)
        Me.Enrolments.Controls.Add(Me.Label3)
        Me.Enrolments.Controls.Add(Me.txtMappedGrade)
        Me.Enrolments.Controls.Add(Me.txtEnrolmentGrade)
        Me.Enrolments.Controls.Add(Me.Label2)
        Me.Enrolments.Controls.Add(Me.Label1)
        Me.Enrolments.Controls.Add(Me.txtCurrentLearningAim)
        Me.Enrolments.Location = New System.Drawing.Point(4, 22)
        Me.Enrolments.Name = "Enrolments"
        Me.Enrolments.Padding = New System.Windows.Forms.Padding(3)
        Me.Enrolments.Size = New System.Drawing.Size(899, 228)
        Me.Enrolments.TabIndex = 0
        Me.Enrolments.Text = "Grade and Mapping"
        Me.Enrolments.UseVisualStyleBackColor = True
        '
        'lblRemoveMappingInfo
        '
        Me.lblRemoveMappingInfo.AutoSize = True
        Me.lblRemoveMappingInfo.ForeColor = System.Drawing.Color.Green
        Me.lblRemoveMappingInfo.Location = New System.Drawing.Point(380, 59)
        Me.lblRemoveMappingInfo.Name = "lblRemoveMappingInfo"
        Me.lblRemoveMappingInfo.Size = New System.Drawing.Size(219, 13)
        Me.lblRemoveMappingInfo.TabIndex = 56
        Me.lblRemoveMappingInfo.Text = "The Grade Mapping was saved successfully."
        Me.lblRemoveMappingInfo.Visible = False
        '
        'btnRemoveMapping
        '
        Me.btnRemoveMapping.BackColor = System.Drawing.Color.SteelBlue
        Me.btnRemoveMapping.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnRemoveMapping.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnRemoveMapping.Location = New System.Drawing.Point(783, 31)
        Me.btnRemoveMapping.Margin = New System.Windows.Forms.Padding(2)
        Me.btnRemoveMapping.Name = "btnRemoveMapping"
        Me.btnRemoveMapping.Size = New System.Drawing.Size(104, 29)
        Me.btnRemoveMapping.TabIndex = 55
        Me.btnRemoveMapping.Text = "Remove Mapping"
        Me.btnRemoveMapping.UseVisualStyleBackColor = False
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
        Me.GroupBox1.Location = New System.Drawing.Point(11, 71)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(876, 146)
        Me.GroupBox1.TabIndex = 54
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Visible = False
        '
        'lblSaveInfo
        '
        Me.lblSaveInfo.AutoSize = True
        Me.lblSaveInfo.ForeColor = System.Drawing.Color.Green
        Me.lblSaveInfo.Location = New System.Drawing.Point(563, 106)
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
        Me.Label6.Size = New System.Drawing.Size(526, 52)
        Me.Label6.TabIndex = 45
        Me.Label6.Text = resources.GetString("Label6.Text")
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(6, 79)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(143, 13)
        Me.Label4.TabIndex = 41
        Me.Label4.Text = "Map the Enrolment Grade to:"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(6, 109)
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
        Me.btnMapGrade.Location = New System.Drawing.Point(445, 98)
        Me.btnMapGrade.Margin = New System.Windows.Forms.Padding(2)
        Me.btnMapGrade.Name = "btnMapGrade"
        Me.btnMapGrade.Size = New System.Drawing.Size(104, 29)
        Me.btnMapGrade.TabIndex = 23
        Me.btnMapGrade.Text = "Map Grade"
        Me.btnMapGrade.UseVisualStyleBackColor = False
        '
        'cboSelectMappedGrade
        '
        Me.cboSelectMappedGrade.FormattingEnabled = True
        Me.cboSelectMappedGrade.Location = New System.Drawing.Point(155, 76)
        Me.cboSelectMappedGrade.Name = "cboSelectMappedGrade"
        Me.cboSelectMappedGrade.Size = New System.Drawing.Size(280, 21)
        Me.cboSelectMappedGrade.TabIndex = 40
        '
        'cboAltGradeSaveLocation
        '
        Me.cboAltGradeSaveLocation.FormattingEnabled = True
        Me.cboAltGradeSaveLocation.Location = New System.Drawing.Point(155, 106)
        Me.cboAltGradeSaveLocation.Name = "cboAltGradeSaveLocation"
        Me.cboAltGradeSaveLocation.Size = New System.Drawing.Size(280, 21)
        Me.cboAltGradeSaveLocation.TabIndex = 43
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(380, 39)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(232, 13)
        Me.Label3.TabIndex = 53
        Me.Label3.Text = "Mapped Grade for currently selected Enrolment:"
        '
        'txtMappedGrade
        '
        Me.txtMappedGrade.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtMappedGrade.Location = New System.Drawing.Point(631, 37)
        Me.txtMappedGrade.Name = "txtMappedGrade"
        Me.txtMappedGrade.ReadOnly = True
        Me.txtMappedGrade.Size = New System.Drawing.Size(125, 20)
        Me.txtMappedGrade.TabIndex = 52
        '
        'txtEnrolmentGrade
        '
        Me.txtEnrolmentGrade.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtEnrolmentGrade.Location = New System.Drawing.Point(232, 37)
        Me.txtEnrolmentGrade.Name = "txtEnrolmentGrade"
        Me.txtEnrolmentGrade.ReadOnly = True
        Me.txtEnrolmentGrade.Size = New System.Drawing.Size(125, 20)
        Me.txtEnrolmentGrade.TabIndex = 51
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(7, 39)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(190, 13)
        Me.Label2.TabIndex = 50
        Me.Label2.Text = "Grade for currently selected Enrolment:"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(7, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(222, 13)
        Me.Label1.TabIndex = 49
        Me.Label1.Text = "Learning Aim for currently selected Enrolment:"
        '
        'txtCurrentLearningAim
        '
        Me.txtCurrentLearningAim.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtCurrentLearningAim.Location = New System.Drawing.Point(232, 6)
        Me.txtCurrentLearningAim.Name = "txtCurrentLearningAim"
        Me.txtCurrentLearningAim.ReadOnly = True
        Me.txtCurrentLearningAim.Size = New System.Drawing.Size(655, 20)
        Me.txtCurrentLearningAim.TabIndex = 48
        '
        'QualsOnEntry
        '
        Me.QualsOnEntry.BackColor = System.Drawing.Color.White
        Me.QualsOnEntry.Controls.Add(Me.chkShowAllQOE)
        Me.QualsOnEntry.Controls.Add(Me.ExtendedDataGridView2)
        Me.QualsOnEntry.Location = New System.Drawing.Point(4, 22)
        Me.QualsOnEntry.Name = "QualsOnEntry"
        Me.QualsOnEntry.Padding = New System.Windows.Forms.Padding(3)
        Me.QualsOnEntry.Size = New System.Drawing.Size(899, 228)
        Me.QualsOnEntry.TabIndex = 1
        Me.QualsOnEntry.Text = "Quals on Entry"
        '
        'chkShowAllQOE
        '
        Me.chkShowAllQOE.AutoSize = True
        Me.chkShowAllQOE.Location = New System.Drawing.Point(6, 6)
        Me.chkShowAllQOE.Name = "chkShowAllQOE"
        Me.chkShowAllQOE.Size = New System.Drawing.Size(165, 17)
        Me.chkShowAllQOE.TabIndex = 8
        Me.chkShowAllQOE.Text = "Show All QOE for this student"
        Me.chkShowAllQOE.UseVisualStyleBackColor = True
        '
        'ExtendedDataGridView2
        '
        Me.ExtendedDataGridView2.BackColor = System.Drawing.SystemColors.Control
        Me.ExtendedDataGridView2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ExtendedDataGridView2.ColorCells = False
        Me.ExtendedDataGridView2.ColumnArrayList = Nothing
        Me.ExtendedDataGridView2.ColumnsToHide = Nothing
        Me.ExtendedDataGridView2.DataSource = Nothing
        Me.ExtendedDataGridView2.DataSourceType = ""
        Me.ExtendedDataGridView2.DataViewName = ""
        Me.ExtendedDataGridView2.DefaultSortOrder = ""
        Me.ExtendedDataGridView2.DetailsForm = Nothing
        Me.ExtendedDataGridView2.FooterFields = ""
        Me.ExtendedDataGridView2.FrozenColumns = 0
        Me.ExtendedDataGridView2.HeaderFontSize = New Decimal(New Integer() {0, 0, 0, 0})
        Me.ExtendedDataGridView2.Location = New System.Drawing.Point(6, 28)
        Me.ExtendedDataGridView2.Margin = New System.Windows.Forms.Padding(2)
        Me.ExtendedDataGridView2.Name = "ExtendedDataGridView2"
        Me.ExtendedDataGridView2.ParentGridForm = Nothing
        Me.ExtendedDataGridView2.ReplacementHeaderTextColumnArrayList = Nothing
        Me.ExtendedDataGridView2.RetainFilterFields = False
        Me.ExtendedDataGridView2.ShowFooter = False
        Me.ExtendedDataGridView2.ShowOrigAdj = False
        Me.ExtendedDataGridView2.Size = New System.Drawing.Size(888, 195)
        Me.ExtendedDataGridView2.TabIndex = 6
        Me.ExtendedDataGridView2.WhereClause = ""
        '
        'EngMatEnrolment_Details
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(927, 335)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.Panelbtns)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "EngMatEnrolment_Details"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "English / Maths Enrolment Details"
        Me.Panelbtns.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.Enrolments.ResumeLayout(False)
        Me.Enrolments.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.QualsOnEntry.ResumeLayout(False)
        Me.QualsOnEntry.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panelbtns As System.Windows.Forms.Panel
    Friend WithEvents btnNext As System.Windows.Forms.Button
    Friend WithEvents btnBack As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents Enrolments As System.Windows.Forms.TabPage
    Friend WithEvents lblRemoveMappingInfo As System.Windows.Forms.Label
    Friend WithEvents btnRemoveMapping As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents lblSaveInfo As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents btnMapGrade As System.Windows.Forms.Button
    Friend WithEvents cboSelectMappedGrade As System.Windows.Forms.ComboBox
    Friend WithEvents cboAltGradeSaveLocation As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtMappedGrade As System.Windows.Forms.TextBox
    Friend WithEvents txtEnrolmentGrade As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtCurrentLearningAim As System.Windows.Forms.TextBox
    Friend WithEvents QualsOnEntry As System.Windows.Forms.TabPage
    Friend WithEvents ExtendedDataGridView2 As ExtendedDataGridView
    Friend WithEvents chkShowAllQOE As CheckBox
End Class
