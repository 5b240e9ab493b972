<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class L3VAAnalysisAllGrouping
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(L3VAAnalysisAllGrouping))
        Me.cboGrouping1 = New System.Windows.Forms.ComboBox()
        Me.cboGrouping2 = New System.Windows.Forms.ComboBox()
        Me.cboGrouping3 = New System.Windows.Forms.ComboBox()
        Me.cboGrouping4 = New System.Windows.Forms.ComboBox()
        Me.btnPopulateGrid = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cboAcademicYearID = New System.Windows.Forms.ComboBox()
        Me.btnSummarise = New System.Windows.Forms.Button()
        Me.LlbSummariseInfo = New System.Windows.Forms.Label()
        Me.LblSummariseData = New System.Windows.Forms.Label()
        Me.chkAcYrGradesPoints = New System.Windows.Forms.CheckBox()
        Me.chkShowDfEVA = New System.Windows.Forms.CheckBox()
        Me.chkShowEnrolmentGradePoints = New System.Windows.Forms.CheckBox()
        Me.chkIY = New System.Windows.Forms.CheckBox()
        Me.cboSavedView = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ImgRulesInformation = New System.Windows.Forms.PictureBox()
        Me.btnRefresh = New System.Windows.Forms.Button()
        Me.ExtendedDataGridView1 = New OneGrade.ExtendedDataGridView()
        Me.chkPoint1 = New System.Windows.Forms.CheckBox()
        Me.chkPoint2 = New System.Windows.Forms.CheckBox()
        Me.chkPoint3 = New System.Windows.Forms.CheckBox()
        Me.chkPoint4 = New System.Windows.Forms.CheckBox()
        Me.chkSD = New System.Windows.Forms.CheckBox()
        Me.btnMSExcel = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.chkPoint5 = New System.Windows.Forms.CheckBox()
        Me.chkPoint6 = New System.Windows.Forms.CheckBox()
        Me.chkPoint7 = New System.Windows.Forms.CheckBox()
        Me.chkPoint8 = New System.Windows.Forms.CheckBox()
        Me.chkSummariseSelectedYearOnly = New System.Windows.Forms.CheckBox()
        Me.chkPoint12 = New System.Windows.Forms.CheckBox()
        Me.chkPoint11 = New System.Windows.Forms.CheckBox()
        Me.chkPoint10 = New System.Windows.Forms.CheckBox()
        Me.chkPoint9 = New System.Windows.Forms.CheckBox()
        Me.ImgSummaryInfo = New System.Windows.Forms.PictureBox()
        Me.ToolTipSummarise = New System.Windows.Forms.ToolTip(Me.components)
        CType(Me.ImgRulesInformation, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImgSummaryInfo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cboGrouping1
        '
        Me.cboGrouping1.DropDownWidth = 150
        Me.cboGrouping1.FormattingEnabled = True
        Me.cboGrouping1.Location = New System.Drawing.Point(332, 43)
        Me.cboGrouping1.Name = "cboGrouping1"
        Me.cboGrouping1.Size = New System.Drawing.Size(121, 21)
        Me.cboGrouping1.TabIndex = 14
        '
        'cboGrouping2
        '
        Me.cboGrouping2.DropDownWidth = 150
        Me.cboGrouping2.FormattingEnabled = True
        Me.cboGrouping2.Location = New System.Drawing.Point(459, 43)
        Me.cboGrouping2.Name = "cboGrouping2"
        Me.cboGrouping2.Size = New System.Drawing.Size(121, 21)
        Me.cboGrouping2.TabIndex = 16
        '
        'cboGrouping3
        '
        Me.cboGrouping3.DropDownWidth = 150
        Me.cboGrouping3.FormattingEnabled = True
        Me.cboGrouping3.Location = New System.Drawing.Point(586, 43)
        Me.cboGrouping3.Name = "cboGrouping3"
        Me.cboGrouping3.Size = New System.Drawing.Size(121, 21)
        Me.cboGrouping3.TabIndex = 18
        '
        'cboGrouping4
        '
        Me.cboGrouping4.DropDownWidth = 150
        Me.cboGrouping4.FormattingEnabled = True
        Me.cboGrouping4.Location = New System.Drawing.Point(713, 43)
        Me.cboGrouping4.Name = "cboGrouping4"
        Me.cboGrouping4.Size = New System.Drawing.Size(121, 21)
        Me.cboGrouping4.TabIndex = 20
        '
        'btnPopulateGrid
        '
        Me.btnPopulateGrid.BackColor = System.Drawing.Color.SteelBlue
        Me.btnPopulateGrid.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnPopulateGrid.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnPopulateGrid.Location = New System.Drawing.Point(848, 38)
        Me.btnPopulateGrid.Margin = New System.Windows.Forms.Padding(2)
        Me.btnPopulateGrid.Name = "btnPopulateGrid"
        Me.btnPopulateGrid.Size = New System.Drawing.Size(67, 29)
        Me.btnPopulateGrid.TabIndex = 22
        Me.btnPopulateGrid.Text = "Show"
        Me.btnPopulateGrid.UseVisualStyleBackColor = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(158, 46)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(168, 13)
        Me.Label1.TabIndex = 28
        Me.Label1.Text = "Select up to 4 Levels of Grouping:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(5, 46)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(79, 13)
        Me.Label3.TabIndex = 31
        Me.Label3.Text = "Academic Year"
        '
        'cboAcademicYearID
        '
        Me.cboAcademicYearID.FormattingEnabled = True
        Me.cboAcademicYearID.Location = New System.Drawing.Point(90, 43)
        Me.cboAcademicYearID.Name = "cboAcademicYearID"
        Me.cboAcademicYearID.Size = New System.Drawing.Size(56, 21)
        Me.cboAcademicYearID.TabIndex = 12
        '
        'btnSummarise
        '
        Me.btnSummarise.BackColor = System.Drawing.Color.SteelBlue
        Me.btnSummarise.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSummarise.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnSummarise.Location = New System.Drawing.Point(686, 6)
        Me.btnSummarise.Margin = New System.Windows.Forms.Padding(2)
        Me.btnSummarise.Name = "btnSummarise"
        Me.btnSummarise.Size = New System.Drawing.Size(88, 29)
        Me.btnSummarise.TabIndex = 10
        Me.btnSummarise.Text = "Summarise"
        Me.btnSummarise.UseVisualStyleBackColor = False
        '
        'LlbSummariseInfo
        '
        Me.LlbSummariseInfo.AutoSize = True
        Me.LlbSummariseInfo.Location = New System.Drawing.Point(6, 14)
        Me.LlbSummariseInfo.Name = "LlbSummariseInfo"
        Me.LlbSummariseInfo.Size = New System.Drawing.Size(675, 13)
        Me.LlbSummariseInfo.TabIndex = 33
        Me.LlbSummariseInfo.Text = "This screen uses summarised data.  If any data has been imported or mapped since " &
    "the last summarisation please press the Summarise button:"
        '
        'LblSummariseData
        '
        Me.LblSummariseData.AutoSize = True
        Me.LblSummariseData.Location = New System.Drawing.Point(984, 13)
        Me.LblSummariseData.Name = "LblSummariseData"
        Me.LblSummariseData.Size = New System.Drawing.Size(113, 13)
        Me.LblSummariseData.TabIndex = 34
        Me.LblSummariseData.Text = "Date Last Summarised"
        '
        'chkAcYrGradesPoints
        '
        Me.chkAcYrGradesPoints.AutoSize = True
        Me.chkAcYrGradesPoints.Location = New System.Drawing.Point(635, 70)
        Me.chkAcYrGradesPoints.Name = "chkAcYrGradesPoints"
        Me.chkAcYrGradesPoints.Size = New System.Drawing.Size(150, 17)
        Me.chkAcYrGradesPoints.TabIndex = 37
        Me.chkAcYrGradesPoints.Text = "Show AcYr Points/Grades"
        Me.chkAcYrGradesPoints.UseVisualStyleBackColor = True
        '
        'chkShowDfEVA
        '
        Me.chkShowDfEVA.AutoSize = True
        Me.chkShowDfEVA.Location = New System.Drawing.Point(459, 88)
        Me.chkShowDfEVA.Name = "chkShowDfEVA"
        Me.chkShowDfEVA.Size = New System.Drawing.Size(169, 17)
        Me.chkShowDfEVA.TabIndex = 36
        Me.chkShowDfEVA.Text = "Show DfE Value Added (Final)"
        Me.chkShowDfEVA.UseVisualStyleBackColor = True
        '
        'chkShowEnrolmentGradePoints
        '
        Me.chkShowEnrolmentGradePoints.AutoSize = True
        Me.chkShowEnrolmentGradePoints.Location = New System.Drawing.Point(459, 70)
        Me.chkShowEnrolmentGradePoints.Name = "chkShowEnrolmentGradePoints"
        Me.chkShowEnrolmentGradePoints.Size = New System.Drawing.Size(165, 17)
        Me.chkShowEnrolmentGradePoints.TabIndex = 35
        Me.chkShowEnrolmentGradePoints.Text = "Show Final Grade, Points, VA"
        Me.chkShowEnrolmentGradePoints.UseVisualStyleBackColor = True
        '
        'chkIY
        '
        Me.chkIY.AutoSize = True
        Me.chkIY.Location = New System.Drawing.Point(1241, 78)
        Me.chkIY.Name = "chkIY"
        Me.chkIY.Size = New System.Drawing.Size(55, 17)
        Me.chkIY.TabIndex = 51
        Me.chkIY.Text = "Latest"
        Me.chkIY.UseVisualStyleBackColor = True
        '
        'cboSavedView
        '
        Me.cboSavedView.FormattingEnabled = True
        Me.cboSavedView.Location = New System.Drawing.Point(90, 76)
        Me.cboSavedView.Name = "cboSavedView"
        Me.cboSavedView.Size = New System.Drawing.Size(305, 21)
        Me.cboSavedView.TabIndex = 24
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(5, 79)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(51, 13)
        Me.Label2.TabIndex = 40
        Me.Label2.Text = "Use Filter"
        '
        'ImgRulesInformation
        '
        Me.ImgRulesInformation.BackColor = System.Drawing.Color.Transparent
        Me.ImgRulesInformation.Image = CType(resources.GetObject("ImgRulesInformation.Image"), System.Drawing.Image)
        Me.ImgRulesInformation.InitialImage = CType(resources.GetObject("ImgRulesInformation.InitialImage"), System.Drawing.Image)
        Me.ImgRulesInformation.Location = New System.Drawing.Point(62, 76)
        Me.ImgRulesInformation.Name = "ImgRulesInformation"
        Me.ImgRulesInformation.Size = New System.Drawing.Size(21, 21)
        Me.ImgRulesInformation.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.ImgRulesInformation.TabIndex = 50
        Me.ImgRulesInformation.TabStop = False
        '
        'btnRefresh
        '
        Me.btnRefresh.BackColor = System.Drawing.Color.SteelBlue
        Me.btnRefresh.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnRefresh.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnRefresh.Location = New System.Drawing.Point(400, 71)
        Me.btnRefresh.Margin = New System.Windows.Forms.Padding(2)
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.Size = New System.Drawing.Size(54, 29)
        Me.btnRefresh.TabIndex = 26
        Me.btnRefresh.Text = "Refresh"
        Me.btnRefresh.UseVisualStyleBackColor = False
        '
        'ExtendedDataGridView1
        '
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
        Me.ExtendedDataGridView1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ExtendedDataGridView1.FooterFields = ""
        Me.ExtendedDataGridView1.FrozenColumns = 0
        Me.ExtendedDataGridView1.HeaderFontSize = New Decimal(New Integer() {0, 0, 0, 0})
        Me.ExtendedDataGridView1.Location = New System.Drawing.Point(0, 110)
        Me.ExtendedDataGridView1.Margin = New System.Windows.Forms.Padding(2)
        Me.ExtendedDataGridView1.Name = "ExtendedDataGridView1"
        Me.ExtendedDataGridView1.ParentGridForm = Nothing
        Me.ExtendedDataGridView1.ReplacementHeaderTextColumnArrayList = Nothing
        Me.ExtendedDataGridView1.RetainFilterFields = False
        Me.ExtendedDataGridView1.ShowFooter = False
        Me.ExtendedDataGridView1.ShowNationalColourCoding = False
        Me.ExtendedDataGridView1.ShowOrigAdj = False
        Me.ExtendedDataGridView1.Size = New System.Drawing.Size(1371, 245)
        Me.ExtendedDataGridView1.TabIndex = 6
        Me.ExtendedDataGridView1.WhereClause = ""
        '
        'chkPoint1
        '
        Me.chkPoint1.AutoSize = True
        Me.chkPoint1.Location = New System.Drawing.Point(855, 70)
        Me.chkPoint1.Name = "chkPoint1"
        Me.chkPoint1.Size = New System.Drawing.Size(56, 17)
        Me.chkPoint1.TabIndex = 39
        Me.chkPoint1.Text = "Point1"
        Me.chkPoint1.UseVisualStyleBackColor = True
        '
        'chkPoint2
        '
        Me.chkPoint2.AutoSize = True
        Me.chkPoint2.Location = New System.Drawing.Point(855, 88)
        Me.chkPoint2.Name = "chkPoint2"
        Me.chkPoint2.Size = New System.Drawing.Size(56, 17)
        Me.chkPoint2.TabIndex = 40
        Me.chkPoint2.Text = "Point2"
        Me.chkPoint2.UseVisualStyleBackColor = True
        '
        'chkPoint3
        '
        Me.chkPoint3.AutoSize = True
        Me.chkPoint3.Location = New System.Drawing.Point(917, 70)
        Me.chkPoint3.Name = "chkPoint3"
        Me.chkPoint3.Size = New System.Drawing.Size(56, 17)
        Me.chkPoint3.TabIndex = 41
        Me.chkPoint3.Text = "Point3"
        Me.chkPoint3.UseVisualStyleBackColor = True
        '
        'chkPoint4
        '
        Me.chkPoint4.AutoSize = True
        Me.chkPoint4.Location = New System.Drawing.Point(917, 88)
        Me.chkPoint4.Name = "chkPoint4"
        Me.chkPoint4.Size = New System.Drawing.Size(56, 17)
        Me.chkPoint4.TabIndex = 42
        Me.chkPoint4.Text = "Point4"
        Me.chkPoint4.UseVisualStyleBackColor = True
        '
        'chkSD
        '
        Me.chkSD.AutoSize = True
        Me.chkSD.Location = New System.Drawing.Point(635, 88)
        Me.chkSD.Name = "chkSD"
        Me.chkSD.Size = New System.Drawing.Size(147, 17)
        Me.chkSD.TabIndex = 38
        Me.chkSD.Text = "Show Standard Deviation"
        Me.chkSD.UseVisualStyleBackColor = True
        '
        'btnMSExcel
        '
        Me.btnMSExcel.BackColor = System.Drawing.Color.SteelBlue
        Me.btnMSExcel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnMSExcel.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnMSExcel.Location = New System.Drawing.Point(955, 35)
        Me.btnMSExcel.Margin = New System.Windows.Forms.Padding(2)
        Me.btnMSExcel.Name = "btnMSExcel"
        Me.btnMSExcel.Size = New System.Drawing.Size(67, 29)
        Me.btnMSExcel.TabIndex = 51
        Me.btnMSExcel.Text = "MSExcel"
        Me.btnMSExcel.UseVisualStyleBackColor = False
        Me.btnMSExcel.Visible = False
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(791, 71)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(58, 13)
        Me.Label4.TabIndex = 52
        Me.Label4.Text = "InYear VA:"
        '
        'chkPoint5
        '
        Me.chkPoint5.AutoSize = True
        Me.chkPoint5.Location = New System.Drawing.Point(979, 70)
        Me.chkPoint5.Name = "chkPoint5"
        Me.chkPoint5.Size = New System.Drawing.Size(56, 17)
        Me.chkPoint5.TabIndex = 43
        Me.chkPoint5.Text = "Point5"
        Me.chkPoint5.UseVisualStyleBackColor = True
        '
        'chkPoint6
        '
        Me.chkPoint6.AutoSize = True
        Me.chkPoint6.Location = New System.Drawing.Point(979, 88)
        Me.chkPoint6.Name = "chkPoint6"
        Me.chkPoint6.Size = New System.Drawing.Size(56, 17)
        Me.chkPoint6.TabIndex = 44
        Me.chkPoint6.Text = "Point6"
        Me.chkPoint6.UseVisualStyleBackColor = True
        '
        'chkPoint7
        '
        Me.chkPoint7.AutoSize = True
        Me.chkPoint7.Location = New System.Drawing.Point(1041, 70)
        Me.chkPoint7.Name = "chkPoint7"
        Me.chkPoint7.Size = New System.Drawing.Size(56, 17)
        Me.chkPoint7.TabIndex = 45
        Me.chkPoint7.Text = "Point7"
        Me.chkPoint7.UseVisualStyleBackColor = True
        '
        'chkPoint8
        '
        Me.chkPoint8.AutoSize = True
        Me.chkPoint8.Location = New System.Drawing.Point(1041, 88)
        Me.chkPoint8.Name = "chkPoint8"
        Me.chkPoint8.Size = New System.Drawing.Size(56, 17)
        Me.chkPoint8.TabIndex = 46
        Me.chkPoint8.Text = "Point8"
        Me.chkPoint8.UseVisualStyleBackColor = True
        '
        'chkSummariseSelectedYearOnly
        '
        Me.chkSummariseSelectedYearOnly.AutoSize = True
        Me.chkSummariseSelectedYearOnly.Checked = True
        Me.chkSummariseSelectedYearOnly.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkSummariseSelectedYearOnly.Location = New System.Drawing.Point(779, 13)
        Me.chkSummariseSelectedYearOnly.Name = "chkSummariseSelectedYearOnly"
        Me.chkSummariseSelectedYearOnly.Size = New System.Drawing.Size(171, 17)
        Me.chkSummariseSelectedYearOnly.TabIndex = 11
        Me.chkSummariseSelectedYearOnly.Text = "Summarise Selected Year Only"
        Me.chkSummariseSelectedYearOnly.UseVisualStyleBackColor = True
        '
        'chkPoint12
        '
        Me.chkPoint12.AutoSize = True
        Me.chkPoint12.Location = New System.Drawing.Point(1163, 88)
        Me.chkPoint12.Name = "chkPoint12"
        Me.chkPoint12.Size = New System.Drawing.Size(62, 17)
        Me.chkPoint12.TabIndex = 50
        Me.chkPoint12.Text = "Point12"
        Me.chkPoint12.UseVisualStyleBackColor = True
        '
        'chkPoint11
        '
        Me.chkPoint11.AutoSize = True
        Me.chkPoint11.Location = New System.Drawing.Point(1163, 70)
        Me.chkPoint11.Name = "chkPoint11"
        Me.chkPoint11.Size = New System.Drawing.Size(62, 17)
        Me.chkPoint11.TabIndex = 49
        Me.chkPoint11.Text = "Point11"
        Me.chkPoint11.UseVisualStyleBackColor = True
        '
        'chkPoint10
        '
        Me.chkPoint10.AutoSize = True
        Me.chkPoint10.Location = New System.Drawing.Point(1101, 88)
        Me.chkPoint10.Name = "chkPoint10"
        Me.chkPoint10.Size = New System.Drawing.Size(62, 17)
        Me.chkPoint10.TabIndex = 48
        Me.chkPoint10.Text = "Point10"
        Me.chkPoint10.UseVisualStyleBackColor = True
        '
        'chkPoint9
        '
        Me.chkPoint9.AutoSize = True
        Me.chkPoint9.Location = New System.Drawing.Point(1101, 70)
        Me.chkPoint9.Name = "chkPoint9"
        Me.chkPoint9.Size = New System.Drawing.Size(56, 17)
        Me.chkPoint9.TabIndex = 47
        Me.chkPoint9.Text = "Point9"
        Me.chkPoint9.UseVisualStyleBackColor = True
        '
        'ImgSummaryInfo
        '
        Me.ImgSummaryInfo.BackColor = System.Drawing.Color.Transparent
        Me.ImgSummaryInfo.Image = CType(resources.GetObject("ImgSummaryInfo.Image"), System.Drawing.Image)
        Me.ImgSummaryInfo.InitialImage = CType(resources.GetObject("ImgSummaryInfo.InitialImage"), System.Drawing.Image)
        Me.ImgSummaryInfo.Location = New System.Drawing.Point(952, 9)
        Me.ImgSummaryInfo.Name = "ImgSummaryInfo"
        Me.ImgSummaryInfo.Size = New System.Drawing.Size(21, 21)
        Me.ImgSummaryInfo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.ImgSummaryInfo.TabIndex = 55
        Me.ImgSummaryInfo.TabStop = False
        '
        'ToolTipSummarise
        '
        Me.ToolTipSummarise.IsBalloon = True
        Me.ToolTipSummarise.UseFading = False
        '
        'L3VAAnalysisAllGrouping
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1371, 375)
        Me.Controls.Add(Me.ImgSummaryInfo)
        Me.Controls.Add(Me.chkPoint12)
        Me.Controls.Add(Me.chkPoint11)
        Me.Controls.Add(Me.chkPoint10)
        Me.Controls.Add(Me.chkPoint9)
        Me.Controls.Add(Me.chkSummariseSelectedYearOnly)
        Me.Controls.Add(Me.chkPoint8)
        Me.Controls.Add(Me.chkPoint7)
        Me.Controls.Add(Me.chkPoint6)
        Me.Controls.Add(Me.chkPoint5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.btnMSExcel)
        Me.Controls.Add(Me.chkSD)
        Me.Controls.Add(Me.chkPoint4)
        Me.Controls.Add(Me.chkPoint3)
        Me.Controls.Add(Me.chkPoint2)
        Me.Controls.Add(Me.chkPoint1)
        Me.Controls.Add(Me.btnRefresh)
        Me.Controls.Add(Me.ImgRulesInformation)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.cboSavedView)
        Me.Controls.Add(Me.chkAcYrGradesPoints)
        Me.Controls.Add(Me.chkShowDfEVA)
        Me.Controls.Add(Me.chkShowEnrolmentGradePoints)
        Me.Controls.Add(Me.chkIY)
        Me.Controls.Add(Me.LblSummariseData)
        Me.Controls.Add(Me.LlbSummariseInfo)
        Me.Controls.Add(Me.btnSummarise)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.cboAcademicYearID)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnPopulateGrid)
        Me.Controls.Add(Me.cboGrouping4)
        Me.Controls.Add(Me.cboGrouping3)
        Me.Controls.Add(Me.cboGrouping2)
        Me.Controls.Add(Me.cboGrouping1)
        Me.Controls.Add(Me.ExtendedDataGridView1)
        Me.Name = "L3VAAnalysisAllGrouping"
        Me.Padding = New System.Windows.Forms.Padding(0, 110, 0, 20)
        Me.Text = "Form2"
        CType(Me.ImgRulesInformation, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImgSummaryInfo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents ExtendedDataGridView1 As ExtendedDataGridView
    Friend WithEvents cboGrouping1 As ComboBox
    Friend WithEvents cboGrouping2 As ComboBox
    Friend WithEvents cboGrouping3 As ComboBox
    Friend WithEvents cboGrouping4 As ComboBox
    Friend WithEvents btnPopulateGrid As Button
    Friend WithEvents Label1 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents cboAcademicYearID As ComboBox
    Friend WithEvents btnSummarise As Button
    Friend WithEvents LlbSummariseInfo As Label
    Friend WithEvents LblSummariseData As Label
    Friend WithEvents chkAcYrGradesPoints As CheckBox
    Friend WithEvents chkShowDfEVA As CheckBox
    Friend WithEvents chkShowEnrolmentGradePoints As CheckBox
    Friend WithEvents chkIY As CheckBox
    Friend WithEvents cboSavedView As ComboBox
    Friend WithEvents Label2 As Label
    Friend WithEvents ImgRulesInformation As PictureBox
    Friend WithEvents btnRefresh As Button
    Friend WithEvents chkPoint1 As CheckBox
    Friend WithEvents chkPoint2 As CheckBox
    Friend WithEvents chkPoint3 As CheckBox
    Friend WithEvents chkPoint4 As CheckBox
    Friend WithEvents chkSD As CheckBox
    Friend WithEvents btnMSExcel As Button
    Friend WithEvents Label4 As Label
    Friend WithEvents chkPoint5 As CheckBox
    Friend WithEvents chkPoint6 As CheckBox
    Friend WithEvents chkPoint7 As CheckBox
    Friend WithEvents chkPoint8 As CheckBox
    Friend WithEvents chkSummariseSelectedYearOnly As CheckBox
    Friend WithEvents chkPoint12 As CheckBox
    Friend WithEvents chkPoint11 As CheckBox
    Friend WithEvents chkPoint10 As CheckBox
    Friend WithEvents chkPoint9 As CheckBox
    Friend WithEvents ImgSummaryInfo As PictureBox
    Friend WithEvents ToolTipSummarise As ToolTip
End Class
