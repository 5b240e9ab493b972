<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VAMapping_Details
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(VAMapping_Details))
        Me.Panelbtns = New System.Windows.Forms.Panel()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.btnNext = New System.Windows.Forms.Button()
        Me.btnBack = New System.Windows.Forms.Button()
        Me.EnrolmentLA_Info = New System.Windows.Forms.GroupBox()
        Me.GradeRangeInfo = New System.Windows.Forms.PictureBox()
        Me.btnSuggestGradeRange = New System.Windows.Forms.Button()
        Me.lblOfqualGLHSize = New System.Windows.Forms.Label()
        Me.txtOfqualGLHSize = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.txtOfqualGradeScale = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.txtGradeRange = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txtDC = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtSize = New System.Windows.Forms.TextBox()
        Me.txtAB = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtCurrentLearningAim = New System.Windows.Forms.TextBox()
        Me.ImgAlert = New System.Windows.Forms.PictureBox()
        Me.txtMapQualification = New System.Windows.Forms.TextBox()
        Me.lblMapInfo = New System.Windows.Forms.Label()
        Me.btnUnAssign = New System.Windows.Forms.Button()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.Panel_QualMapping = New System.Windows.Forms.Panel()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ImgMappingInfo = New System.Windows.Forms.PictureBox()
        Me.chkAssignCourse = New System.Windows.Forms.CheckBox()
        Me.lblSaveInfo = New System.Windows.Forms.Label()
        Me.btnAssignQualification = New System.Windows.Forms.Button()
        Me.ImgInformationAssign = New System.Windows.Forms.PictureBox()
        Me.ExtendedDataGridView1 = New OneGrade.ExtendedDataGridView()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.pnlGradeMapping = New System.Windows.Forms.Panel()
        Me.lblInfo_NonVACA = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cboGrade = New System.Windows.Forms.ComboBox()
        Me.btnAssignGrade = New System.Windows.Forms.Button()
        Me.lblSaveGradeInfo = New System.Windows.Forms.Label()
        Me.ExtendedDataGridView2 = New OneGrade.ExtendedDataGridView()
        Me.lblVAScope = New System.Windows.Forms.Label()
        Me.Panelbtns.SuspendLayout()
        Me.EnrolmentLA_Info.SuspendLayout()
        CType(Me.GradeRangeInfo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImgAlert, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.Panel_QualMapping.SuspendLayout()
        CType(Me.ImgMappingInfo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImgInformationAssign, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage2.SuspendLayout()
        Me.pnlGradeMapping.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panelbtns
        '
        Me.Panelbtns.Controls.Add(Me.btnClose)
        Me.Panelbtns.Controls.Add(Me.btnNext)
        Me.Panelbtns.Controls.Add(Me.btnBack)
        Me.Panelbtns.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panelbtns.Location = New System.Drawing.Point(0, 505)
        Me.Panelbtns.Margin = New System.Windows.Forms.Padding(2)
        Me.Panelbtns.Name = "Panelbtns"
        Me.Panelbtns.Size = New System.Drawing.Size(1109, 48)
        Me.Panelbtns.TabIndex = 13
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.BackColor = System.Drawing.Color.SteelBlue
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnClose.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnClose.Location = New System.Drawing.Point(1027, 8)
        Me.btnClose.Margin = New System.Windows.Forms.Padding(2)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(67, 29)
        Me.btnClose.TabIndex = 103
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = False
        '
        'btnNext
        '
        Me.btnNext.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnNext.BackColor = System.Drawing.Color.SteelBlue
        Me.btnNext.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnNext.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnNext.Location = New System.Drawing.Point(91, 8)
        Me.btnNext.Margin = New System.Windows.Forms.Padding(2)
        Me.btnNext.Name = "btnNext"
        Me.btnNext.Size = New System.Drawing.Size(67, 29)
        Me.btnNext.TabIndex = 102
        Me.btnNext.Text = "Next >"
        Me.btnNext.UseVisualStyleBackColor = False
        '
        'btnBack
        '
        Me.btnBack.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnBack.BackColor = System.Drawing.Color.SteelBlue
        Me.btnBack.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnBack.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnBack.Location = New System.Drawing.Point(16, 8)
        Me.btnBack.Margin = New System.Windows.Forms.Padding(2)
        Me.btnBack.Name = "btnBack"
        Me.btnBack.Size = New System.Drawing.Size(67, 29)
        Me.btnBack.TabIndex = 101
        Me.btnBack.Text = "< Back"
        Me.btnBack.UseVisualStyleBackColor = False
        '
        'EnrolmentLA_Info
        '
        Me.EnrolmentLA_Info.Controls.Add(Me.GradeRangeInfo)
        Me.EnrolmentLA_Info.Controls.Add(Me.btnSuggestGradeRange)
        Me.EnrolmentLA_Info.Controls.Add(Me.lblOfqualGLHSize)
        Me.EnrolmentLA_Info.Controls.Add(Me.txtOfqualGLHSize)
        Me.EnrolmentLA_Info.Controls.Add(Me.Label11)
        Me.EnrolmentLA_Info.Controls.Add(Me.txtOfqualGradeScale)
        Me.EnrolmentLA_Info.Controls.Add(Me.Label8)
        Me.EnrolmentLA_Info.Controls.Add(Me.txtGradeRange)
        Me.EnrolmentLA_Info.Controls.Add(Me.Label7)
        Me.EnrolmentLA_Info.Controls.Add(Me.txtDC)
        Me.EnrolmentLA_Info.Controls.Add(Me.Label6)
        Me.EnrolmentLA_Info.Controls.Add(Me.Label5)
        Me.EnrolmentLA_Info.Controls.Add(Me.txtSize)
        Me.EnrolmentLA_Info.Controls.Add(Me.txtAB)
        Me.EnrolmentLA_Info.Location = New System.Drawing.Point(15, 46)
        Me.EnrolmentLA_Info.Name = "EnrolmentLA_Info"
        Me.EnrolmentLA_Info.Size = New System.Drawing.Size(1079, 77)
        Me.EnrolmentLA_Info.TabIndex = 46
        Me.EnrolmentLA_Info.TabStop = False
        Me.EnrolmentLA_Info.Text = "More Information about the Learning Aim for the currently selected Enrolment (wher" & _
    "e known)"
        '
        'GradeRangeInfo
        '
        Me.GradeRangeInfo.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GradeRangeInfo.BackColor = System.Drawing.Color.Transparent
        Me.GradeRangeInfo.Image = CType(resources.GetObject("GradeRangeInfo.Image"), System.Drawing.Image)
        Me.GradeRangeInfo.InitialImage = CType(resources.GetObject("GradeRangeInfo.InitialImage"), System.Drawing.Image)
        Me.GradeRangeInfo.Location = New System.Drawing.Point(1048, 24)
        Me.GradeRangeInfo.Name = "GradeRangeInfo"
        Me.GradeRangeInfo.Size = New System.Drawing.Size(21, 21)
        Me.GradeRangeInfo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.GradeRangeInfo.TabIndex = 73
        Me.GradeRangeInfo.TabStop = False
        '
        'btnSuggestGradeRange
        '
        Me.btnSuggestGradeRange.BackColor = System.Drawing.Color.SteelBlue
        Me.btnSuggestGradeRange.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSuggestGradeRange.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnSuggestGradeRange.Location = New System.Drawing.Point(974, 18)
        Me.btnSuggestGradeRange.Margin = New System.Windows.Forms.Padding(2)
        Me.btnSuggestGradeRange.Name = "btnSuggestGradeRange"
        Me.btnSuggestGradeRange.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.btnSuggestGradeRange.Size = New System.Drawing.Size(72, 50)
        Me.btnSuggestGradeRange.TabIndex = 72
        Me.btnSuggestGradeRange.Text = "Suggest Grade Ranges"
        Me.btnSuggestGradeRange.UseVisualStyleBackColor = False
        '
        'lblOfqualGLHSize
        '
        Me.lblOfqualGLHSize.AutoSize = True
        Me.lblOfqualGLHSize.Location = New System.Drawing.Point(643, 51)
        Me.lblOfqualGLHSize.Name = "lblOfqualGLHSize"
        Me.lblOfqualGLHSize.Size = New System.Drawing.Size(95, 13)
        Me.lblOfqualGLHSize.TabIndex = 11
        Me.lblOfqualGLHSize.Text = "Ofqual GLH && Size"
        '
        'txtOfqualGLHSize
        '
        Me.txtOfqualGLHSize.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtOfqualGLHSize.Location = New System.Drawing.Point(744, 49)
        Me.txtOfqualGLHSize.Name = "txtOfqualGLHSize"
        Me.txtOfqualGLHSize.ReadOnly = True
        Me.txtOfqualGLHSize.Size = New System.Drawing.Size(207, 20)
        Me.txtOfqualGLHSize.TabIndex = 10
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(643, 25)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(100, 13)
        Me.Label11.TabIndex = 9
        Me.Label11.Text = "Ofqual Grade Scale"
        '
        'txtOfqualGradeScale
        '
        Me.txtOfqualGradeScale.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtOfqualGradeScale.Location = New System.Drawing.Point(744, 23)
        Me.txtOfqualGradeScale.Name = "txtOfqualGradeScale"
        Me.txtOfqualGradeScale.ReadOnly = True
        Me.txtOfqualGradeScale.Size = New System.Drawing.Size(207, 20)
        Me.txtOfqualGradeScale.TabIndex = 8
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(318, 52)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(71, 13)
        Me.Label8.TabIndex = 7
        Me.Label8.Text = "Grade Range"
        '
        'txtGradeRange
        '
        Me.txtGradeRange.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtGradeRange.Location = New System.Drawing.Point(401, 49)
        Me.txtGradeRange.Name = "txtGradeRange"
        Me.txtGradeRange.ReadOnly = True
        Me.txtGradeRange.Size = New System.Drawing.Size(207, 20)
        Me.txtGradeRange.TabIndex = 6
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(318, 26)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(77, 13)
        Me.Label7.TabIndex = 5
        Me.Label7.Text = "Discount Code"
        '
        'txtDC
        '
        Me.txtDC.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtDC.Location = New System.Drawing.Point(401, 23)
        Me.txtDC.Name = "txtDC"
        Me.txtDC.ReadOnly = True
        Me.txtDC.Size = New System.Drawing.Size(207, 20)
        Me.txtDC.TabIndex = 4
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(10, 53)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(27, 13)
        Me.Label6.TabIndex = 3
        Me.Label6.Text = "Size"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(10, 26)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(64, 13)
        Me.Label5.TabIndex = 2
        Me.Label5.Text = "Award Body"
        '
        'txtSize
        '
        Me.txtSize.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtSize.Location = New System.Drawing.Point(80, 50)
        Me.txtSize.Name = "txtSize"
        Me.txtSize.ReadOnly = True
        Me.txtSize.Size = New System.Drawing.Size(207, 20)
        Me.txtSize.TabIndex = 3
        '
        'txtAB
        '
        Me.txtAB.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtAB.Location = New System.Drawing.Point(80, 23)
        Me.txtAB.Name = "txtAB"
        Me.txtAB.ReadOnly = True
        Me.txtAB.Size = New System.Drawing.Size(207, 20)
        Me.txtAB.TabIndex = 2
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(155, 13)
        Me.Label1.TabIndex = 45
        Me.Label1.Text = "Currently selected Learning Aim"
        '
        'txtCurrentLearningAim
        '
        Me.txtCurrentLearningAim.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtCurrentLearningAim.Location = New System.Drawing.Point(173, 7)
        Me.txtCurrentLearningAim.Name = "txtCurrentLearningAim"
        Me.txtCurrentLearningAim.ReadOnly = True
        Me.txtCurrentLearningAim.Size = New System.Drawing.Size(921, 20)
        Me.txtCurrentLearningAim.TabIndex = 44
        '
        'ImgAlert
        '
        Me.ImgAlert.BackColor = System.Drawing.Color.Transparent
        Me.ImgAlert.Image = CType(resources.GetObject("ImgAlert.Image"), System.Drawing.Image)
        Me.ImgAlert.InitialImage = CType(resources.GetObject("ImgAlert.InitialImage"), System.Drawing.Image)
        Me.ImgAlert.Location = New System.Drawing.Point(214, 133)
        Me.ImgAlert.Name = "ImgAlert"
        Me.ImgAlert.Size = New System.Drawing.Size(21, 21)
        Me.ImgAlert.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.ImgAlert.TabIndex = 50
        Me.ImgAlert.TabStop = False
        Me.ImgAlert.Visible = False
        '
        'txtMapQualification
        '
        Me.txtMapQualification.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtMapQualification.Location = New System.Drawing.Point(241, 134)
        Me.txtMapQualification.Name = "txtMapQualification"
        Me.txtMapQualification.ReadOnly = True
        Me.txtMapQualification.Size = New System.Drawing.Size(725, 20)
        Me.txtMapQualification.TabIndex = 12
        '
        'lblMapInfo
        '
        Me.lblMapInfo.AutoSize = True
        Me.lblMapInfo.Location = New System.Drawing.Point(13, 136)
        Me.lblMapInfo.Name = "lblMapInfo"
        Me.lblMapInfo.Size = New System.Drawing.Size(197, 13)
        Me.lblMapInfo.TabIndex = 49
        Me.lblMapInfo.Text = "This Learning Aim is currently mapped to"
        '
        'btnUnAssign
        '
        Me.btnUnAssign.BackColor = System.Drawing.Color.SteelBlue
        Me.btnUnAssign.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnUnAssign.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnUnAssign.Location = New System.Drawing.Point(989, 128)
        Me.btnUnAssign.Margin = New System.Windows.Forms.Padding(2)
        Me.btnUnAssign.Name = "btnUnAssign"
        Me.btnUnAssign.Size = New System.Drawing.Size(72, 29)
        Me.btnUnAssign.TabIndex = 14
        Me.btnUnAssign.Text = "UnAssign"
        Me.btnUnAssign.UseVisualStyleBackColor = False
        Me.btnUnAssign.Visible = False
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Location = New System.Drawing.Point(16, 162)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(1081, 346)
        Me.TabControl1.TabIndex = 18
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.Panel_QualMapping)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(1073, 320)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Map the Learning Aim"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'Panel_QualMapping
        '
        Me.Panel_QualMapping.Controls.Add(Me.Label2)
        Me.Panel_QualMapping.Controls.Add(Me.ImgMappingInfo)
        Me.Panel_QualMapping.Controls.Add(Me.chkAssignCourse)
        Me.Panel_QualMapping.Controls.Add(Me.lblSaveInfo)
        Me.Panel_QualMapping.Controls.Add(Me.btnAssignQualification)
        Me.Panel_QualMapping.Controls.Add(Me.ImgInformationAssign)
        Me.Panel_QualMapping.Controls.Add(Me.ExtendedDataGridView1)
        Me.Panel_QualMapping.Location = New System.Drawing.Point(0, 3)
        Me.Panel_QualMapping.Name = "Panel_QualMapping"
        Me.Panel_QualMapping.Size = New System.Drawing.Size(1070, 314)
        Me.Panel_QualMapping.TabIndex = 64
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(554, 292)
        Me.Label2.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(135, 13)
        Me.Label2.TabIndex = 70
        Me.Label2.Text = "A Quick Guide to Mapping:"
        '
        'ImgMappingInfo
        '
        Me.ImgMappingInfo.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ImgMappingInfo.BackColor = System.Drawing.Color.Transparent
        Me.ImgMappingInfo.Image = CType(resources.GetObject("ImgMappingInfo.Image"), System.Drawing.Image)
        Me.ImgMappingInfo.InitialImage = CType(resources.GetObject("ImgMappingInfo.InitialImage"), System.Drawing.Image)
        Me.ImgMappingInfo.Location = New System.Drawing.Point(694, 287)
        Me.ImgMappingInfo.Name = "ImgMappingInfo"
        Me.ImgMappingInfo.Size = New System.Drawing.Size(21, 21)
        Me.ImgMappingInfo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.ImgMappingInfo.TabIndex = 69
        Me.ImgMappingInfo.TabStop = False
        '
        'chkAssignCourse
        '
        Me.chkAssignCourse.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkAssignCourse.AutoSize = True
        Me.chkAssignCourse.Location = New System.Drawing.Point(176, 288)
        Me.chkAssignCourse.Name = "chkAssignCourse"
        Me.chkAssignCourse.Size = New System.Drawing.Size(143, 17)
        Me.chkAssignCourse.TabIndex = 68
        Me.chkAssignCourse.Text = "Only Assign to Course x?"
        Me.chkAssignCourse.UseVisualStyleBackColor = True
        '
        'lblSaveInfo
        '
        Me.lblSaveInfo.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblSaveInfo.AutoSize = True
        Me.lblSaveInfo.BackColor = System.Drawing.Color.Transparent
        Me.lblSaveInfo.ForeColor = System.Drawing.Color.Green
        Me.lblSaveInfo.Location = New System.Drawing.Point(736, 292)
        Me.lblSaveInfo.Name = "lblSaveInfo"
        Me.lblSaveInfo.Size = New System.Drawing.Size(50, 13)
        Me.lblSaveInfo.TabIndex = 65
        Me.lblSaveInfo.Text = "SaveInfo"
        Me.lblSaveInfo.Visible = False
        '
        'btnAssignQualification
        '
        Me.btnAssignQualification.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnAssignQualification.BackColor = System.Drawing.Color.SteelBlue
        Me.btnAssignQualification.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnAssignQualification.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnAssignQualification.Location = New System.Drawing.Point(8, 288)
        Me.btnAssignQualification.Margin = New System.Windows.Forms.Padding(2)
        Me.btnAssignQualification.Name = "btnAssignQualification"
        Me.btnAssignQualification.Size = New System.Drawing.Size(135, 29)
        Me.btnAssignQualification.TabIndex = 67
        Me.btnAssignQualification.Text = "Assign Qualification"
        Me.btnAssignQualification.UseVisualStyleBackColor = False
        '
        'ImgInformationAssign
        '
        Me.ImgInformationAssign.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ImgInformationAssign.BackColor = System.Drawing.Color.Transparent
        Me.ImgInformationAssign.Image = CType(resources.GetObject("ImgInformationAssign.Image"), System.Drawing.Image)
        Me.ImgInformationAssign.InitialImage = CType(resources.GetObject("ImgInformationAssign.InitialImage"), System.Drawing.Image)
        Me.ImgInformationAssign.Location = New System.Drawing.Point(149, 288)
        Me.ImgInformationAssign.Name = "ImgInformationAssign"
        Me.ImgInformationAssign.Size = New System.Drawing.Size(21, 21)
        Me.ImgInformationAssign.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.ImgInformationAssign.TabIndex = 66
        Me.ImgInformationAssign.TabStop = False
        '
        'ExtendedDataGridView1
        '
        Me.ExtendedDataGridView1.BackColor = System.Drawing.SystemColors.Control
        Me.ExtendedDataGridView1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ExtendedDataGridView1.ColorCells = False
        Me.ExtendedDataGridView1.ColumnArrayList = Nothing
        Me.ExtendedDataGridView1.ColumnsToHide = Nothing
        Me.ExtendedDataGridView1.ColumnsToIncludeinSQLbutNotDisplay = Nothing
        Me.ExtendedDataGridView1.DataSource = Nothing
        Me.ExtendedDataGridView1.DataSourceType = ""
        Me.ExtendedDataGridView1.DataViewName = ""
        Me.ExtendedDataGridView1.DefaultSortOrder = ""
        Me.ExtendedDataGridView1.DetailsForm = Nothing
        Me.ExtendedDataGridView1.FooterFields = ""
        Me.ExtendedDataGridView1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ExtendedDataGridView1.FrozenColumns = 0
        Me.ExtendedDataGridView1.HeaderFontSize = CType(0, Decimal)
        Me.ExtendedDataGridView1.Location = New System.Drawing.Point(8, 2)
        Me.ExtendedDataGridView1.Margin = New System.Windows.Forms.Padding(2)
        Me.ExtendedDataGridView1.Name = "ExtendedDataGridView1"
        Me.ExtendedDataGridView1.ParentGridForm = Nothing
        Me.ExtendedDataGridView1.ReplacementHeaderTextColumnArrayList = Nothing
        Me.ExtendedDataGridView1.RetainFilterFields = False
        Me.ExtendedDataGridView1.ShowFooter = False
        Me.ExtendedDataGridView1.ShowNationalColourCoding = False
        Me.ExtendedDataGridView1.ShowOrigAdj = False
        Me.ExtendedDataGridView1.Size = New System.Drawing.Size(1060, 282)
        Me.ExtendedDataGridView1.TabIndex = 64
        Me.ExtendedDataGridView1.WhereClause = ""
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.pnlGradeMapping)
        Me.TabPage2.Controls.Add(Me.ExtendedDataGridView2)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(1073, 320)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Grade(s)"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'pnlGradeMapping
        '
        Me.pnlGradeMapping.Controls.Add(Me.lblInfo_NonVACA)
        Me.pnlGradeMapping.Controls.Add(Me.Label3)
        Me.pnlGradeMapping.Controls.Add(Me.cboGrade)
        Me.pnlGradeMapping.Controls.Add(Me.btnAssignGrade)
        Me.pnlGradeMapping.Controls.Add(Me.lblSaveGradeInfo)
        Me.pnlGradeMapping.Location = New System.Drawing.Point(6, 267)
        Me.pnlGradeMapping.Name = "pnlGradeMapping"
        Me.pnlGradeMapping.Size = New System.Drawing.Size(1061, 36)
        Me.pnlGradeMapping.TabIndex = 66
        '
        'lblInfo_NonVACA
        '
        Me.lblInfo_NonVACA.AutoSize = True
        Me.lblInfo_NonVACA.Location = New System.Drawing.Point(436, 5)
        Me.lblInfo_NonVACA.Name = "lblInfo_NonVACA"
        Me.lblInfo_NonVACA.Size = New System.Drawing.Size(552, 26)
        Me.lblInfo_NonVACA.TabIndex = 70
        Me.lblInfo_NonVACA.Text = resources.GetString("lblInfo_NonVACA.Text")
        Me.lblInfo_NonVACA.Visible = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(8, 13)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(75, 13)
        Me.Label3.TabIndex = 68
        Me.Label3.Text = "Map Grade to:"
        '
        'cboGrade
        '
        Me.cboGrade.FormattingEnabled = True
        Me.cboGrade.Location = New System.Drawing.Point(89, 10)
        Me.cboGrade.Name = "cboGrade"
        Me.cboGrade.Size = New System.Drawing.Size(143, 21)
        Me.cboGrade.TabIndex = 77
        '
        'btnAssignGrade
        '
        Me.btnAssignGrade.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnAssignGrade.BackColor = System.Drawing.Color.SteelBlue
        Me.btnAssignGrade.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnAssignGrade.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnAssignGrade.Location = New System.Drawing.Point(237, 5)
        Me.btnAssignGrade.Margin = New System.Windows.Forms.Padding(2)
        Me.btnAssignGrade.Name = "btnAssignGrade"
        Me.btnAssignGrade.Size = New System.Drawing.Size(96, 29)
        Me.btnAssignGrade.TabIndex = 79
        Me.btnAssignGrade.Text = "Assign Grade"
        Me.btnAssignGrade.UseVisualStyleBackColor = False
        '
        'lblSaveGradeInfo
        '
        Me.lblSaveGradeInfo.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblSaveGradeInfo.AutoSize = True
        Me.lblSaveGradeInfo.BackColor = System.Drawing.Color.Transparent
        Me.lblSaveGradeInfo.ForeColor = System.Drawing.Color.Green
        Me.lblSaveGradeInfo.Location = New System.Drawing.Point(338, 5)
        Me.lblSaveGradeInfo.Name = "lblSaveGradeInfo"
        Me.lblSaveGradeInfo.Size = New System.Drawing.Size(50, 13)
        Me.lblSaveGradeInfo.TabIndex = 65
        Me.lblSaveGradeInfo.Text = "SaveInfo"
        Me.lblSaveGradeInfo.Visible = False
        '
        'ExtendedDataGridView2
        '
        Me.ExtendedDataGridView2.BackColor = System.Drawing.SystemColors.Control
        Me.ExtendedDataGridView2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ExtendedDataGridView2.ColorCells = False
        Me.ExtendedDataGridView2.ColumnArrayList = Nothing
        Me.ExtendedDataGridView2.ColumnsToHide = Nothing
        Me.ExtendedDataGridView2.ColumnsToIncludeinSQLbutNotDisplay = Nothing
        Me.ExtendedDataGridView2.DataSource = Nothing
        Me.ExtendedDataGridView2.DataSourceType = ""
        Me.ExtendedDataGridView2.DataViewName = ""
        Me.ExtendedDataGridView2.DefaultSortOrder = ""
        Me.ExtendedDataGridView2.DetailsForm = Nothing
        Me.ExtendedDataGridView2.FooterFields = ""
        Me.ExtendedDataGridView2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ExtendedDataGridView2.FrozenColumns = 0
        Me.ExtendedDataGridView2.HeaderFontSize = CType(0, Decimal)
        Me.ExtendedDataGridView2.Location = New System.Drawing.Point(5, 5)
        Me.ExtendedDataGridView2.Margin = New System.Windows.Forms.Padding(2)
        Me.ExtendedDataGridView2.Name = "ExtendedDataGridView2"
        Me.ExtendedDataGridView2.ParentGridForm = Nothing
        Me.ExtendedDataGridView2.ReplacementHeaderTextColumnArrayList = Nothing
        Me.ExtendedDataGridView2.RetainFilterFields = False
        Me.ExtendedDataGridView2.ShowFooter = False
        Me.ExtendedDataGridView2.ShowNationalColourCoding = False
        Me.ExtendedDataGridView2.ShowOrigAdj = False
        Me.ExtendedDataGridView2.Size = New System.Drawing.Size(1066, 257)
        Me.ExtendedDataGridView2.TabIndex = 75
        Me.ExtendedDataGridView2.WhereClause = ""
        '
        'lblVAScope
        '
        Me.lblVAScope.AutoSize = True
        Me.lblVAScope.Location = New System.Drawing.Point(13, 30)
        Me.lblVAScope.Name = "lblVAScope"
        Me.lblVAScope.Size = New System.Drawing.Size(414, 13)
        Me.lblVAScope.TabIndex = 71
        Me.lblVAScope.Text = "The Learning Aim is mapped by the system and cannot be unassigned and re-mapped."
        '
        'VAMapping_Details
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(1109, 553)
        Me.Controls.Add(Me.lblVAScope)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.btnUnAssign)
        Me.Controls.Add(Me.ImgAlert)
        Me.Controls.Add(Me.txtMapQualification)
        Me.Controls.Add(Me.lblMapInfo)
        Me.Controls.Add(Me.EnrolmentLA_Info)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtCurrentLearningAim)
        Me.Controls.Add(Me.Panelbtns)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "VAMapping_Details"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Value Added Mapping Details"
        Me.Panelbtns.ResumeLayout(False)
        Me.EnrolmentLA_Info.ResumeLayout(False)
        Me.EnrolmentLA_Info.PerformLayout()
        CType(Me.GradeRangeInfo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImgAlert, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.Panel_QualMapping.ResumeLayout(False)
        Me.Panel_QualMapping.PerformLayout()
        CType(Me.ImgMappingInfo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImgInformationAssign, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage2.ResumeLayout(False)
        Me.pnlGradeMapping.ResumeLayout(False)
        Me.pnlGradeMapping.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Panelbtns As System.Windows.Forms.Panel
    Friend WithEvents btnNext As System.Windows.Forms.Button
    Friend WithEvents btnBack As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents EnrolmentLA_Info As System.Windows.Forms.GroupBox
    Friend WithEvents lblOfqualGLHSize As System.Windows.Forms.Label
    Friend WithEvents txtOfqualGLHSize As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents txtOfqualGradeScale As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txtGradeRange As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtDC As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtSize As System.Windows.Forms.TextBox
    Friend WithEvents txtAB As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtCurrentLearningAim As System.Windows.Forms.TextBox
    Friend WithEvents ImgAlert As System.Windows.Forms.PictureBox
    Friend WithEvents txtMapQualification As System.Windows.Forms.TextBox
    Friend WithEvents lblMapInfo As System.Windows.Forms.Label
    Friend WithEvents btnUnAssign As System.Windows.Forms.Button
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents Panel_QualMapping As System.Windows.Forms.Panel
    Friend WithEvents chkAssignCourse As System.Windows.Forms.CheckBox
    Friend WithEvents lblSaveInfo As System.Windows.Forms.Label
    Friend WithEvents btnAssignQualification As System.Windows.Forms.Button
    Friend WithEvents ImgInformationAssign As System.Windows.Forms.PictureBox
    Friend WithEvents ExtendedDataGridView1 As OneGrade.ExtendedDataGridView
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents pnlGradeMapping As System.Windows.Forms.Panel
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cboGrade As System.Windows.Forms.ComboBox
    Friend WithEvents btnAssignGrade As System.Windows.Forms.Button
    Friend WithEvents lblSaveGradeInfo As System.Windows.Forms.Label
    Friend WithEvents ExtendedDataGridView2 As OneGrade.ExtendedDataGridView
    Friend WithEvents lblVAScope As System.Windows.Forms.Label
    Friend WithEvents lblInfo_NonVACA As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ImgMappingInfo As System.Windows.Forms.PictureBox
    Friend WithEvents btnSuggestGradeRange As System.Windows.Forms.Button
    Friend WithEvents GradeRangeInfo As System.Windows.Forms.PictureBox
End Class
