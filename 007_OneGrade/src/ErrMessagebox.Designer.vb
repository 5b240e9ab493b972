<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ErrMessagebox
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ErrMessagebox))
        Me.txtMessage = New System.Windows.Forms.TextBox()
        Me.llMoreDetails = New System.Windows.Forms.LinkLabel()
        Me.txtMoreDetails = New System.Windows.Forms.TextBox()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCopy = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'txtMessage
        '
        Me.txtMessage.BackColor = System.Drawing.Color.White
        Me.txtMessage.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtMessage.Location = New System.Drawing.Point(12, 12)
        Me.txtMessage.Multiline = True
        Me.txtMessage.Name = "txtMessage"
        Me.txtMessage.ReadOnly = True
        Me.txtMessage.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtMessage.Size = New System.Drawing.Size(468, 90)
        Me.txtMessage.TabIndex = 1
        '
        'llMoreDetails
        '
        Me.llMoreDetails.AutoSize = True
        Me.llMoreDetails.Location = New System.Drawing.Point(12, 105)
        Me.llMoreDetails.Name = "llMoreDetails"
        Me.llMoreDetails.Size = New System.Drawing.Size(75, 13)
        Me.llMoreDetails.TabIndex = 2
        Me.llMoreDetails.TabStop = True
        Me.llMoreDetails.Text = "More Details..."
        '
        'txtMoreDetails
        '
        Me.txtMoreDetails.BackColor = System.Drawing.Color.White
        Me.txtMoreDetails.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtMoreDetails.Location = New System.Drawing.Point(12, 119)
        Me.txtMoreDetails.Multiline = True
        Me.txtMoreDetails.Name = "txtMoreDetails"
        Me.txtMoreDetails.ReadOnly = True
        Me.txtMoreDetails.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtMoreDetails.Size = New System.Drawing.Size(469, 10)
        Me.txtMoreDetails.TabIndex = 3
        Me.txtMoreDetails.Visible = False
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnOK.BackColor = System.Drawing.Color.SteelBlue
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnOK.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnOK.Location = New System.Drawing.Point(392, 135)
        Me.btnOK.Margin = New System.Windows.Forms.Padding(2)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(89, 29)
        Me.btnOK.TabIndex = 20
        Me.btnOK.Text = "Close"
        Me.btnOK.UseVisualStyleBackColor = False
        '
        'btnCopy
        '
        Me.btnCopy.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnCopy.BackColor = System.Drawing.Color.SteelBlue
        Me.btnCopy.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnCopy.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnCopy.Location = New System.Drawing.Point(12, 135)
        Me.btnCopy.Margin = New System.Windows.Forms.Padding(2)
        Me.btnCopy.Name = "btnCopy"
        Me.btnCopy.Size = New System.Drawing.Size(89, 29)
        Me.btnCopy.TabIndex = 21
        Me.btnCopy.Text = "Copy Details"
        Me.btnCopy.UseVisualStyleBackColor = False
        Me.btnCopy.Visible = False
        '
        'ErrMessagebox
        '
        Me.AcceptButton = Me.llMoreDetails
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnOK
        Me.ClientSize = New System.Drawing.Size(492, 175)
        Me.Controls.Add(Me.btnCopy)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.txtMoreDetails)
        Me.Controls.Add(Me.llMoreDetails)
        Me.Controls.Add(Me.txtMessage)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ErrMessagebox"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents txtMessage As TextBox
    Friend WithEvents llMoreDetails As LinkLabel
    Friend WithEvents txtMoreDetails As TextBox
    Friend WithEvents btnOK As Button
    Friend WithEvents btnCopy As Button
End Class
