Imports OneGrade
Namespace Global.OneGrade
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class EngMatInYearAnalysis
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(EngMatInYearAnalysis))
        Me.btnPopulateGrid = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cboAcademicYearID = New System.Windows.Forms.ComboBox()
        Me.cboRemoveColumn = New System.Windows.Forms.ComboBox()
        Me.cboAddColumn = New System.Windows.Forms.ComboBox()
        Me.btnAddColumn = New System.Windows.Forms.Button()
        Me.tnRemoveColumn = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.chkShowEnrolmentInfo = New System.Windows.Forms.CheckBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.chkPoint12 = New System.Windows.Forms.CheckBox()
        Me.chkPoint11 = New System.Windows.Forms.CheckBox()
        Me.chkPoint10 = New System.Windows.Forms.CheckBox()
        Me.chkPoint9 = New System.Windows.Forms.CheckBox()
        Me.chkPoint8 = New System.Windows.Forms.CheckBox()
        Me.chkPoint7 = New System.Windows.Forms.CheckBox()
        Me.chkPoint6 = New System.Windows.Forms.CheckBox()
        Me.chkPoint5 = New System.Windows.Forms.CheckBox()
        Me.chkPointLatest = New System.Windows.Forms.CheckBox()
        Me.ImgInformation = New System.Windows.Forms.PictureBox()
        Me.chkPoint2 = New System.Windows.Forms.CheckBox()
        Me.chkPoint4 = New System.Windows.Forms.CheckBox()
        Me.chkPoint3 = New System.Windows.Forms.CheckBox()
        Me.ChkPoint1 = New System.Windows.Forms.CheckBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.LblSummariseData = New System.Windows.Forms.Label()
        Me.LlbSummariseInfo = New System.Windows.Forms.Label()
        Me.btnSummarise = New System.Windows.Forms.Button()
        Me.lblEngMat = New System.Windows.Forms.Label()
        Me.cboEngMat = New System.Windows.Forms.ComboBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.chkShowDfEInfo = New System.Windows.Forms.CheckBox()
        Me.lblSystemSetting_PointsInfo = New System.Windows.Forms.Label()
        Me.cboStartPointsOptions = New System.Windows.Forms.ComboBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.ToolTipSummarise = New System.Windows.Forms.ToolTip(Me.components)
        Me.ExtendedDataGridView1 = New OneGrade.ExtendedDataGridView()
        Me.Panel1.SuspendLayout()
        CType(Me.ImgInformation, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnPopulateGrid
        '
        Me.btnPopulateGrid.BackColor = System.Drawing.Color.SteelBlue
        Me.btnPopulateGrid.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnPopulateGrid.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnPopulateGrid.Location = New System.Drawing.Point(589, 47)
        Me.btnPopulateGrid.Margin = New System.Windows.Forms.Padding(2)
        Me.btnPopulateGrid.Name = "btnPopulateGrid"
        Me.btnPopulateGrid.Size = New System.Drawing.Size(67, 29)
        Me.btnPopulateGrid.TabIndex = 8
        Me.btnPopulateGrid.Text = "Show"
        Me.btnPopulateGrid.UseVisualStyleBackColor = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(3, 52)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(79, 13)
        Me.Label3.TabIndex = 29
        Me.Label3.Text = "Academic Year"
        '
        'cboAcademicYearID
        '
        Me.cboAcademicYearID.FormattingEnabled = True
        Me.cboAcademicYearID.Location = New System.Drawing.Point(88, 49)
        Me.cboAcademicYearID.Name = "cboAcademicYearID"
        Me.cboAcademicYearID.Size = New System.Drawing.Size(56, 21)
        Me.cboAcademicYearID.TabIndex = 2
        '
        'cboRemoveColumn
        '
        Me.cboRemoveColumn.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cboRemoveColumn.DropDownWidth = 175
        Me.cboRemoveColumn.FormattingEnabled = True
        Me.cboRemoveColumn.Location = New System.Drawing.Point(106, 231)
        Me.cboRemoveColumn.Name = "cboRemoveColumn"
        Me.cboRemoveColumn.Size = New System.Drawing.Size(121, 21)
        Me.cboRemoveColumn.TabIndex = 22
        '
        'cboAddColumn
        '
        Me.cboAddColumn.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cboAddColumn.DropDownWidth = 175
        Me.cboAddColumn.FormattingEnabled = True
        Me.cboAddColumn.Location = New System.Drawing.Point(106, 199)
        Me.cboAddColumn.Name = "cboAddColumn"
        Me.cboAddColumn.Size = New System.Drawing.Size(121, 21)
        Me.cboAddColumn.TabIndex = 20
        '
        'btnAddColumn
        '
        Me.btnAddColumn.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnAddColumn.BackColor = System.Drawing.Color.SteelBlue
        Me.btnAddColumn.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnAddColumn.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnAddColumn.Location = New System.Drawing.Point(232, 194)
        Me.btnAddColumn.Margin = New System.Windows.Forms.Padding(2)
        Me.btnAddColumn.Name = "btnAddColumn"
        Me.btnAddColumn.Size = New System.Drawing.Size(67, 29)
        Me.btnAddColumn.TabIndex = 21
        Me.btnAddColumn.Text = "Add"
        Me.btnAddColumn.UseVisualStyleBackColor = False
        '
        'tnRemoveColumn
        '
        Me.tnRemoveColumn.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.tnRemoveColumn.BackColor = System.Drawing.Color.SteelBlue
        Me.tnRemoveColumn.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.tnRemoveColumn.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.tnRemoveColumn.Location = New System.Drawing.Point(232, 226)
        Me.tnRemoveColumn.Margin = New System.Windows.Forms.Padding(2)
        Me.tnRemoveColumn.Name = "tnRemoveColumn"
        Me.tnRemoveColumn.Size = New System.Drawing.Size(67, 29)
        Me.tnRemoveColumn.TabIndex = 23
        Me.tnRemoveColumn.Text = "Remove"
        Me.tnRemoveColumn.UseVisualStyleBackColor = False
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(24, 202)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(76, 13)
        Me.Label1.TabIndex = 34
        Me.Label1.Text = "Add a Column:"
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(4, 234)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(97, 13)
        Me.Label2.TabIndex = 35
        Me.Label2.Text = "Remove a Column:"
        '
        'chkShowEnrolmentInfo
        '
        Me.chkShowEnrolmentInfo.AutoSize = True
        Me.chkShowEnrolmentInfo.Location = New System.Drawing.Point(367, 26)
        Me.chkShowEnrolmentInfo.Name = "chkShowEnrolmentInfo"
        Me.chkShowEnrolmentInfo.Size = New System.Drawing.Size(124, 17)
        Me.chkShowEnrolmentInfo.TabIndex = 4
        Me.chkShowEnrolmentInfo.Text = "Show Enrolment Info"
        Me.chkShowEnrolmentInfo.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.chkPoint12)
        Me.Panel1.Controls.Add(Me.chkPoint11)
        Me.Panel1.Controls.Add(Me.chkPoint10)
        Me.Panel1.Controls.Add(Me.chkPoint9)
        Me.Panel1.Controls.Add(Me.chkPoint8)
        Me.Panel1.Controls.Add(Me.chkPoint7)
        Me.Panel1.Controls.Add(Me.chkPoint6)
        Me.Panel1.Controls.Add(Me.chkPoint5)
        Me.Panel1.Controls.Add(Me.chkPointLatest)
        Me.Panel1.Controls.Add(Me.ImgInformation)
        Me.Panel1.Controls.Add(Me.chkPoint2)
        Me.Panel1.Controls.Add(Me.chkPoint4)
        Me.Panel1.Controls.Add(Me.chkPoint3)
        Me.Panel1.Controls.Add(Me.ChkPoint1)
        Me.Panel1.Controls.Add(Me.Label4)
        Me.Panel1.Location = New System.Drawing.Point(685, 35)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(499, 44)
        Me.Panel1.TabIndex = 10
        '
        'chkPoint12
        '
        Me.chkPoint12.AutoSize = True
        Me.chkPoint12.Location = New System.Drawing.Point(376, 26)
        Me.chkPoint12.Name = "chkPoint12"
        Me.chkPoint12.Size = New System.Drawing.Size(62, 17)
        Me.chkPoint12.TabIndex = 22
        Me.chkPoint12.Text = "Point12"
        Me.chkPoint12.UseVisualStyleBackColor = True
        '
        'chkPoint11
        '
        Me.chkPoint11.AutoSize = True
        Me.chkPoint11.Location = New System.Drawing.Point(376, 9)
        Me.chkPoint11.Name = "chkPoint11"
        Me.chkPoint11.Size = New System.Drawing.Size(62, 17)
        Me.chkPoint11.TabIndex = 21
        Me.chkPoint11.Text = "Point11"
        Me.chkPoint11.UseVisualStyleBackColor = True
        '
        'chkPoint10
        '
        Me.chkPoint10.AutoSize = True
        Me.chkPoint10.Location = New System.Drawing.Point(314, 26)
        Me.chkPoint10.Name = "chkPoint10"
        Me.chkPoint10.Size = New System.Drawing.Size(62, 17)
        Me.chkPoint10.TabIndex = 20
        Me.chkPoint10.Text = "Point10"
        Me.chkPoint10.UseVisualStyleBackColor = True
        '
        'chkPoint9
        '
        Me.chkPoint9.AutoSize = True
        Me.chkPoint9.Location = New System.Drawing.Point(314, 9)
        Me.chkPoint9.Name = "chkPoint9"
        Me.chkPoint9.Size = New System.Drawing.Size(56, 17)
        Me.chkPoint9.TabIndex = 19
        Me.chkPoint9.Text = "Point9"
        Me.chkPoint9.UseVisualStyleBackColor = True
        '
        'chkPoint8
        '
        Me.chkPoint8.AutoSize = True
        Me.chkPoint8.Location = New System.Drawing.Point(253, 26)
        Me.chkPoint8.Name = "chkPoint8"
        Me.chkPoint8.Size = New System.Drawing.Size(56, 17)
        Me.chkPoint8.TabIndex = 18
        Me.chkPoint8.Text = "Point8"
        Me.chkPoint8.UseVisualStyleBackColor = True
        '
        'chkPoint7
        '
        Me.chkPoint7.AutoSize = True
        Me.chkPoint7.Location = New System.Drawing.Point(253, 9)
        Me.chkPoint7.Name = "chkPoint7"
        Me.chkPoint7.Size = New System.Drawing.Size(56, 17)
        Me.chkPoint7.TabIndex = 17
        Me.chkPoint7.Text = "Point7"
        Me.chkPoint7.UseVisualStyleBackColor = True
        '
        'chkPoint6
        '
        Me.chkPoint6.AutoSize = True
        Me.chkPoint6.Location = New System.Drawing.Point(191, 26)
        Me.chkPoint6.Name = "chkPoint6"
        Me.chkPoint6.Size = New System.Drawing.Size(56, 17)
        Me.chkPoint6.TabIndex = 16
        Me.chkPoint6.Text = "Point6"
        Me.chkPoint6.UseVisualStyleBackColor = True
        '
        'chkPoint5
        '
        Me.chkPoint5.AutoSize = True
        Me.chkPoint5.Location = New System.Drawing.Point(191, 9)
        Me.chkPoint5.Name = "chkPoint5"
        Me.chkPoint5.Size = New System.Drawing.Size(56, 17)
        Me.chkPoint5.TabIndex = 15
        Me.chkPoint5.Text = "Point5"
        Me.chkPoint5.UseVisualStyleBackColor = True
        '
        'chkPointLatest
        '
        Me.chkPointLatest.AutoSize = True
        Me.chkPointLatest.Location = New System.Drawing.Point(438, 16)
        Me.chkPointLatest.Name = "chkPointLatest"
        Me.chkPointLatest.Size = New System.Drawing.Size(55, 17)
        Me.chkPointLatest.TabIndex = 23
        Me.chkPointLatest.Text = "Latest"
        Me.chkPointLatest.UseVisualStyleBackColor = True
        '
        'ImgInformation
        '
        Me.ImgInformation.BackColor = System.Drawing.Color.Transparent
        Me.ImgInformation.Image = CType(resources.GetObject("ImgInformation.Image"), System.Drawing.Image)
        Me.ImgInformation.InitialImage = CType(resources.GetObject("ImgInformation.InitialImage"), System.Drawing.Image)
        Me.ImgInformation.Location = New System.Drawing.Point(19, 20)
        Me.ImgInformation.Name = "ImgInformation"
        Me.ImgInformation.Size = New System.Drawing.Size(21, 21)
        Me.ImgInformation.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.ImgInformation.TabIndex = 47
        Me.ImgInformation.TabStop = False
        '
        'chkPoint2
        '
        Me.chkPoint2.AutoSize = True
        Me.chkPoint2.Location = New System.Drawing.Point(67, 26)
        Me.chkPoint2.Name = "chkPoint2"
        Me.chkPoint2.Size = New System.Drawing.Size(56, 17)
        Me.chkPoint2.TabIndex = 12
        Me.chkPoint2.Text = "Point2"
        Me.chkPoint2.UseVisualStyleBackColor = True
        '
        'chkPoint4
        '
        Me.chkPoint4.AutoSize = True
        Me.chkPoint4.Location = New System.Drawing.Point(129, 26)
        Me.chkPoint4.Name = "chkPoint4"
        Me.chkPoint4.Size = New System.Drawing.Size(56, 17)
        Me.chkPoint4.TabIndex = 14
        Me.chkPoint4.Text = "Point4"
        Me.chkPoint4.UseVisualStyleBackColor = True
        '
        'chkPoint3
        '
        Me.chkPoint3.AutoSize = True
        Me.chkPoint3.Location = New System.Drawing.Point(129, 8)
        Me.chkPoint3.Name = "chkPoint3"
        Me.chkPoint3.Size = New System.Drawing.Size(56, 17)
        Me.chkPoint3.TabIndex = 13
        Me.chkPoint3.Text = "Point3"
        Me.chkPoint3.UseVisualStyleBackColor = True
        '
        'ChkPoint1
        '
        Me.ChkPoint1.AutoSize = True
        Me.ChkPoint1.Location = New System.Drawing.Point(67, 7)
        Me.ChkPoint1.Name = "ChkPoint1"
        Me.ChkPoint1.Size = New System.Drawing.Size(56, 17)
        Me.ChkPoint1.TabIndex = 11
        Me.ChkPoint1.Text = "Point1"
        Me.ChkPoint1.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(3, 7)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(58, 13)
        Me.Label4.TabIndex = 43
        Me.Label4.Text = "InYear VA:"
        '
        'LblSummariseData
        '
        Me.LblSummariseData.AutoSize = True
        Me.LblSummariseData.Location = New System.Drawing.Point(682, 19)
        Me.LblSummariseData.Name = "LblSummariseData"
        Me.LblSummariseData.Size = New System.Drawing.Size(113, 13)
        Me.LblSummariseData.TabIndex = 9
        Me.LblSummariseData.Text = "Date Last Summarised"
        '
        'LlbSummariseInfo
        '
        Me.LlbSummariseInfo.AutoSize = True
        Me.LlbSummariseInfo.Location = New System.Drawing.Point(3, 14)
        Me.LlbSummariseInfo.Name = "LlbSummariseInfo"
        Me.LlbSummariseInfo.Size = New System.Drawing.Size(358, 26)
        Me.LlbSummariseInfo.TabIndex = 1
        Me.LlbSummariseInfo.Text = "This screen uses summarised data.  If any data has been imported " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "or mapped " &
    "since the last summarisation please press the Summarise button"
        '
        'btnSummarise
        '
        Me.btnSummarise.BackColor = System.Drawing.Color.SteelBlue
        Me.btnSummarise.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSummarise.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnSummarise.Location = New System.Drawing.Point(589, 14)
        Me.btnSummarise.Margin = New System.Windows.Forms.Padding(2)
        Me.btnSummarise.Name = "btnSummarise"
        Me.btnSummarise.Size = New System.Drawing.Size(88, 29)
        Me.btnSummarise.TabIndex = 7
        Me.btnSummarise.Text = "Summarise"
        Me.btnSummarise.UseVisualStyleBackColor = False
        '
        'lblEngMat
        '
        Me.lblEngMat.AutoSize = True
        Me.lblEngMat.Location = New System.Drawing.Point(150, 52)
        Me.lblEngMat.Name = "lblEngMat"
        Me.lblEngMat.Size = New System.Drawing.Size(66, 13)
        Me.lblEngMat.TabIndex = 52
        Me.lblEngMat.Text = "Eng / Maths"
        '
        'cboEngMat
        '
        Me.cboEngMat.FormattingEnabled = True
        Me.cboEngMat.Location = New System.Drawing.Point(222, 49)
        Me.cboEngMat.Name = "cboEngMat"
        Me.cboEngMat.Size = New System.Drawing.Size(56, 21)
        Me.cboEngMat.TabIndex = 3
        '
        'Label5
        '
        Me.Label5.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(978, 242)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(273, 13)
        Me.Label5.TabIndex = 55
        Me.Label5.Text = "Note: Information only displayed for Approved CoF Quals"
        '
        'chkShowDfEInfo
        '
        Me.chkShowDfEInfo.AutoSize = True
        Me.chkShowDfEInfo.Location = New System.Drawing.Point(489, 26)
        Me.chkShowDfEInfo.Name = "chkShowDfEInfo"
        Me.chkShowDfEInfo.Size = New System.Drawing.Size(95, 17)
        Me.chkShowDfEInfo.TabIndex = 5
        Me.chkShowDfEInfo.Text = "Show DfE Info"
        Me.chkShowDfEInfo.UseVisualStyleBackColor = True
        '
        'lblSystemSetting_PointsInfo
        '
        Me.lblSystemSetting_PointsInfo.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblSystemSetting_PointsInfo.AutoSize = True
        Me.lblSystemSetting_PointsInfo.Location = New System.Drawing.Point(304, 202)
        Me.lblSystemSetting_PointsInfo.Name = "lblSystemSetting_PointsInfo"
        Me.lblSystemSetting_PointsInfo.Size = New System.Drawing.Size(28, 13)
        Me.lblSystemSetting_PointsInfo.TabIndex = 56
        Me.lblSystemSetting_PointsInfo.Text = "Text"
        '
        'cboStartPointsOptions
        '
        Me.cboStartPointsOptions.DropDownWidth = 300
        Me.cboStartPointsOptions.FormattingEnabled = True
        Me.cboStartPointsOptions.Location = New System.Drawing.Point(345, 49)
        Me.cboStartPointsOptions.Name = "cboStartPointsOptions"
        Me.cboStartPointsOptions.Size = New System.Drawing.Size(239, 21)
        Me.cboStartPointsOptions.TabIndex = 6
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(284, 52)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(61, 13)
        Me.Label6.TabIndex = 58
        Me.Label6.Text = "Start Points"
        '
        'ToolTipSummarise
        '
        Me.ToolTipSummarise.IsBalloon = True
        Me.ToolTipSummarise.UseFading = False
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
        Me.ExtendedDataGridView1.Location = New System.Drawing.Point(0, 80)
        Me.ExtendedDataGridView1.Margin = New System.Windows.Forms.Padding(2)
        Me.ExtendedDataGridView1.Name = "ExtendedDataGridView1"
        Me.ExtendedDataGridView1.ParentGridForm = Nothing
        Me.ExtendedDataGridView1.ReplacementHeaderTextColumnArrayList = Nothing
        Me.ExtendedDataGridView1.RetainFilterFields = False
        Me.ExtendedDataGridView1.ShowFooter = False
        Me.ExtendedDataGridView1.ShowNationalColourCoding = False
        Me.ExtendedDataGridView1.ShowOrigAdj = False
        Me.ExtendedDataGridView1.Size = New System.Drawing.Size(1254, 111)
        Me.ExtendedDataGridView1.TabIndex = 16
        Me.ExtendedDataGridView1.WhereClause = ""
        '
        'EngMatInYearAnalysis
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1254, 261)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.cboStartPointsOptions)
        Me.Controls.Add(Me.lblSystemSetting_PointsInfo)
        Me.Controls.Add(Me.chkShowDfEInfo)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.lblEngMat)
        Me.Controls.Add(Me.cboEngMat)
        Me.Controls.Add(Me.LblSummariseData)
        Me.Controls.Add(Me.LlbSummariseInfo)
        Me.Controls.Add(Me.btnSummarise)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.chkShowEnrolmentInfo)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.tnRemoveColumn)
        Me.Controls.Add(Me.btnAddColumn)
        Me.Controls.Add(Me.cboRemoveColumn)
        Me.Controls.Add(Me.cboAddColumn)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.cboAcademicYearID)
        Me.Controls.Add(Me.btnPopulateGrid)
        Me.Controls.Add(Me.ExtendedDataGridView1)
        Me.Name = "EngMatInYearAnalysis"
        Me.Padding = New System.Windows.Forms.Padding(0, 80, 0, 70)
        Me.Text = "In Year Analysis - Student"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.ImgInformation, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents ExtendedDataGridView1 As ExtendedDataGridView
    Friend WithEvents btnPopulateGrid As Button
    Friend WithEvents Label3 As Label
    Friend WithEvents cboAcademicYearID As ComboBox
    Friend WithEvents cboRemoveColumn As ComboBox
    Friend WithEvents cboAddColumn As ComboBox
    Friend WithEvents btnAddColumn As Button
    Friend WithEvents tnRemoveColumn As Button
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents chkShowEnrolmentInfo As CheckBox
    Friend WithEvents Panel1 As Panel
    Friend WithEvents chkPoint4 As CheckBox
    Friend WithEvents chkPoint3 As CheckBox
    Friend WithEvents ChkPoint1 As CheckBox
    Friend WithEvents Label4 As Label
    Friend WithEvents chkPoint2 As CheckBox
    Friend WithEvents ImgInformation As PictureBox
    Friend WithEvents LblSummariseData As Label
    Friend WithEvents LlbSummariseInfo As Label
    Friend WithEvents btnSummarise As Button
    Friend WithEvents chkPointLatest As CheckBox
    Friend WithEvents lblEngMat As Label
    Friend WithEvents cboEngMat As ComboBox
    Friend WithEvents chkPoint8 As CheckBox
    Friend WithEvents chkPoint7 As CheckBox
    Friend WithEvents chkPoint6 As CheckBox
    Friend WithEvents chkPoint5 As CheckBox
    Friend WithEvents Label5 As Label
    Friend WithEvents chkShowDfEInfo As CheckBox
    Friend WithEvents lblSystemSetting_PointsInfo As Label
    Friend WithEvents chkPoint12 As CheckBox
    Friend WithEvents chkPoint11 As CheckBox
    Friend WithEvents chkPoint10 As CheckBox
    Friend WithEvents chkPoint9 As CheckBox
    Friend WithEvents cboStartPointsOptions As ComboBox
    Friend WithEvents Label6 As Label
    Friend WithEvents ToolTipSummarise As ToolTip
End Class
End Namespace
