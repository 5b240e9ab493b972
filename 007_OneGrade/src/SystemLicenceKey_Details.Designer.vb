<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SystemLicenceKey_Details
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
        Me.Panelbtns = New System.Windows.Forms.Panel()
        Me.lblSaveInfo = New System.Windows.Forms.Label()
        Me.btnSaveandClose = New System.Windows.Forms.Button()
        Me.btnAddAnother = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnNext = New System.Windows.Forms.Button()
        Me.btnBack = New System.Windows.Forms.Button()
        Me.lblProduct = New System.Windows.Forms.Label()
        Me.cboProduct = New System.Windows.Forms.ComboBox()
        Me.lblLicenceKey = New System.Windows.Forms.Label()
        Me.lblOrganisationCode = New System.Windows.Forms.Label()
        Me.txtOrganisationCode = New System.Windows.Forms.TextBox()
        Me.lblOrganisationDescription = New System.Windows.Forms.Label()
        Me.txtOrganisationDescription = New System.Windows.Forms.TextBox()
        Me.txtLicenceKey = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Panelbtns.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panelbtns
        '
        Me.Panelbtns.Controls.Add(Me.lblSaveInfo)
        Me.Panelbtns.Controls.Add(Me.btnSaveandClose)
        Me.Panelbtns.Controls.Add(Me.btnAddAnother)
        Me.Panelbtns.Controls.Add(Me.btnCancel)
        Me.Panelbtns.Controls.Add(Me.btnNext)
        Me.Panelbtns.Controls.Add(Me.btnBack)
        Me.Panelbtns.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panelbtns.Location = New System.Drawing.Point(0, 177)
        Me.Panelbtns.Margin = New System.Windows.Forms.Padding(2)
        Me.Panelbtns.Name = "Panelbtns"
        Me.Panelbtns.Size = New System.Drawing.Size(563, 61)
        Me.Panelbtns.TabIndex = 13
        '
        'lblSaveInfo
        '
        Me.lblSaveInfo.AutoSize = True
        Me.lblSaveInfo.BackColor = System.Drawing.Color.Transparent
        Me.lblSaveInfo.ForeColor = System.Drawing.Color.Green
        Me.lblSaveInfo.Location = New System.Drawing.Point(243, -1)
        Me.lblSaveInfo.Name = "lblSaveInfo"
        Me.lblSaveInfo.Size = New System.Drawing.Size(50, 13)
        Me.lblSaveInfo.TabIndex = 48
        Me.lblSaveInfo.Text = "SaveInfo"
        Me.lblSaveInfo.Visible = False
        '
        'btnSaveandClose
        '
        Me.btnSaveandClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSaveandClose.BackColor = System.Drawing.Color.SteelBlue
        Me.btnSaveandClose.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSaveandClose.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnSaveandClose.Location = New System.Drawing.Point(387, 14)
        Me.btnSaveandClose.Margin = New System.Windows.Forms.Padding(2)
        Me.btnSaveandClose.Name = "btnSaveandClose"
        Me.btnSaveandClose.Size = New System.Drawing.Size(93, 29)
        Me.btnSaveandClose.TabIndex = 13
        Me.btnSaveandClose.Text = "Save && Close"
        Me.btnSaveandClose.UseVisualStyleBackColor = False
        '
        'btnAddAnother
        '
        Me.btnAddAnother.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAddAnother.BackColor = System.Drawing.Color.SteelBlue
        Me.btnAddAnother.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnAddAnother.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnAddAnother.Location = New System.Drawing.Point(290, 14)
        Me.btnAddAnother.Margin = New System.Windows.Forms.Padding(2)
        Me.btnAddAnother.Name = "btnAddAnother"
        Me.btnAddAnother.Size = New System.Drawing.Size(93, 29)
        Me.btnAddAnother.TabIndex = 12
        Me.btnAddAnother.Text = "Add Another"
        Me.btnAddAnother.UseVisualStyleBackColor = False
        Me.btnAddAnother.Visible = False
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.BackColor = System.Drawing.Color.SteelBlue
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnCancel.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnCancel.Location = New System.Drawing.Point(484, 14)
        Me.btnCancel.Margin = New System.Windows.Forms.Padding(2)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(67, 29)
        Me.btnCancel.TabIndex = 14
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = False
        '
        'btnNext
        '
        Me.btnNext.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnNext.BackColor = System.Drawing.Color.SteelBlue
        Me.btnNext.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnNext.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnNext.Location = New System.Drawing.Point(93, 14)
        Me.btnNext.Margin = New System.Windows.Forms.Padding(2)
        Me.btnNext.Name = "btnNext"
        Me.btnNext.Size = New System.Drawing.Size(67, 29)
        Me.btnNext.TabIndex = 11
        Me.btnNext.Text = "Next >"
        Me.btnNext.UseVisualStyleBackColor = False
        '
        'btnBack
        '
        Me.btnBack.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnBack.BackColor = System.Drawing.Color.SteelBlue
        Me.btnBack.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnBack.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnBack.Location = New System.Drawing.Point(22, 14)
        Me.btnBack.Margin = New System.Windows.Forms.Padding(2)
        Me.btnBack.Name = "btnBack"
        Me.btnBack.Size = New System.Drawing.Size(67, 29)
        Me.btnBack.TabIndex = 10
        Me.btnBack.Text = "< Back"
        Me.btnBack.UseVisualStyleBackColor = False
        '
        'lblProduct
        '
        Me.lblProduct.AutoSize = True
        Me.lblProduct.Location = New System.Drawing.Point(15, 15)
        Me.lblProduct.Name = "lblProduct"
        Me.lblProduct.Size = New System.Drawing.Size(44, 13)
        Me.lblProduct.TabIndex = 56
        Me.lblProduct.Text = "Product"
        '
        'cboProduct
        '
        Me.cboProduct.FormattingEnabled = True
        Me.cboProduct.Location = New System.Drawing.Point(140, 12)
        Me.cboProduct.Name = "cboProduct"
        Me.cboProduct.Size = New System.Drawing.Size(177, 21)
        Me.cboProduct.TabIndex = 1
        '
        'lblLicenceKey
        '
        Me.lblLicenceKey.AutoSize = True
        Me.lblLicenceKey.Location = New System.Drawing.Point(15, 94)
        Me.lblLicenceKey.Name = "lblLicenceKey"
        Me.lblLicenceKey.Size = New System.Drawing.Size(66, 13)
        Me.lblLicenceKey.TabIndex = 53
        Me.lblLicenceKey.Text = "Licence Key"
        '
        'lblOrganisationCode
        '
        Me.lblOrganisationCode.AutoSize = True
        Me.lblOrganisationCode.Location = New System.Drawing.Point(15, 68)
        Me.lblOrganisationCode.Name = "lblOrganisationCode"
        Me.lblOrganisationCode.Size = New System.Drawing.Size(94, 13)
        Me.lblOrganisationCode.TabIndex = 52
        Me.lblOrganisationCode.Text = "Organisation Code"
        '
        'txtOrganisationCode
        '
        Me.txtOrganisationCode.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtOrganisationCode.Location = New System.Drawing.Point(140, 65)
        Me.txtOrganisationCode.Name = "txtOrganisationCode"
        Me.txtOrganisationCode.Size = New System.Drawing.Size(177, 20)
        Me.txtOrganisationCode.TabIndex = 3
        '
        'lblOrganisationDescription
        '
        Me.lblOrganisationDescription.AutoSize = True
        Me.lblOrganisationDescription.Location = New System.Drawing.Point(15, 42)
        Me.lblOrganisationDescription.Name = "lblOrganisationDescription"
        Me.lblOrganisationDescription.Size = New System.Drawing.Size(119, 13)
        Me.lblOrganisationDescription.TabIndex = 50
        Me.lblOrganisationDescription.Text = "OrganisationDescription"
        '
        'txtOrganisationDescription
        '
        Me.txtOrganisationDescription.Location = New System.Drawing.Point(140, 39)
        Me.txtOrganisationDescription.Name = "txtOrganisationDescription"
        Me.txtOrganisationDescription.Size = New System.Drawing.Size(177, 20)
        Me.txtOrganisationDescription.TabIndex = 2
        '
        'txtLicenceKey
        '
        Me.txtLicenceKey.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtLicenceKey.Font = New System.Drawing.Font("Courier New", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLicenceKey.Location = New System.Drawing.Point(140, 91)
        Me.txtLicenceKey.Name = "txtLicenceKey"
        Me.txtLicenceKey.Size = New System.Drawing.Size(177, 21)
        Me.txtLicenceKey.TabIndex = 4
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(15, 130)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(307, 13)
        Me.Label1.TabIndex = 57
        Me.Label1.Text = "After entering a licence key, you may need to restart OneGrade."
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(15, 152)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(529, 13)
        Me.Label2.TabIndex = 58
        Me.Label2.Text = "OneGrade Web users: For changes to take effect, clear the Web Cache using the but" &
    "ton on the Home screen."
        '
        'SystemLicenceKey_Details
        '
        Me.AcceptButton = Me.btnSaveandClose
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(563, 238)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtLicenceKey)
        Me.Controls.Add(Me.lblProduct)
        Me.Controls.Add(Me.cboProduct)
        Me.Controls.Add(Me.lblLicenceKey)
        Me.Controls.Add(Me.lblOrganisationCode)
        Me.Controls.Add(Me.txtOrganisationCode)
        Me.Controls.Add(Me.lblOrganisationDescription)
        Me.Controls.Add(Me.txtOrganisationDescription)
        Me.Controls.Add(Me.Panelbtns)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SystemLicenceKey_Details"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "System Licence Key Details"
        Me.Panelbtns.ResumeLayout(False)
        Me.Panelbtns.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Panelbtns As Panel
    Friend WithEvents btnNext As Button
    Friend WithEvents btnBack As Button
    Friend WithEvents btnCancel As Button
    Friend WithEvents btnAddAnother As Button
    Friend WithEvents btnSaveandClose As Button
    Friend WithEvents lblProduct As Label
    Friend WithEvents cboProduct As ComboBox
    Friend WithEvents lblLicenceKey As Label
    Friend WithEvents lblOrganisationCode As Label
    Friend WithEvents txtOrganisationCode As TextBox
    Friend WithEvents lblOrganisationDescription As Label
    Friend WithEvents txtOrganisationDescription As TextBox
    Friend WithEvents txtLicenceKey As TextBox
    Friend WithEvents lblSaveInfo As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
End Class
