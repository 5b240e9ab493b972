Partial Class ExtendedDataGridView
    Inherits System.Windows.Forms.UserControl

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ExtendedDataGridView))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.tb_Point12_vs_MostRecent = New System.Windows.Forms.TextBox()
        Me.tb_Point11_vs_MostRecent = New System.Windows.Forms.TextBox()
        Me.tb_Point10_vs_MostRecent = New System.Windows.Forms.TextBox()
        Me.tb_Point9_vs_MostRecent = New System.Windows.Forms.TextBox()
        Me.tb_Point12_Points = New System.Windows.Forms.TextBox()
        Me.tb_Point11_Points = New System.Windows.Forms.TextBox()
        Me.tb_Point10_Points = New System.Windows.Forms.TextBox()
        Me.tb_Point9_Points = New System.Windows.Forms.TextBox()
        Me.lblrecordLimit = New System.Windows.Forms.Label()
        Me.tb_IYMostRecent_vs_RecentTarget = New System.Windows.Forms.TextBox()
        Me.tb_IYMostRecent_vs_Adj = New System.Windows.Forms.TextBox()
        Me.tb_IYMostRecent_vs_Orig = New System.Windows.Forms.TextBox()
        Me.tb_IYMostRecentPoints = New System.Windows.Forms.TextBox()
        Me.tb_Point8_vs_MostRecent = New System.Windows.Forms.TextBox()
        Me.tb_Point7_vs_MostRecent = New System.Windows.Forms.TextBox()
        Me.tb_Point6_vs_MostRecent = New System.Windows.Forms.TextBox()
        Me.tb_Point5_vs_MostRecent = New System.Windows.Forms.TextBox()
        Me.tb_Point4_vs_MostRecent = New System.Windows.Forms.TextBox()
        Me.tb_Point3_vs_MostRecent = New System.Windows.Forms.TextBox()
        Me.tb_Point2_vs_MostRecent = New System.Windows.Forms.TextBox()
        Me.tb_Point1_vs_MostRecent = New System.Windows.Forms.TextBox()
        Me.tb_VAScore_vs_MostRecent = New System.Windows.Forms.TextBox()
        Me.tb_EnrolmentGradeVAScore_vs_AcYr = New System.Windows.Forms.TextBox()
        Me.tb_EstPoints_AcYr = New System.Windows.Forms.TextBox()
        Me.tb_Point8_Points = New System.Windows.Forms.TextBox()
        Me.tb_Point7_Points = New System.Windows.Forms.TextBox()
        Me.tb_Point6_Points = New System.Windows.Forms.TextBox()
        Me.tb_Point5_Points = New System.Windows.Forms.TextBox()
        Me.tb_Point4_vs_Adj = New System.Windows.Forms.TextBox()
        Me.tb_Point4_vs_Orig = New System.Windows.Forms.TextBox()
        Me.tb_Point4_Points = New System.Windows.Forms.TextBox()
        Me.tb_Point3_vs_Adj = New System.Windows.Forms.TextBox()
        Me.tb_Point3_vs_Orig = New System.Windows.Forms.TextBox()
        Me.tb_Point3_Points = New System.Windows.Forms.TextBox()
        Me.tb_Point2_vs_Adj = New System.Windows.Forms.TextBox()
        Me.tb_Point2_vs_Orig = New System.Windows.Forms.TextBox()
        Me.tb_Point2_Points = New System.Windows.Forms.TextBox()
        Me.tb_Point1_vs_Adj = New System.Windows.Forms.TextBox()
        Me.tb_Point1_vs_Orig = New System.Windows.Forms.TextBox()
        Me.tb_Point1_Points = New System.Windows.Forms.TextBox()
        Me.tb_EnrolmentGradeVAScore_vs_Adj = New System.Windows.Forms.TextBox()
        Me.tb_EnrolmentGradeVAScore_vs_Orig = New System.Windows.Forms.TextBox()
        Me.tb_VAScore_L3VAStu = New System.Windows.Forms.TextBox()
        Me.tb_VAScore_vs_Adj = New System.Windows.Forms.TextBox()
        Me.tb_VAScore_vs_Orig = New System.Windows.Forms.TextBox()
        Me.tb_ActPoints_L3VAStu = New System.Windows.Forms.TextBox()
        Me.tb_EstPoints_L3VAStu = New System.Windows.Forms.TextBox()
        Me.tb_EstPoints_AcYrMin1 = New System.Windows.Forms.TextBox()
        Me.tb_EstPoints_AcYrMin2 = New System.Windows.Forms.TextBox()
        Me.tb_EstPoints_AcYrMin3 = New System.Windows.Forms.TextBox()
        Me.tb_QOEPoints_GCSE_Final = New System.Windows.Forms.TextBox()
        Me.tb_QOEPoints_Final = New System.Windows.Forms.TextBox()
        Me.tb_EnrolmentGradeVAScore_vs_MostRecent = New System.Windows.Forms.TextBox()
        Me.tb_EnrolmentPoints = New System.Windows.Forms.TextBox()
        Me.tb_MostRecentCollegeEstPoints = New System.Windows.Forms.TextBox()
        Me.tb_QOEPoints_GCSE_College = New System.Windows.Forms.TextBox()
        Me.tb_QOEPoints_College = New System.Windows.Forms.TextBox()
        Me.btnFilter = New System.Windows.Forms.Button()
        Me.ImgInformationEnrolmentGrade = New System.Windows.Forms.PictureBox()
        Me.ImgInformation = New System.Windows.Forms.PictureBox()
        Me.ImgAlert = New System.Windows.Forms.PictureBox()
        Me.lblRowCount = New System.Windows.Forms.Label()
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.lblAppliedFilter = New System.Windows.Forms.Label()
        Me.Panel1.SuspendLayout()
        CType(Me.ImgInformationEnrolmentGrade, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImgInformation, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImgAlert, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(61, 4)
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.lblAppliedFilter)
        Me.Panel1.Controls.Add(Me.tb_Point12_vs_MostRecent)
        Me.Panel1.Controls.Add(Me.tb_Point11_vs_MostRecent)
        Me.Panel1.Controls.Add(Me.tb_Point10_vs_MostRecent)
        Me.Panel1.Controls.Add(Me.tb_Point9_vs_MostRecent)
        Me.Panel1.Controls.Add(Me.tb_Point12_Points)
        Me.Panel1.Controls.Add(Me.tb_Point11_Points)
        Me.Panel1.Controls.Add(Me.tb_Point10_Points)
        Me.Panel1.Controls.Add(Me.tb_Point9_Points)
        Me.Panel1.Controls.Add(Me.lblrecordLimit)
        Me.Panel1.Controls.Add(Me.tb_IYMostRecent_vs_RecentTarget)
        Me.Panel1.Controls.Add(Me.tb_IYMostRecent_vs_Adj)
        Me.Panel1.Controls.Add(Me.tb_IYMostRecent_vs_Orig)
        Me.Panel1.Controls.Add(Me.tb_IYMostRecentPoints)
        Me.Panel1.Controls.Add(Me.tb_Point8_vs_MostRecent)
        Me.Panel1.Controls.Add(Me.tb_Point7_vs_MostRecent)
        Me.Panel1.Controls.Add(Me.tb_Point6_vs_MostRecent)
        Me.Panel1.Controls.Add(Me.tb_Point5_vs_MostRecent)
        Me.Panel1.Controls.Add(Me.tb_Point4_vs_MostRecent)
        Me.Panel1.Controls.Add(Me.tb_Point3_vs_MostRecent)
        Me.Panel1.Controls.Add(Me.tb_Point2_vs_MostRecent)
        Me.Panel1.Controls.Add(Me.tb_Point1_vs_MostRecent)
        Me.Panel1.Controls.Add(Me.tb_VAScore_vs_MostRecent)
        Me.Panel1.Controls.Add(Me.tb_EnrolmentGradeVAScore_vs_AcYr)
        Me.Panel1.Controls.Add(Me.tb_EstPoints_AcYr)
        Me.Panel1.Controls.Add(Me.tb_Point8_Points)
        Me.Panel1.Controls.Add(Me.tb_Point7_Points)
        Me.Panel1.Controls.Add(Me.tb_Point6_Points)
        Me.Panel1.Controls.Add(Me.tb_Point5_Points)
        Me.Panel1.Controls.Add(Me.tb_Point4_vs_Adj)
        Me.Panel1.Controls.Add(Me.tb_Point4_vs_Orig)
        Me.Panel1.Controls.Add(Me.tb_Point4_Points)
        Me.Panel1.Controls.Add(Me.tb_Point3_vs_Adj)
        Me.Panel1.Controls.Add(Me.tb_Point3_vs_Orig)
        Me.Panel1.Controls.Add(Me.tb_Point3_Points)
        Me.Panel1.Controls.Add(Me.tb_Point2_vs_Adj)
        Me.Panel1.Controls.Add(Me.tb_Point2_vs_Orig)
        Me.Panel1.Controls.Add(Me.tb_Point2_Points)
        Me.Panel1.Controls.Add(Me.tb_Point1_vs_Adj)
        Me.Panel1.Controls.Add(Me.tb_Point1_vs_Orig)
        Me.Panel1.Controls.Add(Me.tb_Point1_Points)
        Me.Panel1.Controls.Add(Me.tb_EnrolmentGradeVAScore_vs_Adj)
        Me.Panel1.Controls.Add(Me.tb_EnrolmentGradeVAScore_vs_Orig)
        Me.Panel1.Controls.Add(Me.tb_VAScore_L3VAStu)
        Me.Panel1.Controls.Add(Me.tb_VAScore_vs_Adj)
        Me.Panel1.Controls.Add(Me.tb_VAScore_vs_Orig)
        Me.Panel1.Controls.Add(Me.tb_ActPoints_L3VAStu)
        Me.Panel1.Controls.Add(Me.tb_EstPoints_L3VAStu)
        Me.Panel1.Controls.Add(Me.tb_EstPoints_AcYrMin1)
        Me.Panel1.Controls.Add(Me.tb_EstPoints_AcYrMin2)
        Me.Panel1.Controls.Add(Me.tb_EstPoints_AcYrMin3)
        Me.Panel1.Controls.Add(Me.tb_QOEPoints_GCSE_Final)
        Me.Panel1.Controls.Add(Me.tb_QOEPoints_Final)
        Me.Panel1.Controls.Add(Me.tb_EnrolmentGradeVAScore_vs_MostRecent)
        Me.Panel1.Controls.Add(Me.tb_EnrolmentPoints)
        Me.Panel1.Controls.Add(Me.tb_MostRecentCollegeEstPoints)
        Me.Panel1.Controls.Add(Me.tb_QOEPoints_GCSE_College)
        Me.Panel1.Controls.Add(Me.tb_QOEPoints_College)
        Me.Panel1.Controls.Add(Me.btnFilter)
        Me.Panel1.Controls.Add(Me.ImgInformationEnrolmentGrade)
        Me.Panel1.Controls.Add(Me.ImgInformation)
        Me.Panel1.Controls.Add(Me.ImgAlert)
        Me.Panel1.Controls.Add(Me.lblRowCount)
        Me.Panel1.Controls.Add(Me.DataGridView1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Padding = New System.Windows.Forms.Padding(0, 0, 0, 34)
        Me.Panel1.Size = New System.Drawing.Size(360, 265)
        Me.Panel1.TabIndex = 1
        '
        'tb_Point12_vs_MostRecent
        '
        Me.tb_Point12_vs_MostRecent.Location = New System.Drawing.Point(315, 185)
        Me.tb_Point12_vs_MostRecent.Name = "tb_Point12_vs_MostRecent"
        Me.tb_Point12_vs_MostRecent.Size = New System.Drawing.Size(19, 20)
        Me.tb_Point12_vs_MostRecent.TabIndex = 89
        Me.tb_Point12_vs_MostRecent.Visible = False
        '
        'tb_Point11_vs_MostRecent
        '
        Me.tb_Point11_vs_MostRecent.Location = New System.Drawing.Point(315, 159)
        Me.tb_Point11_vs_MostRecent.Name = "tb_Point11_vs_MostRecent"
        Me.tb_Point11_vs_MostRecent.Size = New System.Drawing.Size(19, 20)
        Me.tb_Point11_vs_MostRecent.TabIndex = 88
        Me.tb_Point11_vs_MostRecent.Visible = False
        '
        'tb_Point10_vs_MostRecent
        '
        Me.tb_Point10_vs_MostRecent.Location = New System.Drawing.Point(315, 133)
        Me.tb_Point10_vs_MostRecent.Name = "tb_Point10_vs_MostRecent"
        Me.tb_Point10_vs_MostRecent.Size = New System.Drawing.Size(19, 20)
        Me.tb_Point10_vs_MostRecent.TabIndex = 87
        Me.tb_Point10_vs_MostRecent.Visible = False
        '
        'tb_Point9_vs_MostRecent
        '
        Me.tb_Point9_vs_MostRecent.Location = New System.Drawing.Point(315, 107)
        Me.tb_Point9_vs_MostRecent.Name = "tb_Point9_vs_MostRecent"
        Me.tb_Point9_vs_MostRecent.Size = New System.Drawing.Size(19, 20)
        Me.tb_Point9_vs_MostRecent.TabIndex = 86
        Me.tb_Point9_vs_MostRecent.Visible = False
        '
        'tb_Point12_Points
        '
        Me.tb_Point12_Points.Location = New System.Drawing.Point(315, 81)
        Me.tb_Point12_Points.Name = "tb_Point12_Points"
        Me.tb_Point12_Points.Size = New System.Drawing.Size(42, 20)
        Me.tb_Point12_Points.TabIndex = 85
        Me.tb_Point12_Points.Visible = False
        '
        'tb_Point11_Points
        '
        Me.tb_Point11_Points.Location = New System.Drawing.Point(315, 55)
        Me.tb_Point11_Points.Name = "tb_Point11_Points"
        Me.tb_Point11_Points.Size = New System.Drawing.Size(42, 20)
        Me.tb_Point11_Points.TabIndex = 84
        Me.tb_Point11_Points.Visible = False
        '
        'tb_Point10_Points
        '
        Me.tb_Point10_Points.Location = New System.Drawing.Point(315, 29)
        Me.tb_Point10_Points.Name = "tb_Point10_Points"
        Me.tb_Point10_Points.Size = New System.Drawing.Size(42, 20)
        Me.tb_Point10_Points.TabIndex = 83
        Me.tb_Point10_Points.Visible = False
        '
        'tb_Point9_Points
        '
        Me.tb_Point9_Points.Location = New System.Drawing.Point(315, 3)
        Me.tb_Point9_Points.Name = "tb_Point9_Points"
        Me.tb_Point9_Points.Size = New System.Drawing.Size(42, 20)
        Me.tb_Point9_Points.TabIndex = 82
        Me.tb_Point9_Points.Visible = False
        '
        'lblrecordLimit
        '
        Me.lblrecordLimit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblrecordLimit.AutoSize = True
        Me.lblrecordLimit.Location = New System.Drawing.Point(192, 234)
        Me.lblrecordLimit.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblrecordLimit.Name = "lblrecordLimit"
        Me.lblrecordLimit.Size = New System.Drawing.Size(39, 13)
        Me.lblrecordLimit.TabIndex = 81
        Me.lblrecordLimit.Text = "Label1"
        Me.lblrecordLimit.Visible = False
        '
        'tb_IYMostRecent_vs_RecentTarget
        '
        Me.tb_IYMostRecent_vs_RecentTarget.Location = New System.Drawing.Point(81, 180)
        Me.tb_IYMostRecent_vs_RecentTarget.Name = "tb_IYMostRecent_vs_RecentTarget"
        Me.tb_IYMostRecent_vs_RecentTarget.Size = New System.Drawing.Size(19, 20)
        Me.tb_IYMostRecent_vs_RecentTarget.TabIndex = 80
        Me.tb_IYMostRecent_vs_RecentTarget.Visible = False
        '
        'tb_IYMostRecent_vs_Adj
        '
        Me.tb_IYMostRecent_vs_Adj.Location = New System.Drawing.Point(56, 180)
        Me.tb_IYMostRecent_vs_Adj.Name = "tb_IYMostRecent_vs_Adj"
        Me.tb_IYMostRecent_vs_Adj.Size = New System.Drawing.Size(19, 20)
        Me.tb_IYMostRecent_vs_Adj.TabIndex = 79
        Me.tb_IYMostRecent_vs_Adj.Visible = False
        '
        'tb_IYMostRecent_vs_Orig
        '
        Me.tb_IYMostRecent_vs_Orig.Location = New System.Drawing.Point(31, 180)
        Me.tb_IYMostRecent_vs_Orig.Name = "tb_IYMostRecent_vs_Orig"
        Me.tb_IYMostRecent_vs_Orig.Size = New System.Drawing.Size(19, 20)
        Me.tb_IYMostRecent_vs_Orig.TabIndex = 78
        Me.tb_IYMostRecent_vs_Orig.Visible = False
        '
        'tb_IYMostRecentPoints
        '
        Me.tb_IYMostRecentPoints.Location = New System.Drawing.Point(6, 180)
        Me.tb_IYMostRecentPoints.Name = "tb_IYMostRecentPoints"
        Me.tb_IYMostRecentPoints.Size = New System.Drawing.Size(19, 20)
        Me.tb_IYMostRecentPoints.TabIndex = 77
        Me.tb_IYMostRecentPoints.Visible = False
        '
        'tb_Point8_vs_MostRecent
        '
        Me.tb_Point8_vs_MostRecent.Location = New System.Drawing.Point(286, 211)
        Me.tb_Point8_vs_MostRecent.Name = "tb_Point8_vs_MostRecent"
        Me.tb_Point8_vs_MostRecent.Size = New System.Drawing.Size(19, 20)
        Me.tb_Point8_vs_MostRecent.TabIndex = 76
        Me.tb_Point8_vs_MostRecent.Visible = False
        '
        'tb_Point7_vs_MostRecent
        '
        Me.tb_Point7_vs_MostRecent.Location = New System.Drawing.Point(286, 185)
        Me.tb_Point7_vs_MostRecent.Name = "tb_Point7_vs_MostRecent"
        Me.tb_Point7_vs_MostRecent.Size = New System.Drawing.Size(19, 20)
        Me.tb_Point7_vs_MostRecent.TabIndex = 75
        Me.tb_Point7_vs_MostRecent.Visible = False
        '
        'tb_Point6_vs_MostRecent
        '
        Me.tb_Point6_vs_MostRecent.Location = New System.Drawing.Point(286, 159)
        Me.tb_Point6_vs_MostRecent.Name = "tb_Point6_vs_MostRecent"
        Me.tb_Point6_vs_MostRecent.Size = New System.Drawing.Size(19, 20)
        Me.tb_Point6_vs_MostRecent.TabIndex = 74
        Me.tb_Point6_vs_MostRecent.Visible = False
        '
        'tb_Point5_vs_MostRecent
        '
        Me.tb_Point5_vs_MostRecent.Location = New System.Drawing.Point(286, 133)
        Me.tb_Point5_vs_MostRecent.Name = "tb_Point5_vs_MostRecent"
        Me.tb_Point5_vs_MostRecent.Size = New System.Drawing.Size(19, 20)
        Me.tb_Point5_vs_MostRecent.TabIndex = 73
        Me.tb_Point5_vs_MostRecent.Visible = False
        '
        'tb_Point4_vs_MostRecent
        '
        Me.tb_Point4_vs_MostRecent.Location = New System.Drawing.Point(286, 107)
        Me.tb_Point4_vs_MostRecent.Name = "tb_Point4_vs_MostRecent"
        Me.tb_Point4_vs_MostRecent.Size = New System.Drawing.Size(19, 20)
        Me.tb_Point4_vs_MostRecent.TabIndex = 72
        Me.tb_Point4_vs_MostRecent.Visible = False
        '
        'tb_Point3_vs_MostRecent
        '
        Me.tb_Point3_vs_MostRecent.Location = New System.Drawing.Point(286, 81)
        Me.tb_Point3_vs_MostRecent.Name = "tb_Point3_vs_MostRecent"
        Me.tb_Point3_vs_MostRecent.Size = New System.Drawing.Size(19, 20)
        Me.tb_Point3_vs_MostRecent.TabIndex = 71
        Me.tb_Point3_vs_MostRecent.Visible = False
        '
        'tb_Point2_vs_MostRecent
        '
        Me.tb_Point2_vs_MostRecent.Location = New System.Drawing.Point(286, 55)
        Me.tb_Point2_vs_MostRecent.Name = "tb_Point2_vs_MostRecent"
        Me.tb_Point2_vs_MostRecent.Size = New System.Drawing.Size(19, 20)
        Me.tb_Point2_vs_MostRecent.TabIndex = 70
        Me.tb_Point2_vs_MostRecent.Visible = False
        '
        'tb_Point1_vs_MostRecent
        '
        Me.tb_Point1_vs_MostRecent.Location = New System.Drawing.Point(286, 29)
        Me.tb_Point1_vs_MostRecent.Name = "tb_Point1_vs_MostRecent"
        Me.tb_Point1_vs_MostRecent.Size = New System.Drawing.Size(19, 20)
        Me.tb_Point1_vs_MostRecent.TabIndex = 69
        Me.tb_Point1_vs_MostRecent.Visible = False
        '
        'tb_VAScore_vs_MostRecent
        '
        Me.tb_VAScore_vs_MostRecent.Location = New System.Drawing.Point(286, 3)
        Me.tb_VAScore_vs_MostRecent.Name = "tb_VAScore_vs_MostRecent"
        Me.tb_VAScore_vs_MostRecent.Size = New System.Drawing.Size(19, 20)
        Me.tb_VAScore_vs_MostRecent.TabIndex = 68
        Me.tb_VAScore_vs_MostRecent.Visible = False
        '
        'tb_EnrolmentGradeVAScore_vs_AcYr
        '
        Me.tb_EnrolmentGradeVAScore_vs_AcYr.Location = New System.Drawing.Point(208, 211)
        Me.tb_EnrolmentGradeVAScore_vs_AcYr.Name = "tb_EnrolmentGradeVAScore_vs_AcYr"
        Me.tb_EnrolmentGradeVAScore_vs_AcYr.Size = New System.Drawing.Size(43, 20)
        Me.tb_EnrolmentGradeVAScore_vs_AcYr.TabIndex = 67
        Me.tb_EnrolmentGradeVAScore_vs_AcYr.Visible = False
        '
        'tb_EstPoints_AcYr
        '
        Me.tb_EstPoints_AcYr.Location = New System.Drawing.Point(208, 185)
        Me.tb_EstPoints_AcYr.Name = "tb_EstPoints_AcYr"
        Me.tb_EstPoints_AcYr.Size = New System.Drawing.Size(42, 20)
        Me.tb_EstPoints_AcYr.TabIndex = 65
        Me.tb_EstPoints_AcYr.Visible = False
        '
        'tb_Point8_Points
        '
        Me.tb_Point8_Points.Location = New System.Drawing.Point(208, 159)
        Me.tb_Point8_Points.Name = "tb_Point8_Points"
        Me.tb_Point8_Points.Size = New System.Drawing.Size(42, 20)
        Me.tb_Point8_Points.TabIndex = 62
        Me.tb_Point8_Points.Visible = False
        '
        'tb_Point7_Points
        '
        Me.tb_Point7_Points.Location = New System.Drawing.Point(208, 133)
        Me.tb_Point7_Points.Name = "tb_Point7_Points"
        Me.tb_Point7_Points.Size = New System.Drawing.Size(42, 20)
        Me.tb_Point7_Points.TabIndex = 59
        Me.tb_Point7_Points.Visible = False
        '
        'tb_Point6_Points
        '
        Me.tb_Point6_Points.Location = New System.Drawing.Point(208, 107)
        Me.tb_Point6_Points.Name = "tb_Point6_Points"
        Me.tb_Point6_Points.Size = New System.Drawing.Size(42, 20)
        Me.tb_Point6_Points.TabIndex = 56
        Me.tb_Point6_Points.Visible = False
        '
        'tb_Point5_Points
        '
        Me.tb_Point5_Points.Location = New System.Drawing.Point(208, 81)
        Me.tb_Point5_Points.Name = "tb_Point5_Points"
        Me.tb_Point5_Points.Size = New System.Drawing.Size(42, 20)
        Me.tb_Point5_Points.TabIndex = 53
        Me.tb_Point5_Points.Visible = False
        '
        'tb_Point4_vs_Adj
        '
        Me.tb_Point4_vs_Adj.Location = New System.Drawing.Point(207, 55)
        Me.tb_Point4_vs_Adj.Name = "tb_Point4_vs_Adj"
        Me.tb_Point4_vs_Adj.Size = New System.Drawing.Size(43, 20)
        Me.tb_Point4_vs_Adj.TabIndex = 52
        Me.tb_Point4_vs_Adj.Visible = False
        '
        'tb_Point4_vs_Orig
        '
        Me.tb_Point4_vs_Orig.Location = New System.Drawing.Point(208, 29)
        Me.tb_Point4_vs_Orig.Name = "tb_Point4_vs_Orig"
        Me.tb_Point4_vs_Orig.Size = New System.Drawing.Size(42, 20)
        Me.tb_Point4_vs_Orig.TabIndex = 51
        Me.tb_Point4_vs_Orig.Visible = False
        '
        'tb_Point4_Points
        '
        Me.tb_Point4_Points.Location = New System.Drawing.Point(208, 3)
        Me.tb_Point4_Points.Name = "tb_Point4_Points"
        Me.tb_Point4_Points.Size = New System.Drawing.Size(42, 20)
        Me.tb_Point4_Points.TabIndex = 50
        Me.tb_Point4_Points.Visible = False
        '
        'tb_Point3_vs_Adj
        '
        Me.tb_Point3_vs_Adj.Location = New System.Drawing.Point(159, 211)
        Me.tb_Point3_vs_Adj.Name = "tb_Point3_vs_Adj"
        Me.tb_Point3_vs_Adj.Size = New System.Drawing.Size(43, 20)
        Me.tb_Point3_vs_Adj.TabIndex = 49
        Me.tb_Point3_vs_Adj.Visible = False
        '
        'tb_Point3_vs_Orig
        '
        Me.tb_Point3_vs_Orig.Location = New System.Drawing.Point(160, 185)
        Me.tb_Point3_vs_Orig.Name = "tb_Point3_vs_Orig"
        Me.tb_Point3_vs_Orig.Size = New System.Drawing.Size(42, 20)
        Me.tb_Point3_vs_Orig.TabIndex = 48
        Me.tb_Point3_vs_Orig.Visible = False
        '
        'tb_Point3_Points
        '
        Me.tb_Point3_Points.Location = New System.Drawing.Point(160, 159)
        Me.tb_Point3_Points.Name = "tb_Point3_Points"
        Me.tb_Point3_Points.Size = New System.Drawing.Size(42, 20)
        Me.tb_Point3_Points.TabIndex = 47
        Me.tb_Point3_Points.Visible = False
        '
        'tb_Point2_vs_Adj
        '
        Me.tb_Point2_vs_Adj.Location = New System.Drawing.Point(159, 133)
        Me.tb_Point2_vs_Adj.Name = "tb_Point2_vs_Adj"
        Me.tb_Point2_vs_Adj.Size = New System.Drawing.Size(43, 20)
        Me.tb_Point2_vs_Adj.TabIndex = 46
        Me.tb_Point2_vs_Adj.Visible = False
        '
        'tb_Point2_vs_Orig
        '
        Me.tb_Point2_vs_Orig.Location = New System.Drawing.Point(160, 107)
        Me.tb_Point2_vs_Orig.Name = "tb_Point2_vs_Orig"
        Me.tb_Point2_vs_Orig.Size = New System.Drawing.Size(42, 20)
        Me.tb_Point2_vs_Orig.TabIndex = 45
        Me.tb_Point2_vs_Orig.Visible = False
        '
        'tb_Point2_Points
        '
        Me.tb_Point2_Points.Location = New System.Drawing.Point(160, 81)
        Me.tb_Point2_Points.Name = "tb_Point2_Points"
        Me.tb_Point2_Points.Size = New System.Drawing.Size(42, 20)
        Me.tb_Point2_Points.TabIndex = 44
        Me.tb_Point2_Points.Visible = False
        '
        'tb_Point1_vs_Adj
        '
        Me.tb_Point1_vs_Adj.Location = New System.Drawing.Point(159, 55)
        Me.tb_Point1_vs_Adj.Name = "tb_Point1_vs_Adj"
        Me.tb_Point1_vs_Adj.Size = New System.Drawing.Size(43, 20)
        Me.tb_Point1_vs_Adj.TabIndex = 43
        Me.tb_Point1_vs_Adj.Visible = False
        '
        'tb_Point1_vs_Orig
        '
        Me.tb_Point1_vs_Orig.Location = New System.Drawing.Point(160, 29)
        Me.tb_Point1_vs_Orig.Name = "tb_Point1_vs_Orig"
        Me.tb_Point1_vs_Orig.Size = New System.Drawing.Size(42, 20)
        Me.tb_Point1_vs_Orig.TabIndex = 42
        Me.tb_Point1_vs_Orig.Visible = False
        '
        'tb_Point1_Points
        '
        Me.tb_Point1_Points.Location = New System.Drawing.Point(160, 3)
        Me.tb_Point1_Points.Name = "tb_Point1_Points"
        Me.tb_Point1_Points.Size = New System.Drawing.Size(42, 20)
        Me.tb_Point1_Points.TabIndex = 41
        Me.tb_Point1_Points.Visible = False
        '
        'tb_EnrolmentGradeVAScore_vs_Adj
        '
        Me.tb_EnrolmentGradeVAScore_vs_Adj.Location = New System.Drawing.Point(101, 107)
        Me.tb_EnrolmentGradeVAScore_vs_Adj.Name = "tb_EnrolmentGradeVAScore_vs_Adj"
        Me.tb_EnrolmentGradeVAScore_vs_Adj.Size = New System.Drawing.Size(43, 20)
        Me.tb_EnrolmentGradeVAScore_vs_Adj.TabIndex = 40
        Me.tb_EnrolmentGradeVAScore_vs_Adj.Visible = False
        '
        'tb_EnrolmentGradeVAScore_vs_Orig
        '
        Me.tb_EnrolmentGradeVAScore_vs_Orig.Location = New System.Drawing.Point(101, 81)
        Me.tb_EnrolmentGradeVAScore_vs_Orig.Name = "tb_EnrolmentGradeVAScore_vs_Orig"
        Me.tb_EnrolmentGradeVAScore_vs_Orig.Size = New System.Drawing.Size(43, 20)
        Me.tb_EnrolmentGradeVAScore_vs_Orig.TabIndex = 39
        Me.tb_EnrolmentGradeVAScore_vs_Orig.Visible = False
        '
        'tb_VAScore_L3VAStu
        '
        Me.tb_VAScore_L3VAStu.Location = New System.Drawing.Point(101, 55)
        Me.tb_VAScore_L3VAStu.Name = "tb_VAScore_L3VAStu"
        Me.tb_VAScore_L3VAStu.Size = New System.Drawing.Size(43, 20)
        Me.tb_VAScore_L3VAStu.TabIndex = 38
        Me.tb_VAScore_L3VAStu.Visible = False
        '
        'tb_VAScore_vs_Adj
        '
        Me.tb_VAScore_vs_Adj.Location = New System.Drawing.Point(102, 29)
        Me.tb_VAScore_vs_Adj.Name = "tb_VAScore_vs_Adj"
        Me.tb_VAScore_vs_Adj.Size = New System.Drawing.Size(42, 20)
        Me.tb_VAScore_vs_Adj.TabIndex = 37
        Me.tb_VAScore_vs_Adj.Visible = False
        '
        'tb_VAScore_vs_Orig
        '
        Me.tb_VAScore_vs_Orig.Location = New System.Drawing.Point(102, 3)
        Me.tb_VAScore_vs_Orig.Name = "tb_VAScore_vs_Orig"
        Me.tb_VAScore_vs_Orig.Size = New System.Drawing.Size(42, 20)
        Me.tb_VAScore_vs_Orig.TabIndex = 36
        Me.tb_VAScore_vs_Orig.Visible = False
        '
        'tb_ActPoints_L3VAStu
        '
        Me.tb_ActPoints_L3VAStu.Location = New System.Drawing.Point(53, 107)
        Me.tb_ActPoints_L3VAStu.Name = "tb_ActPoints_L3VAStu"
        Me.tb_ActPoints_L3VAStu.Size = New System.Drawing.Size(43, 20)
        Me.tb_ActPoints_L3VAStu.TabIndex = 35
        Me.tb_ActPoints_L3VAStu.Visible = False
        '
        'tb_EstPoints_L3VAStu
        '
        Me.tb_EstPoints_L3VAStu.Location = New System.Drawing.Point(53, 81)
        Me.tb_EstPoints_L3VAStu.Name = "tb_EstPoints_L3VAStu"
        Me.tb_EstPoints_L3VAStu.Size = New System.Drawing.Size(43, 20)
        Me.tb_EstPoints_L3VAStu.TabIndex = 34
        Me.tb_EstPoints_L3VAStu.Visible = False
        '
        'tb_EstPoints_AcYrMin1
        '
        Me.tb_EstPoints_AcYrMin1.Location = New System.Drawing.Point(53, 55)
        Me.tb_EstPoints_AcYrMin1.Name = "tb_EstPoints_AcYrMin1"
        Me.tb_EstPoints_AcYrMin1.Size = New System.Drawing.Size(43, 20)
        Me.tb_EstPoints_AcYrMin1.TabIndex = 33
        Me.tb_EstPoints_AcYrMin1.Visible = False
        '
        'tb_EstPoints_AcYrMin2
        '
        Me.tb_EstPoints_AcYrMin2.Location = New System.Drawing.Point(54, 29)
        Me.tb_EstPoints_AcYrMin2.Name = "tb_EstPoints_AcYrMin2"
        Me.tb_EstPoints_AcYrMin2.Size = New System.Drawing.Size(42, 20)
        Me.tb_EstPoints_AcYrMin2.TabIndex = 32
        Me.tb_EstPoints_AcYrMin2.Visible = False
        '
        'tb_EstPoints_AcYrMin3
        '
        Me.tb_EstPoints_AcYrMin3.Location = New System.Drawing.Point(54, 3)
        Me.tb_EstPoints_AcYrMin3.Name = "tb_EstPoints_AcYrMin3"
        Me.tb_EstPoints_AcYrMin3.Size = New System.Drawing.Size(42, 20)
        Me.tb_EstPoints_AcYrMin3.TabIndex = 31
        Me.tb_EstPoints_AcYrMin3.Visible = False
        '
        'tb_QOEPoints_GCSE_Final
        '
        Me.tb_QOEPoints_GCSE_Final.Location = New System.Drawing.Point(5, 81)
        Me.tb_QOEPoints_GCSE_Final.Name = "tb_QOEPoints_GCSE_Final"
        Me.tb_QOEPoints_GCSE_Final.Size = New System.Drawing.Size(43, 20)
        Me.tb_QOEPoints_GCSE_Final.TabIndex = 30
        Me.tb_QOEPoints_GCSE_Final.Visible = False
        '
        'tb_QOEPoints_Final
        '
        Me.tb_QOEPoints_Final.Location = New System.Drawing.Point(5, 55)
        Me.tb_QOEPoints_Final.Name = "tb_QOEPoints_Final"
        Me.tb_QOEPoints_Final.Size = New System.Drawing.Size(43, 20)
        Me.tb_QOEPoints_Final.TabIndex = 29
        Me.tb_QOEPoints_Final.Visible = False
        '
        'tb_EnrolmentGradeVAScore_vs_MostRecent
        '
        Me.tb_EnrolmentGradeVAScore_vs_MostRecent.Location = New System.Drawing.Point(261, 211)
        Me.tb_EnrolmentGradeVAScore_vs_MostRecent.Name = "tb_EnrolmentGradeVAScore_vs_MostRecent"
        Me.tb_EnrolmentGradeVAScore_vs_MostRecent.Size = New System.Drawing.Size(19, 20)
        Me.tb_EnrolmentGradeVAScore_vs_MostRecent.TabIndex = 28
        Me.tb_EnrolmentGradeVAScore_vs_MostRecent.Visible = False
        '
        'tb_EnrolmentPoints
        '
        Me.tb_EnrolmentPoints.Location = New System.Drawing.Point(101, 133)
        Me.tb_EnrolmentPoints.Name = "tb_EnrolmentPoints"
        Me.tb_EnrolmentPoints.Size = New System.Drawing.Size(42, 20)
        Me.tb_EnrolmentPoints.TabIndex = 27
        Me.tb_EnrolmentPoints.Visible = False
        '
        'tb_MostRecentCollegeEstPoints
        '
        Me.tb_MostRecentCollegeEstPoints.Location = New System.Drawing.Point(261, 3)
        Me.tb_MostRecentCollegeEstPoints.Name = "tb_MostRecentCollegeEstPoints"
        Me.tb_MostRecentCollegeEstPoints.Size = New System.Drawing.Size(19, 20)
        Me.tb_MostRecentCollegeEstPoints.TabIndex = 26
        Me.tb_MostRecentCollegeEstPoints.Visible = False
        '
        'tb_QOEPoints_GCSE_College
        '
        Me.tb_QOEPoints_GCSE_College.Location = New System.Drawing.Point(6, 29)
        Me.tb_QOEPoints_GCSE_College.Name = "tb_QOEPoints_GCSE_College"
        Me.tb_QOEPoints_GCSE_College.Size = New System.Drawing.Size(42, 20)
        Me.tb_QOEPoints_GCSE_College.TabIndex = 25
        Me.tb_QOEPoints_GCSE_College.Visible = False
        '
        'tb_QOEPoints_College
        '
        Me.tb_QOEPoints_College.Location = New System.Drawing.Point(6, 3)
        Me.tb_QOEPoints_College.Name = "tb_QOEPoints_College"
        Me.tb_QOEPoints_College.Size = New System.Drawing.Size(42, 20)
        Me.tb_QOEPoints_College.TabIndex = 24
        Me.tb_QOEPoints_College.Visible = False
        '
        'btnFilter
        '
        Me.btnFilter.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnFilter.BackColor = System.Drawing.Color.SteelBlue
        Me.btnFilter.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnFilter.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnFilter.Location = New System.Drawing.Point(98, 234)
        Me.btnFilter.Margin = New System.Windows.Forms.Padding(2)
        Me.btnFilter.Name = "btnFilter"
        Me.btnFilter.Size = New System.Drawing.Size(89, 29)
        Me.btnFilter.TabIndex = 23
        Me.btnFilter.Text = "Saved Filters"
        Me.btnFilter.UseVisualStyleBackColor = False
        Me.btnFilter.Visible = False
        '
        'ImgInformationEnrolmentGrade
        '
        Me.ImgInformationEnrolmentGrade.BackColor = System.Drawing.Color.Transparent
        Me.ImgInformationEnrolmentGrade.Image = CType(resources.GetObject("ImgInformationEnrolmentGrade.Image"), System.Drawing.Image)
        Me.ImgInformationEnrolmentGrade.InitialImage = CType(resources.GetObject("ImgInformationEnrolmentGrade.InitialImage"), System.Drawing.Image)
        Me.ImgInformationEnrolmentGrade.Location = New System.Drawing.Point(48, 207)
        Me.ImgInformationEnrolmentGrade.Name = "ImgInformationEnrolmentGrade"
        Me.ImgInformationEnrolmentGrade.Size = New System.Drawing.Size(21, 21)
        Me.ImgInformationEnrolmentGrade.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.ImgInformationEnrolmentGrade.TabIndex = 7
        Me.ImgInformationEnrolmentGrade.TabStop = False
        Me.ImgInformationEnrolmentGrade.Visible = False
        '
        'ImgInformation
        '
        Me.ImgInformation.BackColor = System.Drawing.Color.Transparent
        Me.ImgInformation.Image = CType(resources.GetObject("ImgInformation.Image"), System.Drawing.Image)
        Me.ImgInformation.InitialImage = CType(resources.GetObject("ImgInformation.InitialImage"), System.Drawing.Image)
        Me.ImgInformation.Location = New System.Drawing.Point(21, 206)
        Me.ImgInformation.Name = "ImgInformation"
        Me.ImgInformation.Size = New System.Drawing.Size(21, 21)
        Me.ImgInformation.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.ImgInformation.TabIndex = 6
        Me.ImgInformation.TabStop = False
        Me.ImgInformation.Visible = False
        '
        'ImgAlert
        '
        Me.ImgAlert.BackColor = System.Drawing.Color.Transparent
        Me.ImgAlert.Image = CType(resources.GetObject("ImgAlert.Image"), System.Drawing.Image)
        Me.ImgAlert.InitialImage = CType(resources.GetObject("ImgAlert.InitialImage"), System.Drawing.Image)
        Me.ImgAlert.Location = New System.Drawing.Point(75, 207)
        Me.ImgAlert.Name = "ImgAlert"
        Me.ImgAlert.Size = New System.Drawing.Size(21, 21)
        Me.ImgAlert.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.ImgAlert.TabIndex = 5
        Me.ImgAlert.TabStop = False
        Me.ImgAlert.Visible = False
        '
        'lblRowCount
        '
        Me.lblRowCount.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblRowCount.AutoSize = True
        Me.lblRowCount.BackColor = System.Drawing.SystemColors.Control
        Me.lblRowCount.Location = New System.Drawing.Point(2, 252)
        Me.lblRowCount.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblRowCount.Name = "lblRowCount"
        Me.lblRowCount.Size = New System.Drawing.Size(0, 13)
        Me.lblRowCount.TabIndex = 4
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.AllowUserToDeleteRows = False
        Me.DataGridView1.AllowUserToResizeRows = False
        Me.DataGridView1.BackgroundColor = System.Drawing.Color.WhiteSmoke
        Me.DataGridView1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.DataGridView1.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.ContextMenuStrip = Me.ContextMenuStrip1
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.Color.LightSteelBlue
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridView1.DefaultCellStyle = DataGridViewCellStyle1
        Me.DataGridView1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataGridView1.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.DataGridView1.Location = New System.Drawing.Point(0, 0)
        Me.DataGridView1.Margin = New System.Windows.Forms.Padding(2)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.ReadOnly = True
        Me.DataGridView1.RowTemplate.Height = 24
        Me.DataGridView1.Size = New System.Drawing.Size(360, 231)
        Me.DataGridView1.TabIndex = 3
        '
        'lblAppliedFilter
        '
        Me.lblAppliedFilter.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblAppliedFilter.AutoSize = True
        Me.lblAppliedFilter.ForeColor = System.Drawing.Color.DarkMagenta
        Me.lblAppliedFilter.Location = New System.Drawing.Point(192, 250)
        Me.lblAppliedFilter.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblAppliedFilter.Name = "lblAppliedFilter"
        Me.lblAppliedFilter.Size = New System.Drawing.Size(0, 13)
        Me.lblAppliedFilter.TabIndex = 90
        '
        'ExtendedDataGridView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Controls.Add(Me.Panel1)
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.Name = "ExtendedDataGridView"
        Me.Size = New System.Drawing.Size(360, 265)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.ImgInformationEnrolmentGrade, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImgInformation, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImgAlert, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
