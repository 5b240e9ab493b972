<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ProcessCSV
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ProcessCSV))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnSelectCSVFile = New System.Windows.Forms.Button()
        Me.txtFileLocation = New System.Windows.Forms.TextBox()
        Me.txtProcessedFileLocation = New System.Windows.Forms.TextBox()
        Me.lblProcessedFile = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.lblMalformed = New System.Windows.Forms.Label()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(7, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(499, 65)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = resources.GetString("Label1.Text")
        '
        'btnSelectCSVFile
        '
        Me.btnSelectCSVFile.BackColor = System.Drawing.Color.SteelBlue
        Me.btnSelectCSVFile.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSelectCSVFile.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnSelectCSVFile.Location = New System.Drawing.Point(6, 95)
        Me.btnSelectCSVFile.Margin = New System.Windows.Forms.Padding(2)
        Me.btnSelectCSVFile.Name = "btnSelectCSVFile"
        Me.btnSelectCSVFile.Size = New System.Drawing.Size(99, 29)
        Me.btnSelectCSVFile.TabIndex = 19
        Me.btnSelectCSVFile.Text = "Select csv file"
        Me.btnSelectCSVFile.UseVisualStyleBackColor = False
        '
        'txtFileLocation
        '
        Me.txtFileLocation.Location = New System.Drawing.Point(6, 140)
        Me.txtFileLocation.Name = "txtFileLocation"
        Me.txtFileLocation.ReadOnly = True
        Me.txtFileLocation.Size = New System.Drawing.Size(496, 20)
        Me.txtFileLocation.TabIndex = 20
        '
        'txtProcessedFileLocation
        '
        Me.txtProcessedFileLocation.Location = New System.Drawing.Point(6, 189)
        Me.txtProcessedFileLocation.Name = "txtProcessedFileLocation"
        Me.txtProcessedFileLocation.ReadOnly = True
        Me.txtProcessedFileLocation.Size = New System.Drawing.Size(496, 20)
        Me.txtProcessedFileLocation.TabIndex = 21
        Me.txtProcessedFileLocation.Visible = False
        '
        'lblProcessedFile
        '
        Me.lblProcessedFile.AutoSize = True
        Me.lblProcessedFile.Location = New System.Drawing.Point(6, 167)
        Me.lblProcessedFile.Name = "lblProcessedFile"
        Me.lblProcessedFile.Size = New System.Drawing.Size(76, 13)
        Me.lblProcessedFile.TabIndex = 22
        Me.lblProcessedFile.Text = "Processed file:"
        Me.lblProcessedFile.Visible = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.lblMalformed)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.lblProcessedFile)
        Me.GroupBox1.Controls.Add(Me.btnSelectCSVFile)
        Me.GroupBox1.Controls.Add(Me.txtProcessedFileLocation)
        Me.GroupBox1.Controls.Add(Me.txtFileLocation)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 5)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(509, 252)
        Me.GroupBox1.TabIndex = 23
        Me.GroupBox1.TabStop = False
        '
        'lblMalformed
        '
        Me.lblMalformed.AutoSize = True
        Me.lblMalformed.ForeColor = System.Drawing.Color.Maroon
        Me.lblMalformed.Location = New System.Drawing.Point(7, 212)
        Me.lblMalformed.Name = "lblMalformed"
        Me.lblMalformed.Size = New System.Drawing.Size(24, 13)
        Me.lblMalformed.TabIndex = 23
        Me.lblMalformed.Text = "text"
        Me.lblMalformed.Visible = False
        '
        'ProcessCSV
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.ClientSize = New System.Drawing.Size(530, 269)
        Me.Controls.Add(Me.GroupBox1)
        Me.Name = "ProcessCSV"
        Me.Text = "ProcessCSV"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Label1 As Label
    Friend WithEvents btnSelectCSVFile As Button
    Friend WithEvents txtFileLocation As TextBox
    Friend WithEvents txtProcessedFileLocation As TextBox
    Friend WithEvents lblProcessedFile As Label
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents lblMalformed As Label
End Class
