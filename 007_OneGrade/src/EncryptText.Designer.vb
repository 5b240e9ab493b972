<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EncryptText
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(EncryptText))
        Me.gb_Encrypt = New System.Windows.Forms.GroupBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.btnEncryptText = New System.Windows.Forms.Button()
        Me.lblPassword = New System.Windows.Forms.Label()
        Me.txtPassword = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.btnViewText = New System.Windows.Forms.Button()
        Me.txtEncryptedPassword = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.gb_Encrypt.SuspendLayout()
        Me.SuspendLayout()
        '
        'gb_Encrypt
        '
        Me.gb_Encrypt.Controls.Add(Me.txtEncryptedPassword)
        Me.gb_Encrypt.Controls.Add(Me.btnViewText)
        Me.gb_Encrypt.Controls.Add(Me.Label2)
        Me.gb_Encrypt.Controls.Add(Me.btnEncryptText)
        Me.gb_Encrypt.Controls.Add(Me.lblPassword)
        Me.gb_Encrypt.Controls.Add(Me.txtPassword)
        Me.gb_Encrypt.Location = New System.Drawing.Point(24, 80)
        Me.gb_Encrypt.Margin = New System.Windows.Forms.Padding(2)
        Me.gb_Encrypt.Name = "gb_Encrypt"
        Me.gb_Encrypt.Padding = New System.Windows.Forms.Padding(2)
        Me.gb_Encrypt.Size = New System.Drawing.Size(520, 151)
        Me.gb_Encrypt.TabIndex = 2
        Me.gb_Encrypt.TabStop = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(29, 115)
        Me.Label2.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(82, 13)
        Me.Label2.TabIndex = 20
        Me.Label2.Text = "Encrypted Text:"
        '
        'btnEncryptText
        '
        Me.btnEncryptText.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnEncryptText.BackColor = System.Drawing.Color.SteelBlue
        Me.btnEncryptText.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnEncryptText.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnEncryptText.Location = New System.Drawing.Point(32, 64)
        Me.btnEncryptText.Margin = New System.Windows.Forms.Padding(2)
        Me.btnEncryptText.Name = "btnEncryptText"
        Me.btnEncryptText.Size = New System.Drawing.Size(146, 29)
        Me.btnEncryptText.TabIndex = 8
        Me.btnEncryptText.Text = "Encrypt Password"
        Me.btnEncryptText.UseVisualStyleBackColor = False
        '
        'lblPassword
        '
        Me.lblPassword.AutoSize = True
        Me.lblPassword.Location = New System.Drawing.Point(29, 31)
        Me.lblPassword.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblPassword.Name = "lblPassword"
        Me.lblPassword.Size = New System.Drawing.Size(129, 13)
        Me.lblPassword.TabIndex = 9
        Me.lblPassword.Text = "Type your password here:"
        '
        'txtPassword
        '
        Me.txtPassword.Location = New System.Drawing.Point(164, 28)
        Me.txtPassword.Margin = New System.Windows.Forms.Padding(2)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPassword.Size = New System.Drawing.Size(227, 20)
        Me.txtPassword.TabIndex = 4
        Me.txtPassword.UseSystemPasswordChar = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(21, 26)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(523, 52)
        Me.Label1.TabIndex = 31
        Me.Label1.Text = resources.GetString("Label1.Text")
        '
        'btnViewText
        '
        Me.btnViewText.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnViewText.BackColor = System.Drawing.Color.SteelBlue
        Me.btnViewText.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnViewText.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnViewText.Location = New System.Drawing.Point(395, 27)
        Me.btnViewText.Margin = New System.Windows.Forms.Padding(2)
        Me.btnViewText.Name = "btnViewText"
        Me.btnViewText.Size = New System.Drawing.Size(79, 22)
        Me.btnViewText.TabIndex = 6
        Me.btnViewText.Text = "View Text"
        Me.btnViewText.UseVisualStyleBackColor = False
        '
        'txtEncryptedPassword
        '
        Me.txtEncryptedPassword.Location = New System.Drawing.Point(164, 112)
        Me.txtEncryptedPassword.Name = "txtEncryptedPassword"
        Me.txtEncryptedPassword.Size = New System.Drawing.Size(227, 20)
        Me.txtEncryptedPassword.TabIndex = 10
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(21, 246)
        Me.Label3.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(437, 26)
        Me.Label3.TabIndex = 21
        Me.Label3.Text = "When using the encrypted text as a password, prefix the Encrypted text with ENCRYPTED:" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(so OneGrade kno" &
    "ws that the password is encrypted and not plain text)."
        '
        'EncryptText
        '
        Me.AcceptButton = Me.btnEncryptText
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(598, 311)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.gb_Encrypt)
        Me.Name = "EncryptText"
        Me.Text = "Encrypt Password Text"
        Me.gb_Encrypt.ResumeLayout(False)
        Me.gb_Encrypt.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents gb_Encrypt As GroupBox
    Friend WithEvents btnEncryptText As Button
    Friend WithEvents lblPassword As Label
    Friend WithEvents txtPassword As TextBox
    Friend WithEvents Label1 As Label
    Friend WithEvents ToolTip1 As ToolTip
    Friend WithEvents Label2 As Label
    Friend WithEvents btnViewText As Button
    Friend WithEvents txtEncryptedPassword As TextBox
    Friend WithEvents Label3 As Label
End Class
