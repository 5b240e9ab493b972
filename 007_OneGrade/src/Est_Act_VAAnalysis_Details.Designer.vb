<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Est_Act_VAAnalysis_Details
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Est_Act_VAAnalysis_Details))
        Dim ChartArea1 As System.Windows.Forms.DataVisualization.Charting.ChartArea = New System.Windows.Forms.DataVisualization.Charting.ChartArea()
        Dim Legend1 As System.Windows.Forms.DataVisualization.Charting.Legend = New System.Windows.Forms.DataVisualization.Charting.Legend()
        Dim Series1 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Me.Panelbtns = New System.Windows.Forms.Panel()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.btnNext = New System.Windows.Forms.Button()
        Me.btnBack = New System.Windows.Forms.Button()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.lblPointsInfo = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtQOEAll = New System.Windows.Forms.TextBox()
        Me.txtQOEGCSE = New System.Windows.Forms.TextBox()
        Me.ExtendedDataGridView1 = New OneGrade.ExtendedDataGridView()
        Me.lblStudentQOE = New System.Windows.Forms.Label()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.DetailsDataGrid1 = New OneGrade.DetailsDataGrid()
        Me.DetailsDataGrid4 = New OneGrade.DetailsDataGrid()
        Me.txtNoDisplayMessage = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.cboAcademicYearID = New System.Windows.Forms.ComboBox()
        Me.txtWholeQualID = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtBands = New System.Windows.Forms.TextBox()
        Me.txtCases = New System.Windows.Forms.TextBox()
        Me.txtDescription = New System.Windows.Forms.TextBox()
        Me.Chart1 = New System.Windows.Forms.DataVisualization.Charting.Chart()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.txtSize = New System.Windows.Forms.TextBox()
        Me.lblMappingInfo = New System.Windows.Forms.Label()
        Me.lblQualificationType = New System.Windows.Forms.Label()
        Me.txtQualificationType = New System.Windows.Forms.TextBox()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.lblPointsEditedWithinOneGrade = New System.Windows.Forms.Label()
        Me.lblQOESystemSettingInfo2 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.txtAvgQOEAll = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.txtAvgQOEGCSE = New System.Windows.Forms.TextBox()
        Me.lblSaveInfo = New System.Windows.Forms.Label()
        Me.txtQOEGCSEEditable = New System.Windows.Forms.TextBox()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.txtQOEAllEditable = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.btnSystemSettings = New System.Windows.Forms.Button()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.DetailsDataGrid5 = New OneGrade.DetailsDataGrid()
        Me.lblQOESystemSettingInfo = New System.Windows.Forms.Label()
        Me.lblEditPointsInfo = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.txtQOEAllInfo = New System.Windows.Forms.TextBox()
        Me.txtQOEGCSEInfo = New System.Windows.Forms.TextBox()
        Me.LblFrozenYear = New System.Windows.Forms.Label()
        Me.Panelbtns.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        CType(Me.Chart1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage3.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panelbtns
        '
        Me.Panelbtns.Controls.Add(Me.btnClose)
        Me.Panelbtns.Controls.Add(Me.btnNext)
        Me.Panelbtns.Controls.Add(Me.btnBack)
        Me.Panelbtns.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panelbtns.Location = New System.Drawing.Point(0, 383)
        Me.Panelbtns.Margin = New System.Windows.Forms.Padding(2)
        Me.Panelbtns.Name = "Panelbtns"
        Me.Panelbtns.Size = New System.Drawing.Size(893, 61)
        Me.Panelbtns.TabIndex = 13
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnClose.BackColor = System.Drawing.Color.SteelBlue
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnClose.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnClose.Location = New System.Drawing.Point(810, 14)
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
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.Location = New System.Drawing.Point(12, 12)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(869, 366)
        Me.TabControl1.TabIndex = 41
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.lblPointsInfo)
        Me.TabPage1.Controls.Add(Me.Label3)
        Me.TabPage1.Controls.Add(Me.Label2)
        Me.TabPage1.Controls.Add(Me.Label1)
        Me.TabPage1.Controls.Add(Me.txtQOEAll)
        Me.TabPage1.Controls.Add(Me.txtQOEGCSE)
        Me.TabPage1.Controls.Add(Me.ExtendedDataGridView1)
        Me.TabPage1.Controls.Add(Me.lblStudentQOE)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(861, 340)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Quals On Entry"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'lblPointsInfo
        '
        Me.lblPointsInfo.AutoSize = True
        Me.lblPointsInfo.ForeColor = System.Drawing.SystemColors.Highlight
        Me.lblPointsInfo.Location = New System.Drawing.Point(33, 324)
        Me.lblPointsInfo.Name = "lblPointsInfo"
        Me.lblPointsInfo.Size = New System.Drawing.Size(455, 13)
        Me.lblPointsInfo.TabIndex = 48
        Me.lblPointsInfo.Text = "Points come directly from QOE Points import and are not calculated from any Quals " & _
    "listed above"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(245, 267)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(386, 52)
        Me.Label3.TabIndex = 47
        Me.Label3.Text = resources.GetString("Label3.Text")
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(33, 298)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(82, 13)
        Me.Label2.TabIndex = 46
        Me.Label2.Text = "QOE Points (All)"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(33, 273)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(100, 13)
        Me.Label1.TabIndex = 45
        Me.Label1.Text = "QOE Points (GCSE)"
        '
        'txtQOEAll
        '
        Me.txtQOEAll.Location = New System.Drawing.Point(139, 295)
        Me.txtQOEAll.Name = "txtQOEAll"
        Me.txtQOEAll.Size = New System.Drawing.Size(100, 20)
        Me.txtQOEAll.TabIndex = 44
        '
        'txtQOEGCSE
        '
        Me.txtQOEGCSE.Location = New System.Drawing.Point(139, 270)
        Me.txtQOEGCSE.Name = "txtQOEGCSE"
        Me.txtQOEGCSE.Size = New System.Drawing.Size(100, 20)
        Me.txtQOEGCSE.TabIndex = 43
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
        Me.ExtendedDataGridView1.HeaderFontSize = New Decimal(New Integer() {0, 0, 0, 0})
        Me.ExtendedDataGridView1.Location = New System.Drawing.Point(32, 31)
        Me.ExtendedDataGridView1.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.ExtendedDataGridView1.Name = "ExtendedDataGridView1"
        Me.ExtendedDataGridView1.ParentGridForm = Nothing
        Me.ExtendedDataGridView1.ReplacementHeaderTextColumnArrayList = Nothing
        Me.ExtendedDataGridView1.RetainFilterFields = False
        Me.ExtendedDataGridView1.ShowFooter = False
        Me.ExtendedDataGridView1.ShowOrigAdj = False
        Me.ExtendedDataGridView1.Size = New System.Drawing.Size(799, 234)
        Me.ExtendedDataGridView1.TabIndex = 42
        Me.ExtendedDataGridView1.WhereClause = ""
        '
        'lblStudentQOE
        '
        Me.lblStudentQOE.AutoSize = True
        Me.lblStudentQOE.Location = New System.Drawing.Point(29, 16)
        Me.lblStudentQOE.Name = "lblStudentQOE"
        Me.lblStudentQOE.Size = New System.Drawing.Size(233, 13)
        Me.lblStudentQOE.TabIndex = 41
        Me.lblStudentQOE.Text = "Qualifications on Entry for the Selected Student:"
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.LblFrozenYear)
        Me.TabPage2.Controls.Add(Me.DetailsDataGrid1)
        Me.TabPage2.Controls.Add(Me.DetailsDataGrid4)
        Me.TabPage2.Controls.Add(Me.txtNoDisplayMessage)
        Me.TabPage2.Controls.Add(Me.Label6)
        Me.TabPage2.Controls.Add(Me.cboAcademicYearID)
        Me.TabPage2.Controls.Add(Me.txtWholeQualID)
        Me.TabPage2.Controls.Add(Me.Label4)
        Me.TabPage2.Controls.Add(Me.Label5)
        Me.TabPage2.Controls.Add(Me.txtBands)
        Me.TabPage2.Controls.Add(Me.txtCases)
        Me.TabPage2.Controls.Add(Me.txtDescription)
        Me.TabPage2.Controls.Add(Me.Chart1)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(861, 340)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Qualification National Data"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'DetailsDataGrid1
        '
        Me.DetailsDataGrid1.BackColor = System.Drawing.SystemColors.Control
        Me.DetailsDataGrid1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.DetailsDataGrid1.ColumnArrayList = Nothing
        Me.DetailsDataGrid1.DataSource = Nothing
        Me.DetailsDataGrid1.DefaultSortOrder = ""
        Me.DetailsDataGrid1.ID = 0
        Me.DetailsDataGrid1.Location = New System.Drawing.Point(26, 200)
        Me.DetailsDataGrid1.Margin = New System.Windows.Forms.Padding(2)
        Me.DetailsDataGrid1.Name = "DetailsDataGrid1"
        Me.DetailsDataGrid1.Padding = New System.Windows.Forms.Padding(1)
        Me.DetailsDataGrid1.ShowFooter = False
        Me.DetailsDataGrid1.Size = New System.Drawing.Size(556, 125)
        Me.DetailsDataGrid1.TabIndex = 41
        Me.DetailsDataGrid1.WhereClause = ""
        '
        'DetailsDataGrid4
        '
        Me.DetailsDataGrid4.BackColor = System.Drawing.SystemColors.Control
        Me.DetailsDataGrid4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.DetailsDataGrid4.ColumnArrayList = Nothing
        Me.DetailsDataGrid4.DataSource = Nothing
        Me.DetailsDataGrid4.DefaultSortOrder = ""
        Me.DetailsDataGrid4.ID = 0
        Me.DetailsDataGrid4.Location = New System.Drawing.Point(607, 201)
        Me.DetailsDataGrid4.Margin = New System.Windows.Forms.Padding(2)
        Me.DetailsDataGrid4.Name = "DetailsDataGrid4"
        Me.DetailsDataGrid4.Padding = New System.Windows.Forms.Padding(1)
        Me.DetailsDataGrid4.ShowFooter = False
        Me.DetailsDataGrid4.Size = New System.Drawing.Size(200, 125)
        Me.DetailsDataGrid4.TabIndex = 40
        Me.DetailsDataGrid4.WhereClause = ""
        '
        'txtNoDisplayMessage
        '
        Me.txtNoDisplayMessage.BackColor = System.Drawing.Color.White
        Me.txtNoDisplayMessage.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtNoDisplayMessage.Location = New System.Drawing.Point(68, 42)
        Me.txtNoDisplayMessage.Name = "txtNoDisplayMessage"
        Me.txtNoDisplayMessage.Size = New System.Drawing.Size(400, 13)
        Me.txtNoDisplayMessage.TabIndex = 31
        Me.txtNoDisplayMessage.Text = "A chart is not available for the Qualification and selected Academic Year"
        Me.txtNoDisplayMessage.Visible = False
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(14, 18)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(367, 13)
        Me.Label6.TabIndex = 30
        Me.Label6.Text = "Show the Value Added Graph based on values published for Academic Year"
        '
        'cboAcademicYearID
        '
        Me.cboAcademicYearID.FormattingEnabled = True
        Me.cboAcademicYearID.Location = New System.Drawing.Point(387, 15)
        Me.cboAcademicYearID.Name = "cboAcademicYearID"
        Me.cboAcademicYearID.Size = New System.Drawing.Size(56, 21)
        Me.cboAcademicYearID.TabIndex = 15
        '
        'txtWholeQualID
        '
        Me.txtWholeQualID.BackColor = System.Drawing.Color.White
        Me.txtWholeQualID.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtWholeQualID.Location = New System.Drawing.Point(607, 37)
        Me.txtWholeQualID.Name = "txtWholeQualID"
        Me.txtWholeQualID.Size = New System.Drawing.Size(200, 13)
        Me.txtWholeQualID.TabIndex = 14
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(607, 175)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(89, 13)
        Me.Label4.TabIndex = 13
        Me.Label4.Text = "Number of Bands"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(607, 149)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(88, 13)
        Me.Label5.TabIndex = 12
        Me.Label5.Text = "Number of Cases"
        '
        'txtBands
        '
        Me.txtBands.BackColor = System.Drawing.Color.White
        Me.txtBands.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtBands.Location = New System.Drawing.Point(703, 175)
        Me.txtBands.Name = "txtBands"
        Me.txtBands.Size = New System.Drawing.Size(103, 13)
        Me.txtBands.TabIndex = 11
        '
        'txtCases
        '
        Me.txtCases.BackColor = System.Drawing.Color.White
        Me.txtCases.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtCases.Location = New System.Drawing.Point(702, 149)
        Me.txtCases.Name = "txtCases"
        Me.txtCases.Size = New System.Drawing.Size(104, 13)
        Me.txtCases.TabIndex = 10
        '
        'txtDescription
        '
        Me.txtDescription.BackColor = System.Drawing.Color.White
        Me.txtDescription.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtDescription.Location = New System.Drawing.Point(607, 63)
        Me.txtDescription.Multiline = True
        Me.txtDescription.Name = "txtDescription"
        Me.txtDescription.Size = New System.Drawing.Size(199, 80)
        Me.txtDescription.TabIndex = 9
        '
        'Chart1
        '
        Me.Chart1.BackColor = System.Drawing.Color.Transparent
        ChartArea1.Name = "ChartArea1"
        Me.Chart1.ChartAreas.Add(ChartArea1)
        Legend1.Name = "Legend1"
        Me.Chart1.Legends.Add(Legend1)
        Me.Chart1.Location = New System.Drawing.Point(17, 37)
        Me.Chart1.Name = "Chart1"
        Me.Chart1.Palette = System.Windows.Forms.DataVisualization.Charting.ChartColorPalette.Pastel
        Series1.ChartArea = "ChartArea1"
        Series1.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.Line
        Series1.Legend = "Legend1"
        Series1.MarkerColor = System.Drawing.Color.DarkSlateBlue
        Series1.MarkerStyle = System.Windows.Forms.DataVisualization.Charting.MarkerStyle.Circle
        Series1.Name = "Series1"
        Me.Chart1.Series.Add(Series1)
        Me.Chart1.Size = New System.Drawing.Size(565, 288)
        Me.Chart1.TabIndex = 1
        Me.Chart1.Text = "Chart1"
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.txtSize)
        Me.TabPage3.Controls.Add(Me.lblMappingInfo)
        Me.TabPage3.Controls.Add(Me.lblQualificationType)
        Me.TabPage3.Controls.Add(Me.txtQualificationType)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(861, 340)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Qualification Type"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'txtSize
        '
        Me.txtSize.BackColor = System.Drawing.Color.White
        Me.txtSize.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtSize.Location = New System.Drawing.Point(22, 57)
        Me.txtSize.Name = "txtSize"
        Me.txtSize.Size = New System.Drawing.Size(200, 13)
        Me.txtSize.TabIndex = 48
        '
        'lblMappingInfo
        '
        Me.lblMappingInfo.AutoSize = True
        Me.lblMappingInfo.Location = New System.Drawing.Point(19, 87)
        Me.lblMappingInfo.Name = "lblMappingInfo"
        Me.lblMappingInfo.Size = New System.Drawing.Size(24, 13)
        Me.lblMappingInfo.TabIndex = 47
        Me.lblMappingInfo.Text = "text"
        '
        'lblQualificationType
        '
        Me.lblQualificationType.AutoSize = True
        Me.lblQualificationType.Location = New System.Drawing.Point(19, 12)
        Me.lblQualificationType.Name = "lblQualificationType"
        Me.lblQualificationType.Size = New System.Drawing.Size(24, 13)
        Me.lblQualificationType.TabIndex = 46
        Me.lblQualificationType.Text = "text"
        '
        'txtQualificationType
        '
        Me.txtQualificationType.BackColor = System.Drawing.Color.White
        Me.txtQualificationType.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtQualificationType.Location = New System.Drawing.Point(22, 38)
        Me.txtQualificationType.Name = "txtQualificationType"
        Me.txtQualificationType.Size = New System.Drawing.Size(200, 13)
        Me.txtQualificationType.TabIndex = 15
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.Label15)
        Me.TabPage4.Controls.Add(Me.lblPointsEditedWithinOneGrade)
        Me.TabPage4.Controls.Add(Me.lblQOESystemSettingInfo2)
        Me.TabPage4.Controls.Add(Me.GroupBox1)
        Me.TabPage4.Controls.Add(Me.btnSystemSettings)
        Me.TabPage4.Controls.Add(Me.Label10)
        Me.TabPage4.Controls.Add(Me.Label9)
        Me.TabPage4.Controls.Add(Me.DetailsDataGrid5)
        Me.TabPage4.Controls.Add(Me.lblQOESystemSettingInfo)
        Me.TabPage4.Controls.Add(Me.lblEditPointsInfo)
        Me.TabPage4.Controls.Add(Me.Label7)
        Me.TabPage4.Controls.Add(Me.Label8)
        Me.TabPage4.Controls.Add(Me.txtQOEAllInfo)
        Me.TabPage4.Controls.Add(Me.txtQOEGCSEInfo)
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage4.Size = New System.Drawing.Size(861, 340)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "Edit Quals On Entry"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(22, 309)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(357, 26)
        Me.Label15.TabIndex = 66
        Me.Label15.Text = "* Avg points are calculated using Imported Quals on Entry and QOE Points" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "for Students on the sa" & _
    "me Enrolment(s) as this Student."
        '
        'lblPointsEditedWithinOneGrade
        '
        Me.lblPointsEditedWithinOneGrade.AutoSize = True
        Me.lblPointsEditedWithinOneGrade.ForeColor = System.Drawing.SystemColors.Highlight
        Me.lblPointsEditedWithinOneGrade.Location = New System.Drawing.Point(244, 44)
        Me.lblPointsEditedWithinOneGrade.Name = "lblPointsEditedWithinOneGrade"
        Me.lblPointsEditedWithinOneGrade.Size = New System.Drawing.Size(208, 13)
        Me.lblPointsEditedWithinOneGrade.TabIndex = 64
        Me.lblPointsEditedWithinOneGrade.Text = "*Points have been edited within OneGrade"
        '
        'lblQOESystemSettingInfo2
        '
        Me.lblQOESystemSettingInfo2.AutoSize = True
        Me.lblQOESystemSettingInfo2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblQOESystemSettingInfo2.Location = New System.Drawing.Point(127, 233)
        Me.lblQOESystemSettingInfo2.Name = "lblQOESystemSettingInfo2"
        Me.lblQOESystemSettingInfo2.Size = New System.Drawing.Size(124, 13)
        Me.lblQOESystemSettingInfo2.TabIndex = 63
        Me.lblQOESystemSettingInfo2.Text = "QOE System Setting Info"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.txtAvgQOEAll)
        Me.GroupBox1.Controls.Add(Me.Label14)
        Me.GroupBox1.Controls.Add(Me.Label13)
        Me.GroupBox1.Controls.Add(Me.txtAvgQOEGCSE)
        Me.GroupBox1.Controls.Add(Me.lblSaveInfo)
        Me.GroupBox1.Controls.Add(Me.txtQOEGCSEEditable)
        Me.GroupBox1.Controls.Add(Me.btnSave)
        Me.GroupBox1.Controls.Add(Me.Label11)
        Me.GroupBox1.Controls.Add(Me.txtQOEAllEditable)
        Me.GroupBox1.Controls.Add(Me.Label12)
        Me.GroupBox1.Location = New System.Drawing.Point(25, 113)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(582, 90)
        Me.GroupBox1.TabIndex = 62
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Edit QOE Points"
        '
        'txtAvgQOEAll
        '
        Me.txtAvgQOEAll.Location = New System.Drawing.Point(442, 44)
        Me.txtAvgQOEAll.Name = "txtAvgQOEAll"
        Me.txtAvgQOEAll.ReadOnly = True
        Me.txtAvgQOEAll.Size = New System.Drawing.Size(100, 20)
        Me.txtAvgQOEAll.TabIndex = 64
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(314, 47)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(108, 13)
        Me.Label14.TabIndex = 65
        Me.Label14.Text = "Avg QOE Points (All)*"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(314, 22)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(126, 13)
        Me.Label13.TabIndex = 65
        Me.Label13.Text = "Avg QOE Points (GCSE)*"
        '
        'txtAvgQOEGCSE
        '
        Me.txtAvgQOEGCSE.Location = New System.Drawing.Point(442, 19)
        Me.txtAvgQOEGCSE.Name = "txtAvgQOEGCSE"
        Me.txtAvgQOEGCSE.ReadOnly = True
        Me.txtAvgQOEGCSE.Size = New System.Drawing.Size(100, 20)
        Me.txtAvgQOEGCSE.TabIndex = 62
        '
        'lblSaveInfo
        '
        Me.lblSaveInfo.AutoSize = True
        Me.lblSaveInfo.BackColor = System.Drawing.Color.Transparent
        Me.lblSaveInfo.ForeColor = System.Drawing.Color.Green
        Me.lblSaveInfo.Location = New System.Drawing.Point(13, 70)
        Me.lblSaveInfo.Name = "lblSaveInfo"
        Me.lblSaveInfo.Size = New System.Drawing.Size(50, 13)
        Me.lblSaveInfo.TabIndex = 61
        Me.lblSaveInfo.Text = "SaveInfo"
        Me.lblSaveInfo.Visible = False
        '
        'txtQOEGCSEEditable
        '
        Me.txtQOEGCSEEditable.Location = New System.Drawing.Point(119, 19)
        Me.txtQOEGCSEEditable.Name = "txtQOEGCSEEditable"
        Me.txtQOEGCSEEditable.Size = New System.Drawing.Size(100, 20)
        Me.txtQOEGCSEEditable.TabIndex = 56
        '
        'btnSave
        '
        Me.btnSave.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnSave.BackColor = System.Drawing.Color.SteelBlue
        Me.btnSave.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSave.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnSave.Location = New System.Drawing.Point(236, 31)
        Me.btnSave.Margin = New System.Windows.Forms.Padding(2)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(67, 29)
        Me.btnSave.TabIndex = 60
        Me.btnSave.Text = "Save"
        Me.btnSave.UseVisualStyleBackColor = False
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(13, 47)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(82, 13)
        Me.Label11.TabIndex = 60
        Me.Label11.Text = "QOE Points (All)"
        '
        'txtQOEAllEditable
        '
        Me.txtQOEAllEditable.Location = New System.Drawing.Point(119, 44)
        Me.txtQOEAllEditable.Name = "txtQOEAllEditable"
        Me.txtQOEAllEditable.Size = New System.Drawing.Size(100, 20)
        Me.txtQOEAllEditable.TabIndex = 58
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(13, 22)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(100, 13)
        Me.Label12.TabIndex = 59
        Me.Label12.Text = "QOE Points (GCSE)"
        '
        'btnSystemSettings
        '
        Me.btnSystemSettings.BackColor = System.Drawing.Color.SteelBlue
        Me.btnSystemSettings.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSystemSettings.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnSystemSettings.Location = New System.Drawing.Point(25, 217)
        Me.btnSystemSettings.Margin = New System.Windows.Forms.Padding(2)
        Me.btnSystemSettings.Name = "btnSystemSettings"
        Me.btnSystemSettings.Size = New System.Drawing.Size(97, 29)
        Me.btnSystemSettings.TabIndex = 66
        Me.btnSystemSettings.Text = "System Settings"
        Me.btnSystemSettings.UseVisualStyleBackColor = False
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(22, 12)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(222, 13)
        Me.Label10.TabIndex = 56
        Me.Label10.Text = "QOE Points currently being used (if available):"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(656, 7)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(161, 13)
        Me.Label9.TabIndex = 55
        Me.Label9.Text = "Single GCSE Grades and Points:"
        '
        'DetailsDataGrid5
        '
        Me.DetailsDataGrid5.BackColor = System.Drawing.SystemColors.Control
        Me.DetailsDataGrid5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.DetailsDataGrid5.ColumnArrayList = Nothing
        Me.DetailsDataGrid5.DataSource = Nothing
        Me.DetailsDataGrid5.DefaultSortOrder = ""
        Me.DetailsDataGrid5.ID = 0
        Me.DetailsDataGrid5.Location = New System.Drawing.Point(656, 28)
        Me.DetailsDataGrid5.Margin = New System.Windows.Forms.Padding(2)
        Me.DetailsDataGrid5.Name = "DetailsDataGrid5"
        Me.DetailsDataGrid5.Padding = New System.Windows.Forms.Padding(1)
        Me.DetailsDataGrid5.ShowFooter = False
        Me.DetailsDataGrid5.Size = New System.Drawing.Size(200, 307)
        Me.DetailsDataGrid5.TabIndex = 68
        Me.DetailsDataGrid5.WhereClause = ""
        '
        'lblQOESystemSettingInfo
        '
        Me.lblQOESystemSettingInfo.AutoSize = True
        Me.lblQOESystemSettingInfo.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblQOESystemSettingInfo.Location = New System.Drawing.Point(127, 217)
        Me.lblQOESystemSettingInfo.Name = "lblQOESystemSettingInfo"
        Me.lblQOESystemSettingInfo.Size = New System.Drawing.Size(124, 13)
        Me.lblQOESystemSettingInfo.TabIndex = 53
        Me.lblQOESystemSettingInfo.Text = "QOE System Setting Info"
        '
        'lblEditPointsInfo
        '
        Me.lblEditPointsInfo.AutoSize = True
        Me.lblEditPointsInfo.ForeColor = System.Drawing.SystemColors.Highlight
        Me.lblEditPointsInfo.Location = New System.Drawing.Point(22, 80)
        Me.lblEditPointsInfo.Name = "lblEditPointsInfo"
        Me.lblEditPointsInfo.Size = New System.Drawing.Size(98, 13)
        Me.lblEditPointsInfo.TabIndex = 51
        Me.lblEditPointsInfo.Text = "Edit Points Info text"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(22, 56)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(82, 13)
        Me.Label7.TabIndex = 50
        Me.Label7.Text = "QOE Points (All)"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(22, 31)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(100, 13)
        Me.Label8.TabIndex = 49
        Me.Label8.Text = "QOE Points (GCSE)"
        '
        'txtQOEAllInfo
        '
        Me.txtQOEAllInfo.Location = New System.Drawing.Point(128, 53)
        Me.txtQOEAllInfo.Name = "txtQOEAllInfo"
        Me.txtQOEAllInfo.ReadOnly = True
        Me.txtQOEAllInfo.Size = New System.Drawing.Size(100, 20)
        Me.txtQOEAllInfo.TabIndex = 52
        '
        'txtQOEGCSEInfo
        '
        Me.txtQOEGCSEInfo.Location = New System.Drawing.Point(128, 28)
        Me.txtQOEGCSEInfo.Name = "txtQOEGCSEInfo"
        Me.txtQOEGCSEInfo.ReadOnly = True
        Me.txtQOEGCSEInfo.Size = New System.Drawing.Size(100, 20)
        Me.txtQOEGCSEInfo.TabIndex = 50
        '
        'LblFrozenYear
        '
        Me.LblFrozenYear.AutoSize = True
        Me.LblFrozenYear.Location = New System.Drawing.Point(472, 18)
        Me.LblFrozenYear.Name = "LblFrozenYear"
        Me.LblFrozenYear.Size = New System.Drawing.Size(0, 13)
        Me.LblFrozenYear.TabIndex = 42
        '
        'Est_Act_VAAnalysis_Details
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(893, 444)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.Panelbtns)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Est_Act_VAAnalysis_Details"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Estimated, Actual and Value Added Analysis Details"
        Me.Panelbtns.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        CType(Me.Chart1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        Me.TabPage4.ResumeLayout(False)
        Me.TabPage4.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panelbtns As System.Windows.Forms.Panel
    Friend WithEvents btnNext As System.Windows.Forms.Button
    Friend WithEvents btnBack As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtQOEAll As System.Windows.Forms.TextBox
    Friend WithEvents txtQOEGCSE As System.Windows.Forms.TextBox
    Friend WithEvents ExtendedDataGridView1 As OneGrade.ExtendedDataGridView
    Friend WithEvents lblStudentQOE As System.Windows.Forms.Label
    Friend WithEvents Chart1 As System.Windows.Forms.DataVisualization.Charting.Chart
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtBands As System.Windows.Forms.TextBox
    Friend WithEvents txtCases As System.Windows.Forms.TextBox
    Friend WithEvents txtDescription As System.Windows.Forms.TextBox
    Friend WithEvents txtWholeQualID As System.Windows.Forms.TextBox
    Friend WithEvents cboAcademicYearID As System.Windows.Forms.ComboBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtNoDisplayMessage As System.Windows.Forms.TextBox
    Friend WithEvents DetailsDataGrid4 As OneGrade.DetailsDataGrid
    Friend WithEvents DetailsDataGrid1 As OneGrade.DetailsDataGrid
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents lblQualificationType As System.Windows.Forms.Label
    Friend WithEvents txtQualificationType As System.Windows.Forms.TextBox
    Friend WithEvents lblMappingInfo As System.Windows.Forms.Label
    Friend WithEvents txtSize As System.Windows.Forms.TextBox
    Friend WithEvents lblPointsInfo As System.Windows.Forms.Label
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents lblEditPointsInfo As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txtQOEAllInfo As System.Windows.Forms.TextBox
    Friend WithEvents txtQOEGCSEInfo As System.Windows.Forms.TextBox
    Friend WithEvents lblQOESystemSettingInfo As System.Windows.Forms.Label
    Friend WithEvents DetailsDataGrid5 As OneGrade.DetailsDataGrid
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents txtQOEAllEditable As System.Windows.Forms.TextBox
    Friend WithEvents txtQOEGCSEEditable As System.Windows.Forms.TextBox
    Friend WithEvents btnSystemSettings As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents lblSaveInfo As System.Windows.Forms.Label
    Friend WithEvents lblQOESystemSettingInfo2 As System.Windows.Forms.Label
    Friend WithEvents lblPointsEditedWithinOneGrade As System.Windows.Forms.Label
    Friend WithEvents txtAvgQOEAll As System.Windows.Forms.TextBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents txtAvgQOEGCSE As System.Windows.Forms.TextBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents LblFrozenYear As System.Windows.Forms.Label
End Class
