<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Home_Details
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
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.txtVA = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtCA = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtQOE = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtEM = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtCohort = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.BackColor = System.Drawing.Color.SteelBlue
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnCancel.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnCancel.Location = New System.Drawing.Point(940, 432)
        Me.btnCancel.Margin = New System.Windows.Forms.Padding(2)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(67, 29)
        Me.btnCancel.TabIndex = 13
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = False
        '
        'txtVA
        '
        Me.txtVA.BackColor = System.Drawing.SystemColors.Window
        Me.txtVA.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtVA.ForeColor = System.Drawing.Color.Black
        Me.txtVA.Location = New System.Drawing.Point(12, 29)
        Me.txtVA.Multiline = True
        Me.txtVA.Name = "txtVA"
        Me.txtVA.ReadOnly = True
        Me.txtVA.Size = New System.Drawing.Size(993, 79)
        Me.txtVA.TabIndex = 14
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.ForeColor = System.Drawing.Color.SteelBlue
        Me.Label8.Location = New System.Drawing.Point(9, 9)
        Me.Label8.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(166, 16)
        Me.Label8.TabIndex = 59
        Me.Label8.Text = "Value Added (VA or L3VA)"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.SteelBlue
        Me.Label1.Location = New System.Drawing.Point(9, 111)
        Me.Label1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(177, 16)
        Me.Label1.TabIndex = 61
        Me.Label1.Text = "Completion / Attainment (CA)"
        '
        'txtCA
        '
        Me.txtCA.BackColor = System.Drawing.SystemColors.Window
        Me.txtCA.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCA.ForeColor = System.Drawing.Color.Black
        Me.txtCA.Location = New System.Drawing.Point(12, 131)
        Me.txtCA.Multiline = True
        Me.txtCA.Name = "txtCA"
        Me.txtCA.ReadOnly = True
        Me.txtCA.Size = New System.Drawing.Size(993, 80)
        Me.txtCA.TabIndex = 60
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.SteelBlue
        Me.Label2.Location = New System.Drawing.Point(9, 305)
        Me.Label2.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(179, 16)
        Me.Label2.TabIndex = 63
        Me.Label2.Text = "Qualifications on Entry (QOE)"
        '
        'txtQOE
        '
        Me.txtQOE.BackColor = System.Drawing.SystemColors.Window
        Me.txtQOE.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtQOE.ForeColor = System.Drawing.Color.Black
        Me.txtQOE.Location = New System.Drawing.Point(12, 325)
        Me.txtQOE.Multiline = True
        Me.txtQOE.Name = "txtQOE"
        Me.txtQOE.ReadOnly = True
        Me.txtQOE.Size = New System.Drawing.Size(993, 36)
        Me.txtQOE.TabIndex = 62
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.SteelBlue
        Me.Label3.Location = New System.Drawing.Point(9, 367)
        Me.Label3.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(129, 16)
        Me.Label3.TabIndex = 65
        Me.Label3.Text = "English / Maths (EM)"
        '
        'txtEM
        '
        Me.txtEM.BackColor = System.Drawing.SystemColors.Window
        Me.txtEM.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtEM.ForeColor = System.Drawing.Color.Black
        Me.txtEM.Location = New System.Drawing.Point(12, 387)
        Me.txtEM.Multiline = True
        Me.txtEM.Name = "txtEM"
        Me.txtEM.ReadOnly = True
        Me.txtEM.Size = New System.Drawing.Size(993, 36)
        Me.txtEM.TabIndex = 64
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.SteelBlue
        Me.Label4.Location = New System.Drawing.Point(9, 214)
        Me.Label4.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(206, 16)
        Me.Label4.TabIndex = 67
        Me.Label4.Text = "Other Cohorts used by OneGrade"
        '
        'txtCohort
        '
        Me.txtCohort.BackColor = System.Drawing.SystemColors.Window
        Me.txtCohort.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCohort.ForeColor = System.Drawing.Color.Black
        Me.txtCohort.Location = New System.Drawing.Point(12, 234)
        Me.txtCohort.Multiline = True
        Me.txtCohort.Name = "txtCohort"
        Me.txtCohort.ReadOnly = True
        Me.txtCohort.Size = New System.Drawing.Size(993, 60)
        Me.txtCohort.TabIndex = 66
        '
        'Home_Details
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(1018, 472)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.txtCohort)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtEM)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtQOE)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtCA)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.txtVA)
        Me.Controls.Add(Me.btnCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.Name = "Home_Details"
        Me.Text = "Glossary"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnCancel As Button
    Friend WithEvents txtVA As TextBox
    Friend WithEvents Label8 As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents txtCA As TextBox
    Friend WithEvents Label2 As Label
    Friend WithEvents txtQOE As TextBox
    Friend WithEvents Label3 As Label
    Friend WithEvents txtEM As TextBox
    Friend WithEvents Label4 As Label
    Friend WithEvents txtCohort As TextBox
End Class
