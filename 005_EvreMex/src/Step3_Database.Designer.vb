<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Step3_Database
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Step3_Database))
        Me.gb_SQLSettings = New System.Windows.Forms.GroupBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txttimeout = New System.Windows.Forms.TextBox()
        Me.ImgUserAccountInfo = New System.Windows.Forms.PictureBox()
        Me.lblTestConnection = New System.Windows.Forms.Label()
        Me.ImgInformation = New System.Windows.Forms.PictureBox()
        Me.btnTestConnection = New System.Windows.Forms.Button()
        Me.lblPassword = New System.Windows.Forms.Label()
        Me.lblUserName = New System.Windows.Forms.Label()
        Me.txtPassword = New System.Windows.Forms.TextBox()
        Me.txtUserName = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.chkWinAuth = New System.Windows.Forms.CheckBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtServer = New System.Windows.Forms.TextBox()
        Me.txtDBFolderLocation = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtDatabase = New System.Windows.Forms.TextBox()
        Me.btnSelectLocation = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.chkEmptyDBalreadyexists = New System.Windows.Forms.CheckBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.ImgEmptyDBInfo = New System.Windows.Forms.PictureBox()
        Me.ChkCreateDBFilePath = New System.Windows.Forms.CheckBox()
        Me.gb_SQLSettings.SuspendLayout()
        CType(Me.ImgUserAccountInfo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImgInformation, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImgEmptyDBInfo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'gb_SQLSettings
        '
        Me.gb_SQLSettings.Controls.Add(Me.Label7)
        Me.gb_SQLSettings.Controls.Add(Me.txttimeout)
        Me.gb_SQLSettings.Controls.Add(Me.ImgUserAccountInfo)
        Me.gb_SQLSettings.Controls.Add(Me.lblTestConnection)
        Me.gb_SQLSettings.Controls.Add(Me.ImgInformation)
        Me.gb_SQLSettings.Controls.Add(Me.btnTestConnection)
        Me.gb_SQLSettings.Controls.Add(Me.lblPassword)
        Me.gb_SQLSettings.Controls.Add(Me.lblUserName)
        Me.gb_SQLSettings.Controls.Add(Me.txtPassword)
        Me.gb_SQLSettings.Controls.Add(Me.txtUserName)
        Me.gb_SQLSettings.Controls.Add(Me.Label6)
        Me.gb_SQLSettings.Controls.Add(Me.chkWinAuth)
        Me.gb_SQLSettings.Controls.Add(Me.Label4)
        Me.gb_SQLSettings.Controls.Add(Me.txtServer)
        Me.gb_SQLSettings.Location = New System.Drawing.Point(28, 102)
        Me.gb_SQLSettings.Margin = New System.Windows.Forms.Padding(2)
        Me.gb_SQLSettings.Name = "gb_SQLSettings"
        Me.gb_SQLSettings.Padding = New System.Windows.Forms.Padding(2)
        Me.gb_SQLSettings.Size = New System.Drawing.Size(566, 142)
        Me.gb_SQLSettings.TabIndex = 31
        Me.gb_SQLSettings.TabStop = False
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(290, 45)
        Me.Label7.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(45, 13)
        Me.Label7.TabIndex = 53
        Me.Label7.Text = "Timeout"
        '
        'txttimeout
        '
        Me.txttimeout.Location = New System.Drawing.Point(346, 41)
        Me.txttimeout.Margin = New System.Windows.Forms.Padding(2)
        Me.txttimeout.Name = "txttimeout"
        Me.txttimeout.Size = New System.Drawing.Size(183, 20)
        Me.txttimeout.TabIndex = 32
        '
        'ImgUserAccountInfo
        '
        Me.ImgUserAccountInfo.BackColor = System.Drawing.Color.Transparent
        Me.ImgUserAccountInfo.Image = CType(resources.GetObject("ImgUserAccountInfo.Image"), System.Drawing.Image)
        Me.ImgUserAccountInfo.InitialImage = CType(resources.GetObject("ImgUserAccountInfo.InitialImage"), System.Drawing.Image)
        Me.ImgUserAccountInfo.Location = New System.Drawing.Point(534, 66)
        Me.ImgUserAccountInfo.Name = "ImgUserAccountInfo"
        Me.ImgUserAccountInfo.Size = New System.Drawing.Size(21, 21)
        Me.ImgUserAccountInfo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.ImgUserAccountInfo.TabIndex = 51
        Me.ImgUserAccountInfo.TabStop = False
        '
        'lblTestConnection
        '
        Me.lblTestConnection.AutoSize = True
        Me.lblTestConnection.ForeColor = System.Drawing.Color.Green
        Me.lblTestConnection.Location = New System.Drawing.Point(201, 108)
        Me.lblTestConnection.Name = "lblTestConnection"
        Me.lblTestConnection.Size = New System.Drawing.Size(39, 13)
        Me.lblTestConnection.TabIndex = 50
        Me.lblTestConnection.Text = "Label5"
        Me.lblTestConnection.Visible = False
        '
        'ImgInformation
        '
        Me.ImgInformation.BackColor = System.Drawing.Color.Transparent
        Me.ImgInformation.Image = CType(resources.GetObject("ImgInformation.Image"), System.Drawing.Image)
        Me.ImgInformation.InitialImage = CType(resources.GetObject("ImgInformation.InitialImage"), System.Drawing.Image)
        Me.ImgInformation.Location = New System.Drawing.Point(534, 17)
        Me.ImgInformation.Name = "ImgInformation"
        Me.ImgInformation.Size = New System.Drawing.Size(21, 21)
        Me.ImgInformation.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.ImgInformation.TabIndex = 20
        Me.ImgInformation.TabStop = False
        '
        'btnTestConnection
        '
        Me.btnTestConnection.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnTestConnection.BackColor = System.Drawing.Color.SteelBlue
        Me.btnTestConnection.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnTestConnection.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnTestConnection.Location = New System.Drawing.Point(76, 100)
        Me.btnTestConnection.Margin = New System.Windows.Forms.Padding(2)
        Me.btnTestConnection.Name = "btnTestConnection"
        Me.btnTestConnection.Size = New System.Drawing.Size(120, 29)
        Me.btnTestConnection.TabIndex = 45
        Me.btnTestConnection.Text = "Test Connection"
        Me.btnTestConnection.UseVisualStyleBackColor = False
        '
        'lblPassword
        '
        Me.lblPassword.AutoSize = True
        Me.lblPassword.Location = New System.Drawing.Point(290, 68)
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
        Me.txtPassword.Location = New System.Drawing.Point(346, 66)
        Me.txtPassword.Margin = New System.Windows.Forms.Padding(2)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPassword.Size = New System.Drawing.Size(183, 20)
        Me.txtPassword.TabIndex = 40
        '
        'txtUserName
        '
        Me.txtUserName.Enabled = False
        Me.txtUserName.Location = New System.Drawing.Point(76, 66)
        Me.txtUserName.Margin = New System.Windows.Forms.Padding(2)
        Me.txtUserName.Name = "txtUserName"
        Me.txtUserName.Size = New System.Drawing.Size(183, 20)
        Me.txtUserName.TabIndex = 35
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
        Me.chkWinAuth.TabIndex = 30
        Me.chkWinAuth.UseVisualStyleBackColor = True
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
        'txtServer
        '
        Me.txtServer.Location = New System.Drawing.Point(76, 17)
        Me.txtServer.Margin = New System.Windows.Forms.Padding(2)
        Me.txtServer.Name = "txtServer"
        Me.txtServer.Size = New System.Drawing.Size(453, 20)
        Me.txtServer.TabIndex = 25
        '
        'txtDBFolderLocation
        '
        Me.txtDBFolderLocation.Location = New System.Drawing.Point(142, 78)
        Me.txtDBFolderLocation.Margin = New System.Windows.Forms.Padding(2)
        Me.txtDBFolderLocation.Name = "txtDBFolderLocation"
        Me.txtDBFolderLocation.Size = New System.Drawing.Size(271, 20)
        Me.txtDBFolderLocation.TabIndex = 10
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(33, 81)
        Me.Label1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(102, 13)
        Me.Label1.TabIndex = 21
        Me.Label1.Text = "Database Files Path"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(33, 46)
        Me.Label2.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(84, 13)
        Me.Label2.TabIndex = 33
        Me.Label2.Text = "Database Name"
        '
        'txtDatabase
        '
        Me.txtDatabase.Location = New System.Drawing.Point(142, 43)
        Me.txtDatabase.Margin = New System.Windows.Forms.Padding(2)
        Me.txtDatabase.Name = "txtDatabase"
        Me.txtDatabase.Size = New System.Drawing.Size(271, 20)
        Me.txtDatabase.TabIndex = 1
        '
        'btnSelectLocation
        '
        Me.btnSelectLocation.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnSelectLocation.BackColor = System.Drawing.Color.SteelBlue
        Me.btnSelectLocation.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSelectLocation.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnSelectLocation.Location = New System.Drawing.Point(417, 73)
        Me.btnSelectLocation.Margin = New System.Windows.Forms.Padding(2)
        Me.btnSelectLocation.Name = "btnSelectLocation"
        Me.btnSelectLocation.Size = New System.Drawing.Size(100, 29)
        Me.btnSelectLocation.TabIndex = 15
        Me.btnSelectLocation.Text = "Select Location"
        Me.btnSelectLocation.UseVisualStyleBackColor = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Label3.Location = New System.Drawing.Point(33, 11)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(534, 16)
        Me.Label3.TabIndex = 36
        Me.Label3.Text = "Select database name, installation folder and SQL Server connection details"
        '
        'chkEmptyDBalreadyexists
        '
        Me.chkEmptyDBalreadyexists.AutoSize = True
        Me.chkEmptyDBalreadyexists.Location = New System.Drawing.Point(525, 46)
        Me.chkEmptyDBalreadyexists.Margin = New System.Windows.Forms.Padding(2)
        Me.chkEmptyDBalreadyexists.Name = "chkEmptyDBalreadyexists"
        Me.chkEmptyDBalreadyexists.Size = New System.Drawing.Size(15, 14)
        Me.chkEmptyDBalreadyexists.TabIndex = 5
        Me.chkEmptyDBalreadyexists.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(414, 37)
        Me.Label5.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(110, 26)
        Me.Label5.TabIndex = 3
        Me.Label5.Text = "This empty DB has" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & " already been created"
        '
        'ImgEmptyDBInfo
        '
        Me.ImgEmptyDBInfo.BackColor = System.Drawing.Color.Transparent
        Me.ImgEmptyDBInfo.Image = CType(resources.GetObject("ImgEmptyDBInfo.Image"), System.Drawing.Image)
        Me.ImgEmptyDBInfo.InitialImage = CType(resources.GetObject("ImgEmptyDBInfo.InitialImage"), System.Drawing.Image)
        Me.ImgEmptyDBInfo.Location = New System.Drawing.Point(562, 42)
        Me.ImgEmptyDBInfo.Name = "ImgEmptyDBInfo"
        Me.ImgEmptyDBInfo.Size = New System.Drawing.Size(21, 21)
        Me.ImgEmptyDBInfo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.ImgEmptyDBInfo.TabIndex = 46
        Me.ImgEmptyDBInfo.TabStop = False
        '
        'ChkCreateDBFilePath
        '
        Me.ChkCreateDBFilePath.AutoSize = True
        Me.ChkCreateDBFilePath.Checked = True
        Me.ChkCreateDBFilePath.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkCreateDBFilePath.Location = New System.Drawing.Point(525, 80)
        Me.ChkCreateDBFilePath.Name = "ChkCreateDBFilePath"
        Me.ChkCreateDBFilePath.Size = New System.Drawing.Size(63, 17)
        Me.ChkCreateDBFilePath.TabIndex = 17
        Me.ChkCreateDBFilePath.Text = "Create?"
        Me.ChkCreateDBFilePath.UseVisualStyleBackColor = True
        '
        'Step3_Database
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ChkCreateDBFilePath)
        Me.Controls.Add(Me.ImgEmptyDBInfo)
        Me.Controls.Add(Me.chkEmptyDBalreadyexists)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.btnSelectLocation)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtDatabase)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtDBFolderLocation)
        Me.Controls.Add(Me.gb_SQLSettings)
        Me.Name = "Step3_Database"
        Me.Size = New System.Drawing.Size(596, 250)
        Me.gb_SQLSettings.ResumeLayout(False)
        Me.gb_SQLSettings.PerformLayout()
        CType(Me.ImgUserAccountInfo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImgInformation, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImgEmptyDBInfo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents gb_SQLSettings As GroupBox
    Friend WithEvents ImgInformation As PictureBox
    Friend WithEvents btnTestConnection As Button
    Friend WithEvents lblPassword As Label
    Friend WithEvents lblUserName As Label
    Friend WithEvents txtPassword As TextBox
    Friend WithEvents txtUserName As TextBox
    Friend WithEvents Label6 As Label
    Friend WithEvents chkWinAuth As CheckBox
    Friend WithEvents Label4 As Label
    Friend WithEvents txtServer As TextBox
    Friend WithEvents txtDBFolderLocation As TextBox
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents txtDatabase As TextBox
    Friend WithEvents btnSelectLocation As Button
    Friend WithEvents Label3 As Label
    Friend WithEvents lblTestConnection As Label
    Friend WithEvents chkEmptyDBalreadyexists As CheckBox
    Friend WithEvents Label5 As Label
    Friend WithEvents ImgEmptyDBInfo As PictureBox
    Friend WithEvents ImgUserAccountInfo As PictureBox
    Friend WithEvents ChkCreateDBFilePath As CheckBox
    Friend WithEvents Label7 As Label
    Friend WithEvents txttimeout As TextBox
End Class
