Partial Class CombinedImportData
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CombinedImportData))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.dgTooltip = New System.Windows.Forms.ToolTip(Me.components)
        Me.pnlStep1 = New System.Windows.Forms.Panel()
        Me.gb_FolderSettings = New System.Windows.Forms.GroupBox()
        Me.txtFolderLocation = New System.Windows.Forms.TextBox()
        Me.btnSelectFolderLocation = New System.Windows.Forms.Button()
        Me.lblImportSpecs = New System.Windows.Forms.LinkLabel()
        Me.lblEMLicenceInfo = New System.Windows.Forms.Label()
        Me.lblVALicenceInfo = New System.Windows.Forms.Label()
        Me.lblDLLicenceInfo = New System.Windows.Forms.Label()
        Me.lblWeekNo = New System.Windows.Forms.Label()
        Me.txtImportDateWeekNo = New System.Windows.Forms.TextBox()
        Me.txtImportDateAcYr = New System.Windows.Forms.TextBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.LblSummariseDataEM = New System.Windows.Forms.Label()
        Me.btnSummariseEM = New System.Windows.Forms.Button()
        Me.LblSummariseData = New System.Windows.Forms.Label()
        Me.btnSummarise = New System.Windows.Forms.Button()
        Me.grpSchedule = New System.Windows.Forms.GroupBox()
        Me.ChkEnabled = New System.Windows.Forms.CheckBox()
        Me.lblSaveInformation = New System.Windows.Forms.Label()
        Me.btnSaveSchedule = New System.Windows.Forms.Button()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.txtStartTime = New System.Windows.Forms.DateTimePicker()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.txtEndDate = New System.Windows.Forms.DateTimePicker()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txtStartDate = New System.Windows.Forms.DateTimePicker()
        Me.chkSunday = New System.Windows.Forms.CheckBox()
        Me.chkThursday = New System.Windows.Forms.CheckBox()
        Me.chkFriday = New System.Windows.Forms.CheckBox()
        Me.chkTuesday = New System.Windows.Forms.CheckBox()
        Me.chkSaturday = New System.Windows.Forms.CheckBox()
        Me.chkWednesday = New System.Windows.Forms.CheckBox()
        Me.chkMonday = New System.Windows.Forms.CheckBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.btnDetails = New System.Windows.Forms.Button()
        Me.lblImportDetails = New System.Windows.Forms.Label()
        Me.lblLocaleInformation = New System.Windows.Forms.Label()
        Me.btnSystemSettings = New System.Windows.Forms.Button()
        Me.lblSystemSettingInfo = New System.Windows.Forms.Label()
        Me.ImgInformation = New System.Windows.Forms.PictureBox()
        Me.lblL3VAInfo = New System.Windows.Forms.Label()
        Me.gb_XLSSettings = New System.Windows.Forms.GroupBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cboAcademicYearID = New System.Windows.Forms.ComboBox()
        Me.txtXLSFilePathplusFile = New System.Windows.Forms.TextBox()
        Me.btnSelectXLSFile = New System.Windows.Forms.Button()
        Me.btnSaveSettings = New System.Windows.Forms.Button()
        Me.gbCSV_Settings = New System.Windows.Forms.GroupBox()
        Me.lblAcYrIDcsv = New System.Windows.Forms.Label()
        Me.cboAcademicYearIDcsv = New System.Windows.Forms.ComboBox()
        Me.txtFilePathplusFile = New System.Windows.Forms.TextBox()
        Me.btnSelectFile = New System.Windows.Forms.Button()
        Me.gbDataSource = New System.Windows.Forms.GroupBox()
        Me.rbFolder = New System.Windows.Forms.RadioButton()
        Me.rbXLS = New System.Windows.Forms.RadioButton()
        Me.rbCSV = New System.Windows.Forms.RadioButton()
        Me.rbSQLServer = New System.Windows.Forms.RadioButton()
        Me.gbImport = New System.Windows.Forms.GroupBox()
        Me.rbStudentImage = New System.Windows.Forms.RadioButton()
        Me.rbStudentAttendanceByCourse = New System.Windows.Forms.RadioButton()
        Me.rbStudentAttendanceByRegister = New System.Windows.Forms.RadioButton()
        Me.rbDeltaStudentInformationFlags = New System.Windows.Forms.RadioButton()
        Me.rbDeltaStudentInterventions = New System.Windows.Forms.RadioButton()
        Me.rbDeltaEnrolmentInformation = New System.Windows.Forms.RadioButton()
        Me.rbDeltaStudentValues = New System.Windows.Forms.RadioButton()
        Me.rbStudentUser = New System.Windows.Forms.RadioButton()
        Me.rbStaffTeachingGroup = New System.Windows.Forms.RadioButton()
        Me.rbStaffUser = New System.Windows.Forms.RadioButton()
        Me.rbCourse = New System.Windows.Forms.RadioButton()
        Me.rbQOE = New System.Windows.Forms.RadioButton()
        Me.rbEnrolment = New System.Windows.Forms.RadioButton()
        Me.rbStudent = New System.Windows.Forms.RadioButton()
        Me.gb_SQLSettings = New System.Windows.Forms.GroupBox()
        Me.lblTimeout = New System.Windows.Forms.Label()
        Me.txttimeout = New System.Windows.Forms.TextBox()
        Me.txtDataSource = New System.Windows.Forms.TextBox()
        Me.btnChooseDataSource = New System.Windows.Forms.Button()
        Me.lblDataSource = New System.Windows.Forms.Label()
        Me.lblPassword = New System.Windows.Forms.Label()
        Me.lblUserName = New System.Windows.Forms.Label()
        Me.txtPassword = New System.Windows.Forms.TextBox()
        Me.txtUserName = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.chkWinAuth = New System.Windows.Forms.CheckBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtDatabase = New System.Windows.Forms.TextBox()
        Me.txtServer = New System.Windows.Forms.TextBox()
        Me.pnlStep2 = New System.Windows.Forms.Panel()
        Me.btnNextAfterMultiCourse = New System.Windows.Forms.Button()
        Me.btnNext = New System.Windows.Forms.Button()
        Me.lblEnrolmentImportMessage = New System.Windows.Forms.Label()
        Me.lblProgressBar = New System.Windows.Forms.Label()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.lblRowCount = New System.Windows.Forms.Label()
        Me.btnReturntoStep1 = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.btnContinueImport = New System.Windows.Forms.Button()
        Me.lblImportInformation = New System.Windows.Forms.Label()
        Me.btnImportData = New System.Windows.Forms.Button()
        Me.ToolTipSummarise = New System.Windows.Forms.ToolTip(Me.components)
        Me.pnlStep1.SuspendLayout()
        Me.gb_FolderSettings.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.grpSchedule.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.ImgInformation, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gb_XLSSettings.SuspendLayout()
        Me.gbCSV_Settings.SuspendLayout()
        Me.gbDataSource.SuspendLayout()
        Me.gbImport.SuspendLayout()
        Me.gb_SQLSettings.SuspendLayout()
        Me.pnlStep2.SuspendLayout()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.SteelBlue
        Me.Label1.Location = New System.Drawing.Point(9, 7)
        Me.Label1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(266, 16)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Step 1: Select Data Import and Data Source"
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(61, 4)
        '
        'pnlStep1
        '
        Me.pnlStep1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlStep1.Controls.Add(Me.gb_FolderSettings)
        Me.pnlStep1.Controls.Add(Me.lblImportSpecs)
        Me.pnlStep1.Controls.Add(Me.lblEMLicenceInfo)
        Me.pnlStep1.Controls.Add(Me.lblVALicenceInfo)
        Me.pnlStep1.Controls.Add(Me.lblDLLicenceInfo)
        Me.pnlStep1.Controls.Add(Me.lblWeekNo)
        Me.pnlStep1.Controls.Add(Me.txtImportDateWeekNo)
        Me.pnlStep1.Controls.Add(Me.txtImportDateAcYr)
        Me.pnlStep1.Controls.Add(Me.GroupBox2)
        Me.pnlStep1.Controls.Add(Me.grpSchedule)
        Me.pnlStep1.Controls.Add(Me.GroupBox1)
        Me.pnlStep1.Controls.Add(Me.lblLocaleInformation)
        Me.pnlStep1.Controls.Add(Me.btnSystemSettings)
        Me.pnlStep1.Controls.Add(Me.lblSystemSettingInfo)
        Me.pnlStep1.Controls.Add(Me.ImgInformation)
        Me.pnlStep1.Controls.Add(Me.lblL3VAInfo)
        Me.pnlStep1.Controls.Add(Me.gb_XLSSettings)
        Me.pnlStep1.Controls.Add(Me.btnSaveSettings)
        Me.pnlStep1.Controls.Add(Me.gbCSV_Settings)
        Me.pnlStep1.Controls.Add(Me.gbDataSource)
        Me.pnlStep1.Controls.Add(Me.gbImport)
        Me.pnlStep1.Controls.Add(Me.gb_SQLSettings)
        Me.pnlStep1.Location = New System.Drawing.Point(3, 4)
        Me.pnlStep1.Name = "pnlStep1"
        Me.pnlStep1.Size = New System.Drawing.Size(1273, 312)
        Me.pnlStep1.TabIndex = 26
        '
        'gb_FolderSettings
        '
        Me.gb_FolderSettings.Controls.Add(Me.txtFolderLocation)
        Me.gb_FolderSettings.Controls.Add(Me.btnSelectFolderLocation)
        Me.gb_FolderSettings.Location = New System.Drawing.Point(343, 21)
        Me.gb_FolderSettings.Margin = New System.Windows.Forms.Padding(0)
        Me.gb_FolderSettings.Name = "gb_FolderSettings"
        Me.gb_FolderSettings.Padding = New System.Windows.Forms.Padding(0)
        Me.gb_FolderSettings.Size = New System.Drawing.Size(443, 55)
        Me.gb_FolderSettings.TabIndex = 33
        Me.gb_FolderSettings.TabStop = False
        Me.gb_FolderSettings.Visible = False
        '
        'txtFolderLocation
        '
        Me.txtFolderLocation.Location = New System.Drawing.Point(12, 17)
        Me.txtFolderLocation.Margin = New System.Windows.Forms.Padding(2)
        Me.txtFolderLocation.Name = "txtFolderLocation"
        Me.txtFolderLocation.Size = New System.Drawing.Size(326, 20)
        Me.txtFolderLocation.TabIndex = 9
        '
        'btnSelectFolderLocation
        '
        Me.btnSelectFolderLocation.BackColor = System.Drawing.Color.SteelBlue
        Me.btnSelectFolderLocation.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSelectFolderLocation.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnSelectFolderLocation.Location = New System.Drawing.Point(342, 11)
        Me.btnSelectFolderLocation.Margin = New System.Windows.Forms.Padding(2)
        Me.btnSelectFolderLocation.Name = "btnSelectFolderLocation"
        Me.btnSelectFolderLocation.Size = New System.Drawing.Size(92, 29)
        Me.btnSelectFolderLocation.TabIndex = 10
        Me.btnSelectFolderLocation.Text = "Select Folder"
        Me.btnSelectFolderLocation.UseVisualStyleBackColor = False
        '
        'lblImportSpecs
        '
        Me.lblImportSpecs.AutoSize = True
        Me.lblImportSpecs.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblImportSpecs.Location = New System.Drawing.Point(307, 5)
        Me.lblImportSpecs.Name = "lblImportSpecs"
        Me.lblImportSpecs.Size = New System.Drawing.Size(196, 15)
        Me.lblImportSpecs.TabIndex = 71
        Me.lblImportSpecs.TabStop = True
        Me.lblImportSpecs.Text = "Import and Scheduling Information"
        '
        'lblEMLicenceInfo
        '
        Me.lblEMLicenceInfo.AutoSize = True
        Me.lblEMLicenceInfo.Location = New System.Drawing.Point(193, 228)
        Me.lblEMLicenceInfo.Name = "lblEMLicenceInfo"
        Me.lblEMLicenceInfo.Size = New System.Drawing.Size(87, 13)
        Me.lblEMLicenceInfo.TabIndex = 62
        Me.lblEMLicenceInfo.Text = "(No EM Licence)"
        '
        'lblVALicenceInfo
        '
        Me.lblVALicenceInfo.AutoSize = True
        Me.lblVALicenceInfo.Location = New System.Drawing.Point(193, 214)
        Me.lblVALicenceInfo.Name = "lblVALicenceInfo"
        Me.lblVALicenceInfo.Size = New System.Drawing.Size(85, 13)
        Me.lblVALicenceInfo.TabIndex = 61
        Me.lblVALicenceInfo.Text = "(No VA Licence)"
        '
        'lblDLLicenceInfo
        '
        Me.lblDLLicenceInfo.AutoSize = True
        Me.lblDLLicenceInfo.Location = New System.Drawing.Point(193, 242)
        Me.lblDLLicenceInfo.Name = "lblDLLicenceInfo"
        Me.lblDLLicenceInfo.Size = New System.Drawing.Size(96, 13)
        Me.lblDLLicenceInfo.TabIndex = 60
        Me.lblDLLicenceInfo.Text = "(No Delta Licence)"
        '
        'lblWeekNo
        '
        Me.lblWeekNo.AutoSize = True
        Me.lblWeekNo.Location = New System.Drawing.Point(250, 167)
        Me.lblWeekNo.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblWeekNo.Name = "lblWeekNo"
        Me.lblWeekNo.Size = New System.Drawing.Size(61, 13)
        Me.lblWeekNo.TabIndex = 59
        Me.lblWeekNo.Text = "Week Num"
        '
        'txtImportDateWeekNo
        '
        Me.txtImportDateWeekNo.Enabled = False
        Me.txtImportDateWeekNo.Location = New System.Drawing.Point(315, 165)
        Me.txtImportDateWeekNo.Margin = New System.Windows.Forms.Padding(2)
        Me.txtImportDateWeekNo.Name = "txtImportDateWeekNo"
        Me.txtImportDateWeekNo.Size = New System.Drawing.Size(19, 20)
        Me.txtImportDateWeekNo.TabIndex = 58
        '
        'txtImportDateAcYr
        '
        Me.txtImportDateAcYr.Enabled = False
        Me.txtImportDateAcYr.Location = New System.Drawing.Point(196, 164)
        Me.txtImportDateAcYr.Margin = New System.Windows.Forms.Padding(2)
        Me.txtImportDateAcYr.Name = "txtImportDateAcYr"
        Me.txtImportDateAcYr.Size = New System.Drawing.Size(43, 20)
        Me.txtImportDateAcYr.TabIndex = 57
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.LblSummariseDataEM)
        Me.GroupBox2.Controls.Add(Me.btnSummariseEM)
        Me.GroupBox2.Controls.Add(Me.LblSummariseData)
        Me.GroupBox2.Controls.Add(Me.btnSummarise)
        Me.GroupBox2.Location = New System.Drawing.Point(791, 183)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(477, 51)
        Me.GroupBox2.TabIndex = 56
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Summaries"
        '
        'LblSummariseDataEM
        '
        Me.LblSummariseDataEM.AutoSize = True
        Me.LblSummariseDataEM.Font = New System.Drawing.Font("Consolas", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblSummariseDataEM.Location = New System.Drawing.Point(373, 25)
        Me.LblSummariseDataEM.Name = "LblSummariseDataEM"
        Me.LblSummariseDataEM.Size = New System.Drawing.Size(50, 10)
        Me.LblSummariseDataEM.TabIndex = 55
        Me.LblSummariseDataEM.Text = "Date Last"
        '
        'btnSummariseEM
        '
        Me.btnSummariseEM.BackColor = System.Drawing.Color.SteelBlue
        Me.btnSummariseEM.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSummariseEM.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnSummariseEM.Location = New System.Drawing.Point(242, 17)
        Me.btnSummariseEM.Margin = New System.Windows.Forms.Padding(2)
        Me.btnSummariseEM.Name = "btnSummariseEM"
        Me.btnSummariseEM.Size = New System.Drawing.Size(131, 29)
        Me.btnSummariseEM.TabIndex = 54
        Me.btnSummariseEM.Text = "Summarise Eng / Maths"
        Me.btnSummariseEM.UseVisualStyleBackColor = False
        '
        'LblSummariseData
        '
        Me.LblSummariseData.AutoSize = True
        Me.LblSummariseData.Font = New System.Drawing.Font("Consolas", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblSummariseData.Location = New System.Drawing.Point(137, 25)
        Me.LblSummariseData.Name = "LblSummariseData"
        Me.LblSummariseData.Size = New System.Drawing.Size(50, 10)
        Me.LblSummariseData.TabIndex = 53
        Me.LblSummariseData.Text = "Date Last"
        '
        'btnSummarise
        '
        Me.btnSummarise.BackColor = System.Drawing.Color.SteelBlue
        Me.btnSummarise.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSummarise.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnSummarise.Location = New System.Drawing.Point(5, 17)
        Me.btnSummarise.Margin = New System.Windows.Forms.Padding(2)
        Me.btnSummarise.Name = "btnSummarise"
        Me.btnSummarise.Size = New System.Drawing.Size(132, 29)
        Me.btnSummarise.TabIndex = 51
        Me.btnSummarise.Text = "Summarise Value Added"
        Me.btnSummarise.UseVisualStyleBackColor = False
        '
        'grpSchedule
        '
        Me.grpSchedule.Controls.Add(Me.ChkEnabled)
        Me.grpSchedule.Controls.Add(Me.lblSaveInformation)
        Me.grpSchedule.Controls.Add(Me.btnSaveSchedule)
        Me.grpSchedule.Controls.Add(Me.Label9)
        Me.grpSchedule.Controls.Add(Me.txtStartTime)
        Me.grpSchedule.Controls.Add(Me.Label8)
        Me.grpSchedule.Controls.Add(Me.txtEndDate)
        Me.grpSchedule.Controls.Add(Me.Label7)
        Me.grpSchedule.Controls.Add(Me.txtStartDate)
        Me.grpSchedule.Controls.Add(Me.chkSunday)
        Me.grpSchedule.Controls.Add(Me.chkThursday)
        Me.grpSchedule.Controls.Add(Me.chkFriday)
        Me.grpSchedule.Controls.Add(Me.chkTuesday)
        Me.grpSchedule.Controls.Add(Me.chkSaturday)
        Me.grpSchedule.Controls.Add(Me.chkWednesday)
        Me.grpSchedule.Controls.Add(Me.chkMonday)
        Me.grpSchedule.Location = New System.Drawing.Point(791, 21)
        Me.grpSchedule.Name = "grpSchedule"
        Me.grpSchedule.Size = New System.Drawing.Size(477, 90)
        Me.grpSchedule.TabIndex = 54
        Me.grpSchedule.TabStop = False
        Me.grpSchedule.Text = "Schedule"
        '
        'ChkEnabled
        '
        Me.ChkEnabled.AutoSize = True
        Me.ChkEnabled.Location = New System.Drawing.Point(354, 38)
        Me.ChkEnabled.Name = "ChkEnabled"
        Me.ChkEnabled.Size = New System.Drawing.Size(103, 17)
        Me.ChkEnabled.TabIndex = 59
        Me.ChkEnabled.Text = "Import Enabled?"
        Me.ChkEnabled.UseVisualStyleBackColor = True
        '
        'lblSaveInformation
        '
        Me.lblSaveInformation.AutoSize = True
        Me.lblSaveInformation.ForeColor = System.Drawing.Color.Green
        Me.lblSaveInformation.Location = New System.Drawing.Point(230, 68)
        Me.lblSaveInformation.Name = "lblSaveInformation"
        Me.lblSaveInformation.Size = New System.Drawing.Size(38, 13)
        Me.lblSaveInformation.TabIndex = 58
        Me.lblSaveInformation.Text = "Saved"
        Me.lblSaveInformation.Visible = False
        '
        'btnSaveSchedule
        '
        Me.btnSaveSchedule.BackColor = System.Drawing.Color.SteelBlue
        Me.btnSaveSchedule.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSaveSchedule.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnSaveSchedule.Location = New System.Drawing.Point(354, 56)
        Me.btnSaveSchedule.Margin = New System.Windows.Forms.Padding(2)
        Me.btnSaveSchedule.Name = "btnSaveSchedule"
        Me.btnSaveSchedule.Size = New System.Drawing.Size(116, 29)
        Me.btnSaveSchedule.TabIndex = 57
        Me.btnSaveSchedule.Text = "Save Schedule"
        Me.btnSaveSchedule.UseVisualStyleBackColor = False
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(180, 17)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(55, 13)
        Me.Label9.TabIndex = 12
        Me.Label9.Text = "Start Time"
        '
        'txtStartTime
        '
        Me.txtStartTime.CustomFormat = "HH:mm"
        Me.txtStartTime.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.txtStartTime.Location = New System.Drawing.Point(241, 14)
        Me.txtStartTime.Name = "txtStartTime"
        Me.txtStartTime.ShowUpDown = True
        Me.txtStartTime.Size = New System.Drawing.Size(51, 20)
        Me.txtStartTime.TabIndex = 11
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(298, 17)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(52, 13)
        Me.Label8.TabIndex = 10
        Me.Label8.Text = "End Date"
        '
        'txtEndDate
        '
        Me.txtEndDate.CustomFormat = "dd/MM/yyyy"
        Me.txtEndDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.txtEndDate.Location = New System.Drawing.Point(353, 14)
        Me.txtEndDate.Name = "txtEndDate"
        Me.txtEndDate.ShowCheckBox = True
        Me.txtEndDate.Size = New System.Drawing.Size(116, 20)
        Me.txtEndDate.TabIndex = 9
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(5, 17)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(55, 13)
        Me.Label7.TabIndex = 8
        Me.Label7.Text = "Start Date"
        '
        'txtStartDate
        '
        Me.txtStartDate.CustomFormat = "dd/MM/yyyy"
        Me.txtStartDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.txtStartDate.Location = New System.Drawing.Point(66, 14)
        Me.txtStartDate.Name = "txtStartDate"
        Me.txtStartDate.ShowCheckBox = True
        Me.txtStartDate.Size = New System.Drawing.Size(112, 20)
        Me.txtStartDate.TabIndex = 7
        '
        'chkSunday
        '
        Me.chkSunday.AutoSize = True
        Me.chkSunday.Location = New System.Drawing.Point(162, 66)
        Me.chkSunday.Name = "chkSunday"
        Me.chkSunday.Size = New System.Drawing.Size(62, 17)
        Me.chkSunday.TabIndex = 6
        Me.chkSunday.Text = "Sunday"
        Me.chkSunday.UseVisualStyleBackColor = True
        '
        'chkThursday
        '
        Me.chkThursday.AutoSize = True
        Me.chkThursday.Location = New System.Drawing.Point(247, 48)
        Me.chkThursday.Name = "chkThursday"
        Me.chkThursday.Size = New System.Drawing.Size(70, 17)
        Me.chkThursday.TabIndex = 5
        Me.chkThursday.Text = "Thursday"
        Me.chkThursday.UseVisualStyleBackColor = True
        '
        'chkFriday
        '
        Me.chkFriday.AutoSize = True
        Me.chkFriday.Location = New System.Drawing.Point(9, 66)
        Me.chkFriday.Name = "chkFriday"
        Me.chkFriday.Size = New System.Drawing.Size(54, 17)
        Me.chkFriday.TabIndex = 4
        Me.chkFriday.Text = "Friday"
        Me.chkFriday.UseVisualStyleBackColor = True
        '
        'chkTuesday
        '
        Me.chkTuesday.AutoSize = True
        Me.chkTuesday.Location = New System.Drawing.Point(89, 48)
        Me.chkTuesday.Name = "chkTuesday"
        Me.chkTuesday.Size = New System.Drawing.Size(67, 17)
        Me.chkTuesday.TabIndex = 3
        Me.chkTuesday.Text = "Tuesday"
        Me.chkTuesday.UseVisualStyleBackColor = True
        '
        'chkSaturday
        '
        Me.chkSaturday.AutoSize = True
        Me.chkSaturday.Location = New System.Drawing.Point(89, 66)
        Me.chkSaturday.Name = "chkSaturday"
        Me.chkSaturday.Size = New System.Drawing.Size(68, 17)
        Me.chkSaturday.TabIndex = 2
        Me.chkSaturday.Text = "Saturday"
        Me.chkSaturday.UseVisualStyleBackColor = True
        '
        'chkWednesday
        '
        Me.chkWednesday.AutoSize = True
        Me.chkWednesday.Location = New System.Drawing.Point(162, 48)
        Me.chkWednesday.Name = "chkWednesday"
        Me.chkWednesday.Size = New System.Drawing.Size(83, 17)
        Me.chkWednesday.TabIndex = 1
        Me.chkWednesday.Text = "Wednesday"
        Me.chkWednesday.UseVisualStyleBackColor = True
        '
        'chkMonday
        '
        Me.chkMonday.AutoSize = True
        Me.chkMonday.Location = New System.Drawing.Point(9, 48)
        Me.chkMonday.Name = "chkMonday"
        Me.chkMonday.Size = New System.Drawing.Size(64, 17)
        Me.chkMonday.TabIndex = 0
        Me.chkMonday.Text = "Monday"
        Me.chkMonday.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.btnDetails)
        Me.GroupBox1.Controls.Add(Me.lblImportDetails)
        Me.GroupBox1.Location = New System.Drawing.Point(791, 116)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(477, 63)
        Me.GroupBox1.TabIndex = 49
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Latest Key Imports"
        '
        'btnDetails
        '
        Me.btnDetails.BackColor = System.Drawing.Color.SteelBlue
        Me.btnDetails.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnDetails.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnDetails.Location = New System.Drawing.Point(5, 26)
        Me.btnDetails.Margin = New System.Windows.Forms.Padding(2)
        Me.btnDetails.Name = "btnDetails"
        Me.btnDetails.Size = New System.Drawing.Size(26, 21)
        Me.btnDetails.TabIndex = 53
        Me.btnDetails.Text = "..."
        Me.btnDetails.UseVisualStyleBackColor = False
        '
        'lblImportDetails
        '
        Me.lblImportDetails.AutoSize = True
        Me.lblImportDetails.Font = New System.Drawing.Font("Consolas", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblImportDetails.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblImportDetails.Location = New System.Drawing.Point(36, 16)
        Me.lblImportDetails.Name = "lblImportDetails"
        Me.lblImportDetails.Size = New System.Drawing.Size(91, 13)
        Me.lblImportDetails.TabIndex = 49
        Me.lblImportDetails.Text = "Import Details"
        '
        'lblLocaleInformation
        '
        Me.lblLocaleInformation.AutoSize = True
        Me.lblLocaleInformation.ForeColor = System.Drawing.Color.Red
        Me.lblLocaleInformation.Location = New System.Drawing.Point(194, 188)
        Me.lblLocaleInformation.Name = "lblLocaleInformation"
        Me.lblLocaleInformation.Size = New System.Drawing.Size(34, 13)
        Me.lblLocaleInformation.TabIndex = 37
        Me.lblLocaleInformation.Text = "Info..."
        Me.lblLocaleInformation.Visible = False
        '
        'btnSystemSettings
        '
        Me.btnSystemSettings.BackColor = System.Drawing.Color.SteelBlue
        Me.btnSystemSettings.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSystemSettings.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnSystemSettings.Location = New System.Drawing.Point(343, 152)
        Me.btnSystemSettings.Margin = New System.Windows.Forms.Padding(2)
        Me.btnSystemSettings.Name = "btnSystemSettings"
        Me.btnSystemSettings.Size = New System.Drawing.Size(97, 29)
        Me.btnSystemSettings.TabIndex = 36
        Me.btnSystemSettings.Text = "System Settings"
        Me.btnSystemSettings.UseVisualStyleBackColor = False
        '
        'lblSystemSettingInfo
        '
        Me.lblSystemSettingInfo.AutoSize = True
        Me.lblSystemSettingInfo.Location = New System.Drawing.Point(445, 153)
        Me.lblSystemSettingInfo.Name = "lblSystemSettingInfo"
        Me.lblSystemSettingInfo.Size = New System.Drawing.Size(130, 26)
        Me.lblSystemSettingInfo.TabIndex = 35
        Me.lblSystemSettingInfo.Text = "system setting information " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "placeholder"
        '
        'ImgInformation
        '
        Me.ImgInformation.BackColor = System.Drawing.Color.Transparent
        Me.ImgInformation.Image = CType(resources.GetObject("ImgInformation.Image"), System.Drawing.Image)
        Me.ImgInformation.InitialImage = CType(resources.GetObject("ImgInformation.InitialImage"), System.Drawing.Image)
        Me.ImgInformation.Location = New System.Drawing.Point(194, 132)
        Me.ImgInformation.Name = "ImgInformation"
        Me.ImgInformation.Size = New System.Drawing.Size(21, 21)
        Me.ImgInformation.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.ImgInformation.TabIndex = 34
        Me.ImgInformation.TabStop = False
        Me.ImgInformation.Visible = False
        '
        'lblL3VAInfo
        '
        Me.lblL3VAInfo.AutoSize = True
        Me.lblL3VAInfo.Location = New System.Drawing.Point(340, 219)
        Me.lblL3VAInfo.Name = "lblL3VAInfo"
        Me.lblL3VAInfo.Size = New System.Drawing.Size(164, 26)
        Me.lblL3VAInfo.TabIndex = 33
        Me.lblL3VAInfo.Text = "csv format is used from 17/18" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "xls format was used before 17/18" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.lblL3VAInfo.Visible = False
        '
        'gb_XLSSettings
        '
        Me.gb_XLSSettings.Controls.Add(Me.Label3)
        Me.gb_XLSSettings.Controls.Add(Me.cboAcademicYearID)
        Me.gb_XLSSettings.Controls.Add(Me.txtXLSFilePathplusFile)
        Me.gb_XLSSettings.Controls.Add(Me.btnSelectXLSFile)
        Me.gb_XLSSettings.Location = New System.Drawing.Point(343, 21)
        Me.gb_XLSSettings.Margin = New System.Windows.Forms.Padding(0)
        Me.gb_XLSSettings.Name = "gb_XLSSettings"
        Me.gb_XLSSettings.Padding = New System.Windows.Forms.Padding(0)
        Me.gb_XLSSettings.Size = New System.Drawing.Size(443, 77)
        Me.gb_XLSSettings.TabIndex = 32
        Me.gb_XLSSettings.TabStop = False
        Me.gb_XLSSettings.Visible = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(11, 49)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(79, 13)
        Me.Label3.TabIndex = 12
        Me.Label3.Text = "Academic Year"
        '
        'cboAcademicYearID
        '
        Me.cboAcademicYearID.FormattingEnabled = True
        Me.cboAcademicYearID.Location = New System.Drawing.Point(96, 45)
        Me.cboAcademicYearID.Name = "cboAcademicYearID"
        Me.cboAcademicYearID.Size = New System.Drawing.Size(56, 21)
        Me.cboAcademicYearID.TabIndex = 11
        '
        'txtXLSFilePathplusFile
        '
        Me.txtXLSFilePathplusFile.Location = New System.Drawing.Point(12, 17)
        Me.txtXLSFilePathplusFile.Margin = New System.Windows.Forms.Padding(2)
        Me.txtXLSFilePathplusFile.Name = "txtXLSFilePathplusFile"
        Me.txtXLSFilePathplusFile.ReadOnly = True
        Me.txtXLSFilePathplusFile.Size = New System.Drawing.Size(351, 20)
        Me.txtXLSFilePathplusFile.TabIndex = 9
        '
        'btnSelectXLSFile
        '
        Me.btnSelectXLSFile.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnSelectXLSFile.BackColor = System.Drawing.Color.SteelBlue
        Me.btnSelectXLSFile.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSelectXLSFile.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnSelectXLSFile.Location = New System.Drawing.Point(367, 12)
        Me.btnSelectXLSFile.Margin = New System.Windows.Forms.Padding(2)
        Me.btnSelectXLSFile.Name = "btnSelectXLSFile"
        Me.btnSelectXLSFile.Size = New System.Drawing.Size(67, 29)
        Me.btnSelectXLSFile.TabIndex = 10
        Me.btnSelectXLSFile.Text = "Select File"
        Me.btnSelectXLSFile.UseVisualStyleBackColor = False
        '
        'btnSaveSettings
        '
        Me.btnSaveSettings.BackColor = System.Drawing.Color.SteelBlue
        Me.btnSaveSettings.Enabled = False
        Me.btnSaveSettings.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSaveSettings.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnSaveSettings.Location = New System.Drawing.Point(343, 187)
        Me.btnSaveSettings.Margin = New System.Windows.Forms.Padding(2)
        Me.btnSaveSettings.Name = "btnSaveSettings"
        Me.btnSaveSettings.Size = New System.Drawing.Size(443, 29)
        Me.btnSaveSettings.TabIndex = 30
        Me.btnSaveSettings.Text = "Confirm Settings and Continue to Step 2"
        Me.btnSaveSettings.UseVisualStyleBackColor = False
        '
        'gbCSV_Settings
        '
        Me.gbCSV_Settings.Controls.Add(Me.lblAcYrIDcsv)
        Me.gbCSV_Settings.Controls.Add(Me.cboAcademicYearIDcsv)
        Me.gbCSV_Settings.Controls.Add(Me.txtFilePathplusFile)
        Me.gbCSV_Settings.Controls.Add(Me.btnSelectFile)
        Me.gbCSV_Settings.Location = New System.Drawing.Point(343, 21)
        Me.gbCSV_Settings.Margin = New System.Windows.Forms.Padding(0)
        Me.gbCSV_Settings.Name = "gbCSV_Settings"
        Me.gbCSV_Settings.Padding = New System.Windows.Forms.Padding(0)
        Me.gbCSV_Settings.Size = New System.Drawing.Size(443, 77)
        Me.gbCSV_Settings.TabIndex = 28
        Me.gbCSV_Settings.TabStop = False
        Me.gbCSV_Settings.Visible = False
        '
        'lblAcYrIDcsv
        '
        Me.lblAcYrIDcsv.AutoSize = True
        Me.lblAcYrIDcsv.Location = New System.Drawing.Point(11, 49)
        Me.lblAcYrIDcsv.Name = "lblAcYrIDcsv"
        Me.lblAcYrIDcsv.Size = New System.Drawing.Size(79, 13)
        Me.lblAcYrIDcsv.TabIndex = 14
        Me.lblAcYrIDcsv.Text = "Academic Year"
        '
        'cboAcademicYearIDcsv
        '
        Me.cboAcademicYearIDcsv.FormattingEnabled = True
        Me.cboAcademicYearIDcsv.Location = New System.Drawing.Point(96, 45)
        Me.cboAcademicYearIDcsv.Name = "cboAcademicYearIDcsv"
        Me.cboAcademicYearIDcsv.Size = New System.Drawing.Size(56, 21)
        Me.cboAcademicYearIDcsv.TabIndex = 13
        Me.cboAcademicYearIDcsv.Visible = False
        '
        'txtFilePathplusFile
        '
        Me.txtFilePathplusFile.Location = New System.Drawing.Point(12, 17)
        Me.txtFilePathplusFile.Margin = New System.Windows.Forms.Padding(2)
        Me.txtFilePathplusFile.Name = "txtFilePathplusFile"
        Me.txtFilePathplusFile.ReadOnly = True
        Me.txtFilePathplusFile.Size = New System.Drawing.Size(351, 20)
        Me.txtFilePathplusFile.TabIndex = 9
        '
        'btnSelectFile
        '
        Me.btnSelectFile.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnSelectFile.BackColor = System.Drawing.Color.SteelBlue
        Me.btnSelectFile.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSelectFile.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnSelectFile.Location = New System.Drawing.Point(367, 12)
        Me.btnSelectFile.Margin = New System.Windows.Forms.Padding(2)
        Me.btnSelectFile.Name = "btnSelectFile"
        Me.btnSelectFile.Size = New System.Drawing.Size(67, 29)
        Me.btnSelectFile.TabIndex = 10
        Me.btnSelectFile.Text = "Select File"
        Me.btnSelectFile.UseVisualStyleBackColor = False
        '
        'gbDataSource
        '
        Me.gbDataSource.Controls.Add(Me.rbFolder)
        Me.gbDataSource.Controls.Add(Me.rbXLS)
        Me.gbDataSource.Controls.Add(Me.rbCSV)
        Me.gbDataSource.Controls.Add(Me.rbSQLServer)
        Me.gbDataSource.Location = New System.Drawing.Point(192, 21)
        Me.gbDataSource.Margin = New System.Windows.Forms.Padding(2)
        Me.gbDataSource.Name = "gbDataSource"
        Me.gbDataSource.Padding = New System.Windows.Forms.Padding(2)
        Me.gbDataSource.Size = New System.Drawing.Size(146, 106)
        Me.gbDataSource.TabIndex = 20
        Me.gbDataSource.TabStop = False
        Me.gbDataSource.Text = "Select Data Source"
        Me.gbDataSource.Visible = False
        '
        'rbFolder
        '
        Me.rbFolder.AutoSize = True
        Me.rbFolder.Location = New System.Drawing.Point(12, 84)
        Me.rbFolder.Margin = New System.Windows.Forms.Padding(2)
        Me.rbFolder.Name = "rbFolder"
        Me.rbFolder.Size = New System.Drawing.Size(98, 17)
        Me.rbFolder.TabIndex = 23
        Me.rbFolder.TabStop = True
        Me.rbFolder.Text = "Folder Location"
        Me.rbFolder.UseVisualStyleBackColor = True
        Me.rbFolder.Visible = False
        '
        'rbXLS
        '
        Me.rbXLS.AutoSize = True
        Me.rbXLS.Location = New System.Drawing.Point(12, 62)
        Me.rbXLS.Margin = New System.Windows.Forms.Padding(2)
        Me.rbXLS.Name = "rbXLS"
        Me.rbXLS.Size = New System.Drawing.Size(130, 17)
        Me.rbXLS.TabIndex = 22
        Me.rbXLS.TabStop = True
        Me.rbXLS.Text = "Excel xls file (97-2003)"
        Me.rbXLS.UseVisualStyleBackColor = True
        Me.rbXLS.Visible = False
        '
        'rbCSV
        '
        Me.rbCSV.AutoSize = True
        Me.rbCSV.Location = New System.Drawing.Point(12, 40)
        Me.rbCSV.Margin = New System.Windows.Forms.Padding(2)
        Me.rbCSV.Name = "rbCSV"
        Me.rbCSV.Size = New System.Drawing.Size(102, 17)
        Me.rbCSV.TabIndex = 21
        Me.rbCSV.TabStop = True
        Me.rbCSV.Text = "Flat Text csv file"
        Me.rbCSV.UseVisualStyleBackColor = True
        '
        'rbSQLServer
        '
        Me.rbSQLServer.AutoSize = True
        Me.rbSQLServer.Location = New System.Drawing.Point(12, 18)
        Me.rbSQLServer.Margin = New System.Windows.Forms.Padding(2)
        Me.rbSQLServer.Name = "rbSQLServer"
        Me.rbSQLServer.Size = New System.Drawing.Size(133, 17)
        Me.rbSQLServer.TabIndex = 20
        Me.rbSQLServer.TabStop = True
        Me.rbSQLServer.Text = "SQL Server table/view"
        Me.rbSQLServer.UseVisualStyleBackColor = True
        '
        'gbImport
        '
        Me.gbImport.Controls.Add(Me.rbStudentImage)
        Me.gbImport.Controls.Add(Me.rbStudentAttendanceByCourse)
        Me.gbImport.Controls.Add(Me.rbStudentAttendanceByRegister)
        Me.gbImport.Controls.Add(Me.rbDeltaStudentInformationFlags)
        Me.gbImport.Controls.Add(Me.rbDeltaStudentInterventions)
        Me.gbImport.Controls.Add(Me.rbDeltaEnrolmentInformation)
        Me.gbImport.Controls.Add(Me.rbDeltaStudentValues)
        Me.gbImport.Controls.Add(Me.rbStudentUser)
        Me.gbImport.Controls.Add(Me.rbStaffTeachingGroup)
        Me.gbImport.Controls.Add(Me.rbStaffUser)
        Me.gbImport.Controls.Add(Me.rbCourse)
        Me.gbImport.Controls.Add(Me.rbQOE)
        Me.gbImport.Controls.Add(Me.rbEnrolment)
        Me.gbImport.Controls.Add(Me.rbStudent)
        Me.gbImport.Location = New System.Drawing.Point(2, 21)
        Me.gbImport.Margin = New System.Windows.Forms.Padding(2)
        Me.gbImport.Name = "gbImport"
        Me.gbImport.Padding = New System.Windows.Forms.Padding(2)
        Me.gbImport.Size = New System.Drawing.Size(187, 290)
        Me.gbImport.TabIndex = 1
        Me.gbImport.TabStop = False
        Me.gbImport.Text = "Select Import"
        '
        'rbStudentImage
        '
        Me.rbStudentImage.AutoSize = True
        Me.rbStudentImage.Location = New System.Drawing.Point(8, 269)
        Me.rbStudentImage.Margin = New System.Windows.Forms.Padding(2)
        Me.rbStudentImage.Name = "rbStudentImage"
        Me.rbStudentImage.Size = New System.Drawing.Size(94, 17)
        Me.rbStudentImage.TabIndex = 20
        Me.rbStudentImage.TabStop = True
        Me.rbStudentImage.Text = "Student Image"
        Me.rbStudentImage.UseVisualStyleBackColor = True
        '
        'rbStudentAttendanceByCourse
        '
        Me.rbStudentAttendanceByCourse.AutoSize = True
        Me.rbStudentAttendanceByCourse.Location = New System.Drawing.Point(8, 248)
        Me.rbStudentAttendanceByCourse.Margin = New System.Windows.Forms.Padding(2)
        Me.rbStudentAttendanceByCourse.Name = "rbStudentAttendanceByCourse"
        Me.rbStudentAttendanceByCourse.Size = New System.Drawing.Size(171, 17)
        Me.rbStudentAttendanceByCourse.TabIndex = 19
        Me.rbStudentAttendanceByCourse.TabStop = True
        Me.rbStudentAttendanceByCourse.Text = "Student Attendance By Course"
        Me.rbStudentAttendanceByCourse.UseVisualStyleBackColor = True
        '
        'rbStudentAttendanceByRegister
        '
        Me.rbStudentAttendanceByRegister.AutoSize = True
        Me.rbStudentAttendanceByRegister.Location = New System.Drawing.Point(8, 228)
        Me.rbStudentAttendanceByRegister.Margin = New System.Windows.Forms.Padding(2)
        Me.rbStudentAttendanceByRegister.Name = "rbStudentAttendanceByRegister"
        Me.rbStudentAttendanceByRegister.Size = New System.Drawing.Size(177, 17)
        Me.rbStudentAttendanceByRegister.TabIndex = 18
        Me.rbStudentAttendanceByRegister.TabStop = True
        Me.rbStudentAttendanceByRegister.Text = "Student Attendance By Register"
        Me.rbStudentAttendanceByRegister.UseVisualStyleBackColor = True
        '
        'rbDeltaStudentInformationFlags
        '
        Me.rbDeltaStudentInformationFlags.AutoSize = True
        Me.rbDeltaStudentInformationFlags.Location = New System.Drawing.Point(8, 207)
        Me.rbDeltaStudentInformationFlags.Margin = New System.Windows.Forms.Padding(2)
        Me.rbDeltaStudentInformationFlags.Name = "rbDeltaStudentInformationFlags"
        Me.rbDeltaStudentInformationFlags.Size = New System.Drawing.Size(173, 17)
        Me.rbDeltaStudentInformationFlags.TabIndex = 17
        Me.rbDeltaStudentInformationFlags.TabStop = True
        Me.rbDeltaStudentInformationFlags.Text = "Delta Student Information Flags"
        Me.rbDeltaStudentInformationFlags.UseVisualStyleBackColor = True
        '
        'rbDeltaStudentInterventions
        '
        Me.rbDeltaStudentInterventions.AutoSize = True
        Me.rbDeltaStudentInterventions.Location = New System.Drawing.Point(8, 186)
        Me.rbDeltaStudentInterventions.Margin = New System.Windows.Forms.Padding(2)
        Me.rbDeltaStudentInterventions.Name = "rbDeltaStudentInterventions"
        Me.rbDeltaStudentInterventions.Size = New System.Drawing.Size(154, 17)
        Me.rbDeltaStudentInterventions.TabIndex = 16
        Me.rbDeltaStudentInterventions.TabStop = True
        Me.rbDeltaStudentInterventions.Text = "Delta Student Interventions"
        Me.rbDeltaStudentInterventions.UseVisualStyleBackColor = True
        '
        'rbDeltaEnrolmentInformation
        '
        Me.rbDeltaEnrolmentInformation.AutoSize = True
        Me.rbDeltaEnrolmentInformation.Location = New System.Drawing.Point(8, 165)
        Me.rbDeltaEnrolmentInformation.Margin = New System.Windows.Forms.Padding(2)
        Me.rbDeltaEnrolmentInformation.Name = "rbDeltaEnrolmentInformation"
        Me.rbDeltaEnrolmentInformation.Size = New System.Drawing.Size(155, 17)
        Me.rbDeltaEnrolmentInformation.TabIndex = 15
        Me.rbDeltaEnrolmentInformation.TabStop = True
        Me.rbDeltaEnrolmentInformation.Text = "Delta Enrolment Information"
        Me.rbDeltaEnrolmentInformation.UseVisualStyleBackColor = True
        '
        'rbDeltaStudentValues
        '
        Me.rbDeltaStudentValues.AutoSize = True
        Me.rbDeltaStudentValues.Location = New System.Drawing.Point(8, 144)
        Me.rbDeltaStudentValues.Margin = New System.Windows.Forms.Padding(2)
        Me.rbDeltaStudentValues.Name = "rbDeltaStudentValues"
        Me.rbDeltaStudentValues.Size = New System.Drawing.Size(125, 17)
        Me.rbDeltaStudentValues.TabIndex = 14
        Me.rbDeltaStudentValues.TabStop = True
        Me.rbDeltaStudentValues.Text = "Delta Student Values"
        Me.rbDeltaStudentValues.UseVisualStyleBackColor = True
        '
        'rbStudentUser
        '
        Me.rbStudentUser.AutoSize = True
        Me.rbStudentUser.Location = New System.Drawing.Point(81, 102)
        Me.rbStudentUser.Margin = New System.Windows.Forms.Padding(2)
        Me.rbStudentUser.Name = "rbStudentUser"
        Me.rbStudentUser.Size = New System.Drawing.Size(84, 17)
        Me.rbStudentUser.TabIndex = 12
        Me.rbStudentUser.TabStop = True
        Me.rbStudentUser.Text = "StudentUser"
        Me.rbStudentUser.UseVisualStyleBackColor = True
        '
        'rbStaffTeachingGroup
        '
        Me.rbStaffTeachingGroup.AutoSize = True
        Me.rbStaffTeachingGroup.Location = New System.Drawing.Point(8, 123)
        Me.rbStaffTeachingGroup.Margin = New System.Windows.Forms.Padding(2)
        Me.rbStaffTeachingGroup.Name = "rbStaffTeachingGroup"
        Me.rbStaffTeachingGroup.Size = New System.Drawing.Size(127, 17)
        Me.rbStaffTeachingGroup.TabIndex = 13
        Me.rbStaffTeachingGroup.TabStop = True
        Me.rbStaffTeachingGroup.Text = "Staff Teaching Group"
        Me.rbStaffTeachingGroup.UseVisualStyleBackColor = True
        '
        'rbStaffUser
        '
        Me.rbStaffUser.AutoSize = True
        Me.rbStaffUser.Location = New System.Drawing.Point(8, 102)
        Me.rbStaffUser.Margin = New System.Windows.Forms.Padding(2)
        Me.rbStaffUser.Name = "rbStaffUser"
        Me.rbStaffUser.Size = New System.Drawing.Size(69, 17)
        Me.rbStaffUser.TabIndex = 11
        Me.rbStaffUser.TabStop = True
        Me.rbStaffUser.Text = "StaffUser"
        Me.rbStaffUser.UseVisualStyleBackColor = True
        '
        'rbCourse
        '
        Me.rbCourse.AutoSize = True
        Me.rbCourse.Location = New System.Drawing.Point(8, 81)
        Me.rbCourse.Margin = New System.Windows.Forms.Padding(2)
        Me.rbCourse.Name = "rbCourse"
        Me.rbCourse.Size = New System.Drawing.Size(58, 17)
        Me.rbCourse.TabIndex = 5
        Me.rbCourse.TabStop = True
        Me.rbCourse.Text = "Course"
        Me.rbCourse.UseVisualStyleBackColor = True
        '
        'rbQOE
        '
        Me.rbQOE.AutoSize = True
        Me.rbQOE.Location = New System.Drawing.Point(8, 60)
        Me.rbQOE.Margin = New System.Windows.Forms.Padding(2)
        Me.rbQOE.Name = "rbQOE"
        Me.rbQOE.Size = New System.Drawing.Size(134, 17)
        Me.rbQOE.TabIndex = 3
        Me.rbQOE.TabStop = True
        Me.rbQOE.Text = "Student Quals on Entry"
        Me.rbQOE.UseVisualStyleBackColor = True
        '
        'rbEnrolment
        '
        Me.rbEnrolment.AutoSize = True
        Me.rbEnrolment.Location = New System.Drawing.Point(8, 39)
        Me.rbEnrolment.Margin = New System.Windows.Forms.Padding(2)
        Me.rbEnrolment.Name = "rbEnrolment"
        Me.rbEnrolment.Size = New System.Drawing.Size(72, 17)
        Me.rbEnrolment.TabIndex = 2
        Me.rbEnrolment.TabStop = True
        Me.rbEnrolment.Text = "Enrolment"
        Me.rbEnrolment.UseVisualStyleBackColor = True
        '
        'rbStudent
        '
        Me.rbStudent.AutoSize = True
        Me.rbStudent.Location = New System.Drawing.Point(8, 18)
        Me.rbStudent.Margin = New System.Windows.Forms.Padding(2)
        Me.rbStudent.Name = "rbStudent"
        Me.rbStudent.Size = New System.Drawing.Size(62, 17)
        Me.rbStudent.TabIndex = 1
        Me.rbStudent.TabStop = True
        Me.rbStudent.Text = "Student"
        Me.rbStudent.UseVisualStyleBackColor = True
        '
        'gb_SQLSettings
        '
        Me.gb_SQLSettings.Controls.Add(Me.lblTimeout)
        Me.gb_SQLSettings.Controls.Add(Me.txttimeout)
        Me.gb_SQLSettings.Controls.Add(Me.txtDataSource)
        Me.gb_SQLSettings.Controls.Add(Me.btnChooseDataSource)
        Me.gb_SQLSettings.Controls.Add(Me.lblDataSource)
        Me.gb_SQLSettings.Controls.Add(Me.lblPassword)
        Me.gb_SQLSettings.Controls.Add(Me.lblUserName)
        Me.gb_SQLSettings.Controls.Add(Me.txtPassword)
        Me.gb_SQLSettings.Controls.Add(Me.txtUserName)
        Me.gb_SQLSettings.Controls.Add(Me.Label6)
        Me.gb_SQLSettings.Controls.Add(Me.chkWinAuth)
        Me.gb_SQLSettings.Controls.Add(Me.Label5)
        Me.gb_SQLSettings.Controls.Add(Me.Label4)
        Me.gb_SQLSettings.Controls.Add(Me.txtDatabase)
        Me.gb_SQLSettings.Controls.Add(Me.txtServer)
        Me.gb_SQLSettings.Location = New System.Drawing.Point(343, 21)
        Me.gb_SQLSettings.Margin = New System.Windows.Forms.Padding(2)
        Me.gb_SQLSettings.Name = "gb_SQLSettings"
        Me.gb_SQLSettings.Padding = New System.Windows.Forms.Padding(2)
        Me.gb_SQLSettings.Size = New System.Drawing.Size(443, 127)
        Me.gb_SQLSettings.TabIndex = 29
        Me.gb_SQLSettings.TabStop = False
        Me.gb_SQLSettings.Visible = False
        '
        'lblTimeout
        '
        Me.lblTimeout.AutoSize = True
        Me.lblTimeout.Location = New System.Drawing.Point(235, 44)
        Me.lblTimeout.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblTimeout.Name = "lblTimeout"
        Me.lblTimeout.Size = New System.Drawing.Size(45, 13)
        Me.lblTimeout.TabIndex = 21
        Me.lblTimeout.Text = "Timeout"
        '
        'txttimeout
        '
        Me.txttimeout.Location = New System.Drawing.Point(291, 41)
        Me.txttimeout.Margin = New System.Windows.Forms.Padding(2)
        Me.txttimeout.Name = "txttimeout"
        Me.txttimeout.Size = New System.Drawing.Size(144, 20)
        Me.txttimeout.TabIndex = 15
        '
        'txtDataSource
        '
        Me.txtDataSource.Enabled = False
        Me.txtDataSource.Location = New System.Drawing.Point(76, 97)
        Me.txtDataSource.Margin = New System.Windows.Forms.Padding(2)
        Me.txtDataSource.Name = "txtDataSource"
        Me.txtDataSource.Size = New System.Drawing.Size(217, 20)
        Me.txtDataSource.TabIndex = 20
        '
        'btnChooseDataSource
        '
        Me.btnChooseDataSource.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnChooseDataSource.BackColor = System.Drawing.Color.SteelBlue
        Me.btnChooseDataSource.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnChooseDataSource.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnChooseDataSource.Location = New System.Drawing.Point(310, 92)
        Me.btnChooseDataSource.Margin = New System.Windows.Forms.Padding(2)
        Me.btnChooseDataSource.Name = "btnChooseDataSource"
        Me.btnChooseDataSource.Size = New System.Drawing.Size(124, 29)
        Me.btnChooseDataSource.TabIndex = 19
        Me.btnChooseDataSource.Text = "Choose DataSource"
        Me.btnChooseDataSource.UseVisualStyleBackColor = False
        '
        'lblDataSource
        '
        Me.lblDataSource.AutoSize = True
        Me.lblDataSource.Location = New System.Drawing.Point(4, 97)
        Me.lblDataSource.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblDataSource.Name = "lblDataSource"
        Me.lblDataSource.Size = New System.Drawing.Size(64, 13)
        Me.lblDataSource.TabIndex = 14
        Me.lblDataSource.Text = "DataSource"
        '
        'lblPassword
        '
        Me.lblPassword.AutoSize = True
        Me.lblPassword.Location = New System.Drawing.Point(235, 68)
        Me.lblPassword.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblPassword.Name = "lblPassword"
        Me.lblPassword.Size = New System.Drawing.Size(53, 13)
        Me.lblPassword.TabIndex = 9
        Me.lblPassword.Text = "Password"
        '
        'lblUserName
        '
        Me.lblUserName.AutoSize = True
        Me.lblUserName.Location = New System.Drawing.Point(4, 68)
        Me.lblUserName.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblUserName.Name = "lblUserName"
        Me.lblUserName.Size = New System.Drawing.Size(57, 13)
        Me.lblUserName.TabIndex = 8
        Me.lblUserName.Text = "UserName"
        '
        'txtPassword
        '
        Me.txtPassword.Enabled = False
        Me.txtPassword.Location = New System.Drawing.Point(291, 66)
        Me.txtPassword.Margin = New System.Windows.Forms.Padding(2)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPassword.Size = New System.Drawing.Size(144, 20)
        Me.txtPassword.TabIndex = 17
        '
        'txtUserName
        '
        Me.txtUserName.Enabled = False
        Me.txtUserName.Location = New System.Drawing.Point(76, 66)
        Me.txtUserName.Margin = New System.Windows.Forms.Padding(2)
        Me.txtUserName.Name = "txtUserName"
        Me.txtUserName.Size = New System.Drawing.Size(144, 20)
        Me.txtUserName.TabIndex = 16
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(5, 43)
        Me.Label6.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(51, 13)
        Me.Label6.TabIndex = 5
        Me.Label6.Text = "Win Auth"
        '
        'chkWinAuth
        '
        Me.chkWinAuth.AutoSize = True
        Me.chkWinAuth.Checked = True
        Me.chkWinAuth.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkWinAuth.Location = New System.Drawing.Point(76, 44)
        Me.chkWinAuth.Margin = New System.Windows.Forms.Padding(2)
        Me.chkWinAuth.Name = "chkWinAuth"
        Me.chkWinAuth.Size = New System.Drawing.Size(15, 14)
        Me.chkWinAuth.TabIndex = 14
        Me.chkWinAuth.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(235, 20)
        Me.Label5.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(53, 13)
        Me.Label5.TabIndex = 3
        Me.Label5.Text = "Database"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(5, 20)
        Me.Label4.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(38, 13)
        Me.Label4.TabIndex = 2
        Me.Label4.Text = "Server"
        '
        'txtDatabase
        '
        Me.txtDatabase.Location = New System.Drawing.Point(291, 17)
        Me.txtDatabase.Margin = New System.Windows.Forms.Padding(2)
        Me.txtDatabase.Name = "txtDatabase"
        Me.txtDatabase.Size = New System.Drawing.Size(144, 20)
        Me.txtDatabase.TabIndex = 13
        '
        'txtServer
        '
        Me.txtServer.Location = New System.Drawing.Point(76, 17)
        Me.txtServer.Margin = New System.Windows.Forms.Padding(2)
        Me.txtServer.Name = "txtServer"
        Me.txtServer.Size = New System.Drawing.Size(144, 20)
        Me.txtServer.TabIndex = 12
        '
        'pnlStep2
        '
        Me.pnlStep2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlStep2.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.pnlStep2.Controls.Add(Me.btnNextAfterMultiCourse)
        Me.pnlStep2.Controls.Add(Me.btnNext)
        Me.pnlStep2.Controls.Add(Me.lblEnrolmentImportMessage)
        Me.pnlStep2.Controls.Add(Me.lblProgressBar)
        Me.pnlStep2.Controls.Add(Me.ProgressBar1)
        Me.pnlStep2.Controls.Add(Me.lblRowCount)
        Me.pnlStep2.Controls.Add(Me.btnReturntoStep1)
        Me.pnlStep2.Controls.Add(Me.Label2)
        Me.pnlStep2.Controls.Add(Me.DataGridView1)
        Me.pnlStep2.Controls.Add(Me.btnContinueImport)
        Me.pnlStep2.Controls.Add(Me.lblImportInformation)
        Me.pnlStep2.Controls.Add(Me.btnImportData)
        Me.pnlStep2.Location = New System.Drawing.Point(3, 320)
        Me.pnlStep2.Name = "pnlStep2"
        Me.pnlStep2.Size = New System.Drawing.Size(1273, 234)
        Me.pnlStep2.TabIndex = 27
        Me.pnlStep2.Visible = False
        '
        'btnNextAfterMultiCourse
        '
        Me.btnNextAfterMultiCourse.BackColor = System.Drawing.Color.SteelBlue
        Me.btnNextAfterMultiCourse.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnNextAfterMultiCourse.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnNextAfterMultiCourse.Location = New System.Drawing.Point(940, 24)
        Me.btnNextAfterMultiCourse.Margin = New System.Windows.Forms.Padding(2)
        Me.btnNextAfterMultiCourse.Name = "btnNextAfterMultiCourse"
        Me.btnNextAfterMultiCourse.Size = New System.Drawing.Size(96, 29)
        Me.btnNextAfterMultiCourse.TabIndex = 36
        Me.btnNextAfterMultiCourse.Text = "Next >>"
        Me.btnNextAfterMultiCourse.UseVisualStyleBackColor = False
        Me.btnNextAfterMultiCourse.Visible = False
        '
        'btnNext
        '
        Me.btnNext.BackColor = System.Drawing.Color.SteelBlue
        Me.btnNext.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnNext.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnNext.Location = New System.Drawing.Point(784, 24)
        Me.btnNext.Margin = New System.Windows.Forms.Padding(2)
        Me.btnNext.Name = "btnNext"
        Me.btnNext.Size = New System.Drawing.Size(96, 29)
        Me.btnNext.TabIndex = 35
        Me.btnNext.Text = "Next >>"
        Me.btnNext.UseVisualStyleBackColor = False
        Me.btnNext.Visible = False
        '
        'lblEnrolmentImportMessage
        '
        Me.lblEnrolmentImportMessage.AutoSize = True
        Me.lblEnrolmentImportMessage.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEnrolmentImportMessage.ForeColor = System.Drawing.Color.DarkBlue
        Me.lblEnrolmentImportMessage.Location = New System.Drawing.Point(19, 67)
        Me.lblEnrolmentImportMessage.Name = "lblEnrolmentImportMessage"
        Me.lblEnrolmentImportMessage.Size = New System.Drawing.Size(35, 20)
        Me.lblEnrolmentImportMessage.TabIndex = 34
        Me.lblEnrolmentImportMessage.Text = "text"
        Me.lblEnrolmentImportMessage.Visible = False
        '
        'lblProgressBar
        '
        Me.lblProgressBar.AutoSize = True
        Me.lblProgressBar.ForeColor = System.Drawing.Color.ForestGreen
        Me.lblProgressBar.Location = New System.Drawing.Point(349, 8)
        Me.lblProgressBar.Name = "lblProgressBar"
        Me.lblProgressBar.Size = New System.Drawing.Size(0, 13)
        Me.lblProgressBar.TabIndex = 32
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(239, 12)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(102, 10)
        Me.ProgressBar1.TabIndex = 31
        Me.ProgressBar1.Visible = False
        '
        'lblRowCount
        '
        Me.lblRowCount.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblRowCount.AutoSize = True
        Me.lblRowCount.Location = New System.Drawing.Point(8, 205)
        Me.lblRowCount.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblRowCount.Name = "lblRowCount"
        Me.lblRowCount.Size = New System.Drawing.Size(0, 13)
        Me.lblRowCount.TabIndex = 30
        '
        'btnReturntoStep1
        '
        Me.btnReturntoStep1.BackColor = System.Drawing.Color.SteelBlue
        Me.btnReturntoStep1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnReturntoStep1.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnReturntoStep1.Location = New System.Drawing.Point(9, 24)
        Me.btnReturntoStep1.Margin = New System.Windows.Forms.Padding(2)
        Me.btnReturntoStep1.Name = "btnReturntoStep1"
        Me.btnReturntoStep1.Size = New System.Drawing.Size(124, 29)
        Me.btnReturntoStep1.TabIndex = 29
        Me.btnReturntoStep1.Text = "< Return to Step 1"
        Me.btnReturntoStep1.UseVisualStyleBackColor = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.SteelBlue
        Me.Label2.Location = New System.Drawing.Point(8, 6)
        Me.Label2.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(216, 16)
        Me.Label2.TabIndex = 28
        Me.Label2.Text = "Step 2: Data Verification and Import"
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.AllowUserToDeleteRows = False
        Me.DataGridView1.AllowUserToResizeRows = False
        Me.DataGridView1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DataGridView1.BackgroundColor = System.Drawing.Color.WhiteSmoke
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
        Me.DataGridView1.Location = New System.Drawing.Point(9, 58)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.Size = New System.Drawing.Size(1261, 147)
        Me.DataGridView1.TabIndex = 27
        Me.DataGridView1.Visible = False
        '
        'btnContinueImport
        '
        Me.btnContinueImport.BackColor = System.Drawing.Color.SteelBlue
        Me.btnContinueImport.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnContinueImport.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnContinueImport.Location = New System.Drawing.Point(666, 24)
        Me.btnContinueImport.Margin = New System.Windows.Forms.Padding(2)
        Me.btnContinueImport.Name = "btnContinueImport"
        Me.btnContinueImport.Size = New System.Drawing.Size(96, 29)
        Me.btnContinueImport.TabIndex = 26
        Me.btnContinueImport.Text = "Finish Import"
        Me.btnContinueImport.UseVisualStyleBackColor = False
        Me.btnContinueImport.Visible = False
        '
        'lblImportInformation
        '
        Me.lblImportInformation.AutoSize = True
        Me.lblImportInformation.Location = New System.Drawing.Point(243, 32)
        Me.lblImportInformation.Name = "lblImportInformation"
        Me.lblImportInformation.Size = New System.Drawing.Size(100, 13)
        Me.lblImportInformation.TabIndex = 25
        Me.lblImportInformation.Text = "Import Information..."
        Me.lblImportInformation.Visible = False
        '
        'btnImportData
        '
        Me.btnImportData.BackColor = System.Drawing.Color.SteelBlue
        Me.btnImportData.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnImportData.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnImportData.Location = New System.Drawing.Point(138, 24)
        Me.btnImportData.Margin = New System.Windows.Forms.Padding(2)
        Me.btnImportData.Name = "btnImportData"
        Me.btnImportData.Size = New System.Drawing.Size(96, 29)
        Me.btnImportData.TabIndex = 23
        Me.btnImportData.Text = "Import Data"
        Me.btnImportData.UseVisualStyleBackColor = False
        '
        'ToolTipSummarise
        '
        Me.ToolTipSummarise.IsBalloon = True
        Me.ToolTipSummarise.UseFading = False
        '
        'CombinedImportData
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(1278, 556)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.pnlStep1)
        Me.Controls.Add(Me.pnlStep2)
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.Name = "CombinedImportData"
        Me.Text = "Combined Import"
        Me.pnlStep1.ResumeLayout(False)
        Me.pnlStep1.PerformLayout()
        Me.gb_FolderSettings.ResumeLayout(False)
        Me.gb_FolderSettings.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.grpSchedule.ResumeLayout(False)
        Me.grpSchedule.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.ImgInformation, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gb_XLSSettings.ResumeLayout(False)
        Me.gb_XLSSettings.PerformLayout()
        Me.gbCSV_Settings.ResumeLayout(False)
        Me.gbCSV_Settings.PerformLayout()
        Me.gbDataSource.ResumeLayout(False)
        Me.gbDataSource.PerformLayout()
        Me.gbImport.ResumeLayout(False)
        Me.gbImport.PerformLayout()
        Me.gb_SQLSettings.ResumeLayout(False)
        Me.gb_SQLSettings.PerformLayout()
        Me.pnlStep2.ResumeLayout(False)
        Me.pnlStep2.PerformLayout()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
