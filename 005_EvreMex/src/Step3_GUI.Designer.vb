<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Step3_GUI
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
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtGUIFolderLocation = New System.Windows.Forms.TextBox()
        Me.btnSelectLocation = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(33, 46)
        Me.Label2.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(82, 13)
        Me.Label2.TabIndex = 33
        Me.Label2.Text = "Client Files Path"
        '
        'txtGUIFolderLocation
        '
        Me.txtGUIFolderLocation.Location = New System.Drawing.Point(142, 43)
        Me.txtGUIFolderLocation.Margin = New System.Windows.Forms.Padding(2)
        Me.txtGUIFolderLocation.Name = "txtGUIFolderLocation"
        Me.txtGUIFolderLocation.Size = New System.Drawing.Size(288, 20)
        Me.txtGUIFolderLocation.TabIndex = 1
        '
        'btnSelectLocation
        '
        Me.btnSelectLocation.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnSelectLocation.BackColor = System.Drawing.Color.SteelBlue
        Me.btnSelectLocation.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSelectLocation.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnSelectLocation.Location = New System.Drawing.Point(434, 38)
        Me.btnSelectLocation.Margin = New System.Windows.Forms.Padding(2)
        Me.btnSelectLocation.Name = "btnSelectLocation"
        Me.btnSelectLocation.Size = New System.Drawing.Size(100, 29)
        Me.btnSelectLocation.TabIndex = 5
        Me.btnSelectLocation.Text = "Select Location"
        Me.btnSelectLocation.UseVisualStyleBackColor = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(33, 11)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(251, 16)
        Me.Label1.TabIndex = 37
        Me.Label1.Text = "Select Client files installation folder"
        '
        'Step3_GUI
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnSelectLocation)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtGUIFolderLocation)
        Me.Name = "Step3_GUI"
        Me.Size = New System.Drawing.Size(600, 250)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtGUIFolderLocation As System.Windows.Forms.TextBox
    Friend WithEvents btnSelectLocation As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
End Class
