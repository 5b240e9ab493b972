<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EngMatImportData_Details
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
        Me.btnSave = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.cboDataSource = New System.Windows.Forms.ComboBox()
        Me.lblDataSource = New System.Windows.Forms.Label()
        Me.lblDBConnectionSuccess = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'btnSave
        '
        Me.btnSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnSave.BackColor = System.Drawing.Color.SteelBlue
        Me.btnSave.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSave.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnSave.Location = New System.Drawing.Point(206, 118)
        Me.btnSave.Margin = New System.Windows.Forms.Padding(2)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(67, 29)
        Me.btnSave.TabIndex = 12
        Me.btnSave.Text = "Save"
        Me.btnSave.UseVisualStyleBackColor = False
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.BackColor = System.Drawing.Color.SteelBlue
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnCancel.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnCancel.Location = New System.Drawing.Point(287, 118)
        Me.btnCancel.Margin = New System.Windows.Forms.Padding(2)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(67, 29)
        Me.btnCancel.TabIndex = 13
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = False
        '
        'cboDataSource
        '
        Me.cboDataSource.FormattingEnabled = True
        Me.cboDataSource.IntegralHeight = False
        Me.cboDataSource.Location = New System.Drawing.Point(88, 65)
        Me.cboDataSource.Margin = New System.Windows.Forms.Padding(2)
        Me.cboDataSource.Name = "cboDataSource"
        Me.cboDataSource.Size = New System.Drawing.Size(266, 21)
        Me.cboDataSource.TabIndex = 20
        '
        'lblDataSource
        '
        Me.lblDataSource.AutoSize = True
        Me.lblDataSource.Location = New System.Drawing.Point(12, 65)
        Me.lblDataSource.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblDataSource.Name = "lblDataSource"
        Me.lblDataSource.Size = New System.Drawing.Size(64, 13)
        Me.lblDataSource.TabIndex = 19
        Me.lblDataSource.Text = "DataSource"
        '
        'lblDBConnectionSuccess
        '
        Me.lblDBConnectionSuccess.AutoSize = True
        Me.lblDBConnectionSuccess.Location = New System.Drawing.Point(12, 9)
        Me.lblDBConnectionSuccess.Name = "lblDBConnectionSuccess"
        Me.lblDBConnectionSuccess.Size = New System.Drawing.Size(225, 26)
        Me.lblDBConnectionSuccess.TabIndex = 21
        Me.lblDBConnectionSuccess.Text = "Successfully connected to database." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Please select a datasou" & _
    "rce from the list below:"
        '
        'EngMatImportData_Details
        '
        Me.AcceptButton = Me.btnSave
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(365, 158)
        Me.Controls.Add(Me.lblDBConnectionSuccess)
        Me.Controls.Add(Me.cboDataSource)
        Me.Controls.Add(Me.lblDataSource)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnSave)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.Name = "EngMatImportData_Details"
        Me.Text = "EngMatImportData_Details"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents cboDataSource As System.Windows.Forms.ComboBox
    Friend WithEvents lblDataSource As System.Windows.Forms.Label
    Friend WithEvents lblDBConnectionSuccess As System.Windows.Forms.Label
End Class
