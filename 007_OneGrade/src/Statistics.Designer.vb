<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Statistics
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Statistics))
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.QOESummary = New OneGrade.ExtendedDataGridView()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.btnOpenQOEScreen = New System.Windows.Forms.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.QOEDetail = New OneGrade.ExtendedDataGridView()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.EnrolmentSummary = New OneGrade.ExtendedDataGridView()
        Me.SplitContainer3 = New System.Windows.Forms.SplitContainer()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.btnOpenEnrolmentMapping = New System.Windows.Forms.Button()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.EnrolmentsGroupedByLearningAim = New OneGrade.ExtendedDataGridView()
        Me.SplitContainer4 = New System.Windows.Forms.SplitContainer()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.btnOpenEnrolmentMapping2 = New System.Windows.Forms.Button()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.EnrolmentsUnmapped = New OneGrade.ExtendedDataGridView()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.btnOpenEnrolmentMapping3 = New System.Windows.Forms.Button()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.EnrolmentsCollegeGeneric = New OneGrade.ExtendedDataGridView()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.SplitContainer5 = New System.Windows.Forms.SplitContainer()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.EnrolmentGradeSummary = New OneGrade.ExtendedDataGridView()
        Me.SplitContainer6 = New System.Windows.Forms.SplitContainer()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.btnOpenEnrolmentGradeMapping = New System.Windows.Forms.Button()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.EnrolmentGradesGroupedByLearningAim = New OneGrade.ExtendedDataGridView()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.btnOpenEnrolmentGradeMapping2 = New System.Windows.Forms.Button()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.EnrolmentGradesNotMapped = New OneGrade.ExtendedDataGridView()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.SplitContainer7 = New System.Windows.Forms.SplitContainer()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.InYearGradeSummary = New OneGrade.ExtendedDataGridView()
        Me.SplitContainer8 = New System.Windows.Forms.SplitContainer()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.btnOpenInYearGradeMapping = New System.Windows.Forms.Button()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.InYearGradesGroupedByLearningAim = New OneGrade.ExtendedDataGridView()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.btnOpenInYearGradeMapping2 = New System.Windows.Forms.Button()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.InYearGradesNotMapped = New OneGrade.ExtendedDataGridView()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.cboAcademicYearID = New System.Windows.Forms.ComboBox()
        Me.chkOthers = New System.Windows.Forms.CheckBox()
        Me.chkWithdrawn = New System.Windows.Forms.CheckBox()
        Me.chkComplete = New System.Windows.Forms.CheckBox()
        Me.ChkContinuing = New System.Windows.Forms.CheckBox()
        Me.btnPopulateGrid = New System.Windows.Forms.Button()
        Me.chkSummariseEnrolmentGrades = New System.Windows.Forms.CheckBox()
        Me.chkSummariseEnrolments = New System.Windows.Forms.CheckBox()
        Me.chkSummariseQualsOnEntry = New System.Windows.Forms.CheckBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.cboInYearPoint = New System.Windows.Forms.ComboBox()
        Me.chkSummariseInYearGrades = New System.Windows.Forms.CheckBox()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        CType(Me.SplitContainer3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer3.Panel1.SuspendLayout()
        Me.SplitContainer3.Panel2.SuspendLayout()
        Me.SplitContainer3.SuspendLayout()
        CType(Me.SplitContainer4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer4.Panel1.SuspendLayout()
        Me.SplitContainer4.Panel2.SuspendLayout()
        Me.SplitContainer4.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        CType(Me.SplitContainer5, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer5.Panel1.SuspendLayout()
        Me.SplitContainer5.Panel2.SuspendLayout()
        Me.SplitContainer5.SuspendLayout()
        CType(Me.SplitContainer6, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer6.Panel1.SuspendLayout()
        Me.SplitContainer6.Panel2.SuspendLayout()
        Me.SplitContainer6.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        CType(Me.SplitContainer7, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer7.Panel1.SuspendLayout()
        Me.SplitContainer7.Panel2.SuspendLayout()
        Me.SplitContainer7.SuspendLayout()
        CType(Me.SplitContainer8, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer8.Panel1.SuspendLayout()
        Me.SplitContainer8.Panel2.SuspendLayout()
        Me.SplitContainer8.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.Location = New System.Drawing.Point(0, 68)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(1092, 536)
        Me.TabControl1.TabIndex = 40
        '
        'TabPage1
        '
        Me.TabPage1.BackColor = System.Drawing.Color.WhiteSmoke
        Me.TabPage1.Controls.Add(Me.Label3)
        Me.TabPage1.Controls.Add(Me.SplitContainer1)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(1084, 510)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Quals on Entry"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(4, 3)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(1003, 26)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = resources.GetString("Label3.Text")
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SplitContainer1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.SplitContainer1.Location = New System.Drawing.Point(3, 31)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.BackColor = System.Drawing.Color.WhiteSmoke
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label4)
        Me.SplitContainer1.Panel1.Controls.Add(Me.QOESummary)
        Me.SplitContainer1.Panel1.Padding = New System.Windows.Forms.Padding(0, 20, 0, 0)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.BackColor = System.Drawing.Color.Gainsboro
        Me.SplitContainer1.Panel2.Controls.Add(Me.Label11)
        Me.SplitContainer1.Panel2.Controls.Add(Me.btnOpenQOEScreen)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Label5)
        Me.SplitContainer1.Panel2.Controls.Add(Me.QOEDetail)
        Me.SplitContainer1.Panel2.Padding = New System.Windows.Forms.Padding(0, 20, 0, 40)
        Me.SplitContainer1.Size = New System.Drawing.Size(1078, 476)
        Me.SplitContainer1.SplitterDistance = 112
        Me.SplitContainer1.TabIndex = 4
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(3, 5)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(383, 13)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "Summary of distinct students QOE Grouped by enrolment VA Type:"
        '
        'QOESummary
        '
        Me.QOESummary.BackColor = System.Drawing.Color.WhiteSmoke
        Me.QOESummary.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.QOESummary.ColorCells = False
        Me.QOESummary.ColumnArrayList = Nothing
        Me.QOESummary.ColumnsToHide = Nothing
        Me.QOESummary.DataSource = Nothing
        Me.QOESummary.DataSourceType = ""
        Me.QOESummary.DataViewName = ""
        Me.QOESummary.DefaultSortOrder = ""
        Me.QOESummary.DetailsForm = Nothing
        Me.QOESummary.Dock = System.Windows.Forms.DockStyle.Fill
        Me.QOESummary.FooterFields = ""
        Me.QOESummary.FrozenColumns = 0
        Me.QOESummary.HeaderFontSize = New Decimal(New Integer() {0, 0, 0, 0})
        Me.QOESummary.Location = New System.Drawing.Point(0, 20)
        Me.QOESummary.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.QOESummary.Name = "QOESummary"
        Me.QOESummary.ParentGridForm = Nothing
        Me.QOESummary.ReplacementHeaderTextColumnArrayList = Nothing
        Me.QOESummary.RetainFilterFields = False
        Me.QOESummary.ShowFooter = False
        Me.QOESummary.ShowOrigAdj = False
        Me.QOESummary.Size = New System.Drawing.Size(1076, 90)
        Me.QOESummary.TabIndex = 4
        Me.QOESummary.WhereClause = ""
        '
        'Label11
        '
        Me.Label11.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(218, 331)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(239, 13)
        Me.Label11.TabIndex = 317
        Me.Label11.Text = "Note - it may take a while to open for the first time"
        '
        'btnOpenQOEScreen
        '
        Me.btnOpenQOEScreen.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnOpenQOEScreen.BackColor = System.Drawing.Color.SteelBlue
        Me.btnOpenQOEScreen.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnOpenQOEScreen.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnOpenQOEScreen.Location = New System.Drawing.Point(2, 323)
        Me.btnOpenQOEScreen.Margin = New System.Windows.Forms.Padding(2)
        Me.btnOpenQOEScreen.Name = "btnOpenQOEScreen"
        Me.btnOpenQOEScreen.Size = New System.Drawing.Size(212, 29)
        Me.btnOpenQOEScreen.TabIndex = 316
        Me.btnOpenQOEScreen.Text = "Open QOE for Selected Student"
        Me.btnOpenQOEScreen.UseVisualStyleBackColor = False
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(3, 5)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(281, 13)
        Me.Label5.TabIndex = 7
        Me.Label5.Text = "Detailed QOE information about each enrolment:"
        '
        'QOEDetail
        '
        Me.QOEDetail.BackColor = System.Drawing.Color.WhiteSmoke
        Me.QOEDetail.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.QOEDetail.ColorCells = False
        Me.QOEDetail.ColumnArrayList = Nothing
        Me.QOEDetail.ColumnsToHide = Nothing
        Me.QOEDetail.DataSource = Nothing
        Me.QOEDetail.DataSourceType = ""
        Me.QOEDetail.DataViewName = ""
        Me.QOEDetail.DefaultSortOrder = ""
        Me.QOEDetail.DetailsForm = Nothing
        Me.QOEDetail.Dock = System.Windows.Forms.DockStyle.Fill
        Me.QOEDetail.FooterFields = ""
        Me.QOEDetail.FrozenColumns = 0
        Me.QOEDetail.HeaderFontSize = New Decimal(New Integer() {0, 0, 0, 0})
        Me.QOEDetail.Location = New System.Drawing.Point(0, 20)
        Me.QOEDetail.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.QOEDetail.Name = "QOEDetail"
        Me.QOEDetail.ParentGridForm = Nothing
        Me.QOEDetail.ReplacementHeaderTextColumnArrayList = Nothing
        Me.QOEDetail.RetainFilterFields = False
        Me.QOEDetail.ShowFooter = False
        Me.QOEDetail.ShowOrigAdj = False
        Me.QOEDetail.Size = New System.Drawing.Size(1076, 298)
        Me.QOEDetail.TabIndex = 5
        Me.QOEDetail.WhereClause = ""
        '
        'TabPage2
        '
        Me.TabPage2.BackColor = System.Drawing.Color.WhiteSmoke
        Me.TabPage2.Controls.Add(Me.Label10)
        Me.TabPage2.Controls.Add(Me.SplitContainer2)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(1084, 510)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Enrolments"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(4, 3)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(688, 26)
        Me.Label10.TabIndex = 6
        Me.Label10.Text = """College Generic"" enrolment mappings are those that are automatically mapped by t" & _
    "he system if any College Headline Figures have been entered" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(Main Men" & _
    "u | Reference Data | College Headline Figures)"
        '
        'SplitContainer2
        '
        Me.SplitContainer2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SplitContainer2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.SplitContainer2.Location = New System.Drawing.Point(3, 31)
        Me.SplitContainer2.Name = "SplitContainer2"
        Me.SplitContainer2.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.BackColor = System.Drawing.Color.WhiteSmoke
        Me.SplitContainer2.Panel1.Controls.Add(Me.Label2)
        Me.SplitContainer2.Panel1.Controls.Add(Me.EnrolmentSummary)
        Me.SplitContainer2.Panel1.Padding = New System.Windows.Forms.Padding(0, 20, 0, 0)
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.SplitContainer3)
        Me.SplitContainer2.Size = New System.Drawing.Size(1078, 476)
        Me.SplitContainer2.SplitterDistance = 97
        Me.SplitContainer2.TabIndex = 0
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(4, 5)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(260, 13)
        Me.Label2.TabIndex = 7
        Me.Label2.Text = "Summary of enrolments grouped by VA Type:"
        '
        'EnrolmentSummary
        '
        Me.EnrolmentSummary.BackColor = System.Drawing.Color.WhiteSmoke
        Me.EnrolmentSummary.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.EnrolmentSummary.ColorCells = False
        Me.EnrolmentSummary.ColumnArrayList = Nothing
        Me.EnrolmentSummary.ColumnsToHide = Nothing
        Me.EnrolmentSummary.DataSource = Nothing
        Me.EnrolmentSummary.DataSourceType = ""
        Me.EnrolmentSummary.DataViewName = ""
        Me.EnrolmentSummary.DefaultSortOrder = ""
        Me.EnrolmentSummary.DetailsForm = Nothing
        Me.EnrolmentSummary.Dock = System.Windows.Forms.DockStyle.Fill
        Me.EnrolmentSummary.FooterFields = ""
        Me.EnrolmentSummary.FrozenColumns = 0
        Me.EnrolmentSummary.HeaderFontSize = New Decimal(New Integer() {0, 0, 0, 0})
        Me.EnrolmentSummary.Location = New System.Drawing.Point(0, 20)
        Me.EnrolmentSummary.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.EnrolmentSummary.Name = "EnrolmentSummary"
        Me.EnrolmentSummary.ParentGridForm = Nothing
        Me.EnrolmentSummary.ReplacementHeaderTextColumnArrayList = Nothing
        Me.EnrolmentSummary.RetainFilterFields = False
        Me.EnrolmentSummary.ShowFooter = False
        Me.EnrolmentSummary.ShowOrigAdj = False
        Me.EnrolmentSummary.Size = New System.Drawing.Size(1076, 75)
        Me.EnrolmentSummary.TabIndex = 5
        Me.EnrolmentSummary.WhereClause = ""
        '
        'SplitContainer3
        '
        Me.SplitContainer3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.SplitContainer3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer3.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer3.Name = "SplitContainer3"
        Me.SplitContainer3.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer3.Panel1
        '
        Me.SplitContainer3.Panel1.BackColor = System.Drawing.Color.Gainsboro
        Me.SplitContainer3.Panel1.Controls.Add(Me.Label13)
        Me.SplitContainer3.Panel1.Controls.Add(Me.btnOpenEnrolmentMapping)
        Me.SplitContainer3.Panel1.Controls.Add(Me.Label7)
        Me.SplitContainer3.Panel1.Controls.Add(Me.EnrolmentsGroupedByLearningAim)
        Me.SplitContainer3.Panel1.Padding = New System.Windows.Forms.Padding(0, 20, 0, 40)
        '
        'SplitContainer3.Panel2
        '
        Me.SplitContainer3.Panel2.Controls.Add(Me.SplitContainer4)
        Me.SplitContainer3.Size = New System.Drawing.Size(1078, 375)
        Me.SplitContainer3.SplitterDistance = 111
        Me.SplitContainer3.TabIndex = 0
        '
        'Label13
        '
        Me.Label13.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(219, 81)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(239, 13)
        Me.Label13.TabIndex = 318
        Me.Label13.Text = "Note - it may take a while to open for the first time"
        '
        'btnOpenEnrolmentMapping
        '
        Me.btnOpenEnrolmentMapping.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnOpenEnrolmentMapping.BackColor = System.Drawing.Color.SteelBlue
        Me.btnOpenEnrolmentMapping.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnOpenEnrolmentMapping.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnOpenEnrolmentMapping.Location = New System.Drawing.Point(2, 73)
        Me.btnOpenEnrolmentMapping.Margin = New System.Windows.Forms.Padding(2)
        Me.btnOpenEnrolmentMapping.Name = "btnOpenEnrolmentMapping"
        Me.btnOpenEnrolmentMapping.Size = New System.Drawing.Size(212, 29)
        Me.btnOpenEnrolmentMapping.TabIndex = 317
        Me.btnOpenEnrolmentMapping.Text = "Open Mapping screen for selected Aim"
        Me.btnOpenEnrolmentMapping.UseVisualStyleBackColor = False
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(4, 5)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(353, 13)
        Me.Label7.TabIndex = 8
        Me.Label7.Text = "Summary of enrolments grouped by Learning Aim and Course:"
        '
        'EnrolmentsGroupedByLearningAim
        '
        Me.EnrolmentsGroupedByLearningAim.BackColor = System.Drawing.Color.WhiteSmoke
        Me.EnrolmentsGroupedByLearningAim.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.EnrolmentsGroupedByLearningAim.ColorCells = False
        Me.EnrolmentsGroupedByLearningAim.ColumnArrayList = Nothing
        Me.EnrolmentsGroupedByLearningAim.ColumnsToHide = Nothing
        Me.EnrolmentsGroupedByLearningAim.DataSource = Nothing
        Me.EnrolmentsGroupedByLearningAim.DataSourceType = ""
        Me.EnrolmentsGroupedByLearningAim.DataViewName = ""
        Me.EnrolmentsGroupedByLearningAim.DefaultSortOrder = ""
        Me.EnrolmentsGroupedByLearningAim.DetailsForm = Nothing
        Me.EnrolmentsGroupedByLearningAim.Dock = System.Windows.Forms.DockStyle.Fill
        Me.EnrolmentsGroupedByLearningAim.FooterFields = ""
        Me.EnrolmentsGroupedByLearningAim.FrozenColumns = 0
        Me.EnrolmentsGroupedByLearningAim.HeaderFontSize = New Decimal(New Integer() {0, 0, 0, 0})
        Me.EnrolmentsGroupedByLearningAim.Location = New System.Drawing.Point(0, 20)
        Me.EnrolmentsGroupedByLearningAim.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.EnrolmentsGroupedByLearningAim.Name = "EnrolmentsGroupedByLearningAim"
        Me.EnrolmentsGroupedByLearningAim.ParentGridForm = Nothing
        Me.EnrolmentsGroupedByLearningAim.ReplacementHeaderTextColumnArrayList = Nothing
        Me.EnrolmentsGroupedByLearningAim.RetainFilterFields = False
        Me.EnrolmentsGroupedByLearningAim.ShowFooter = False
        Me.EnrolmentsGroupedByLearningAim.ShowOrigAdj = False
        Me.EnrolmentsGroupedByLearningAim.Size = New System.Drawing.Size(1076, 49)
        Me.EnrolmentsGroupedByLearningAim.TabIndex = 6
        Me.EnrolmentsGroupedByLearningAim.WhereClause = ""
        '
        'SplitContainer4
        '
        Me.SplitContainer4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.SplitContainer4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer4.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer4.Name = "SplitContainer4"
        Me.SplitContainer4.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer4.Panel1
        '
        Me.SplitContainer4.Panel1.BackColor = System.Drawing.Color.WhiteSmoke
        Me.SplitContainer4.Panel1.Controls.Add(Me.Label14)
        Me.SplitContainer4.Panel1.Controls.Add(Me.btnOpenEnrolmentMapping2)
        Me.SplitContainer4.Panel1.Controls.Add(Me.Label8)
        Me.SplitContainer4.Panel1.Controls.Add(Me.EnrolmentsUnmapped)
        Me.SplitContainer4.Panel1.Padding = New System.Windows.Forms.Padding(0, 20, 0, 40)
        '
        'SplitContainer4.Panel2
        '
        Me.SplitContainer4.Panel2.BackColor = System.Drawing.Color.Gainsboro
        Me.SplitContainer4.Panel2.Controls.Add(Me.Label15)
        Me.SplitContainer4.Panel2.Controls.Add(Me.btnOpenEnrolmentMapping3)
        Me.SplitContainer4.Panel2.Controls.Add(Me.Label9)
        Me.SplitContainer4.Panel2.Controls.Add(Me.EnrolmentsCollegeGeneric)
        Me.SplitContainer4.Panel2.Padding = New System.Windows.Forms.Padding(0, 20, 0, 40)
        Me.SplitContainer4.Size = New System.Drawing.Size(1078, 260)
        Me.SplitContainer4.SplitterDistance = 123
        Me.SplitContainer4.TabIndex = 0
        '
        'Label14
        '
        Me.Label14.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(219, 93)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(239, 13)
        Me.Label14.TabIndex = 319
        Me.Label14.Text = "Note - it may take a while to open for the first time"
        '
        'btnOpenEnrolmentMapping2
        '
        Me.btnOpenEnrolmentMapping2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnOpenEnrolmentMapping2.BackColor = System.Drawing.Color.SteelBlue
        Me.btnOpenEnrolmentMapping2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnOpenEnrolmentMapping2.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnOpenEnrolmentMapping2.Location = New System.Drawing.Point(2, 85)
        Me.btnOpenEnrolmentMapping2.Margin = New System.Windows.Forms.Padding(2)
        Me.btnOpenEnrolmentMapping2.Name = "btnOpenEnrolmentMapping2"
        Me.btnOpenEnrolmentMapping2.Size = New System.Drawing.Size(212, 29)
        Me.btnOpenEnrolmentMapping2.TabIndex = 318
        Me.btnOpenEnrolmentMapping2.Text = "Open Mapping screen for selected Aim"
        Me.btnOpenEnrolmentMapping2.UseVisualStyleBackColor = False
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(4, 5)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(475, 13)
        Me.Label8.TabIndex = 9
        Me.Label8.Text = "Summary of unmapped graded Learning Aims that could be mapped to L3VA or CA:"
        '
        'EnrolmentsUnmapped
        '
        Me.EnrolmentsUnmapped.BackColor = System.Drawing.Color.WhiteSmoke
        Me.EnrolmentsUnmapped.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.EnrolmentsUnmapped.ColorCells = False
        Me.EnrolmentsUnmapped.ColumnArrayList = Nothing
        Me.EnrolmentsUnmapped.ColumnsToHide = Nothing
        Me.EnrolmentsUnmapped.DataSource = Nothing
        Me.EnrolmentsUnmapped.DataSourceType = ""
        Me.EnrolmentsUnmapped.DataViewName = ""
        Me.EnrolmentsUnmapped.DefaultSortOrder = ""
        Me.EnrolmentsUnmapped.DetailsForm = Nothing
        Me.EnrolmentsUnmapped.Dock = System.Windows.Forms.DockStyle.Fill
        Me.EnrolmentsUnmapped.FooterFields = ""
        Me.EnrolmentsUnmapped.FrozenColumns = 0
        Me.EnrolmentsUnmapped.HeaderFontSize = New Decimal(New Integer() {0, 0, 0, 0})
        Me.EnrolmentsUnmapped.Location = New System.Drawing.Point(0, 20)
        Me.EnrolmentsUnmapped.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.EnrolmentsUnmapped.Name = "EnrolmentsUnmapped"
        Me.EnrolmentsUnmapped.ParentGridForm = Nothing
        Me.EnrolmentsUnmapped.ReplacementHeaderTextColumnArrayList = Nothing
        Me.EnrolmentsUnmapped.RetainFilterFields = False
        Me.EnrolmentsUnmapped.ShowFooter = False
        Me.EnrolmentsUnmapped.ShowOrigAdj = False
        Me.EnrolmentsUnmapped.Size = New System.Drawing.Size(1076, 61)
        Me.EnrolmentsUnmapped.TabIndex = 7
        Me.EnrolmentsUnmapped.WhereClause = ""
        '
        'Label15
        '
        Me.Label15.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(219, 103)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(239, 13)
        Me.Label15.TabIndex = 320
        Me.Label15.Text = "Note - it may take a while to open for the first time"
        '
        'btnOpenEnrolmentMapping3
        '
        Me.btnOpenEnrolmentMapping3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnOpenEnrolmentMapping3.BackColor = System.Drawing.Color.SteelBlue
        Me.btnOpenEnrolmentMapping3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnOpenEnrolmentMapping3.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnOpenEnrolmentMapping3.Location = New System.Drawing.Point(2, 95)
        Me.btnOpenEnrolmentMapping3.Margin = New System.Windows.Forms.Padding(2)
        Me.btnOpenEnrolmentMapping3.Name = "btnOpenEnrolmentMapping3"
        Me.btnOpenEnrolmentMapping3.Size = New System.Drawing.Size(212, 29)
        Me.btnOpenEnrolmentMapping3.TabIndex = 319
        Me.btnOpenEnrolmentMapping3.Text = "Open Mapping screen for selected Aim"
        Me.btnOpenEnrolmentMapping3.UseVisualStyleBackColor = False
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(4, 5)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(464, 13)
        Me.Label9.TabIndex = 10
        Me.Label9.Text = "Summary of College Generic Learning Aims that could be mapped to L3VA or CA:"
        '
        'EnrolmentsCollegeGeneric
        '
        Me.EnrolmentsCollegeGeneric.BackColor = System.Drawing.Color.WhiteSmoke
        Me.EnrolmentsCollegeGeneric.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.EnrolmentsCollegeGeneric.ColorCells = False
        Me.EnrolmentsCollegeGeneric.ColumnArrayList = Nothing
        Me.EnrolmentsCollegeGeneric.ColumnsToHide = Nothing
        Me.EnrolmentsCollegeGeneric.DataSource = Nothing
        Me.EnrolmentsCollegeGeneric.DataSourceType = ""
        Me.EnrolmentsCollegeGeneric.DataViewName = ""
        Me.EnrolmentsCollegeGeneric.DefaultSortOrder = ""
        Me.EnrolmentsCollegeGeneric.DetailsForm = Nothing
        Me.EnrolmentsCollegeGeneric.Dock = System.Windows.Forms.DockStyle.Fill
        Me.EnrolmentsCollegeGeneric.FooterFields = ""
        Me.EnrolmentsCollegeGeneric.FrozenColumns = 0
        Me.EnrolmentsCollegeGeneric.HeaderFontSize = New Decimal(New Integer() {0, 0, 0, 0})
        Me.EnrolmentsCollegeGeneric.Location = New System.Drawing.Point(0, 20)
        Me.EnrolmentsCollegeGeneric.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.EnrolmentsCollegeGeneric.Name = "EnrolmentsCollegeGeneric"
        Me.EnrolmentsCollegeGeneric.ParentGridForm = Nothing
        Me.EnrolmentsCollegeGeneric.ReplacementHeaderTextColumnArrayList = Nothing
        Me.EnrolmentsCollegeGeneric.RetainFilterFields = False
        Me.EnrolmentsCollegeGeneric.ShowFooter = False
        Me.EnrolmentsCollegeGeneric.ShowOrigAdj = False
        Me.EnrolmentsCollegeGeneric.Size = New System.Drawing.Size(1076, 71)
        Me.EnrolmentsCollegeGeneric.TabIndex = 7
        Me.EnrolmentsCollegeGeneric.WhereClause = ""
        '
        'TabPage3
        '
        Me.TabPage3.BackColor = System.Drawing.Color.WhiteSmoke
        Me.TabPage3.Controls.Add(Me.Label28)
        Me.TabPage3.Controls.Add(Me.Label17)
        Me.TabPage3.Controls.Add(Me.SplitContainer5)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(1084, 510)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Enrolment Grades"
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.Location = New System.Drawing.Point(4, 3)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(370, 26)
        Me.Label28.TabIndex = 8
        Me.Label28.Text = "This uses data from the Summarised Value Added Data" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(Main Menu | Value Added | Estimated vs A" & _
    "ctual Analysis - Summarise button)"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(6, 2)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(0, 13)
        Me.Label17.TabIndex = 7
        '
        'SplitContainer5
        '
        Me.SplitContainer5.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SplitContainer5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.SplitContainer5.Location = New System.Drawing.Point(3, 31)
        Me.SplitContainer5.Name = "SplitContainer5"
        Me.SplitContainer5.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer5.Panel1
        '
        Me.SplitContainer5.Panel1.Controls.Add(Me.Label16)
        Me.SplitContainer5.Panel1.Controls.Add(Me.EnrolmentGradeSummary)
        Me.SplitContainer5.Panel1.Padding = New System.Windows.Forms.Padding(0, 20, 0, 0)
        '
        'SplitContainer5.Panel2
        '
        Me.SplitContainer5.Panel2.Controls.Add(Me.SplitContainer6)
        Me.SplitContainer5.Size = New System.Drawing.Size(1078, 476)
        Me.SplitContainer5.SplitterDistance = 133
        Me.SplitContainer5.TabIndex = 0
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.Location = New System.Drawing.Point(3, 5)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(296, 13)
        Me.Label16.TabIndex = 8
        Me.Label16.Text = "Summary of enrolment grades grouped by VA Type:"
        '
        'EnrolmentGradeSummary
        '
        Me.EnrolmentGradeSummary.BackColor = System.Drawing.Color.WhiteSmoke
        Me.EnrolmentGradeSummary.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.EnrolmentGradeSummary.ColorCells = False
        Me.EnrolmentGradeSummary.ColumnArrayList = Nothing
        Me.EnrolmentGradeSummary.ColumnsToHide = Nothing
        Me.EnrolmentGradeSummary.DataSource = Nothing
        Me.EnrolmentGradeSummary.DataSourceType = ""
        Me.EnrolmentGradeSummary.DataViewName = ""
        Me.EnrolmentGradeSummary.DefaultSortOrder = ""
        Me.EnrolmentGradeSummary.DetailsForm = Nothing
        Me.EnrolmentGradeSummary.Dock = System.Windows.Forms.DockStyle.Fill
        Me.EnrolmentGradeSummary.FooterFields = ""
        Me.EnrolmentGradeSummary.FrozenColumns = 0
        Me.EnrolmentGradeSummary.HeaderFontSize = New Decimal(New Integer() {0, 0, 0, 0})
        Me.EnrolmentGradeSummary.Location = New System.Drawing.Point(0, 20)
        Me.EnrolmentGradeSummary.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.EnrolmentGradeSummary.Name = "EnrolmentGradeSummary"
        Me.EnrolmentGradeSummary.ParentGridForm = Nothing
        Me.EnrolmentGradeSummary.ReplacementHeaderTextColumnArrayList = Nothing
        Me.EnrolmentGradeSummary.RetainFilterFields = False
        Me.EnrolmentGradeSummary.ShowFooter = False
        Me.EnrolmentGradeSummary.ShowOrigAdj = False
        Me.EnrolmentGradeSummary.Size = New System.Drawing.Size(1076, 111)
        Me.EnrolmentGradeSummary.TabIndex = 6
        Me.EnrolmentGradeSummary.WhereClause = ""
        '
        'SplitContainer6
        '
        Me.SplitContainer6.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.SplitContainer6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer6.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer6.Name = "SplitContainer6"
        Me.SplitContainer6.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer6.Panel1
        '
        Me.SplitContainer6.Panel1.BackColor = System.Drawing.Color.Gainsboro
        Me.SplitContainer6.Panel1.Controls.Add(Me.Label20)
        Me.SplitContainer6.Panel1.Controls.Add(Me.btnOpenEnrolmentGradeMapping)
        Me.SplitContainer6.Panel1.Controls.Add(Me.Label18)
        Me.SplitContainer6.Panel1.Controls.Add(Me.EnrolmentGradesGroupedByLearningAim)
        Me.SplitContainer6.Panel1.Padding = New System.Windows.Forms.Padding(0, 20, 0, 40)
        '
        'SplitContainer6.Panel2
        '
        Me.SplitContainer6.Panel2.Controls.Add(Me.Label21)
        Me.SplitContainer6.Panel2.Controls.Add(Me.btnOpenEnrolmentGradeMapping2)
        Me.SplitContainer6.Panel2.Controls.Add(Me.Label19)
        Me.SplitContainer6.Panel2.Controls.Add(Me.EnrolmentGradesNotMapped)
        Me.SplitContainer6.Panel2.Padding = New System.Windows.Forms.Padding(0, 20, 0, 40)
        Me.SplitContainer6.Size = New System.Drawing.Size(1078, 339)
        Me.SplitContainer6.SplitterDistance = 141
        Me.SplitContainer6.TabIndex = 0
        '
        'Label20
        '
        Me.Label20.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(225, 111)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(239, 13)
        Me.Label20.TabIndex = 320
        Me.Label20.Text = "Note - it may take a while to open for the first time"
        '
        'btnOpenEnrolmentGradeMapping
        '
        Me.btnOpenEnrolmentGradeMapping.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnOpenEnrolmentGradeMapping.BackColor = System.Drawing.Color.SteelBlue
        Me.btnOpenEnrolmentGradeMapping.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnOpenEnrolmentGradeMapping.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnOpenEnrolmentGradeMapping.Location = New System.Drawing.Point(2, 103)
        Me.btnOpenEnrolmentGradeMapping.Margin = New System.Windows.Forms.Padding(2)
        Me.btnOpenEnrolmentGradeMapping.Name = "btnOpenEnrolmentGradeMapping"
        Me.btnOpenEnrolmentGradeMapping.Size = New System.Drawing.Size(212, 29)
        Me.btnOpenEnrolmentGradeMapping.TabIndex = 319
        Me.btnOpenEnrolmentGradeMapping.Text = "Open Mapping screen for selected Aim"
        Me.btnOpenEnrolmentGradeMapping.UseVisualStyleBackColor = False
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label18.Location = New System.Drawing.Point(5, 5)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(389, 13)
        Me.Label18.TabIndex = 9
        Me.Label18.Text = "Summary of enrolment grades grouped by Course and Learning Aim:"
        '
        'EnrolmentGradesGroupedByLearningAim
        '
        Me.EnrolmentGradesGroupedByLearningAim.BackColor = System.Drawing.Color.WhiteSmoke
        Me.EnrolmentGradesGroupedByLearningAim.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.EnrolmentGradesGroupedByLearningAim.ColorCells = False
        Me.EnrolmentGradesGroupedByLearningAim.ColumnArrayList = Nothing
        Me.EnrolmentGradesGroupedByLearningAim.ColumnsToHide = Nothing
        Me.EnrolmentGradesGroupedByLearningAim.DataSource = Nothing
        Me.EnrolmentGradesGroupedByLearningAim.DataSourceType = ""
        Me.EnrolmentGradesGroupedByLearningAim.DataViewName = ""
        Me.EnrolmentGradesGroupedByLearningAim.DefaultSortOrder = ""
        Me.EnrolmentGradesGroupedByLearningAim.DetailsForm = Nothing
        Me.EnrolmentGradesGroupedByLearningAim.Dock = System.Windows.Forms.DockStyle.Fill
        Me.EnrolmentGradesGroupedByLearningAim.FooterFields = ""
        Me.EnrolmentGradesGroupedByLearningAim.FrozenColumns = 0
        Me.EnrolmentGradesGroupedByLearningAim.HeaderFontSize = New Decimal(New Integer() {0, 0, 0, 0})
        Me.EnrolmentGradesGroupedByLearningAim.Location = New System.Drawing.Point(0, 20)
        Me.EnrolmentGradesGroupedByLearningAim.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.EnrolmentGradesGroupedByLearningAim.Name = "EnrolmentGradesGroupedByLearningAim"
        Me.EnrolmentGradesGroupedByLearningAim.ParentGridForm = Nothing
        Me.EnrolmentGradesGroupedByLearningAim.ReplacementHeaderTextColumnArrayList = Nothing
        Me.EnrolmentGradesGroupedByLearningAim.RetainFilterFields = False
        Me.EnrolmentGradesGroupedByLearningAim.ShowFooter = False
        Me.EnrolmentGradesGroupedByLearningAim.ShowOrigAdj = False
        Me.EnrolmentGradesGroupedByLearningAim.Size = New System.Drawing.Size(1076, 79)
        Me.EnrolmentGradesGroupedByLearningAim.TabIndex = 7
        Me.EnrolmentGradesGroupedByLearningAim.WhereClause = ""
        '
        'Label21
        '
        Me.Label21.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(225, 164)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(239, 13)
        Me.Label21.TabIndex = 320
        Me.Label21.Text = "Note - it may take a while to open for the first time"
        '
        'btnOpenEnrolmentGradeMapping2
        '
        Me.btnOpenEnrolmentGradeMapping2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnOpenEnrolmentGradeMapping2.BackColor = System.Drawing.Color.SteelBlue
        Me.btnOpenEnrolmentGradeMapping2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnOpenEnrolmentGradeMapping2.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnOpenEnrolmentGradeMapping2.Location = New System.Drawing.Point(2, 156)
        Me.btnOpenEnrolmentGradeMapping2.Margin = New System.Windows.Forms.Padding(2)
        Me.btnOpenEnrolmentGradeMapping2.Name = "btnOpenEnrolmentGradeMapping2"
        Me.btnOpenEnrolmentGradeMapping2.Size = New System.Drawing.Size(212, 29)
        Me.btnOpenEnrolmentGradeMapping2.TabIndex = 319
        Me.btnOpenEnrolmentGradeMapping2.Text = "Open Mapping screen for selected Aim"
        Me.btnOpenEnrolmentGradeMapping2.UseVisualStyleBackColor = False
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label19.Location = New System.Drawing.Point(3, 5)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(337, 13)
        Me.Label19.TabIndex = 10
        Me.Label19.Text = "Summary of enrolment grades that have not been mapped:"
        '
        'EnrolmentGradesNotMapped
        '
        Me.EnrolmentGradesNotMapped.BackColor = System.Drawing.Color.WhiteSmoke
        Me.EnrolmentGradesNotMapped.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.EnrolmentGradesNotMapped.ColorCells = False
        Me.EnrolmentGradesNotMapped.ColumnArrayList = Nothing
        Me.EnrolmentGradesNotMapped.ColumnsToHide = Nothing
        Me.EnrolmentGradesNotMapped.DataSource = Nothing
        Me.EnrolmentGradesNotMapped.DataSourceType = ""
        Me.EnrolmentGradesNotMapped.DataViewName = ""
        Me.EnrolmentGradesNotMapped.DefaultSortOrder = ""
        Me.EnrolmentGradesNotMapped.DetailsForm = Nothing
        Me.EnrolmentGradesNotMapped.Dock = System.Windows.Forms.DockStyle.Fill
        Me.EnrolmentGradesNotMapped.FooterFields = ""
        Me.EnrolmentGradesNotMapped.FrozenColumns = 0
        Me.EnrolmentGradesNotMapped.HeaderFontSize = New Decimal(New Integer() {0, 0, 0, 0})
        Me.EnrolmentGradesNotMapped.Location = New System.Drawing.Point(0, 20)
        Me.EnrolmentGradesNotMapped.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.EnrolmentGradesNotMapped.Name = "EnrolmentGradesNotMapped"
        Me.EnrolmentGradesNotMapped.ParentGridForm = Nothing
        Me.EnrolmentGradesNotMapped.ReplacementHeaderTextColumnArrayList = Nothing
        Me.EnrolmentGradesNotMapped.RetainFilterFields = False
        Me.EnrolmentGradesNotMapped.ShowFooter = False
        Me.EnrolmentGradesNotMapped.ShowOrigAdj = False
        Me.EnrolmentGradesNotMapped.Size = New System.Drawing.Size(1076, 132)
        Me.EnrolmentGradesNotMapped.TabIndex = 8
        Me.EnrolmentGradesNotMapped.WhereClause = ""
        '
        'TabPage4
        '
        Me.TabPage4.BackColor = System.Drawing.Color.WhiteSmoke
        Me.TabPage4.Controls.Add(Me.Label29)
        Me.TabPage4.Controls.Add(Me.Label22)
        Me.TabPage4.Controls.Add(Me.SplitContainer7)
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage4.Size = New System.Drawing.Size(1084, 510)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "In Year Grades"
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.Location = New System.Drawing.Point(4, 3)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(370, 26)
        Me.Label29.TabIndex = 9
        Me.Label29.Text = "This uses data from the Summarised Value Added Data" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(Main Menu | Value Added | Estimated vs A" & _
    "ctual Analysis - Summarise button)"
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(3, 3)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(0, 13)
        Me.Label22.TabIndex = 8
        '
        'SplitContainer7
        '
        Me.SplitContainer7.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SplitContainer7.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.SplitContainer7.Location = New System.Drawing.Point(3, 31)
        Me.SplitContainer7.Name = "SplitContainer7"
        Me.SplitContainer7.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer7.Panel1
        '
        Me.SplitContainer7.Panel1.Controls.Add(Me.Label23)
        Me.SplitContainer7.Panel1.Controls.Add(Me.InYearGradeSummary)
        Me.SplitContainer7.Panel1.Padding = New System.Windows.Forms.Padding(0, 20, 0, 0)
        '
        'SplitContainer7.Panel2
        '
        Me.SplitContainer7.Panel2.Controls.Add(Me.SplitContainer8)
        Me.SplitContainer7.Size = New System.Drawing.Size(1078, 476)
        Me.SplitContainer7.SplitterDistance = 95
        Me.SplitContainer7.TabIndex = 0
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label23.Location = New System.Drawing.Point(0, 5)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(278, 13)
        Me.Label23.TabIndex = 9
        Me.Label23.Text = "Summary of InYear grades grouped by VA Type:"
        '
        'InYearGradeSummary
        '
        Me.InYearGradeSummary.BackColor = System.Drawing.Color.WhiteSmoke
        Me.InYearGradeSummary.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.InYearGradeSummary.ColorCells = False
        Me.InYearGradeSummary.ColumnArrayList = Nothing
        Me.InYearGradeSummary.ColumnsToHide = Nothing
        Me.InYearGradeSummary.DataSource = Nothing
        Me.InYearGradeSummary.DataSourceType = ""
        Me.InYearGradeSummary.DataViewName = ""
        Me.InYearGradeSummary.DefaultSortOrder = ""
        Me.InYearGradeSummary.DetailsForm = Nothing
        Me.InYearGradeSummary.Dock = System.Windows.Forms.DockStyle.Fill
        Me.InYearGradeSummary.FooterFields = ""
        Me.InYearGradeSummary.FrozenColumns = 0
        Me.InYearGradeSummary.HeaderFontSize = New Decimal(New Integer() {0, 0, 0, 0})
        Me.InYearGradeSummary.Location = New System.Drawing.Point(0, 20)
        Me.InYearGradeSummary.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.InYearGradeSummary.Name = "InYearGradeSummary"
        Me.InYearGradeSummary.ParentGridForm = Nothing
        Me.InYearGradeSummary.ReplacementHeaderTextColumnArrayList = Nothing
        Me.InYearGradeSummary.RetainFilterFields = False
        Me.InYearGradeSummary.ShowFooter = False
        Me.InYearGradeSummary.ShowOrigAdj = False
        Me.InYearGradeSummary.Size = New System.Drawing.Size(1076, 73)
        Me.InYearGradeSummary.TabIndex = 7
        Me.InYearGradeSummary.WhereClause = ""
        '
        'SplitContainer8
        '
        Me.SplitContainer8.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.SplitContainer8.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer8.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer8.Name = "SplitContainer8"
        Me.SplitContainer8.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer8.Panel1
        '
        Me.SplitContainer8.Panel1.BackColor = System.Drawing.Color.Gainsboro
        Me.SplitContainer8.Panel1.Controls.Add(Me.Label25)
        Me.SplitContainer8.Panel1.Controls.Add(Me.btnOpenInYearGradeMapping)
        Me.SplitContainer8.Panel1.Controls.Add(Me.Label24)
        Me.SplitContainer8.Panel1.Controls.Add(Me.InYearGradesGroupedByLearningAim)
        Me.SplitContainer8.Panel1.Padding = New System.Windows.Forms.Padding(0, 20, 0, 40)
        '
        'SplitContainer8.Panel2
        '
        Me.SplitContainer8.Panel2.Controls.Add(Me.Label27)
        Me.SplitContainer8.Panel2.Controls.Add(Me.btnOpenInYearGradeMapping2)
        Me.SplitContainer8.Panel2.Controls.Add(Me.Label26)
        Me.SplitContainer8.Panel2.Controls.Add(Me.InYearGradesNotMapped)
        Me.SplitContainer8.Panel2.Padding = New System.Windows.Forms.Padding(0, 20, 0, 40)
        Me.SplitContainer8.Size = New System.Drawing.Size(1078, 377)
        Me.SplitContainer8.SplitterDistance = 158
        Me.SplitContainer8.TabIndex = 0
        '
        'Label25
        '
        Me.Label25.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label25.AutoSize = True
        Me.Label25.Location = New System.Drawing.Point(229, 128)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(239, 13)
        Me.Label25.TabIndex = 322
        Me.Label25.Text = "Note - it may take a while to open for the first time"
        '
        'btnOpenInYearGradeMapping
        '
        Me.btnOpenInYearGradeMapping.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnOpenInYearGradeMapping.BackColor = System.Drawing.Color.SteelBlue
        Me.btnOpenInYearGradeMapping.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnOpenInYearGradeMapping.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnOpenInYearGradeMapping.Location = New System.Drawing.Point(2, 120)
        Me.btnOpenInYearGradeMapping.Margin = New System.Windows.Forms.Padding(2)
        Me.btnOpenInYearGradeMapping.Name = "btnOpenInYearGradeMapping"
        Me.btnOpenInYearGradeMapping.Size = New System.Drawing.Size(221, 29)
        Me.btnOpenInYearGradeMapping.TabIndex = 321
        Me.btnOpenInYearGradeMapping.Text = "Open Mapping screen for selected Course"
        Me.btnOpenInYearGradeMapping.UseVisualStyleBackColor = False
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label24.Location = New System.Drawing.Point(3, 5)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(375, 13)
        Me.Label24.TabIndex = 10
        Me.Label24.Text = "Summary of In Year grades grouped by Course and Learning Aim:"
        '
        'InYearGradesGroupedByLearningAim
        '
        Me.InYearGradesGroupedByLearningAim.BackColor = System.Drawing.Color.WhiteSmoke
        Me.InYearGradesGroupedByLearningAim.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.InYearGradesGroupedByLearningAim.ColorCells = False
        Me.InYearGradesGroupedByLearningAim.ColumnArrayList = Nothing
        Me.InYearGradesGroupedByLearningAim.ColumnsToHide = Nothing
        Me.InYearGradesGroupedByLearningAim.DataSource = Nothing
        Me.InYearGradesGroupedByLearningAim.DataSourceType = ""
        Me.InYearGradesGroupedByLearningAim.DataViewName = ""
        Me.InYearGradesGroupedByLearningAim.DefaultSortOrder = ""
        Me.InYearGradesGroupedByLearningAim.DetailsForm = Nothing
        Me.InYearGradesGroupedByLearningAim.Dock = System.Windows.Forms.DockStyle.Fill
        Me.InYearGradesGroupedByLearningAim.FooterFields = ""
        Me.InYearGradesGroupedByLearningAim.FrozenColumns = 0
        Me.InYearGradesGroupedByLearningAim.HeaderFontSize = New Decimal(New Integer() {0, 0, 0, 0})
        Me.InYearGradesGroupedByLearningAim.Location = New System.Drawing.Point(0, 20)
        Me.InYearGradesGroupedByLearningAim.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.InYearGradesGroupedByLearningAim.Name = "InYearGradesGroupedByLearningAim"
        Me.InYearGradesGroupedByLearningAim.ParentGridForm = Nothing
        Me.InYearGradesGroupedByLearningAim.ReplacementHeaderTextColumnArrayList = Nothing
        Me.InYearGradesGroupedByLearningAim.RetainFilterFields = False
        Me.InYearGradesGroupedByLearningAim.ShowFooter = False
        Me.InYearGradesGroupedByLearningAim.ShowOrigAdj = False
        Me.InYearGradesGroupedByLearningAim.Size = New System.Drawing.Size(1076, 96)
        Me.InYearGradesGroupedByLearningAim.TabIndex = 8
        Me.InYearGradesGroupedByLearningAim.WhereClause = ""
        '
        'Label27
        '
        Me.Label27.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label27.AutoSize = True
        Me.Label27.Location = New System.Drawing.Point(229, 185)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(239, 13)
        Me.Label27.TabIndex = 324
        Me.Label27.Text = "Note - it may take a while to open for the first time"
        '
        'btnOpenInYearGradeMapping2
        '
        Me.btnOpenInYearGradeMapping2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnOpenInYearGradeMapping2.BackColor = System.Drawing.Color.SteelBlue
        Me.btnOpenInYearGradeMapping2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnOpenInYearGradeMapping2.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnOpenInYearGradeMapping2.Location = New System.Drawing.Point(2, 177)
        Me.btnOpenInYearGradeMapping2.Margin = New System.Windows.Forms.Padding(2)
        Me.btnOpenInYearGradeMapping2.Name = "btnOpenInYearGradeMapping2"
        Me.btnOpenInYearGradeMapping2.Size = New System.Drawing.Size(221, 29)
        Me.btnOpenInYearGradeMapping2.TabIndex = 323
        Me.btnOpenInYearGradeMapping2.Text = "Open Mapping screen for selected Course"
        Me.btnOpenInYearGradeMapping2.UseVisualStyleBackColor = False
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label26.Location = New System.Drawing.Point(3, 5)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(323, 13)
        Me.Label26.TabIndex = 11
        Me.Label26.Text = "Summary of In Year grades that have not been mapped:"
        '
        'InYearGradesNotMapped
        '
        Me.InYearGradesNotMapped.BackColor = System.Drawing.Color.WhiteSmoke
        Me.InYearGradesNotMapped.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.InYearGradesNotMapped.ColorCells = False
        Me.InYearGradesNotMapped.ColumnArrayList = Nothing
        Me.InYearGradesNotMapped.ColumnsToHide = Nothing
        Me.InYearGradesNotMapped.DataSource = Nothing
        Me.InYearGradesNotMapped.DataSourceType = ""
        Me.InYearGradesNotMapped.DataViewName = ""
        Me.InYearGradesNotMapped.DefaultSortOrder = ""
        Me.InYearGradesNotMapped.DetailsForm = Nothing
        Me.InYearGradesNotMapped.Dock = System.Windows.Forms.DockStyle.Fill
        Me.InYearGradesNotMapped.FooterFields = ""
        Me.InYearGradesNotMapped.FrozenColumns = 0
        Me.InYearGradesNotMapped.HeaderFontSize = New Decimal(New Integer() {0, 0, 0, 0})
        Me.InYearGradesNotMapped.Location = New System.Drawing.Point(0, 20)
        Me.InYearGradesNotMapped.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.InYearGradesNotMapped.Name = "InYearGradesNotMapped"
        Me.InYearGradesNotMapped.ParentGridForm = Nothing
        Me.InYearGradesNotMapped.ReplacementHeaderTextColumnArrayList = Nothing
        Me.InYearGradesNotMapped.RetainFilterFields = False
        Me.InYearGradesNotMapped.ShowFooter = False
        Me.InYearGradesNotMapped.ShowOrigAdj = False
        Me.InYearGradesNotMapped.Size = New System.Drawing.Size(1076, 153)
        Me.InYearGradesNotMapped.TabIndex = 9
        Me.InYearGradesNotMapped.WhereClause = ""
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(187, 35)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(120, 13)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "Show Enrolment Status:"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(12, 21)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(79, 13)
        Me.Label6.TabIndex = 31
        Me.Label6.Text = "Academic Year"
        '
        'cboAcademicYearID
        '
        Me.cboAcademicYearID.FormattingEnabled = True
        Me.cboAcademicYearID.Location = New System.Drawing.Point(99, 18)
        Me.cboAcademicYearID.Name = "cboAcademicYearID"
        Me.cboAcademicYearID.Size = New System.Drawing.Size(56, 21)
        Me.cboAcademicYearID.TabIndex = 30
        '
        'chkOthers
        '
        Me.chkOthers.AutoSize = True
        Me.chkOthers.Location = New System.Drawing.Point(612, 33)
        Me.chkOthers.Name = "chkOthers"
        Me.chkOthers.Size = New System.Drawing.Size(57, 17)
        Me.chkOthers.TabIndex = 35
        Me.chkOthers.Text = "Others"
        Me.chkOthers.UseVisualStyleBackColor = True
        '
        'chkWithdrawn
        '
        Me.chkWithdrawn.AutoSize = True
        Me.chkWithdrawn.Location = New System.Drawing.Point(496, 33)
        Me.chkWithdrawn.Name = "chkWithdrawn"
        Me.chkWithdrawn.Size = New System.Drawing.Size(77, 17)
        Me.chkWithdrawn.TabIndex = 34
        Me.chkWithdrawn.Text = "Withdrawn"
        Me.chkWithdrawn.UseVisualStyleBackColor = True
        '
        'chkComplete
        '
        Me.chkComplete.AutoSize = True
        Me.chkComplete.Location = New System.Drawing.Point(412, 32)
        Me.chkComplete.Name = "chkComplete"
        Me.chkComplete.Size = New System.Drawing.Size(70, 17)
        Me.chkComplete.TabIndex = 33
        Me.chkComplete.Text = "Complete"
        Me.chkComplete.UseVisualStyleBackColor = True
        '
        'ChkContinuing
        '
        Me.ChkContinuing.AutoSize = True
        Me.ChkContinuing.Checked = True
        Me.ChkContinuing.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkContinuing.Location = New System.Drawing.Point(313, 33)
        Me.ChkContinuing.Name = "ChkContinuing"
        Me.ChkContinuing.Size = New System.Drawing.Size(76, 17)
        Me.ChkContinuing.TabIndex = 32
        Me.ChkContinuing.Text = "Continuing"
        Me.ChkContinuing.UseVisualStyleBackColor = True
        '
        'btnPopulateGrid
        '
        Me.btnPopulateGrid.BackColor = System.Drawing.Color.SteelBlue
        Me.btnPopulateGrid.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnPopulateGrid.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnPopulateGrid.Location = New System.Drawing.Point(917, 18)
        Me.btnPopulateGrid.Margin = New System.Windows.Forms.Padding(2)
        Me.btnPopulateGrid.Name = "btnPopulateGrid"
        Me.btnPopulateGrid.Size = New System.Drawing.Size(150, 29)
        Me.btnPopulateGrid.TabIndex = 36
        Me.btnPopulateGrid.Text = "Summarise and Display"
        Me.btnPopulateGrid.UseVisualStyleBackColor = False
        '
        'chkSummariseEnrolmentGrades
        '
        Me.chkSummariseEnrolmentGrades.AutoSize = True
        Me.chkSummariseEnrolmentGrades.Checked = True
        Me.chkSummariseEnrolmentGrades.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkSummariseEnrolmentGrades.Location = New System.Drawing.Point(496, 11)
        Me.chkSummariseEnrolmentGrades.Name = "chkSummariseEnrolmentGrades"
        Me.chkSummariseEnrolmentGrades.Size = New System.Drawing.Size(110, 17)
        Me.chkSummariseEnrolmentGrades.TabIndex = 44
        Me.chkSummariseEnrolmentGrades.Text = "Enrolment Grades"
        Me.chkSummariseEnrolmentGrades.UseVisualStyleBackColor = True
        '
        'chkSummariseEnrolments
        '
        Me.chkSummariseEnrolments.AutoSize = True
        Me.chkSummariseEnrolments.Checked = True
        Me.chkSummariseEnrolments.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkSummariseEnrolments.Location = New System.Drawing.Point(412, 10)
        Me.chkSummariseEnrolments.Name = "chkSummariseEnrolments"
        Me.chkSummariseEnrolments.Size = New System.Drawing.Size(78, 17)
        Me.chkSummariseEnrolments.TabIndex = 43
        Me.chkSummariseEnrolments.Text = "Enrolments"
        Me.chkSummariseEnrolments.UseVisualStyleBackColor = True
        '
        'chkSummariseQualsOnEntry
        '
        Me.chkSummariseQualsOnEntry.AutoSize = True
        Me.chkSummariseQualsOnEntry.Checked = True
        Me.chkSummariseQualsOnEntry.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkSummariseQualsOnEntry.Location = New System.Drawing.Point(313, 10)
        Me.chkSummariseQualsOnEntry.Name = "chkSummariseQualsOnEntry"
        Me.chkSummariseQualsOnEntry.Size = New System.Drawing.Size(95, 17)
        Me.chkSummariseQualsOnEntry.TabIndex = 42
        Me.chkSummariseQualsOnEntry.Text = "Quals on Entry"
        Me.chkSummariseQualsOnEntry.UseVisualStyleBackColor = True
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(187, 13)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(61, 13)
        Me.Label12.TabIndex = 41
        Me.Label12.Text = "Summarise:"
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.SystemColors.Control
        Me.GroupBox1.Controls.Add(Me.Label30)
        Me.GroupBox1.Controls.Add(Me.cboInYearPoint)
        Me.GroupBox1.Controls.Add(Me.chkSummariseInYearGrades)
        Me.GroupBox1.Location = New System.Drawing.Point(608, 3)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(269, 31)
        Me.GroupBox1.TabIndex = 48
        Me.GroupBox1.TabStop = False
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.Location = New System.Drawing.Point(107, 12)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(68, 13)
        Me.Label30.TabIndex = 50
        Me.Label30.Text = "In Year Point"
        '
        'cboInYearPoint
        '
        Me.cboInYearPoint.FormattingEnabled = True
        Me.cboInYearPoint.Location = New System.Drawing.Point(182, 8)
        Me.cboInYearPoint.Name = "cboInYearPoint"
        Me.cboInYearPoint.Size = New System.Drawing.Size(77, 21)
        Me.cboInYearPoint.TabIndex = 49
        '
        'chkSummariseInYearGrades
        '
        Me.chkSummariseInYearGrades.AutoSize = True
        Me.chkSummariseInYearGrades.Checked = True
        Me.chkSummariseInYearGrades.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkSummariseInYearGrades.Location = New System.Drawing.Point(4, 10)
        Me.chkSummariseInYearGrades.Name = "chkSummariseInYearGrades"
        Me.chkSummariseInYearGrades.Size = New System.Drawing.Size(97, 17)
        Me.chkSummariseInYearGrades.TabIndex = 48
        Me.chkSummariseInYearGrades.Text = "In Year Grades"
        Me.chkSummariseInYearGrades.UseVisualStyleBackColor = True
        '
        'Statistics
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1095, 606)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.chkSummariseEnrolmentGrades)
        Me.Controls.Add(Me.chkSummariseEnrolments)
        Me.Controls.Add(Me.chkSummariseQualsOnEntry)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.btnPopulateGrid)
        Me.Controls.Add(Me.chkOthers)
        Me.Controls.Add(Me.chkWithdrawn)
        Me.Controls.Add(Me.chkComplete)
        Me.Controls.Add(Me.ChkContinuing)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.cboAcademicYearID)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.TabControl1)
        Me.Name = "Statistics"
        Me.Padding = New System.Windows.Forms.Padding(0, 0, 0, 30)
        Me.Text = "Statistics"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.PerformLayout()
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.Panel2.PerformLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel1.PerformLayout()
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer2.ResumeLayout(False)
        Me.SplitContainer3.Panel1.ResumeLayout(False)
        Me.SplitContainer3.Panel1.PerformLayout()
        Me.SplitContainer3.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer3.ResumeLayout(False)
        Me.SplitContainer4.Panel1.ResumeLayout(False)
        Me.SplitContainer4.Panel1.PerformLayout()
        Me.SplitContainer4.Panel2.ResumeLayout(False)
        Me.SplitContainer4.Panel2.PerformLayout()
        CType(Me.SplitContainer4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer4.ResumeLayout(False)
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        Me.SplitContainer5.Panel1.ResumeLayout(False)
        Me.SplitContainer5.Panel1.PerformLayout()
        Me.SplitContainer5.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer5, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer5.ResumeLayout(False)
        Me.SplitContainer6.Panel1.ResumeLayout(False)
        Me.SplitContainer6.Panel1.PerformLayout()
        Me.SplitContainer6.Panel2.ResumeLayout(False)
        Me.SplitContainer6.Panel2.PerformLayout()
        CType(Me.SplitContainer6, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer6.ResumeLayout(False)
        Me.TabPage4.ResumeLayout(False)
        Me.TabPage4.PerformLayout()
        Me.SplitContainer7.Panel1.ResumeLayout(False)
        Me.SplitContainer7.Panel1.PerformLayout()
        Me.SplitContainer7.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer7, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer7.ResumeLayout(False)
        Me.SplitContainer8.Panel1.ResumeLayout(False)
        Me.SplitContainer8.Panel1.PerformLayout()
        Me.SplitContainer8.Panel2.ResumeLayout(False)
        Me.SplitContainer8.Panel2.PerformLayout()
        CType(Me.SplitContainer8, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer8.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents QOESummary As OneGrade.ExtendedDataGridView
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents QOEDetail As OneGrade.ExtendedDataGridView
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents cboAcademicYearID As System.Windows.Forms.ComboBox
    Friend WithEvents chkOthers As System.Windows.Forms.CheckBox
    Friend WithEvents chkWithdrawn As System.Windows.Forms.CheckBox
    Friend WithEvents chkComplete As System.Windows.Forms.CheckBox
    Friend WithEvents ChkContinuing As System.Windows.Forms.CheckBox
    Friend WithEvents btnPopulateGrid As System.Windows.Forms.Button
    Friend WithEvents btnOpenQOEScreen As System.Windows.Forms.Button
    Friend WithEvents SplitContainer2 As System.Windows.Forms.SplitContainer
    Friend WithEvents SplitContainer3 As System.Windows.Forms.SplitContainer
    Friend WithEvents EnrolmentSummary As OneGrade.ExtendedDataGridView
    Friend WithEvents EnrolmentsGroupedByLearningAim As OneGrade.ExtendedDataGridView
    Friend WithEvents SplitContainer4 As System.Windows.Forms.SplitContainer
    Friend WithEvents EnrolmentsUnmapped As OneGrade.ExtendedDataGridView
    Friend WithEvents EnrolmentsCollegeGeneric As OneGrade.ExtendedDataGridView
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents btnOpenEnrolmentMapping As System.Windows.Forms.Button
    Friend WithEvents btnOpenEnrolmentMapping2 As System.Windows.Forms.Button
    Friend WithEvents btnOpenEnrolmentMapping3 As System.Windows.Forms.Button
    Friend WithEvents chkSummariseEnrolmentGrades As System.Windows.Forms.CheckBox
    Friend WithEvents chkSummariseEnrolments As System.Windows.Forms.CheckBox
    Friend WithEvents chkSummariseQualsOnEntry As System.Windows.Forms.CheckBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents SplitContainer5 As System.Windows.Forms.SplitContainer
    Friend WithEvents SplitContainer6 As System.Windows.Forms.SplitContainer
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents EnrolmentGradeSummary As OneGrade.ExtendedDataGridView
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents btnOpenEnrolmentGradeMapping As System.Windows.Forms.Button
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents EnrolmentGradesGroupedByLearningAim As OneGrade.ExtendedDataGridView
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents btnOpenEnrolmentGradeMapping2 As System.Windows.Forms.Button
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents EnrolmentGradesNotMapped As OneGrade.ExtendedDataGridView
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents SplitContainer7 As System.Windows.Forms.SplitContainer
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents InYearGradeSummary As OneGrade.ExtendedDataGridView
    Friend WithEvents SplitContainer8 As System.Windows.Forms.SplitContainer
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents InYearGradesGroupedByLearningAim As OneGrade.ExtendedDataGridView
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents btnOpenInYearGradeMapping As System.Windows.Forms.Button
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents btnOpenInYearGradeMapping2 As System.Windows.Forms.Button
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents InYearGradesNotMapped As OneGrade.ExtendedDataGridView
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents cboInYearPoint As System.Windows.Forms.ComboBox
    Friend WithEvents chkSummariseInYearGrades As System.Windows.Forms.CheckBox
End Class
