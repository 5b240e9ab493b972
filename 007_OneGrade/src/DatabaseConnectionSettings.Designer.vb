<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class DatabaseConnectionSettings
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DatabaseConnectionSettings))
        Me.gb_SQLSettings = New System.Windows.Forms.GroupBox()
        Me.lblSaveInfo = New System.Windows.Forms.Label()
        Me.ImgInformation = New System.Windows.Forms.PictureBox()
        Me.btnTestConnection = New System.Windows.Forms.Button()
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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.lbltimeout = New System.Windows.Forms.Label()
        Me.txtTimeout = New System.Windows.Forms.TextBox()
        Me.gb_SQLSettings.SuspendLayout()
        CType(Me.ImgInformation, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'gb_SQLSettings
        '
        Me.gb_SQLSettings.Controls.Add(Me.lbltimeout)
        Me.gb_SQLSettings.Controls.Add(Me.txtTimeout)
        Me.gb_SQLSettings.Controls.Add(Me.lblSaveInfo)
        Me.gb_SQLSettings.Controls.Add(Me.ImgInformation)
        Me.gb_SQLSettings.Controls.Add(Me.btnTestConnection)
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
        Me.gb_SQLSettings.Location = New System.Drawing.Point(24, 67)
        Me.gb_SQLSettings.Margin = New System.Windows.Forms.Padding(2)
        Me.gb_SQLSettings.Name = "gb_SQLSettings"
        Me.gb_SQLSettings.Padding = New System.Windows.Forms.Padding(2)
        Me.gb_SQLSettings.Size = New System.Drawing.Size(468, 185)
        Me.gb_SQLSettings.TabIndex = 30
        Me.gb_SQLSettings.TabStop = False
        '
        'lblSaveInfo
        '
        Me.lblSaveInfo.AutoSize = True
        Me.lblSaveInfo.BackColor = System.Drawing.Color.Transparent
        Me.lblSaveInfo.ForeColor = System.Drawing.Color.Green
        Me.lblSaveInfo.Location = New System.Drawing.Point(159, 151)
        Me.lblSaveInfo.Name = "lblSaveInfo"
        Me.lblSaveInfo.Size = New System.Drawing.Size(50, 13)
        Me.lblSaveInfo.TabIndex = 49
        Me.lblSaveInfo.Text = "SaveInfo"
        Me.lblSaveInfo.Visible = False
        '
        'ImgInformation
        '
        Me.ImgInformation.BackColor = System.Drawing.Color.Transparent
        Me.ImgInformation.Image = CType(resources.GetObject("ImgInformation.Image"), System.Drawing.Image)
        Me.ImgInformation.InitialImage = CType(resources.GetObject("ImgInformation.InitialImage"), System.Drawing.Image)
        Me.ImgInformation.Location = New System.Drawing.Point(225, 17)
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
        Me.btnTestConnection.Location = New System.Drawing.Point(8, 143)
        Me.btnTestConnection.Margin = New System.Windows.Forms.Padding(2)
        Me.btnTestConnection.Name = "btnTestConnection"
        Me.btnTestConnection.Size = New System.Drawing.Size(146, 29)
        Me.btnTestConnection.TabIndex = 19
        Me.btnTestConnection.Text = "Test Connection && Save"
        Me.btnTestConnection.UseVisualStyleBackColor = False
        '
        'lblPassword
        '
        Me.lblPassword.AutoSize = True
        Me.lblPassword.Location = New System.Drawing.Point(254, 68)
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
        Me.txtPassword.Location = New System.Drawing.Point(310, 66)
        Me.txtPassword.Margin = New System.Windows.Forms.Padding(2)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPassword.Size = New System.Drawing.Size(144, 20)
        Me.txtPassword.TabIndex = 16
        '
        'txtUserName
        '
        Me.txtUserName.Enabled = False
        Me.txtUserName.Location = New System.Drawing.Point(76, 66)
        Me.txtUserName.Margin = New System.Windows.Forms.Padding(2)
        Me.txtUserName.Name = "txtUserName"
        Me.txtUserName.Size = New System.Drawing.Size(144, 20)
        Me.txtUserName.TabIndex = 15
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
        Me.Label5.Location = New System.Drawing.Point(254, 20)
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
        Me.txtDatabase.Location = New System.Drawing.Point(310, 17)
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
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(21, 26)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(471, 39)
        Me.Label1.TabIndex = 31
        Me.Label1.Text = resources.GetString("Label1.Text")
        '
        'lbltimeout
        '
        Me.lbltimeout.AutoSize = True
        Me.lbltimeout.Location = New System.Drawing.Point(4, 102)
        Me.lbltimeout.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lbltimeout.Name = "lbltimeout"
        Me.lbltimeout.Size = New System.Drawing.Size(45, 13)
        Me.lbltimeout.TabIndex = 50
        Me.lbltimeout.Text = "Timeout"
        '
        'txtTimeout
        '
        Me.txtTimeout.Location = New System.Drawing.Point(76, 100)
        Me.txtTimeout.Margin = New System.Windows.Forms.Padding(2)
        Me.txtTimeout.Name = "txtTimeout"
        Me.txtTimeout.Size = New System.Drawing.Size(144, 20)
        Me.txtTimeout.TabIndex = 17
        '
        'DatabaseConnectionSettings
        '
        Me.AcceptButton = Me.btnTestConnection
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(598, 347)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.gb_SQLSettings)
        Me.Name = "DatabaseConnectionSettings"
        Me.Text = "DatabaseConnectionSettings"
        Me.gb_SQLSettings.ResumeLayout(False)
        Me.gb_SQLSettings.PerformLayout()
        CType(Me.ImgInformation, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents gb_SQLSettings As GroupBox
    Friend WithEvents btnTestConnection As Button
    Friend WithEvents lblPassword As Label
    Friend WithEvents lblUserName As Label
    Friend WithEvents txtPassword As TextBox
    Friend WithEvents txtUserName As TextBox
    Friend WithEvents Label6 As Label
    Friend WithEvents chkWinAuth As CheckBox
    Friend WithEvents Label5 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents txtDatabase As TextBox
    Friend WithEvents txtServer As TextBox
    Friend WithEvents Label1 As Label
    Friend WithEvents ToolTip1 As ToolTip
    Friend WithEvents ImgInformation As PictureBox
    Friend WithEvents lblSaveInfo As Label
    Friend WithEvents lbltimeout As Label
    Friend WithEvents txtTimeout As TextBox
End Class
