<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Step1_InstallUpgrade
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Step1_InstallUpgrade))
        Me.grp = New System.Windows.Forms.GroupBox()
        Me.rbUpgrade = New System.Windows.Forms.RadioButton()
        Me.rbInstall = New System.Windows.Forms.RadioButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.grp.SuspendLayout()
        Me.SuspendLayout()
        '
        'grp
        '
        Me.grp.Controls.Add(Me.rbUpgrade)
        Me.grp.Controls.Add(Me.rbInstall)
        Me.grp.Location = New System.Drawing.Point(36, 39)
        Me.grp.Name = "grp"
        Me.grp.Size = New System.Drawing.Size(300, 51)
        Me.grp.TabIndex = 0
        Me.grp.TabStop = False
        '
        'rbUpgrade
        '
        Me.rbUpgrade.AutoSize = True
        Me.rbUpgrade.Location = New System.Drawing.Point(106, 19)
        Me.rbUpgrade.Name = "rbUpgrade"
        Me.rbUpgrade.Size = New System.Drawing.Size(66, 17)
        Me.rbUpgrade.TabIndex = 1
        Me.rbUpgrade.Text = "Upgrade"
        Me.rbUpgrade.UseVisualStyleBackColor = True
        Me.rbUpgrade.Visible = False
        '
        'rbInstall
        '
        Me.rbInstall.AutoSize = True
        Me.rbInstall.Location = New System.Drawing.Point(15, 19)
        Me.rbInstall.Name = "rbInstall"
        Me.rbInstall.Size = New System.Drawing.Size(52, 17)
        Me.rbInstall.TabIndex = 0
        Me.rbInstall.Text = "Install"
        Me.rbInstall.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(33, 123)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(556, 52)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = resources.GetString("Label1.Text")
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Label2.Location = New System.Drawing.Point(33, 11)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(222, 16)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "QuavaRo Software Installation"
        '
        'Step1_InstallUpgrade
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.grp)
        Me.Name = "Step1_InstallUpgrade"
        Me.Size = New System.Drawing.Size(600, 250)
        Me.grp.ResumeLayout(False)
        Me.grp.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents grp As System.Windows.Forms.GroupBox
    Friend WithEvents rbUpgrade As System.Windows.Forms.RadioButton
    Friend WithEvents rbInstall As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label

End Class
