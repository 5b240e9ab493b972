<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Est_Act_VAAnalysis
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Est_Act_VAAnalysis))
        Me.btnPopulateGrid = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cboAcademicYearID = New System.Windows.Forms.ComboBox()
        Me.chkShowEstGrades = New System.Windows.Forms.CheckBox()
        Me.cboRemoveColumn = New System.Windows.Forms.ComboBox()
        Me.cboAddColumn = New System.Windows.Forms.ComboBox()
        Me.btnAddColumn = New System.Windows.Forms.Button()
        Me.tnRemoveColumn = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.btnExport = New System.Windows.Forms.Button()
        Me.lblTargetGrade1 = New System.Windows.Forms.Label()
        Me.cboTargetGrade1 = New System.Windows.Forms.ComboBox()
        Me.lblTargetGrade2 = New System.Windows.Forms.Label()
        Me.cboTargetGrade2 = New System.Windows.Forms.ComboBox()
        Me.chkShowInflatedEstGrades = New System.Windows.Forms.CheckBox()
        Me.chkShowEnrolmentGradePoints = New System.Windows.Forms.CheckBox()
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
        Me.chkShowDfEVA = New System.Windows.Forms.CheckBox()
        Me.chkAcYrGradesPoints = New System.Windows.Forms.CheckBox()
        Me.chkRecent = New System.Windows.Forms.CheckBox()
        Me.btnRulesL3VA = New System.Windows.Forms.Button()
        Me.btnRulesCA = New System.Windows.Forms.Button()
        Me.ImgRulesInformation = New System.Windows.Forms.PictureBox()
        Me.infoExport = New System.Windows.Forms.PictureBox()
        Me.chkSummariseSelectedYearOnly = New System.Windows.Forms.CheckBox()
        Me.ImgSummaryInfo = New System.Windows.Forms.PictureBox()
        Me.ExtendedDataGridView1 = New OneGrade.ExtendedDataGridView()
        Me.ToolTipSummarise = New System.Windows.Forms.ToolTip(Me.components)
        Me.Panel1.SuspendLayout()
        CType(Me.ImgInformation, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImgRulesInformation, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.infoExport, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImgSummaryInfo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnPopulateGrid
        '
        Me.btnPopulateGrid.BackColor = System.Drawing.Color.SteelBlue
        Me.btnPopulateGrid.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnPopulateGrid.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnPopulateGrid.Location = New System.Drawing.Point(686, 39)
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
        Me.Label3.Location = New System.Drawing.Point(3, 46)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(79, 13)
        Me.Label3.TabIndex = 29
        Me.Label3.Text = "Academic Year"
        '
        'cboAcademicYearID
        '
        Me.cboAcademicYearID.FormattingEnabled = True
        Me.cboAcademicYearID.Location = New System.Drawing.Point(90, 43)
        Me.cboAcademicYearID.Name = "cboAcademicYearID"
        Me.cboAcademicYearID.Size = New System.Drawing.Size(56, 21)
        Me.cboAcademicYearID.TabIndex = 1
        '
        'chkShowEstGrades
        '
        Me.chkShowEstGrades.AutoSize = True
        Me.chkShowEstGrades.Location = New System.Drawing.Point(158, 34)
        Me.chkShowEstGrades.Name = "chkShowEstGrades"
        Me.chkShowEstGrades.Size = New System.Drawing.Size(139, 17)
        Me.chkShowEstGrades.TabIndex = 2
        Me.chkShowEstGrades.Text = "Show Estimated Grades"
        Me.chkShowEstGrades.UseVisualStyleBackColor = True
        '
        'cboRemoveColumn
        '
        Me.cboRemoveColumn.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cboRemoveColumn.DropDownWidth = 175
        Me.cboRemoveColumn.FormattingEnabled = True
        Me.cboRemoveColumn.Location = New System.Drawing.Point(106, 231)
        Me.cboRemoveColumn.Name = "cboRemoveColumn"
        Me.cboRemoveColumn.Size = New System.Drawing.Size(121, 21)
        Me.cboRemoveColumn.TabIndex = 26
        '
        'cboAddColumn
        '
        Me.cboAddColumn.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cboAddColumn.DropDownWidth = 175
        Me.cboAddColumn.FormattingEnabled = True
        Me.cboAddColumn.Location = New System.Drawing.Point(106, 199)
        Me.cboAddColumn.Name = "cboAddColumn"
        Me.cboAddColumn.Size = New System.Drawing.Size(121, 21)
        Me.cboAddColumn.TabIndex = 25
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
        Me.btnAddColumn.TabIndex = 27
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
        Me.tnRemoveColumn.TabIndex = 28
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
        'btnExport
        '
        Me.btnExport.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnExport.BackColor = System.Drawing.Color.SteelBlue
        Me.btnExport.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnExport.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnExport.Location = New System.Drawing.Point(1186, 210)
        Me.btnExport.Margin = New System.Windows.Forms.Padding(2)
        Me.btnExport.Name = "btnExport"
        Me.btnExport.Size = New System.Drawing.Size(67, 29)
        Me.btnExport.TabIndex = 53
        Me.btnExport.Text = "Export"
        Me.btnExport.UseVisualStyleBackColor = False
        '
        'lblTargetGrade1
        '
        Me.lblTargetGrade1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblTargetGrade1.AutoSize = True
        Me.lblTargetGrade1.Location = New System.Drawing.Point(978, 202)
        Me.lblTargetGrade1.Name = "lblTargetGrade1"
        Me.lblTargetGrade1.Size = New System.Drawing.Size(82, 13)
        Me.lblTargetGrade1.TabIndex = 38
        Me.lblTargetGrade1.Text = "Target Grade 1:"
        '
        'cboTargetGrade1
        '
        Me.cboTargetGrade1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboTargetGrade1.DropDownWidth = 175
        Me.cboTargetGrade1.FormattingEnabled = True
        Me.cboTargetGrade1.Location = New System.Drawing.Point(1060, 199)
        Me.cboTargetGrade1.Name = "cboTargetGrade1"
        Me.cboTargetGrade1.Size = New System.Drawing.Size(121, 21)
        Me.cboTargetGrade1.TabIndex = 50
        '
        'lblTargetGrade2
        '
        Me.lblTargetGrade2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblTargetGrade2.AutoSize = True
        Me.lblTargetGrade2.Location = New System.Drawing.Point(978, 234)
        Me.lblTargetGrade2.Name = "lblTargetGrade2"
        Me.lblTargetGrade2.Size = New System.Drawing.Size(82, 13)
        Me.lblTargetGrade2.TabIndex = 40
        Me.lblTargetGrade2.Text = "Target Grade 2:"
        '
        'cboTargetGrade2
        '
        Me.cboTargetGrade2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboTargetGrade2.DropDownWidth = 175
        Me.cboTargetGrade2.FormattingEnabled = True
        Me.cboTargetGrade2.Location = New System.Drawing.Point(1060, 231)
        Me.cboTargetGrade2.Name = "cboTargetGrade2"
        Me.cboTargetGrade2.Size = New System.Drawing.Size(121, 21)
        Me.cboTargetGrade2.TabIndex = 51
        '
        'chkShowInflatedEstGrades
        '
        Me.chkShowInflatedEstGrades.AutoSize = True
        Me.chkShowInflatedEstGrades.Location = New System.Drawing.Point(158, 55)
        Me.chkShowInflatedEstGrades.Name = "chkShowInflatedEstGrades"
        Me.chkShowInflatedEstGrades.Size = New System.Drawing.Size(177, 17)
        Me.chkShowInflatedEstGrades.TabIndex = 3
        Me.chkShowInflatedEstGrades.Text = "Show Inflated Estimated Grades"
        Me.chkShowInflatedEstGrades.UseVisualStyleBackColor = True
        '
        'chkShowEnrolmentGradePoints
        '
        Me.chkShowEnrolmentGradePoints.AutoSize = True
        Me.chkShowEnrolmentGradePoints.Location = New System.Drawing.Point(340, 34)
        Me.chkShowEnrolmentGradePoints.Name = "chkShowEnrolmentGradePoints"
        Me.chkShowEnrolmentGradePoints.Size = New System.Drawing.Size(165, 17)
        Me.chkShowEnrolmentGradePoints.TabIndex = 4
        Me.chkShowEnrolmentGradePoints.Text = "Show Final Grade, Points, VA"
        Me.chkShowEnrolmentGradePoints.UseVisualStyleBackColor = True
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
        Me.Panel1.Location = New System.Drawing.Point(779, 31)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(490, 44)
        Me.Panel1.TabIndex = 9
        '
        'chkPoint12
        '
        Me.chkPoint12.AutoSize = True
        Me.chkPoint12.Location = New System.Drawing.Point(371, 26)
        Me.chkPoint12.Name = "chkPoint12"
        Me.chkPoint12.Size = New System.Drawing.Size(62, 17)
        Me.chkPoint12.TabIndex = 22
        Me.chkPoint12.Text = "Point12"
        Me.chkPoint12.UseVisualStyleBackColor = True
        '
        'chkPoint11
        '
        Me.chkPoint11.AutoSize = True
        Me.chkPoint11.Location = New System.Drawing.Point(371, 8)
        Me.chkPoint11.Name = "chkPoint11"
        Me.chkPoint11.Size = New System.Drawing.Size(62, 17)
        Me.chkPoint11.TabIndex = 21
        Me.chkPoint11.Text = "Point11"
        Me.chkPoint11.UseVisualStyleBackColor = True
        '
        'chkPoint10
        '
        Me.chkPoint10.AutoSize = True
        Me.chkPoint10.Location = New System.Drawing.Point(312, 26)
        Me.chkPoint10.Name = "chkPoint10"
        Me.chkPoint10.Size = New System.Drawing.Size(62, 17)
        Me.chkPoint10.TabIndex = 20
        Me.chkPoint10.Text = "Point10"
        Me.chkPoint10.UseVisualStyleBackColor = True
        '
        'chkPoint9
        '
        Me.chkPoint9.AutoSize = True
        Me.chkPoint9.Location = New System.Drawing.Point(312, 8)
        Me.chkPoint9.Name = "chkPoint9"
        Me.chkPoint9.Size = New System.Drawing.Size(56, 17)
        Me.chkPoint9.TabIndex = 19
        Me.chkPoint9.Text = "Point9"
        Me.chkPoint9.UseVisualStyleBackColor = True
        '
        'chkPoint8
        '
        Me.chkPoint8.AutoSize = True
        Me.chkPoint8.Location = New System.Drawing.Point(250, 26)
        Me.chkPoint8.Name = "chkPoint8"
        Me.chkPoint8.Size = New System.Drawing.Size(56, 17)
        Me.chkPoint8.TabIndex = 18
        Me.chkPoint8.Text = "Point8"
        Me.chkPoint8.UseVisualStyleBackColor = True
        '
        'chkPoint7
        '
        Me.chkPoint7.AutoSize = True
        Me.chkPoint7.Location = New System.Drawing.Point(250, 8)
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
        Me.chkPoint5.Location = New System.Drawing.Point(191, 8)
        Me.chkPoint5.Name = "chkPoint5"
        Me.chkPoint5.Size = New System.Drawing.Size(56, 17)
        Me.chkPoint5.TabIndex = 15
        Me.chkPoint5.Text = "Point5"
        Me.chkPoint5.UseVisualStyleBackColor = True
        '
        'chkPointLatest
        '
        Me.chkPointLatest.AutoSize = True
        Me.chkPointLatest.Location = New System.Drawing.Point(439, 14)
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
        Me.LblSummariseData.Location = New System.Drawing.Point(978, 14)
        Me.LblSummariseData.Name = "LblSummariseData"
        Me.LblSummariseData.Size = New System.Drawing.Size(113, 13)
        Me.LblSummariseData.TabIndex = 46
        Me.LblSummariseData.Text = "Date Last Summarised"
        '
        'LlbSummariseInfo
        '
        Me.LlbSummariseInfo.AutoSize = True
        Me.LlbSummariseInfo.Location = New System.Drawing.Point(3, 14)
        Me.LlbSummariseInfo.Name = "LlbSummariseInfo"
        Me.LlbSummariseInfo.Size = New System.Drawing.Size(675, 13)
        Me.LlbSummariseInfo.TabIndex = 45
        Me.LlbSummariseInfo.Text = "This screen uses summarised data.  If any data has been imported or mapped since " & _
    "the last summarisation please press the Summarise button:"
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
        Me.btnSummarise.TabIndex = 0
        Me.btnSummarise.Text = "Summarise"
        Me.btnSummarise.UseVisualStyleBackColor = False
        '
        'chkShowDfEVA
        '
        Me.chkShowDfEVA.AutoSize = True
        Me.chkShowDfEVA.Location = New System.Drawing.Point(340, 55)
        Me.chkShowDfEVA.Name = "chkShowDfEVA"
        Me.chkShowDfEVA.Size = New System.Drawing.Size(169, 17)
        Me.chkShowDfEVA.TabIndex = 5
        Me.chkShowDfEVA.Text = "Show DfE Value Added (Final)"
        Me.chkShowDfEVA.UseVisualStyleBackColor = True
        '
        'chkAcYrGradesPoints
        '
        Me.chkAcYrGradesPoints.AutoSize = True
        Me.chkAcYrGradesPoints.Location = New System.Drawing.Point(513, 34)
        Me.chkAcYrGradesPoints.Name = "chkAcYrGradesPoints"
        Me.chkAcYrGradesPoints.Size = New System.Drawing.Size(150, 17)
        Me.chkAcYrGradesPoints.TabIndex = 6
        Me.chkAcYrGradesPoints.Text = "Show AcYr Points/Grades"
        Me.chkAcYrGradesPoints.UseVisualStyleBackColor = True
        '
        'chkRecent
        '
        Me.chkRecent.AutoSize = True
        Me.chkRecent.Location = New System.Drawing.Point(513, 55)
        Me.chkRecent.Name = "chkRecent"
        Me.chkRecent.Size = New System.Drawing.Size(174, 17)
        Me.chkRecent.TabIndex = 7
        Me.chkRecent.Text = "Show Most Recent Pts/Grades"
        Me.chkRecent.UseVisualStyleBackColor = True
        '
        'btnRulesL3VA
        '
        Me.btnRulesL3VA.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnRulesL3VA.BackColor = System.Drawing.Color.SteelBlue
        Me.btnRulesL3VA.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnRulesL3VA.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnRulesL3VA.Location = New System.Drawing.Point(371, 218)
        Me.btnRulesL3VA.Margin = New System.Windows.Forms.Padding(2)
        Me.btnRulesL3VA.Name = "btnRulesL3VA"
        Me.btnRulesL3VA.Size = New System.Drawing.Size(76, 29)
        Me.btnRulesL3VA.TabIndex = 47
        Me.btnRulesL3VA.Text = "L3VA Rules"
        Me.btnRulesL3VA.UseVisualStyleBackColor = False
        '
        'btnRulesCA
        '
        Me.btnRulesCA.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnRulesCA.BackColor = System.Drawing.Color.SteelBlue
        Me.btnRulesCA.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnRulesCA.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnRulesCA.Location = New System.Drawing.Point(451, 218)
        Me.btnRulesCA.Margin = New System.Windows.Forms.Padding(2)
        Me.btnRulesCA.Name = "btnRulesCA"
        Me.btnRulesCA.Size = New System.Drawing.Size(76, 29)
        Me.btnRulesCA.TabIndex = 48
        Me.btnRulesCA.Text = "CA Rules"
        Me.btnRulesCA.UseVisualStyleBackColor = False
        '
        'ImgRulesInformation
        '
        Me.ImgRulesInformation.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ImgRulesInformation.BackColor = System.Drawing.Color.Transparent
        Me.ImgRulesInformation.Image = CType(resources.GetObject("ImgRulesInformation.Image"), System.Drawing.Image)
        Me.ImgRulesInformation.InitialImage = CType(resources.GetObject("ImgRulesInformation.InitialImage"), System.Drawing.Image)
        Me.ImgRulesInformation.Location = New System.Drawing.Point(532, 222)
        Me.ImgRulesInformation.Name = "ImgRulesInformation"
        Me.ImgRulesInformation.Size = New System.Drawing.Size(21, 21)
        Me.ImgRulesInformation.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.ImgRulesInformation.TabIndex = 49
        Me.ImgRulesInformation.TabStop = False
        '
        'infoExport
        '
        Me.infoExport.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.infoExport.BackColor = System.Drawing.Color.Transparent
        Me.infoExport.Image = CType(resources.GetObject("infoExport.Image"), System.Drawing.Image)
        Me.infoExport.InitialImage = CType(resources.GetObject("infoExport.InitialImage"), System.Drawing.Image)
        Me.infoExport.Location = New System.Drawing.Point(1253, 214)
        Me.infoExport.Name = "infoExport"
        Me.infoExport.Size = New System.Drawing.Size(21, 21)
        Me.infoExport.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.infoExport.TabIndex = 50
        Me.infoExport.TabStop = False
        '
        'chkSummariseSelectedYearOnly
        '
        Me.chkSummariseSelectedYearOnly.AutoSize = True
        Me.chkSummariseSelectedYearOnly.Checked = True
        Me.chkSummariseSelectedYearOnly.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkSummariseSelectedYearOnly.Location = New System.Drawing.Point(779, 13)
        Me.chkSummariseSelectedYearOnly.Name = "chkSummariseSelectedYearOnly"
        Me.chkSummariseSelectedYearOnly.Size = New System.Drawing.Size(171, 17)
        Me.chkSummariseSelectedYearOnly.TabIndex = 1
        Me.chkSummariseSelectedYearOnly.Text = "Summarise Selected Year Only"
        Me.chkSummariseSelectedYearOnly.UseVisualStyleBackColor = True
        '
        'ImgSummaryInfo
        '
        Me.ImgSummaryInfo.BackColor = System.Drawing.Color.Transparent
        Me.ImgSummaryInfo.Image = CType(resources.GetObject("ImgSummaryInfo.Image"), System.Drawing.Image)
        Me.ImgSummaryInfo.InitialImage = CType(resources.GetObject("ImgSummaryInfo.InitialImage"), System.Drawing.Image)
        Me.ImgSummaryInfo.Location = New System.Drawing.Point(943, 9)
        Me.ImgSummaryInfo.Name = "ImgSummaryInfo"
        Me.ImgSummaryInfo.Size = New System.Drawing.Size(21, 21)
        Me.ImgSummaryInfo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.ImgSummaryInfo.TabIndex = 54
        Me.ImgSummaryInfo.TabStop = False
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
        Me.ExtendedDataGridView1.Size = New System.Drawing.Size(1274, 111)
        Me.ExtendedDataGridView1.TabIndex = 24
        Me.ExtendedDataGridView1.WhereClause = ""
        '
        'ToolTipSummarise
        '
        Me.ToolTipSummarise.IsBalloon = True
        Me.ToolTipSummarise.UseFading = False
        '
        'Est_Act_VAAnalysis
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1274, 261)
        Me.Controls.Add(Me.ImgSummaryInfo)
        Me.Controls.Add(Me.chkSummariseSelectedYearOnly)
        Me.Controls.Add(Me.infoExport)
        Me.Controls.Add(Me.ImgRulesInformation)
        Me.Controls.Add(Me.btnRulesCA)
        Me.Controls.Add(Me.btnRulesL3VA)
        Me.Controls.Add(Me.chkRecent)
        Me.Controls.Add(Me.chkAcYrGradesPoints)
        Me.Controls.Add(Me.chkShowDfEVA)
        Me.Controls.Add(Me.LblSummariseData)
        Me.Controls.Add(Me.LlbSummariseInfo)
        Me.Controls.Add(Me.btnSummarise)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.chkShowEnrolmentGradePoints)
        Me.Controls.Add(Me.chkShowInflatedEstGrades)
        Me.Controls.Add(Me.lblTargetGrade2)
        Me.Controls.Add(Me.cboTargetGrade2)
        Me.Controls.Add(Me.lblTargetGrade1)
        Me.Controls.Add(Me.cboTargetGrade1)
        Me.Controls.Add(Me.btnExport)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.tnRemoveColumn)
        Me.Controls.Add(Me.btnAddColumn)
        Me.Controls.Add(Me.cboRemoveColumn)
        Me.Controls.Add(Me.cboAddColumn)
        Me.Controls.Add(Me.chkShowEstGrades)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.cboAcademicYearID)
        Me.Controls.Add(Me.btnPopulateGrid)
        Me.Controls.Add(Me.ExtendedDataGridView1)
        Me.Name = "Est_Act_VAAnalysis"
        Me.Padding = New System.Windows.Forms.Padding(0, 80, 0, 70)
        Me.Text = "Estimated, Actual Grades and Value Added"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.ImgInformation, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImgRulesInformation, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.infoExport, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImgSummaryInfo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents ExtendedDataGridView1 As OneGrade.ExtendedDataGridView
    Friend WithEvents btnPopulateGrid As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cboAcademicYearID As System.Windows.Forms.ComboBox
    Friend WithEvents chkShowEstGrades As System.Windows.Forms.CheckBox
    Friend WithEvents cboRemoveColumn As System.Windows.Forms.ComboBox
    Friend WithEvents cboAddColumn As System.Windows.Forms.ComboBox
    Friend WithEvents btnAddColumn As System.Windows.Forms.Button
    Friend WithEvents tnRemoveColumn As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btnExport As System.Windows.Forms.Button
    Friend WithEvents lblTargetGrade1 As System.Windows.Forms.Label
    Friend WithEvents cboTargetGrade1 As System.Windows.Forms.ComboBox
    Friend WithEvents lblTargetGrade2 As System.Windows.Forms.Label
    Friend WithEvents cboTargetGrade2 As System.Windows.Forms.ComboBox
    Friend WithEvents chkShowInflatedEstGrades As System.Windows.Forms.CheckBox
    Friend WithEvents chkShowEnrolmentGradePoints As System.Windows.Forms.CheckBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents chkPoint4 As System.Windows.Forms.CheckBox
    Friend WithEvents chkPoint3 As System.Windows.Forms.CheckBox
    Friend WithEvents ChkPoint1 As System.Windows.Forms.CheckBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents chkPoint2 As System.Windows.Forms.CheckBox
    Friend WithEvents ImgInformation As System.Windows.Forms.PictureBox
    Friend WithEvents LblSummariseData As System.Windows.Forms.Label
    Friend WithEvents LlbSummariseInfo As System.Windows.Forms.Label
    Friend WithEvents btnSummarise As System.Windows.Forms.Button
    Friend WithEvents chkShowDfEVA As System.Windows.Forms.CheckBox
    Friend WithEvents chkAcYrGradesPoints As System.Windows.Forms.CheckBox
    Friend WithEvents chkRecent As System.Windows.Forms.CheckBox
    Friend WithEvents btnRulesL3VA As System.Windows.Forms.Button
    Friend WithEvents btnRulesCA As System.Windows.Forms.Button
    Friend WithEvents ImgRulesInformation As System.Windows.Forms.PictureBox
    Friend WithEvents chkPointLatest As System.Windows.Forms.CheckBox
    Friend WithEvents infoExport As System.Windows.Forms.PictureBox
    Friend WithEvents chkPoint8 As System.Windows.Forms.CheckBox
    Friend WithEvents chkPoint7 As System.Windows.Forms.CheckBox
    Friend WithEvents chkPoint6 As System.Windows.Forms.CheckBox
    Friend WithEvents chkPoint5 As System.Windows.Forms.CheckBox
    Friend WithEvents chkSummariseSelectedYearOnly As System.Windows.Forms.CheckBox
    Friend WithEvents chkPoint12 As System.Windows.Forms.CheckBox
    Friend WithEvents chkPoint11 As System.Windows.Forms.CheckBox
    Friend WithEvents chkPoint10 As System.Windows.Forms.CheckBox
    Friend WithEvents chkPoint9 As System.Windows.Forms.CheckBox
    Friend WithEvents ImgSummaryInfo As System.Windows.Forms.PictureBox
    Friend WithEvents ToolTipSummarise As System.Windows.Forms.ToolTip
End Class
