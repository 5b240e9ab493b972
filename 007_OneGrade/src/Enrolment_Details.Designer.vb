<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Enrolment_Details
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Enrolment_Details))
        Me.Panelbtns = New System.Windows.Forms.Panel()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.btnNext = New System.Windows.Forms.Button()
        Me.btnBack = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtCurrentLearningAim = New System.Windows.Forms.TextBox()
        Me.lblStudentEnrolment = New System.Windows.Forms.Label()
        Me.lblMapInfo = New System.Windows.Forms.Label()
        Me.txtMapQualification = New System.Windows.Forms.TextBox()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.txtOriginalEnrolmentGrade = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.lblSaveInfoGrade = New System.Windows.Forms.Label()
        Me.btnAssignGrade = New System.Windows.Forms.Button()
        Me.DetailsDataGrid4 = New OneGrade.DetailsDataGrid()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtEnrolmentGrade = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ImgInformationAssign = New System.Windows.Forms.PictureBox()
        Me.chkAssignCourse = New System.Windows.Forms.CheckBox()
        Me.lblSaveInfo = New System.Windows.Forms.Label()
        Me.ImgInformation = New System.Windows.Forms.PictureBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.rb1 = New System.Windows.Forms.RadioButton()
        Me.rb3 = New System.Windows.Forms.RadioButton()
        Me.rb2 = New System.Windows.Forms.RadioButton()
        Me.btnAssignQualification = New System.Windows.Forms.Button()
        Me.ExtendedDataGridView1 = New OneGrade.ExtendedDataGridView()
        Me.btnSearch = New System.Windows.Forms.Button()
        Me.lblQualificationName = New System.Windows.Forms.Label()
        Me.txtQualification = New System.Windows.Forms.TextBox()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.GroupBoxCA = New System.Windows.Forms.GroupBox()
        Me.lblSaveInfoCA = New System.Windows.Forms.Label()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.txtOriginalEnrolmentGradeCA = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.lblSaveInfoGradeCA = New System.Windows.Forms.Label()
        Me.btnAssignGradeCA = New System.Windows.Forms.Button()
        Me.DetailsDataGrid1 = New OneGrade.DetailsDataGrid()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.txtEnrolmentGradeCA = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.btnAssignCALearningAim = New System.Windows.Forms.Button()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.ChkCADC = New System.Windows.Forms.CheckBox()
        Me.chkCASize = New System.Windows.Forms.CheckBox()
        Me.ExtendedDataGridView2 = New OneGrade.ExtendedDataGridView()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.DetailsDataGrid2 = New OneGrade.DetailsDataGrid()
        Me.EnrolmentLA_Info = New System.Windows.Forms.GroupBox()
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
        Me.ImgAlert = New System.Windows.Forms.PictureBox()
        Me.lblVAScope = New System.Windows.Forms.Label()
        Me.Panelbtns.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.ImgInformationAssign, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImgInformation, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.GroupBoxCA.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.EnrolmentLA_Info.SuspendLayout()
        CType(Me.ImgAlert, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Panelbtns
        '
        Me.Panelbtns.Controls.Add(Me.btnClose)
        Me.Panelbtns.Controls.Add(Me.btnNext)
        Me.Panelbtns.Controls.Add(Me.btnBack)
        Me.Panelbtns.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panelbtns.Location = New System.Drawing.Point(0, 509)
        Me.Panelbtns.Margin = New System.Windows.Forms.Padding(2)
        Me.Panelbtns.Name = "Panelbtns"
        Me.Panelbtns.Size = New System.Drawing.Size(984, 61)
        Me.Panelbtns.TabIndex = 13
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnClose.BackColor = System.Drawing.Color.SteelBlue
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnClose.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnClose.Location = New System.Drawing.Point(905, 14)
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
        Me.Label1.Size = New System.Drawing.Size(222, 13)
        Me.Label1.TabIndex = 35
        Me.Label1.Text = "Learning Aim for currently selected Enrolment:"
        '
        'txtCurrentLearningAim
        '
        Me.txtCurrentLearningAim.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtCurrentLearningAim.Location = New System.Drawing.Point(241, 10)
        Me.txtCurrentLearningAim.Name = "txtCurrentLearningAim"
        Me.txtCurrentLearningAim.ReadOnly = True
        Me.txtCurrentLearningAim.Size = New System.Drawing.Size(731, 20)
        Me.txtCurrentLearningAim.TabIndex = 1
        '
        'lblStudentEnrolment
        '
        Me.lblStudentEnrolment.AutoSize = True
        Me.lblStudentEnrolment.Location = New System.Drawing.Point(15, 17)
        Me.lblStudentEnrolment.Name = "lblStudentEnrolment"
        Me.lblStudentEnrolment.Size = New System.Drawing.Size(304, 13)
        Me.lblStudentEnrolment.TabIndex = 37
        Me.lblStudentEnrolment.Text = "Other Enrolments for the selected Student: (for information only)"
        '
        'lblMapInfo
        '
        Me.lblMapInfo.AutoSize = True
        Me.lblMapInfo.Location = New System.Drawing.Point(13, 134)
        Me.lblMapInfo.Name = "lblMapInfo"
        Me.lblMapInfo.Size = New System.Drawing.Size(186, 13)
        Me.lblMapInfo.TabIndex = 38
        Me.lblMapInfo.Text = "This Enrolment is currently mapped to:"
        '
        'txtMapQualification
        '
        Me.txtMapQualification.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtMapQualification.Location = New System.Drawing.Point(241, 132)
        Me.txtMapQualification.Name = "txtMapQualification"
        Me.txtMapQualification.ReadOnly = True
        Me.txtMapQualification.Size = New System.Drawing.Size(731, 20)
        Me.txtMapQualification.TabIndex = 2
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Location = New System.Drawing.Point(12, 159)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(960, 345)
        Me.TabControl1.TabIndex = 40
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.GroupBox1)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(952, 319)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "L3VA Mapping"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Panel1)
        Me.GroupBox1.Controls.Add(Me.ImgInformationAssign)
        Me.GroupBox1.Controls.Add(Me.chkAssignCourse)
        Me.GroupBox1.Controls.Add(Me.lblSaveInfo)
        Me.GroupBox1.Controls.Add(Me.ImgInformation)
        Me.GroupBox1.Controls.Add(Me.GroupBox2)
        Me.GroupBox1.Controls.Add(Me.btnAssignQualification)
        Me.GroupBox1.Controls.Add(Me.ExtendedDataGridView1)
        Me.GroupBox1.Controls.Add(Me.btnSearch)
        Me.GroupBox1.Controls.Add(Me.lblQualificationName)
        Me.GroupBox1.Controls.Add(Me.txtQualification)
        Me.GroupBox1.Location = New System.Drawing.Point(6, 7)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(943, 309)
        Me.GroupBox1.TabIndex = 4
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Search for a Qualification"
        '
        'Panel1
        '
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.txtOriginalEnrolmentGrade)
        Me.Panel1.Controls.Add(Me.Label4)
        Me.Panel1.Controls.Add(Me.lblSaveInfoGrade)
        Me.Panel1.Controls.Add(Me.btnAssignGrade)
        Me.Panel1.Controls.Add(Me.DetailsDataGrid4)
        Me.Panel1.Controls.Add(Me.Label3)
        Me.Panel1.Controls.Add(Me.txtEnrolmentGrade)
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Location = New System.Drawing.Point(718, 34)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(219, 239)
        Me.Panel1.TabIndex = 40
        '
        'txtOriginalEnrolmentGrade
        '
        Me.txtOriginalEnrolmentGrade.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtOriginalEnrolmentGrade.Location = New System.Drawing.Point(100, 35)
        Me.txtOriginalEnrolmentGrade.Name = "txtOriginalEnrolmentGrade"
        Me.txtOriginalEnrolmentGrade.ReadOnly = True
        Me.txtOriginalEnrolmentGrade.Size = New System.Drawing.Size(108, 20)
        Me.txtOriginalEnrolmentGrade.TabIndex = 43
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(3, 35)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(92, 26)
        Me.Label4.TabIndex = 42
        Me.Label4.Text = "Original Enrolment" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(Final) Grade:"
        '
        'lblSaveInfoGrade
        '
        Me.lblSaveInfoGrade.AutoSize = True
        Me.lblSaveInfoGrade.BackColor = System.Drawing.Color.Transparent
        Me.lblSaveInfoGrade.ForeColor = System.Drawing.Color.Green
        Me.lblSaveInfoGrade.Location = New System.Drawing.Point(3, 213)
        Me.lblSaveInfoGrade.Name = "lblSaveInfoGrade"
        Me.lblSaveInfoGrade.Size = New System.Drawing.Size(50, 13)
        Me.lblSaveInfoGrade.TabIndex = 41
        Me.lblSaveInfoGrade.Text = "SaveInfo"
        Me.lblSaveInfoGrade.Visible = False
        '
        'btnAssignGrade
        '
        Me.btnAssignGrade.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnAssignGrade.BackColor = System.Drawing.Color.SteelBlue
        Me.btnAssignGrade.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnAssignGrade.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnAssignGrade.Location = New System.Drawing.Point(117, 187)
        Me.btnAssignGrade.Margin = New System.Windows.Forms.Padding(2)
        Me.btnAssignGrade.Name = "btnAssignGrade"
        Me.btnAssignGrade.Size = New System.Drawing.Size(90, 29)
        Me.btnAssignGrade.TabIndex = 31
        Me.btnAssignGrade.Text = "Assign Grade"
        Me.btnAssignGrade.UseVisualStyleBackColor = False
        Me.btnAssignGrade.Visible = False
        '
        'DetailsDataGrid4
        '
        Me.DetailsDataGrid4.BackColor = System.Drawing.SystemColors.Control
        Me.DetailsDataGrid4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.DetailsDataGrid4.ColumnArrayList = Nothing
        Me.DetailsDataGrid4.DataSource = Nothing
        Me.DetailsDataGrid4.DefaultSortOrder = ""
        Me.DetailsDataGrid4.ID = 0
        Me.DetailsDataGrid4.Location = New System.Drawing.Point(100, 64)
        Me.DetailsDataGrid4.Margin = New System.Windows.Forms.Padding(2)
        Me.DetailsDataGrid4.Name = "DetailsDataGrid4"
        Me.DetailsDataGrid4.Padding = New System.Windows.Forms.Padding(1)
        Me.DetailsDataGrid4.ShowFooter = False
        Me.DetailsDataGrid4.Size = New System.Drawing.Size(107, 119)
        Me.DetailsDataGrid4.TabIndex = 39
        Me.DetailsDataGrid4.WhereClause = ""
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(3, 64)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(87, 52)
        Me.Label3.TabIndex = 38
        Me.Label3.Text = "Available Grades" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "for the currently" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "mapped " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Qualificati" & _
            "on:"
        '
        'txtEnrolmentGrade
        '
        Me.txtEnrolmentGrade.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtEnrolmentGrade.Location = New System.Drawing.Point(100, 7)
        Me.txtEnrolmentGrade.Name = "txtEnrolmentGrade"
        Me.txtEnrolmentGrade.ReadOnly = True
        Me.txtEnrolmentGrade.Size = New System.Drawing.Size(107, 20)
        Me.txtEnrolmentGrade.TabIndex = 37
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(3, 3)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(91, 26)
        Me.Label2.TabIndex = 36
        Me.Label2.Text = "Current Enrolment" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(Final) Grade:"
        '
        'ImgInformationAssign
        '
        Me.ImgInformationAssign.BackColor = System.Drawing.Color.Transparent
        Me.ImgInformationAssign.Image = CType(resources.GetObject("ImgInformationAssign.Image"), System.Drawing.Image)
        Me.ImgInformationAssign.InitialImage = CType(resources.GetObject("ImgInformationAssign.InitialImage"), System.Drawing.Image)
        Me.ImgInformationAssign.Location = New System.Drawing.Point(154, 280)
        Me.ImgInformationAssign.Name = "ImgInformationAssign"
        Me.ImgInformationAssign.Size = New System.Drawing.Size(21, 21)
        Me.ImgInformationAssign.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.ImgInformationAssign.TabIndex = 33
        Me.ImgInformationAssign.TabStop = False
        Me.ImgInformationAssign.Visible = False
        '
        'chkAssignCourse
        '
        Me.chkAssignCourse.AutoSize = True
        Me.chkAssignCourse.Location = New System.Drawing.Point(181, 278)
        Me.chkAssignCourse.Name = "chkAssignCourse"
        Me.chkAssignCourse.Size = New System.Drawing.Size(143, 17)
        Me.chkAssignCourse.TabIndex = 32
        Me.chkAssignCourse.Text = "Only Assign to Course x?"
        Me.chkAssignCourse.UseVisualStyleBackColor = True
        Me.chkAssignCourse.Visible = False
        '
        'lblSaveInfo
        '
        Me.lblSaveInfo.AutoSize = True
        Me.lblSaveInfo.BackColor = System.Drawing.Color.Transparent
        Me.lblSaveInfo.ForeColor = System.Drawing.Color.Green
        Me.lblSaveInfo.Location = New System.Drawing.Point(178, 294)
        Me.lblSaveInfo.Name = "lblSaveInfo"
        Me.lblSaveInfo.Size = New System.Drawing.Size(50, 13)
        Me.lblSaveInfo.TabIndex = 23
        Me.lblSaveInfo.Text = "SaveInfo"
        Me.lblSaveInfo.Visible = False
        '
        'ImgInformation
        '
        Me.ImgInformation.BackColor = System.Drawing.Color.Transparent
        Me.ImgInformation.Image = CType(resources.GetObject("ImgInformation.Image"), System.Drawing.Image)
        Me.ImgInformation.InitialImage = CType(resources.GetObject("ImgInformation.InitialImage"), System.Drawing.Image)
        Me.ImgInformation.Location = New System.Drawing.Point(448, 19)
        Me.ImgInformation.Name = "ImgInformation"
        Me.ImgInformation.Size = New System.Drawing.Size(21, 21)
        Me.ImgInformation.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.ImgInformation.TabIndex = 30
        Me.ImgInformation.TabStop = False
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.rb1)
        Me.GroupBox2.Controls.Add(Me.rb3)
        Me.GroupBox2.Controls.Add(Me.rb2)
        Me.GroupBox2.Location = New System.Drawing.Point(10, 14)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(432, 30)
        Me.GroupBox2.TabIndex = 4
        Me.GroupBox2.TabStop = False
        '
        'rb1
        '
        Me.rb1.AutoSize = True
        Me.rb1.Location = New System.Drawing.Point(353, 9)
        Me.rb1.Name = "rb1"
        Me.rb1.Size = New System.Drawing.Size(73, 17)
        Me.rb1.TabIndex = 7
        Me.rb1.TabStop = True
        Me.rb1.Text = "Search All"
        Me.rb1.UseVisualStyleBackColor = True
        '
        'rb3
        '
        Me.rb3.AutoSize = True
        Me.rb3.Location = New System.Drawing.Point(172, 9)
        Me.rb3.Name = "rb3"
        Me.rb3.Size = New System.Drawing.Size(166, 17)
        Me.rb3.TabIndex = 6
        Me.rb3.TabStop = True
        Me.rb3.Text = "Show L3VA Quals for Student"
        Me.rb3.UseVisualStyleBackColor = True
        '
        'rb2
        '
        Me.rb2.AutoSize = True
        Me.rb2.Location = New System.Drawing.Point(6, 9)
        Me.rb2.Name = "rb2"
        Me.rb2.Size = New System.Drawing.Size(160, 17)
        Me.rb2.TabIndex = 5
        Me.rb2.TabStop = True
        Me.rb2.Text = "Show Mapped Qualifications"
        Me.rb2.UseVisualStyleBackColor = True
        '
        'btnAssignQualification
        '
        Me.btnAssignQualification.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnAssignQualification.BackColor = System.Drawing.Color.SteelBlue
        Me.btnAssignQualification.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnAssignQualification.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnAssignQualification.Location = New System.Drawing.Point(10, 277)
        Me.btnAssignQualification.Margin = New System.Windows.Forms.Padding(2)
        Me.btnAssignQualification.Name = "btnAssignQualification"
        Me.btnAssignQualification.Size = New System.Drawing.Size(135, 29)
        Me.btnAssignQualification.TabIndex = 11
        Me.btnAssignQualification.Text = "Assign Qualification"
        Me.btnAssignQualification.UseVisualStyleBackColor = False
        Me.btnAssignQualification.Visible = False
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
        Me.ExtendedDataGridView1.FrozenColumns = 0
        Me.ExtendedDataGridView1.HeaderFontSize = New Decimal(New Integer() {0, 0, 0, 0})
        Me.ExtendedDataGridView1.Location = New System.Drawing.Point(10, 46)
        Me.ExtendedDataGridView1.Margin = New System.Windows.Forms.Padding(2)
        Me.ExtendedDataGridView1.Name = "ExtendedDataGridView1"
        Me.ExtendedDataGridView1.ParentGridForm = Nothing
        Me.ExtendedDataGridView1.ReplacementHeaderTextColumnArrayList = Nothing
        Me.ExtendedDataGridView1.RetainFilterFields = False
        Me.ExtendedDataGridView1.ShowFooter = False
        Me.ExtendedDataGridView1.ShowNationalColourCoding = False
        Me.ExtendedDataGridView1.ShowOrigAdj = False
        Me.ExtendedDataGridView1.Size = New System.Drawing.Size(703, 227)
        Me.ExtendedDataGridView1.TabIndex = 10
        Me.ExtendedDataGridView1.Visible = False
        Me.ExtendedDataGridView1.WhereClause = ""
        '
        'btnSearch
        '
        Me.btnSearch.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnSearch.BackColor = System.Drawing.Color.SteelBlue
        Me.btnSearch.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSearch.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnSearch.Location = New System.Drawing.Point(646, 13)
        Me.btnSearch.Margin = New System.Windows.Forms.Padding(2)
        Me.btnSearch.Name = "btnSearch"
        Me.btnSearch.Size = New System.Drawing.Size(67, 29)
        Me.btnSearch.TabIndex = 9
        Me.btnSearch.Text = "Search"
        Me.btnSearch.UseVisualStyleBackColor = False
        Me.btnSearch.Visible = False
        '
        'lblQualificationName
        '
        Me.lblQualificationName.AutoSize = True
        Me.lblQualificationName.Location = New System.Drawing.Point(475, 16)
        Me.lblQualificationName.Name = "lblQualificationName"
        Me.lblQualificationName.Size = New System.Drawing.Size(65, 26)
        Me.lblQualificationName.TabIndex = 25
        Me.lblQualificationName.Text = "Qualification" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Name"
        Me.lblQualificationName.Visible = False
        '
        'txtQualification
        '
        Me.txtQualification.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtQualification.Location = New System.Drawing.Point(546, 20)
        Me.txtQualification.Name = "txtQualification"
        Me.txtQualification.Size = New System.Drawing.Size(95, 20)
        Me.txtQualification.TabIndex = 8
        Me.txtQualification.Visible = False
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.GroupBoxCA)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(952, 319)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "CA Mapping"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'GroupBoxCA
        '
        Me.GroupBoxCA.Controls.Add(Me.lblSaveInfoCA)
        Me.GroupBoxCA.Controls.Add(Me.Panel2)
        Me.GroupBoxCA.Controls.Add(Me.btnAssignCALearningAim)
        Me.GroupBoxCA.Controls.Add(Me.Label9)
        Me.GroupBoxCA.Controls.Add(Me.ChkCADC)
        Me.GroupBoxCA.Controls.Add(Me.chkCASize)
        Me.GroupBoxCA.Controls.Add(Me.ExtendedDataGridView2)
        Me.GroupBoxCA.Location = New System.Drawing.Point(6, 7)
        Me.GroupBoxCA.Name = "GroupBoxCA"
        Me.GroupBoxCA.Size = New System.Drawing.Size(938, 310)
        Me.GroupBoxCA.TabIndex = 0
        Me.GroupBoxCA.TabStop = False
        Me.GroupBoxCA.Text = "Search for a suitable Learning Aim with National Data (Attempt to match the same G" & _
    "rade Range, Size and Discount Code as priority)"
        '
        'lblSaveInfoCA
        '
        Me.lblSaveInfoCA.AutoSize = True
        Me.lblSaveInfoCA.BackColor = System.Drawing.Color.Transparent
        Me.lblSaveInfoCA.ForeColor = System.Drawing.Color.Green
        Me.lblSaveInfoCA.Location = New System.Drawing.Point(178, 294)
        Me.lblSaveInfoCA.Name = "lblSaveInfoCA"
        Me.lblSaveInfoCA.Size = New System.Drawing.Size(64, 13)
        Me.lblSaveInfoCA.TabIndex = 42
        Me.lblSaveInfoCA.Text = "SaveInfoCA"
        Me.lblSaveInfoCA.Visible = False
        '
        'Panel2
        '
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel2.Controls.Add(Me.txtOriginalEnrolmentGradeCA)
        Me.Panel2.Controls.Add(Me.Label10)
        Me.Panel2.Controls.Add(Me.lblSaveInfoGradeCA)
        Me.Panel2.Controls.Add(Me.btnAssignGradeCA)
        Me.Panel2.Controls.Add(Me.DetailsDataGrid1)
        Me.Panel2.Controls.Add(Me.Label12)
        Me.Panel2.Controls.Add(Me.txtEnrolmentGradeCA)
        Me.Panel2.Controls.Add(Me.Label13)
        Me.Panel2.Location = New System.Drawing.Point(718, 34)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(219, 239)
        Me.Panel2.TabIndex = 41
        '
        'txtOriginalEnrolmentGradeCA
        '
        Me.txtOriginalEnrolmentGradeCA.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtOriginalEnrolmentGradeCA.Location = New System.Drawing.Point(100, 35)
        Me.txtOriginalEnrolmentGradeCA.Name = "txtOriginalEnrolmentGradeCA"
        Me.txtOriginalEnrolmentGradeCA.ReadOnly = True
        Me.txtOriginalEnrolmentGradeCA.Size = New System.Drawing.Size(108, 20)
        Me.txtOriginalEnrolmentGradeCA.TabIndex = 43
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(3, 35)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(92, 26)
        Me.Label10.TabIndex = 42
        Me.Label10.Text = "Original Enrolment" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(Final) Grade:"
        '
        'lblSaveInfoGradeCA
        '
        Me.lblSaveInfoGradeCA.AutoSize = True
        Me.lblSaveInfoGradeCA.BackColor = System.Drawing.Color.Transparent
        Me.lblSaveInfoGradeCA.ForeColor = System.Drawing.Color.Green
        Me.lblSaveInfoGradeCA.Location = New System.Drawing.Point(3, 213)
        Me.lblSaveInfoGradeCA.Name = "lblSaveInfoGradeCA"
        Me.lblSaveInfoGradeCA.Size = New System.Drawing.Size(50, 13)
        Me.lblSaveInfoGradeCA.TabIndex = 41
        Me.lblSaveInfoGradeCA.Text = "SaveInfo"
        Me.lblSaveInfoGradeCA.Visible = False
        '
        'btnAssignGradeCA
        '
        Me.btnAssignGradeCA.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnAssignGradeCA.BackColor = System.Drawing.Color.SteelBlue
        Me.btnAssignGradeCA.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnAssignGradeCA.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnAssignGradeCA.Location = New System.Drawing.Point(117, 187)
        Me.btnAssignGradeCA.Margin = New System.Windows.Forms.Padding(2)
        Me.btnAssignGradeCA.Name = "btnAssignGradeCA"
        Me.btnAssignGradeCA.Size = New System.Drawing.Size(90, 29)
        Me.btnAssignGradeCA.TabIndex = 31
        Me.btnAssignGradeCA.Text = "Assign Grade"
        Me.btnAssignGradeCA.UseVisualStyleBackColor = False
        Me.btnAssignGradeCA.Visible = False
        '
        'DetailsDataGrid1
        '
        Me.DetailsDataGrid1.BackColor = System.Drawing.SystemColors.Control
        Me.DetailsDataGrid1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.DetailsDataGrid1.ColumnArrayList = Nothing
        Me.DetailsDataGrid1.DataSource = Nothing
        Me.DetailsDataGrid1.DefaultSortOrder = ""
        Me.DetailsDataGrid1.ID = 0
        Me.DetailsDataGrid1.Location = New System.Drawing.Point(100, 64)
        Me.DetailsDataGrid1.Margin = New System.Windows.Forms.Padding(2)
        Me.DetailsDataGrid1.Name = "DetailsDataGrid1"
        Me.DetailsDataGrid1.Padding = New System.Windows.Forms.Padding(1)
        Me.DetailsDataGrid1.ShowFooter = False
        Me.DetailsDataGrid1.Size = New System.Drawing.Size(107, 119)
        Me.DetailsDataGrid1.TabIndex = 39
        Me.DetailsDataGrid1.WhereClause = ""
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(3, 64)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(87, 52)
        Me.Label12.TabIndex = 38
        Me.Label12.Text = "Available Grades" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "for the currently" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "mapped " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Qualificati" & _
            "on:"
        '
        'txtEnrolmentGradeCA
        '
        Me.txtEnrolmentGradeCA.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtEnrolmentGradeCA.Location = New System.Drawing.Point(100, 7)
        Me.txtEnrolmentGradeCA.Name = "txtEnrolmentGradeCA"
        Me.txtEnrolmentGradeCA.ReadOnly = True
        Me.txtEnrolmentGradeCA.Size = New System.Drawing.Size(107, 20)
        Me.txtEnrolmentGradeCA.TabIndex = 37
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(3, 3)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(91, 26)
        Me.Label13.TabIndex = 36
        Me.Label13.Text = "Current Enrolment" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(Final) Grade:"
        '
        'btnAssignCALearningAim
        '
        Me.btnAssignCALearningAim.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnAssignCALearningAim.BackColor = System.Drawing.Color.SteelBlue
        Me.btnAssignCALearningAim.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnAssignCALearningAim.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnAssignCALearningAim.Location = New System.Drawing.Point(10, 277)
        Me.btnAssignCALearningAim.Margin = New System.Windows.Forms.Padding(2)
        Me.btnAssignCALearningAim.Name = "btnAssignCALearningAim"
        Me.btnAssignCALearningAim.Size = New System.Drawing.Size(135, 29)
        Me.btnAssignCALearningAim.TabIndex = 15
        Me.btnAssignCALearningAim.Text = "Assign CA Learning Aim"
        Me.btnAssignCALearningAim.UseVisualStyleBackColor = False
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(10, 20)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(75, 13)
        Me.Label9.TabIndex = 14
        Me.Label9.Text = "Quick filter for:"
        '
        'ChkCADC
        '
        Me.ChkCADC.AutoSize = True
        Me.ChkCADC.Location = New System.Drawing.Point(210, 20)
        Me.ChkCADC.Name = "ChkCADC"
        Me.ChkCADC.Size = New System.Drawing.Size(124, 17)
        Me.ChkCADC.TabIndex = 13
        Me.ChkCADC.Text = "same Discount Code"
        Me.ChkCADC.UseVisualStyleBackColor = True
        '
        'chkCASize
        '
        Me.chkCASize.AutoSize = True
        Me.chkCASize.Location = New System.Drawing.Point(103, 20)
        Me.chkCASize.Name = "chkCASize"
        Me.chkCASize.Size = New System.Drawing.Size(74, 17)
        Me.chkCASize.TabIndex = 12
        Me.chkCASize.Text = "same Size"
        Me.chkCASize.UseVisualStyleBackColor = True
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
        Me.ExtendedDataGridView2.FrozenColumns = 0
        Me.ExtendedDataGridView2.HeaderFontSize = New Decimal(New Integer() {0, 0, 0, 0})
        Me.ExtendedDataGridView2.Location = New System.Drawing.Point(10, 46)
        Me.ExtendedDataGridView2.Margin = New System.Windows.Forms.Padding(2)
        Me.ExtendedDataGridView2.Name = "ExtendedDataGridView2"
        Me.ExtendedDataGridView2.ParentGridForm = Nothing
        Me.ExtendedDataGridView2.ReplacementHeaderTextColumnArrayList = Nothing
        Me.ExtendedDataGridView2.RetainFilterFields = False
        Me.ExtendedDataGridView2.ShowFooter = False
        Me.ExtendedDataGridView2.ShowNationalColourCoding = False
        Me.ExtendedDataGridView2.ShowOrigAdj = False
        Me.ExtendedDataGridView2.Size = New System.Drawing.Size(703, 227)
        Me.ExtendedDataGridView2.TabIndex = 11
        Me.ExtendedDataGridView2.WhereClause = ""
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.lblStudentEnrolment)
        Me.TabPage3.Controls.Add(Me.DetailsDataGrid2)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(952, 319)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Other Information"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'DetailsDataGrid2
        '
        Me.DetailsDataGrid2.BackColor = System.Drawing.SystemColors.Control
        Me.DetailsDataGrid2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.DetailsDataGrid2.ColumnArrayList = Nothing
        Me.DetailsDataGrid2.DataSource = Nothing
        Me.DetailsDataGrid2.DefaultSortOrder = ""
        Me.DetailsDataGrid2.ID = 0
        Me.DetailsDataGrid2.Location = New System.Drawing.Point(18, 41)
        Me.DetailsDataGrid2.Margin = New System.Windows.Forms.Padding(2)
        Me.DetailsDataGrid2.Name = "DetailsDataGrid2"
        Me.DetailsDataGrid2.Padding = New System.Windows.Forms.Padding(1)
        Me.DetailsDataGrid2.ShowFooter = False
        Me.DetailsDataGrid2.Size = New System.Drawing.Size(612, 179)
        Me.DetailsDataGrid2.TabIndex = 12
        Me.DetailsDataGrid2.WhereClause = ""
        '
        'EnrolmentLA_Info
        '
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
        Me.EnrolmentLA_Info.Location = New System.Drawing.Point(15, 49)
        Me.EnrolmentLA_Info.Name = "EnrolmentLA_Info"
        Me.EnrolmentLA_Info.Size = New System.Drawing.Size(957, 77)
        Me.EnrolmentLA_Info.TabIndex = 41
        Me.EnrolmentLA_Info.TabStop = False
        Me.EnrolmentLA_Info.Text = "More Information about the Learning Aim for the currently selected Enrolment (wher" & _
    "e known)"
        '
        'lblOfqualGLHSize
        '
        Me.lblOfqualGLHSize.AutoSize = True
        Me.lblOfqualGLHSize.Location = New System.Drawing.Point(619, 49)
        Me.lblOfqualGLHSize.Name = "lblOfqualGLHSize"
        Me.lblOfqualGLHSize.Size = New System.Drawing.Size(95, 13)
        Me.lblOfqualGLHSize.TabIndex = 11
        Me.lblOfqualGLHSize.Text = "Ofqual GLH && Size"
        '
        'txtOfqualGLHSize
        '
        Me.txtOfqualGLHSize.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtOfqualGLHSize.Location = New System.Drawing.Point(720, 47)
        Me.txtOfqualGLHSize.Name = "txtOfqualGLHSize"
        Me.txtOfqualGLHSize.ReadOnly = True
        Me.txtOfqualGLHSize.Size = New System.Drawing.Size(224, 20)
        Me.txtOfqualGLHSize.TabIndex = 10
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(619, 23)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(100, 13)
        Me.Label11.TabIndex = 9
        Me.Label11.Text = "Ofqual Grade Scale"
        '
        'txtOfqualGradeScale
        '
        Me.txtOfqualGradeScale.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtOfqualGradeScale.Location = New System.Drawing.Point(720, 21)
        Me.txtOfqualGradeScale.Name = "txtOfqualGradeScale"
        Me.txtOfqualGradeScale.ReadOnly = True
        Me.txtOfqualGradeScale.Size = New System.Drawing.Size(224, 20)
        Me.txtOfqualGradeScale.TabIndex = 8
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(306, 49)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(71, 13)
        Me.Label8.TabIndex = 7
        Me.Label8.Text = "Grade Range"
        '
        'txtGradeRange
        '
        Me.txtGradeRange.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtGradeRange.Location = New System.Drawing.Point(389, 46)
        Me.txtGradeRange.Name = "txtGradeRange"
        Me.txtGradeRange.ReadOnly = True
        Me.txtGradeRange.Size = New System.Drawing.Size(224, 20)
        Me.txtGradeRange.TabIndex = 6
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(306, 23)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(77, 13)
        Me.Label7.TabIndex = 5
        Me.Label7.Text = "Discount Code"
        '
        'txtDC
        '
        Me.txtDC.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtDC.Location = New System.Drawing.Point(389, 20)
        Me.txtDC.Name = "txtDC"
        Me.txtDC.ReadOnly = True
        Me.txtDC.Size = New System.Drawing.Size(224, 20)
        Me.txtDC.TabIndex = 4
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(6, 49)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(27, 13)
        Me.Label6.TabIndex = 3
        Me.Label6.Text = "Size"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(6, 22)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(64, 13)
        Me.Label5.TabIndex = 2
        Me.Label5.Text = "Award Body"
        '
        'txtSize
        '
        Me.txtSize.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtSize.Location = New System.Drawing.Point(76, 46)
        Me.txtSize.Name = "txtSize"
        Me.txtSize.ReadOnly = True
        Me.txtSize.Size = New System.Drawing.Size(224, 20)
        Me.txtSize.TabIndex = 1
        '
        'txtAB
        '
        Me.txtAB.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtAB.Location = New System.Drawing.Point(76, 19)
        Me.txtAB.Name = "txtAB"
        Me.txtAB.ReadOnly = True
        Me.txtAB.Size = New System.Drawing.Size(224, 20)
        Me.txtAB.TabIndex = 0
        '
        'ImgAlert
        '
        Me.ImgAlert.BackColor = System.Drawing.Color.Transparent
        Me.ImgAlert.Image = CType(resources.GetObject("ImgAlert.Image"), System.Drawing.Image)
        Me.ImgAlert.InitialImage = CType(resources.GetObject("ImgAlert.InitialImage"), System.Drawing.Image)
        Me.ImgAlert.Location = New System.Drawing.Point(214, 131)
        Me.ImgAlert.Name = "ImgAlert"
        Me.ImgAlert.Size = New System.Drawing.Size(21, 21)
        Me.ImgAlert.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.ImgAlert.TabIndex = 42
        Me.ImgAlert.TabStop = False
        Me.ImgAlert.Visible = False
        '
        'lblVAScope
        '
        Me.lblVAScope.AutoSize = True
        Me.lblVAScope.ForeColor = System.Drawing.Color.DarkGreen
        Me.lblVAScope.Location = New System.Drawing.Point(13, 33)
        Me.lblVAScope.Name = "lblVAScope"
        Me.lblVAScope.Size = New System.Drawing.Size(62, 13)
        Me.lblVAScope.TabIndex = 43
        Me.lblVAScope.Text = "lblVAScope"
        '
        'Enrolment_Details
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(984, 570)
        Me.Controls.Add(Me.lblVAScope)
        Me.Controls.Add(Me.ImgAlert)
        Me.Controls.Add(Me.EnrolmentLA_Info)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.txtMapQualification)
        Me.Controls.Add(Me.lblMapInfo)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Panelbtns)
        Me.Controls.Add(Me.txtCurrentLearningAim)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Enrolment_Details"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Enrolment Details"
        Me.Panelbtns.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.ImgInformationAssign, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImgInformation, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.GroupBoxCA.ResumeLayout(False)
        Me.GroupBoxCA.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        Me.EnrolmentLA_Info.ResumeLayout(False)
        Me.EnrolmentLA_Info.PerformLayout()
        CType(Me.ImgAlert, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Panelbtns As System.Windows.Forms.Panel
    Friend WithEvents btnNext As System.Windows.Forms.Button
    Friend WithEvents btnBack As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents Label1 As Label
    Friend WithEvents txtCurrentLearningAim As TextBox
    Friend WithEvents DetailsDataGrid2 As DetailsDataGrid
    Friend WithEvents lblStudentEnrolment As Label
    Friend WithEvents lblMapInfo As Label
    Friend WithEvents txtMapQualification As TextBox
    Friend WithEvents TabControl1 As TabControl
    Friend WithEvents TabPage1 As TabPage
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents Panel1 As Panel
    Friend WithEvents txtOriginalEnrolmentGrade As TextBox
    Friend WithEvents Label4 As Label
    Friend WithEvents lblSaveInfoGrade As Label
    Friend WithEvents btnAssignGrade As Button
    Friend WithEvents DetailsDataGrid4 As DetailsDataGrid
    Friend WithEvents Label3 As Label
    Friend WithEvents txtEnrolmentGrade As TextBox
    Friend WithEvents Label2 As Label
    Friend WithEvents ImgInformationAssign As PictureBox
    Friend WithEvents chkAssignCourse As CheckBox
    Friend WithEvents lblSaveInfo As Label
    Friend WithEvents ImgInformation As PictureBox
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents rb1 As RadioButton
    Friend WithEvents rb3 As RadioButton
    Friend WithEvents rb2 As RadioButton
    Friend WithEvents btnAssignQualification As Button
    Friend WithEvents ExtendedDataGridView1 As ExtendedDataGridView
    Friend WithEvents btnSearch As Button
    Friend WithEvents lblQualificationName As Label
    Friend WithEvents txtQualification As TextBox
    Friend WithEvents TabPage2 As TabPage
    Friend WithEvents TabPage3 As TabPage
    Friend WithEvents EnrolmentLA_Info As GroupBox
    Friend WithEvents Label8 As Label
    Friend WithEvents txtGradeRange As TextBox
    Friend WithEvents Label7 As Label
    Friend WithEvents txtDC As TextBox
    Friend WithEvents Label6 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents txtSize As TextBox
    Friend WithEvents txtAB As TextBox
    Friend WithEvents GroupBoxCA As GroupBox
    Friend WithEvents ExtendedDataGridView2 As ExtendedDataGridView
    Friend WithEvents Label9 As Label
    Friend WithEvents ChkCADC As CheckBox
    Friend WithEvents chkCASize As CheckBox
    Friend WithEvents btnAssignCALearningAim As Button
    Friend WithEvents Panel2 As Panel
    Friend WithEvents txtOriginalEnrolmentGradeCA As TextBox
    Friend WithEvents Label10 As Label
    Friend WithEvents lblSaveInfoGradeCA As Label
    Friend WithEvents btnAssignGradeCA As Button
    Friend WithEvents DetailsDataGrid1 As DetailsDataGrid
    Friend WithEvents Label12 As Label
    Friend WithEvents txtEnrolmentGradeCA As TextBox
    Friend WithEvents Label13 As Label
    Friend WithEvents lblSaveInfoCA As Label
    Friend WithEvents ImgAlert As PictureBox
    Friend WithEvents lblVAScope As Label
    Friend WithEvents lblOfqualGLHSize As Label
    Friend WithEvents txtOfqualGLHSize As TextBox
    Friend WithEvents Label11 As Label
    Friend WithEvents txtOfqualGradeScale As TextBox
End Class
