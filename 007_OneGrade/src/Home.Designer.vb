<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Home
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Home))
        Me.pnlStep1 = New System.Windows.Forms.Panel()
        Me.lblCombinedImportGuide = New System.Windows.Forms.LinkLabel()
        Me.lblStoringPasswords = New System.Windows.Forms.LinkLabel()
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel()
        Me.lblServiceRunning = New System.Windows.Forms.Label()
        Me.lblService = New System.Windows.Forms.Label()
        Me.lblLatestDeltaUserGuide = New System.Windows.Forms.LinkLabel()
        Me.lblRepopulateOGPtables = New System.Windows.Forms.Label()
        Me.btnRepopulateOGPTables = New System.Windows.Forms.Button()
        Me.btnOpenOneGradePlus = New System.Windows.Forms.Button()
        Me.lblGUIVersion = New System.Windows.Forms.Label()
        Me.lblQuickGuide9 = New System.Windows.Forms.LinkLabel()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.btnStatistics = New System.Windows.Forms.Button()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.btnGlossary = New System.Windows.Forms.Button()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.LinkLabelEmail = New System.Windows.Forms.LinkLabel()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.lblDBReindex = New System.Windows.Forms.Label()
        Me.btnReIndexDatabase = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.lblZalreRexcouk = New System.Windows.Forms.LinkLabel()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.lblWebCacheInfo = New System.Windows.Forms.Label()
        Me.btnClearWebCache = New System.Windows.Forms.Button()
        Me.btnLicenceKey = New System.Windows.Forms.Button()
        Me.btnDatabaseConfiguration = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.lblLatestEMUserGuide = New System.Windows.Forms.LinkLabel()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblLatestUserGuide = New System.Windows.Forms.LinkLabel()
        Me.lblLatestReleaseNotes = New System.Windows.Forms.LinkLabel()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.lblLicenceKey = New System.Windows.Forms.Label()
        Me.lblDBVersion = New System.Windows.Forms.Label()
        Me.lblDBName = New System.Windows.Forms.Label()
        Me.lblDBConnection = New System.Windows.Forms.Label()
        Me.lbl4 = New System.Windows.Forms.Label()
        Me.lbl3 = New System.Windows.Forms.Label()
        Me.lbl2 = New System.Windows.Forms.Label()
        Me.lbl1 = New System.Windows.Forms.Label()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.lblUserName = New System.Windows.Forms.Label()
        Me.pnlStep2 = New System.Windows.Forms.Panel()
        Me.NotifyIcon1 = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.pnlStep1.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlStep1
        '
        Me.pnlStep1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlStep1.Controls.Add(Me.lblCombinedImportGuide)
        Me.pnlStep1.Controls.Add(Me.lblStoringPasswords)
        Me.pnlStep1.Controls.Add(Me.LinkLabel1)
        Me.pnlStep1.Controls.Add(Me.lblServiceRunning)
        Me.pnlStep1.Controls.Add(Me.lblService)
        Me.pnlStep1.Controls.Add(Me.lblLatestDeltaUserGuide)
        Me.pnlStep1.Controls.Add(Me.lblRepopulateOGPtables)
        Me.pnlStep1.Controls.Add(Me.btnRepopulateOGPTables)
        Me.pnlStep1.Controls.Add(Me.btnOpenOneGradePlus)
        Me.pnlStep1.Controls.Add(Me.lblGUIVersion)
        Me.pnlStep1.Controls.Add(Me.lblQuickGuide9)
        Me.pnlStep1.Controls.Add(Me.Label15)
        Me.pnlStep1.Controls.Add(Me.Label14)
        Me.pnlStep1.Controls.Add(Me.btnStatistics)
        Me.pnlStep1.Controls.Add(Me.Label13)
        Me.pnlStep1.Controls.Add(Me.btnGlossary)
        Me.pnlStep1.Controls.Add(Me.Label8)
        Me.pnlStep1.Controls.Add(Me.Label7)
        Me.pnlStep1.Controls.Add(Me.LinkLabelEmail)
        Me.pnlStep1.Controls.Add(Me.Label6)
        Me.pnlStep1.Controls.Add(Me.lblDBReindex)
        Me.pnlStep1.Controls.Add(Me.btnReIndexDatabase)
        Me.pnlStep1.Controls.Add(Me.Button1)
        Me.pnlStep1.Controls.Add(Me.lblZalreRexcouk)
        Me.pnlStep1.Controls.Add(Me.Label5)
        Me.pnlStep1.Controls.Add(Me.lblWebCacheInfo)
        Me.pnlStep1.Controls.Add(Me.btnClearWebCache)
        Me.pnlStep1.Controls.Add(Me.btnLicenceKey)
        Me.pnlStep1.Controls.Add(Me.btnDatabaseConfiguration)
        Me.pnlStep1.Controls.Add(Me.Label4)
        Me.pnlStep1.Controls.Add(Me.Label3)
        Me.pnlStep1.Controls.Add(Me.lblLatestEMUserGuide)
        Me.pnlStep1.Controls.Add(Me.Label2)
        Me.pnlStep1.Controls.Add(Me.Label1)
        Me.pnlStep1.Controls.Add(Me.lblLatestUserGuide)
        Me.pnlStep1.Controls.Add(Me.lblLatestReleaseNotes)
        Me.pnlStep1.Controls.Add(Me.PictureBox1)
        Me.pnlStep1.Controls.Add(Me.lblLicenceKey)
        Me.pnlStep1.Controls.Add(Me.lblDBVersion)
        Me.pnlStep1.Controls.Add(Me.lblDBName)
        Me.pnlStep1.Controls.Add(Me.lblDBConnection)
        Me.pnlStep1.Controls.Add(Me.lbl4)
        Me.pnlStep1.Controls.Add(Me.lbl3)
        Me.pnlStep1.Controls.Add(Me.lbl2)
        Me.pnlStep1.Controls.Add(Me.lbl1)
        Me.pnlStep1.Controls.Add(Me.lblStatus)
        Me.pnlStep1.Controls.Add(Me.lblUserName)
        Me.pnlStep1.Location = New System.Drawing.Point(3, 4)
        Me.pnlStep1.Name = "pnlStep1"
        Me.pnlStep1.Size = New System.Drawing.Size(1086, 615)
        Me.pnlStep1.TabIndex = 26
        '
        'lblCombinedImportGuide
        '
        Me.lblCombinedImportGuide.AutoSize = True
        Me.lblCombinedImportGuide.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCombinedImportGuide.Location = New System.Drawing.Point(770, 371)
        Me.lblCombinedImportGuide.Name = "lblCombinedImportGuide"
        Me.lblCombinedImportGuide.Size = New System.Drawing.Size(32, 15)
        Me.lblCombinedImportGuide.TabIndex = 127
        Me.lblCombinedImportGuide.TabStop = True
        Me.lblCombinedImportGuide.Text = "here"
        '
        'lblStoringPasswords
        '
        Me.lblStoringPasswords.AutoSize = True
        Me.lblStoringPasswords.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStoringPasswords.Location = New System.Drawing.Point(388, 500)
        Me.lblStoringPasswords.Name = "lblStoringPasswords"
        Me.lblStoringPasswords.Size = New System.Drawing.Size(284, 15)
        Me.lblStoringPasswords.TabIndex = 124
        Me.lblStoringPasswords.TabStop = True
        Me.lblStoringPasswords.Text = "How Passwords are Used and Stored in OneGrade"
        '
        'LinkLabel1
        '
        Me.LinkLabel1.AutoSize = True
        Me.LinkLabel1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LinkLabel1.Location = New System.Drawing.Point(753, 157)
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.Size = New System.Drawing.Size(0, 15)
        Me.LinkLabel1.TabIndex = 76
        '
        'lblServiceRunning
        '
        Me.lblServiceRunning.AutoSize = True
        Me.lblServiceRunning.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblServiceRunning.Location = New System.Drawing.Point(147, 184)
        Me.lblServiceRunning.Name = "lblServiceRunning"
        Me.lblServiceRunning.Size = New System.Drawing.Size(26, 15)
        Me.lblServiceRunning.TabIndex = 10
        Me.lblServiceRunning.Text = "text"
        '
        'lblService
        '
        Me.lblService.AutoSize = True
        Me.lblService.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblService.Location = New System.Drawing.Point(42, 184)
        Me.lblService.Name = "lblService"
        Me.lblService.Size = New System.Drawing.Size(87, 15)
        Me.lblService.TabIndex = 74
        Me.lblService.Text = "Service Status:"
        '
        'lblLatestDeltaUserGuide
        '
        Me.lblLatestDeltaUserGuide.AutoSize = True
        Me.lblLatestDeltaUserGuide.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLatestDeltaUserGuide.Location = New System.Drawing.Point(388, 481)
        Me.lblLatestDeltaUserGuide.Name = "lblLatestDeltaUserGuide"
        Me.lblLatestDeltaUserGuide.Size = New System.Drawing.Size(137, 15)
        Me.lblLatestDeltaUserGuide.TabIndex = 123
        Me.lblLatestDeltaUserGuide.TabStop = True
        Me.lblLatestDeltaUserGuide.Text = "Latest Delta User Guide"
        '
        'lblRepopulateOGPtables
        '
        Me.lblRepopulateOGPtables.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblRepopulateOGPtables.AutoSize = True
        Me.lblRepopulateOGPtables.BackColor = System.Drawing.Color.Transparent
        Me.lblRepopulateOGPtables.ForeColor = System.Drawing.Color.Green
        Me.lblRepopulateOGPtables.Location = New System.Drawing.Point(290, 539)
        Me.lblRepopulateOGPtables.Name = "lblRepopulateOGPtables"
        Me.lblRepopulateOGPtables.Size = New System.Drawing.Size(48, 13)
        Me.lblRepopulateOGPtables.TabIndex = 72
        Me.lblRepopulateOGPtables.Text = "OGPInfo"
        Me.lblRepopulateOGPtables.Visible = False
        '
        'btnRepopulateOGPTables
        '
        Me.btnRepopulateOGPTables.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnRepopulateOGPTables.BackColor = System.Drawing.Color.SteelBlue
        Me.btnRepopulateOGPTables.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnRepopulateOGPTables.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnRepopulateOGPTables.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnRepopulateOGPTables.Location = New System.Drawing.Point(150, 534)
        Me.btnRepopulateOGPTables.Margin = New System.Windows.Forms.Padding(2)
        Me.btnRepopulateOGPTables.Name = "btnRepopulateOGPTables"
        Me.btnRepopulateOGPTables.Size = New System.Drawing.Size(135, 29)
        Me.btnRepopulateOGPTables.TabIndex = 15
        Me.btnRepopulateOGPTables.Text = "Repopulate OGP Tables"
        Me.btnRepopulateOGPTables.UseVisualStyleBackColor = False
        '
        'btnOpenOneGradePlus
        '
        Me.btnOpenOneGradePlus.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnOpenOneGradePlus.BackColor = System.Drawing.Color.SteelBlue
        Me.btnOpenOneGradePlus.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnOpenOneGradePlus.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnOpenOneGradePlus.Location = New System.Drawing.Point(14, 534)
        Me.btnOpenOneGradePlus.Margin = New System.Windows.Forms.Padding(2)
        Me.btnOpenOneGradePlus.Name = "btnOpenOneGradePlus"
        Me.btnOpenOneGradePlus.Size = New System.Drawing.Size(128, 29)
        Me.btnOpenOneGradePlus.TabIndex = 14
        Me.btnOpenOneGradePlus.Text = "Open OneGradePlus"
        Me.btnOpenOneGradePlus.UseVisualStyleBackColor = False
        '
        'lblGUIVersion
        '
        Me.lblGUIVersion.AutoSize = True
        Me.lblGUIVersion.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblGUIVersion.Location = New System.Drawing.Point(262, 63)
        Me.lblGUIVersion.Name = "lblGUIVersion"
        Me.lblGUIVersion.Size = New System.Drawing.Size(69, 15)
        Me.lblGUIVersion.TabIndex = 70
        Me.lblGUIVersion.Text = "GUIVersion"
        '
        'lblQuickGuide9
        '
        Me.lblQuickGuide9.AutoSize = True
        Me.lblQuickGuide9.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblQuickGuide9.Location = New System.Drawing.Point(803, 78)
        Me.lblQuickGuide9.Name = "lblQuickGuide9"
        Me.lblQuickGuide9.Size = New System.Drawing.Size(32, 15)
        Me.lblQuickGuide9.TabIndex = 69
        Me.lblQuickGuide9.TabStop = True
        Me.lblQuickGuide9.Text = "here"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.Location = New System.Drawing.Point(388, 48)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(460, 45)
        Me.Label15.TabIndex = 66
        Me.Label15.Text = resources.GetString("Label15.Text")
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.ForeColor = System.Drawing.Color.SteelBlue
        Me.Label14.Location = New System.Drawing.Point(388, 30)
        Me.Label14.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(279, 18)
        Me.Label14.TabIndex = 65
        Me.Label14.Text = "VA Imported Data and Mapping Statistics:"
        '
        'btnStatistics
        '
        Me.btnStatistics.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnStatistics.BackColor = System.Drawing.Color.SteelBlue
        Me.btnStatistics.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnStatistics.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnStatistics.Location = New System.Drawing.Point(853, 50)
        Me.btnStatistics.Margin = New System.Windows.Forms.Padding(2)
        Me.btnStatistics.Name = "btnStatistics"
        Me.btnStatistics.Size = New System.Drawing.Size(128, 29)
        Me.btnStatistics.TabIndex = 64
        Me.btnStatistics.Text = "Statistics"
        Me.btnStatistics.UseVisualStyleBackColor = False
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.Location = New System.Drawing.Point(388, 407)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(430, 15)
        Me.Label13.TabIndex = 63
        Me.Label13.Text = "We recommend reading the latest Release Notes and User Guides for details:"
        '
        'btnGlossary
        '
        Me.btnGlossary.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnGlossary.BackColor = System.Drawing.Color.SteelBlue
        Me.btnGlossary.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnGlossary.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnGlossary.Location = New System.Drawing.Point(150, 468)
        Me.btnGlossary.Margin = New System.Windows.Forms.Padding(2)
        Me.btnGlossary.Name = "btnGlossary"
        Me.btnGlossary.Size = New System.Drawing.Size(135, 29)
        Me.btnGlossary.TabIndex = 11
        Me.btnGlossary.Text = "Glossary"
        Me.btnGlossary.UseVisualStyleBackColor = False
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.ForeColor = System.Drawing.Color.SteelBlue
        Me.Label8.Location = New System.Drawing.Point(388, 540)
        Me.Label8.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(143, 18)
        Me.Label8.TabIndex = 58
        Me.Label8.Text = "Enquiries && Support:"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(388, 563)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(42, 15)
        Me.Label7.TabIndex = 57
        Me.Label7.Text = "Email:"
        '
        'LinkLabelEmail
        '
        Me.LinkLabelEmail.AutoSize = True
        Me.LinkLabelEmail.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LinkLabelEmail.Location = New System.Drawing.Point(436, 563)
        Me.LinkLabelEmail.Name = "LinkLabelEmail"
        Me.LinkLabelEmail.Size = New System.Drawing.Size(167, 15)
        Me.LinkLabelEmail.TabIndex = 126
        Me.LinkLabelEmail.TabStop = True
        Me.LinkLabelEmail.Text = "onegrade@vendor.example"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(388, 587)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(134, 15)
        Me.Label6.TabIndex = 54
        Me.Label6.Text = "Tel:         01632 960000"
        '
        'lblDBReindex
        '
        Me.lblDBReindex.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblDBReindex.AutoSize = True
        Me.lblDBReindex.BackColor = System.Drawing.Color.Transparent
        Me.lblDBReindex.ForeColor = System.Drawing.Color.Green
        Me.lblDBReindex.Location = New System.Drawing.Point(290, 507)
        Me.lblDBReindex.Name = "lblDBReindex"
        Me.lblDBReindex.Size = New System.Drawing.Size(80, 13)
        Me.lblDBReindex.TabIndex = 53
        Me.lblDBReindex.Text = "DBReIndexInfo"
        Me.lblDBReindex.Visible = False
        '
        'btnReIndexDatabase
        '
        Me.btnReIndexDatabase.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnReIndexDatabase.BackColor = System.Drawing.Color.SteelBlue
        Me.btnReIndexDatabase.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnReIndexDatabase.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnReIndexDatabase.Location = New System.Drawing.Point(150, 501)
        Me.btnReIndexDatabase.Margin = New System.Windows.Forms.Padding(2)
        Me.btnReIndexDatabase.Name = "btnReIndexDatabase"
        Me.btnReIndexDatabase.Size = New System.Drawing.Size(135, 29)
        Me.btnReIndexDatabase.TabIndex = 13
        Me.btnReIndexDatabase.Text = "ReIndex Database"
        Me.btnReIndexDatabase.UseVisualStyleBackColor = False
        '
        'Button1
        '
        Me.Button1.BackColor = System.Drawing.Color.Transparent
        Me.Button1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.Button1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button1.ForeColor = System.Drawing.Color.Transparent
        Me.Button1.Image = My.Resources.Resources.refresh
        Me.Button1.Location = New System.Drawing.Point(13, 190)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(23, 23)
        Me.Button1.TabIndex = 2
        Me.Button1.UseVisualStyleBackColor = False
        '
        'lblZalreRexcouk
        '
        Me.lblZalreRexcouk.AutoSize = True
        Me.lblZalreRexcouk.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblZalreRexcouk.Location = New System.Drawing.Point(879, 519)
        Me.lblZalreRexcouk.Name = "lblZalreRexcouk"
        Me.lblZalreRexcouk.Size = New System.Drawing.Size(32, 15)
        Me.lblZalreRexcouk.TabIndex = 125
        Me.lblZalreRexcouk.TabStop = True
        Me.lblZalreRexcouk.Text = "here"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(388, 519)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(494, 15)
        Me.Label5.TabIndex = 49
        Me.Label5.Text = "Find out more about the OneGrade VA, EM, Delta, OneGradePlus and Markbook modules"
        '
        'lblWebCacheInfo
        '
        Me.lblWebCacheInfo.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblWebCacheInfo.AutoSize = True
        Me.lblWebCacheInfo.BackColor = System.Drawing.Color.Transparent
        Me.lblWebCacheInfo.ForeColor = System.Drawing.Color.Green
        Me.lblWebCacheInfo.Location = New System.Drawing.Point(11, 598)
        Me.lblWebCacheInfo.Name = "lblWebCacheInfo"
        Me.lblWebCacheInfo.Size = New System.Drawing.Size(79, 13)
        Me.lblWebCacheInfo.TabIndex = 48
        Me.lblWebCacheInfo.Text = "WebCacheInfo"
        Me.lblWebCacheInfo.Visible = False
        '
        'btnClearWebCache
        '
        Me.btnClearWebCache.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnClearWebCache.BackColor = System.Drawing.Color.SteelBlue
        Me.btnClearWebCache.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnClearWebCache.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnClearWebCache.Location = New System.Drawing.Point(14, 567)
        Me.btnClearWebCache.Margin = New System.Windows.Forms.Padding(2)
        Me.btnClearWebCache.Name = "btnClearWebCache"
        Me.btnClearWebCache.Size = New System.Drawing.Size(128, 29)
        Me.btnClearWebCache.TabIndex = 16
        Me.btnClearWebCache.Text = "Clear Web Cache"
        Me.btnClearWebCache.UseVisualStyleBackColor = False
        '
        'btnLicenceKey
        '
        Me.btnLicenceKey.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnLicenceKey.BackColor = System.Drawing.Color.SteelBlue
        Me.btnLicenceKey.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnLicenceKey.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnLicenceKey.Location = New System.Drawing.Point(14, 468)
        Me.btnLicenceKey.Margin = New System.Windows.Forms.Padding(2)
        Me.btnLicenceKey.Name = "btnLicenceKey"
        Me.btnLicenceKey.Size = New System.Drawing.Size(128, 29)
        Me.btnLicenceKey.TabIndex = 10
        Me.btnLicenceKey.Text = "Licence Key"
        Me.btnLicenceKey.UseVisualStyleBackColor = False
        '
        'btnDatabaseConfiguration
        '
        Me.btnDatabaseConfiguration.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnDatabaseConfiguration.BackColor = System.Drawing.Color.SteelBlue
        Me.btnDatabaseConfiguration.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnDatabaseConfiguration.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnDatabaseConfiguration.Location = New System.Drawing.Point(14, 501)
        Me.btnDatabaseConfiguration.Margin = New System.Windows.Forms.Padding(2)
        Me.btnDatabaseConfiguration.Name = "btnDatabaseConfiguration"
        Me.btnDatabaseConfiguration.Size = New System.Drawing.Size(128, 29)
        Me.btnDatabaseConfiguration.TabIndex = 12
        Me.btnDatabaseConfiguration.Text = "Database Connection"
        Me.btnDatabaseConfiguration.UseVisualStyleBackColor = False
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.SteelBlue
        Me.Label4.Location = New System.Drawing.Point(388, 245)
        Me.Label4.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(201, 18)
        Me.Label4.TabIndex = 18
        Me.Label4.Text = "Recent releases also include:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(388, 266)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(563, 135)
        Me.Label3.TabIndex = 19
        Me.Label3.Text = resources.GetString("Label3.Text")
        '
        'lblLatestEMUserGuide
        '
        Me.lblLatestEMUserGuide.AutoSize = True
        Me.lblLatestEMUserGuide.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLatestEMUserGuide.Location = New System.Drawing.Point(388, 462)
        Me.lblLatestEMUserGuide.Name = "lblLatestEMUserGuide"
        Me.lblLatestEMUserGuide.Size = New System.Drawing.Size(192, 15)
        Me.lblLatestEMUserGuide.TabIndex = 122
        Me.lblLatestEMUserGuide.TabStop = True
        Me.lblLatestEMUserGuide.Text = "Latest English / Maths User Guide"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.SteelBlue
        Me.Label2.Location = New System.Drawing.Point(388, 115)
        Me.Label2.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(106, 18)
        Me.Label2.TabIndex = 16
        Me.Label2.Text = "Version 1.42.1:"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(388, 138)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(645, 120)
        Me.Label1.TabIndex = 17
        Me.Label1.Text = resources.GetString("Label1.Text")
        '
        'lblLatestUserGuide
        '
        Me.lblLatestUserGuide.AutoSize = True
        Me.lblLatestUserGuide.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLatestUserGuide.Location = New System.Drawing.Point(388, 443)
        Me.lblLatestUserGuide.Name = "lblLatestUserGuide"
        Me.lblLatestUserGuide.Size = New System.Drawing.Size(105, 15)
        Me.lblLatestUserGuide.TabIndex = 121
        Me.lblLatestUserGuide.TabStop = True
        Me.lblLatestUserGuide.Text = "Latest User Guide"
        '
        'lblLatestReleaseNotes
        '
        Me.lblLatestReleaseNotes.AutoSize = True
        Me.lblLatestReleaseNotes.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLatestReleaseNotes.Location = New System.Drawing.Point(388, 424)
        Me.lblLatestReleaseNotes.Name = "lblLatestReleaseNotes"
        Me.lblLatestReleaseNotes.Size = New System.Drawing.Size(124, 15)
        Me.lblLatestReleaseNotes.TabIndex = 120
        Me.lblLatestReleaseNotes.TabStop = True
        Me.lblLatestReleaseNotes.Text = "Latest Release Notes"
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = My.Resources.Resources.OneGradeTransparent300
        Me.PictureBox1.Location = New System.Drawing.Point(14, 8)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(308, 58)
        Me.PictureBox1.TabIndex = 11
        Me.PictureBox1.TabStop = False
        '
        'lblLicenceKey
        '
        Me.lblLicenceKey.AutoSize = True
        Me.lblLicenceKey.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLicenceKey.Location = New System.Drawing.Point(147, 204)
        Me.lblLicenceKey.Name = "lblLicenceKey"
        Me.lblLicenceKey.Size = New System.Drawing.Size(10, 15)
        Me.lblLicenceKey.TabIndex = 10
        Me.lblLicenceKey.Text = " "
        '
        'lblDBVersion
        '
        Me.lblDBVersion.AutoSize = True
        Me.lblDBVersion.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDBVersion.Location = New System.Drawing.Point(147, 164)
        Me.lblDBVersion.Name = "lblDBVersion"
        Me.lblDBVersion.Size = New System.Drawing.Size(26, 15)
        Me.lblDBVersion.TabIndex = 9
        Me.lblDBVersion.Text = "text"
        '
        'lblDBName
        '
        Me.lblDBName.AutoSize = True
        Me.lblDBName.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDBName.Location = New System.Drawing.Point(147, 144)
        Me.lblDBName.Name = "lblDBName"
        Me.lblDBName.Size = New System.Drawing.Size(26, 15)
        Me.lblDBName.TabIndex = 8
        Me.lblDBName.Text = "text"
        '
        'lblDBConnection
        '
        Me.lblDBConnection.AutoSize = True
        Me.lblDBConnection.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDBConnection.Location = New System.Drawing.Point(147, 124)
        Me.lblDBConnection.Name = "lblDBConnection"
        Me.lblDBConnection.Size = New System.Drawing.Size(26, 15)
        Me.lblDBConnection.TabIndex = 7
        Me.lblDBConnection.Text = "text"
        '
        'lbl4
        '
        Me.lbl4.AutoSize = True
        Me.lbl4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl4.Location = New System.Drawing.Point(42, 204)
        Me.lbl4.Name = "lbl4"
        Me.lbl4.Size = New System.Drawing.Size(76, 15)
        Me.lbl4.TabIndex = 6
        Me.lbl4.Text = "Licence Key:"
        '
        'lbl3
        '
        Me.lbl3.AutoSize = True
        Me.lbl3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl3.Location = New System.Drawing.Point(11, 164)
        Me.lbl3.Name = "lbl3"
        Me.lbl3.Size = New System.Drawing.Size(107, 15)
        Me.lbl3.TabIndex = 5
        Me.lbl3.Text = "Database Version:"
        '
        'lbl2
        '
        Me.lbl2.AutoSize = True
        Me.lbl2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl2.Location = New System.Drawing.Point(11, 144)
        Me.lbl2.Name = "lbl2"
        Me.lbl2.Size = New System.Drawing.Size(100, 15)
        Me.lbl2.TabIndex = 4
        Me.lbl2.Text = "Database Name:"
        '
        'lbl1
        '
        Me.lbl1.AutoSize = True
        Me.lbl1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl1.Location = New System.Drawing.Point(11, 124)
        Me.lbl1.Name = "lbl1"
        Me.lbl1.Size = New System.Drawing.Size(128, 15)
        Me.lbl1.TabIndex = 3
        Me.lbl1.Text = "Database Connection:"
        '
        'lblStatus
        '
        Me.lblStatus.AutoSize = True
        Me.lblStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStatus.ForeColor = System.Drawing.Color.SteelBlue
        Me.lblStatus.Location = New System.Drawing.Point(11, 101)
        Me.lblStatus.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(214, 18)
        Me.lblStatus.TabIndex = 1
        Me.lblStatus.Text = "System Information and Status:"
        '
        'lblUserName
        '
        Me.lblUserName.AutoSize = True
        Me.lblUserName.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblUserName.Location = New System.Drawing.Point(11, 78)
        Me.lblUserName.Name = "lblUserName"
        Me.lblUserName.Size = New System.Drawing.Size(45, 15)
        Me.lblUserName.TabIndex = 0
        Me.lblUserName.Text = "Label3"
        '
        'pnlStep2
        '
        Me.pnlStep2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlStep2.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.pnlStep2.Location = New System.Drawing.Point(3, 550)
        Me.pnlStep2.Name = "pnlStep2"
        Me.pnlStep2.Size = New System.Drawing.Size(1086, 98)
        Me.pnlStep2.TabIndex = 27
        Me.pnlStep2.Visible = False
        '
        'NotifyIcon1
        '
        Me.NotifyIcon1.Text = "NotifyIcon1"
        Me.NotifyIcon1.Visible = True
        '
        'Home
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(1091, 650)
        Me.Controls.Add(Me.pnlStep1)
        Me.Controls.Add(Me.pnlStep2)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.Name = "Home"
        Me.Text = "Home"
        Me.pnlStep1.ResumeLayout(False)
        Me.pnlStep1.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlStep1 As System.Windows.Forms.Panel
    Friend WithEvents pnlStep2 As System.Windows.Forms.Panel
    Friend WithEvents lblUserName As System.Windows.Forms.Label
    Friend WithEvents lblLicenceKey As System.Windows.Forms.Label
    Friend WithEvents lblDBVersion As System.Windows.Forms.Label
    Friend WithEvents lblDBName As System.Windows.Forms.Label
    Friend WithEvents lblDBConnection As System.Windows.Forms.Label
    Friend WithEvents lbl4 As System.Windows.Forms.Label
    Friend WithEvents lbl3 As System.Windows.Forms.Label
    Friend WithEvents lbl2 As System.Windows.Forms.Label
    Friend WithEvents lbl1 As System.Windows.Forms.Label
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents lblLatestReleaseNotes As System.Windows.Forms.LinkLabel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblLatestUserGuide As System.Windows.Forms.LinkLabel
    Friend WithEvents lblLatestEMUserGuide As System.Windows.Forms.LinkLabel
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents btnDatabaseConfiguration As System.Windows.Forms.Button
    Friend WithEvents btnLicenceKey As System.Windows.Forms.Button
    Friend WithEvents btnClearWebCache As System.Windows.Forms.Button
    Friend WithEvents lblWebCacheInfo As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents lblZalreRexcouk As System.Windows.Forms.LinkLabel
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents btnReIndexDatabase As System.Windows.Forms.Button
    Friend WithEvents lblDBReindex As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents LinkLabelEmail As System.Windows.Forms.LinkLabel
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents btnGlossary As System.Windows.Forms.Button
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents btnStatistics As System.Windows.Forms.Button
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents lblQuickGuide9 As System.Windows.Forms.LinkLabel
    Friend WithEvents lblGUIVersion As System.Windows.Forms.Label
    Friend WithEvents btnOpenOneGradePlus As System.Windows.Forms.Button
    Friend WithEvents btnRepopulateOGPTables As System.Windows.Forms.Button
    Friend WithEvents lblRepopulateOGPtables As System.Windows.Forms.Label
    Friend WithEvents lblLatestDeltaUserGuide As System.Windows.Forms.LinkLabel
    Friend WithEvents lblServiceRunning As System.Windows.Forms.Label
    Friend WithEvents lblService As System.Windows.Forms.Label
    Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel
    Friend WithEvents lblStoringPasswords As System.Windows.Forms.LinkLabel
    Friend WithEvents lblCombinedImportGuide As System.Windows.Forms.LinkLabel
    Friend WithEvents NotifyIcon1 As System.Windows.Forms.NotifyIcon
End Class
