<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Main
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Main))
        Me.btnBack = New System.Windows.Forms.Button()
        Me.btnNext = New System.Windows.Forms.Button()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.lblExtractMessage = New System.Windows.Forms.Label()
        Me.lblMessage = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.Step5_Finish1 = New EvreMex.Step5_Finish()
        Me.Step4_Confirm1 = New EvreMex.Step4_Confirm()
        Me.Step3_GUI1 = New EvreMex.Step3_GUI()
        Me.Step3_Database1 = New EvreMex.Step3_Database()
        Me.Step2_SelectElements1 = New EvreMex.Step2_SelectElements()
        Me.Step1_InstallUpgrade1 = New EvreMex.Step1_InstallUpgrade()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnBack
        '
        Me.btnBack.BackColor = System.Drawing.Color.SteelBlue
        Me.btnBack.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnBack.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnBack.Location = New System.Drawing.Point(445, 276)
        Me.btnBack.Name = "btnBack"
        Me.btnBack.Size = New System.Drawing.Size(75, 23)
        Me.btnBack.TabIndex = 3
        Me.btnBack.Text = "<< Back"
        Me.btnBack.UseVisualStyleBackColor = False
        Me.btnBack.Visible = False
        '
        'btnNext
        '
        Me.btnNext.BackColor = System.Drawing.Color.SteelBlue
        Me.btnNext.Enabled = False
        Me.btnNext.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnNext.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnNext.Location = New System.Drawing.Point(538, 276)
        Me.btnNext.Name = "btnNext"
        Me.btnNext.Size = New System.Drawing.Size(75, 23)
        Me.btnNext.TabIndex = 4
        Me.btnNext.Text = "Next >>"
        Me.btnNext.UseVisualStyleBackColor = False
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(42, 103)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(571, 23)
        Me.ProgressBar1.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.ProgressBar1.TabIndex = 14
        Me.ProgressBar1.Visible = False
        '
        'lblExtractMessage
        '
        Me.lblExtractMessage.AutoSize = True
        Me.lblExtractMessage.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblExtractMessage.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lblExtractMessage.Location = New System.Drawing.Point(39, 129)
        Me.lblExtractMessage.Name = "lblExtractMessage"
        Me.lblExtractMessage.Size = New System.Drawing.Size(292, 16)
        Me.lblExtractMessage.TabIndex = 39
        Me.lblExtractMessage.Text = "Extracting installation files.  Please wait..."
        Me.lblExtractMessage.Visible = False
        '
        'lblMessage
        '
        Me.lblMessage.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblMessage.Location = New System.Drawing.Point(39, 156)
        Me.lblMessage.Name = "lblMessage"
        Me.lblMessage.Size = New System.Drawing.Size(575, 100)
        Me.lblMessage.TabIndex = 40
        Me.lblMessage.Text = "lblMessage"
        Me.lblMessage.Visible = False
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(220, 22)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(200, 61)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox1.TabIndex = 41
        Me.PictureBox1.TabStop = False
        '
        'Step5_Finish1
        '
        Me.Step5_Finish1.BackColor = System.Drawing.SystemColors.Control
        Me.Step5_Finish1.Location = New System.Drawing.Point(266, 293)
        Me.Step5_Finish1.Name = "Step5_Finish1"
        Me.Step5_Finish1.Size = New System.Drawing.Size(31, 18)
        Me.Step5_Finish1.TabIndex = 9
        '
        'Step4_Confirm1
        '
        Me.Step4_Confirm1.BackColor = System.Drawing.SystemColors.Control
        Me.Step4_Confirm1.Location = New System.Drawing.Point(229, 293)
        Me.Step4_Confirm1.Name = "Step4_Confirm1"
        Me.Step4_Confirm1.Size = New System.Drawing.Size(30, 18)
        Me.Step4_Confirm1.TabIndex = 8
        '
        'Step3_GUI1
        '
        Me.Step3_GUI1.BackColor = System.Drawing.SystemColors.Control
        Me.Step3_GUI1.Location = New System.Drawing.Point(191, 293)
        Me.Step3_GUI1.Name = "Step3_GUI1"
        Me.Step3_GUI1.Size = New System.Drawing.Size(31, 18)
        Me.Step3_GUI1.TabIndex = 7
        '
        'Step3_Database1
        '
        Me.Step3_Database1.BackColor = System.Drawing.SystemColors.Control
        Me.Step3_Database1.Location = New System.Drawing.Point(154, 293)
        Me.Step3_Database1.Name = "Step3_Database1"
        Me.Step3_Database1.Size = New System.Drawing.Size(30, 18)
        Me.Step3_Database1.TabIndex = 6
        '
        'Step2_SelectElements1
        '
        Me.Step2_SelectElements1.BackColor = System.Drawing.SystemColors.Control
        Me.Step2_SelectElements1.Location = New System.Drawing.Point(114, 293)
        Me.Step2_SelectElements1.Name = "Step2_SelectElements1"
        Me.Step2_SelectElements1.Size = New System.Drawing.Size(34, 18)
        Me.Step2_SelectElements1.TabIndex = 5
        '
        'Step1_InstallUpgrade1
        '
        Me.Step1_InstallUpgrade1.BackColor = System.Drawing.SystemColors.Control
        Me.Step1_InstallUpgrade1.Location = New System.Drawing.Point(77, 293)
        Me.Step1_InstallUpgrade1.Name = "Step1_InstallUpgrade1"
        Me.Step1_InstallUpgrade1.Size = New System.Drawing.Size(31, 18)
        Me.Step1_InstallUpgrade1.TabIndex = 0
        '
        'Main
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(647, 324)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.lblMessage)
        Me.Controls.Add(Me.lblExtractMessage)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.Step5_Finish1)
        Me.Controls.Add(Me.Step4_Confirm1)
        Me.Controls.Add(Me.Step3_GUI1)
        Me.Controls.Add(Me.Step3_Database1)
        Me.Controls.Add(Me.Step2_SelectElements1)
        Me.Controls.Add(Me.btnNext)
        Me.Controls.Add(Me.btnBack)
        Me.Controls.Add(Me.Step1_InstallUpgrade1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Main"
        Me.Text = "OneGrade Installer v1.0.0.0"
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Step1_InstallUpgrade1 As Step1_InstallUpgrade
    Friend WithEvents btnBack As Button
    Friend WithEvents btnNext As Button
    Friend WithEvents Step2_SelectElements1 As Step2_SelectElements
    Friend WithEvents Step3_Database1 As Step3_Database
    Friend WithEvents Step3_GUI1 As Step3_GUI
    Friend WithEvents Step4_Confirm1 As Step4_Confirm
    Friend WithEvents Step5_Finish1 As Step5_Finish
    Friend WithEvents ProgressBar1 As ProgressBar
    Friend WithEvents lblExtractMessage As Label
    Friend WithEvents lblMessage As Label
    Friend WithEvents PictureBox1 As PictureBox
End Class
