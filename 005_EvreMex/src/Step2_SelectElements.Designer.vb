<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Step2_SelectElements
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Step2_SelectElements))
        Me.grpSelectElements = New System.Windows.Forms.GroupBox()
        Me.chkDatabase = New System.Windows.Forms.CheckBox()
        Me.chkClient = New System.Windows.Forms.CheckBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.grpSelectElements.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpSelectElements
        '
        Me.grpSelectElements.Controls.Add(Me.chkDatabase)
        Me.grpSelectElements.Controls.Add(Me.chkClient)
        Me.grpSelectElements.Location = New System.Drawing.Point(36, 39)
        Me.grpSelectElements.Name = "grpSelectElements"
        Me.grpSelectElements.Size = New System.Drawing.Size(300, 70)
        Me.grpSelectElements.TabIndex = 11
        Me.grpSelectElements.TabStop = False
        '
        'chkDatabase
        '
        Me.chkDatabase.AutoSize = True
        Me.chkDatabase.Location = New System.Drawing.Point(23, 20)
        Me.chkDatabase.Name = "chkDatabase"
        Me.chkDatabase.Size = New System.Drawing.Size(130, 17)
        Me.chkDatabase.TabIndex = 1
        Me.chkDatabase.Text = "SQL Server Database"
        Me.chkDatabase.UseVisualStyleBackColor = True
        '
        'chkClient
        '
        Me.chkClient.AutoSize = True
        Me.chkClient.Location = New System.Drawing.Point(23, 43)
        Me.chkClient.Name = "chkClient"
        Me.chkClient.Size = New System.Drawing.Size(107, 17)
        Me.chkClient.TabIndex = 0
        Me.chkClient.Text = "Client Application"
        Me.chkClient.UseVisualStyleBackColor = True
        Me.chkClient.Visible = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Label2.Location = New System.Drawing.Point(33, 11)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(192, 16)
        Me.Label2.TabIndex = 12
        Me.Label2.Text = "Select Element(s) to install"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(33, 171)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(447, 26)
        Me.Label1.TabIndex = 13
        Me.Label1.Text = "Client Application:" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "If selected, the next" &
    " step will allow you to select where to install the Client software on this PC." &
    Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.Label1.Visible = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(33, 123)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(481, 39)
        Me.Label3.TabIndex = 14
        Me.Label3.Text = resources.GetString("Label3.Text")
        '
        'Step2_SelectElements
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.grpSelectElements)
        Me.Name = "Step2_SelectElements"
        Me.Size = New System.Drawing.Size(600, 250)
        Me.grpSelectElements.ResumeLayout(False)
        Me.grpSelectElements.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents grpSelectElements As System.Windows.Forms.GroupBox
    Friend WithEvents chkDatabase As System.Windows.Forms.CheckBox
    Friend WithEvents chkClient As System.Windows.Forms.CheckBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label

End Class
