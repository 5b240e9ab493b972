Imports OneGrade
Namespace Global.OneGrade
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class StaffAccount_Details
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
        Me.lblStaffCode = New System.Windows.Forms.Label()
        Me.txtStaffCode = New System.Windows.Forms.TextBox()
        Me.chkEnabled = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblIsLocked = New System.Windows.Forms.Label()
        Me.lblSurname = New System.Windows.Forms.Label()
        Me.txtSurname = New System.Windows.Forms.TextBox()
        Me.lblForeNames = New System.Windows.Forms.Label()
        Me.txtForeNames = New System.Windows.Forms.TextBox()
        Me.lblEmailAddress = New System.Windows.Forms.Label()
        Me.txtEmailAddress = New System.Windows.Forms.TextBox()
        Me.cboUserID = New System.Windows.Forms.ComboBox()
        Me.lblUserName = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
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
        Me.Panelbtns.Location = New System.Drawing.Point(0, 249)
        Me.Panelbtns.Margin = New System.Windows.Forms.Padding(2)
        Me.Panelbtns.Name = "Panelbtns"
        Me.Panelbtns.Size = New System.Drawing.Size(547, 61)
        Me.Panelbtns.TabIndex = 20
        '
        'lblSaveInfo
        '
        Me.lblSaveInfo.AutoSize = True
        Me.lblSaveInfo.BackColor = System.Drawing.Color.Transparent
        Me.lblSaveInfo.ForeColor = System.Drawing.Color.Green
        Me.lblSaveInfo.Location = New System.Drawing.Point(242, -1)
        Me.lblSaveInfo.Name = "lblSaveInfo"
        Me.lblSaveInfo.Size = New System.Drawing.Size(50, 13)
        Me.lblSaveInfo.TabIndex = 46
        Me.lblSaveInfo.Text = "SaveInfo"
        Me.lblSaveInfo.Visible = False
        '
        'btnSaveandClose
        '
        Me.btnSaveandClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSaveandClose.BackColor = System.Drawing.Color.SteelBlue
        Me.btnSaveandClose.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSaveandClose.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnSaveandClose.Location = New System.Drawing.Point(371, 14)
        Me.btnSaveandClose.Margin = New System.Windows.Forms.Padding(2)
        Me.btnSaveandClose.Name = "btnSaveandClose"
        Me.btnSaveandClose.Size = New System.Drawing.Size(93, 29)
        Me.btnSaveandClose.TabIndex = 26
        Me.btnSaveandClose.Text = "Save && Close"
        Me.btnSaveandClose.UseVisualStyleBackColor = False
        '
        'btnAddAnother
        '
        Me.btnAddAnother.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAddAnother.BackColor = System.Drawing.Color.SteelBlue
        Me.btnAddAnother.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnAddAnother.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnAddAnother.Location = New System.Drawing.Point(274, 14)
        Me.btnAddAnother.Margin = New System.Windows.Forms.Padding(2)
        Me.btnAddAnother.Name = "btnAddAnother"
        Me.btnAddAnother.Size = New System.Drawing.Size(93, 29)
        Me.btnAddAnother.TabIndex = 25
        Me.btnAddAnother.Text = "Add Another"
        Me.btnAddAnother.UseVisualStyleBackColor = False
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.BackColor = System.Drawing.Color.SteelBlue
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnCancel.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnCancel.Location = New System.Drawing.Point(468, 14)
        Me.btnCancel.Margin = New System.Windows.Forms.Padding(2)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(67, 29)
        Me.btnCancel.TabIndex = 27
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
        Me.btnNext.TabIndex = 22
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
        Me.btnBack.TabIndex = 21
        Me.btnBack.Text = "< Back"
        Me.btnBack.UseVisualStyleBackColor = False
        '
        'lblStaffCode
        '
        Me.lblStaffCode.AutoSize = True
        Me.lblStaffCode.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStaffCode.Location = New System.Drawing.Point(12, 12)
        Me.lblStaffCode.Name = "lblStaffCode"
        Me.lblStaffCode.Size = New System.Drawing.Size(58, 13)
        Me.lblStaffCode.TabIndex = 35
        Me.lblStaffCode.Text = "StaffCode*"
        '
        'txtStaffCode
        '
        Me.txtStaffCode.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtStaffCode.Location = New System.Drawing.Point(93, 10)
        Me.txtStaffCode.Name = "txtStaffCode"
        Me.txtStaffCode.Size = New System.Drawing.Size(378, 20)
        Me.txtStaffCode.TabIndex = 1
        '
        'chkEnabled
        '
        Me.chkEnabled.AutoSize = True
        Me.chkEnabled.Checked = True
        Me.chkEnabled.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkEnabled.Location = New System.Drawing.Point(93, 116)
        Me.chkEnabled.Name = "chkEnabled"
        Me.chkEnabled.Size = New System.Drawing.Size(15, 14)
        Me.chkEnabled.TabIndex = 5
        Me.chkEnabled.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 78)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(0, 13)
        Me.Label1.TabIndex = 39
        '
        'lblIsLocked
        '
        Me.lblIsLocked.AutoSize = True
        Me.lblIsLocked.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblIsLocked.Location = New System.Drawing.Point(12, 116)
        Me.lblIsLocked.Name = "lblIsLocked"
        Me.lblIsLocked.Size = New System.Drawing.Size(52, 13)
        Me.lblIsLocked.TabIndex = 40
        Me.lblIsLocked.Text = "Enabled?"
        '
        'lblSurname
        '
        Me.lblSurname.AutoSize = True
        Me.lblSurname.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSurname.Location = New System.Drawing.Point(12, 38)
        Me.lblSurname.Name = "lblSurname"
        Me.lblSurname.Size = New System.Drawing.Size(49, 13)
        Me.lblSurname.TabIndex = 42
        Me.lblSurname.Text = "Surname"
        '
        'txtSurname
        '
        Me.txtSurname.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtSurname.Location = New System.Drawing.Point(93, 36)
        Me.txtSurname.Name = "txtSurname"
        Me.txtSurname.Size = New System.Drawing.Size(378, 20)
        Me.txtSurname.TabIndex = 2
        '
        'lblForeNames
        '
        Me.lblForeNames.AutoSize = True
        Me.lblForeNames.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblForeNames.Location = New System.Drawing.Point(12, 64)
        Me.lblForeNames.Name = "lblForeNames"
        Me.lblForeNames.Size = New System.Drawing.Size(59, 13)
        Me.lblForeNames.TabIndex = 44
        Me.lblForeNames.Text = "Forenames"
        '
        'txtForeNames
        '
        Me.txtForeNames.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtForeNames.Location = New System.Drawing.Point(93, 62)
        Me.txtForeNames.Name = "txtForeNames"
        Me.txtForeNames.Size = New System.Drawing.Size(378, 20)
        Me.txtForeNames.TabIndex = 3
        '
        'lblEmailAddress
        '
        Me.lblEmailAddress.AutoSize = True
        Me.lblEmailAddress.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEmailAddress.Location = New System.Drawing.Point(12, 90)
        Me.lblEmailAddress.Name = "lblEmailAddress"
        Me.lblEmailAddress.Size = New System.Drawing.Size(73, 13)
        Me.lblEmailAddress.TabIndex = 46
        Me.lblEmailAddress.Text = "Email Address"
        '
        'txtEmailAddress
        '
        Me.txtEmailAddress.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtEmailAddress.Location = New System.Drawing.Point(93, 88)
        Me.txtEmailAddress.Name = "txtEmailAddress"
        Me.txtEmailAddress.Size = New System.Drawing.Size(378, 20)
        Me.txtEmailAddress.TabIndex = 4
        '
        'cboUserID
        '
        Me.cboUserID.FormattingEnabled = True
        Me.cboUserID.IntegralHeight = False
        Me.cboUserID.Location = New System.Drawing.Point(93, 135)
        Me.cboUserID.Margin = New System.Windows.Forms.Padding(2)
        Me.cboUserID.Name = "cboUserID"
        Me.cboUserID.Size = New System.Drawing.Size(217, 21)
        Me.cboUserID.TabIndex = 6
        '
        'lblUserName
        '
        Me.lblUserName.AutoSize = True
        Me.lblUserName.Location = New System.Drawing.Point(12, 138)
        Me.lblUserName.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblUserName.Name = "lblUserName"
        Me.lblUserName.Size = New System.Drawing.Size(57, 13)
        Me.lblUserName.TabIndex = 48
        Me.lblUserName.Text = "UserName"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(319, 160)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(152, 13)
        Me.Label4.TabIndex = 54
        Me.Label4.Text = "All fields marked * are required."
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(12, 182)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(310, 26)
        Me.Label9.TabIndex = 64
        Me.Label9.Text = "Note: User Accounts are managed on the User Account screen." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Only unused User Account" &
    "s are displayed in the drop down list."
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 225)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(529, 13)
        Me.Label2.TabIndex = 65
        Me.Label2.Text = "QuavaRo Web users: For changes to take effect, clear the Web Cache using the butt" &
    "on on the Home screen."
        '
        'StaffAccount_Details
        '
        Me.AcceptButton = Me.btnSaveandClose
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(547, 310)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.lblUserName)
        Me.Controls.Add(Me.cboUserID)
        Me.Controls.Add(Me.lblEmailAddress)
        Me.Controls.Add(Me.txtEmailAddress)
        Me.Controls.Add(Me.lblForeNames)
        Me.Controls.Add(Me.txtForeNames)
        Me.Controls.Add(Me.lblSurname)
        Me.Controls.Add(Me.txtSurname)
        Me.Controls.Add(Me.lblIsLocked)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.chkEnabled)
        Me.Controls.Add(Me.lblStaffCode)
        Me.Controls.Add(Me.Panelbtns)
        Me.Controls.Add(Me.txtStaffCode)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "StaffAccount_Details"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Staff Account Details"
        Me.Panelbtns.ResumeLayout(False)
        Me.Panelbtns.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Panelbtns As Panel
    Friend WithEvents btnNext As Button
    Friend WithEvents btnBack As Button
    Friend WithEvents btnCancel As Button
    Friend WithEvents lblStaffCode As Label
    Friend WithEvents txtStaffCode As TextBox
    Friend WithEvents btnAddAnother As Button
    Friend WithEvents btnSaveandClose As Button
    Friend WithEvents chkEnabled As CheckBox
    Friend WithEvents Label1 As Label
    Friend WithEvents lblIsLocked As Label
    Friend WithEvents lblSurname As Label
    Friend WithEvents txtSurname As TextBox
    Friend WithEvents lblForeNames As Label
    Friend WithEvents txtForeNames As TextBox
    Friend WithEvents lblEmailAddress As Label
    Friend WithEvents txtEmailAddress As TextBox
    Friend WithEvents lblSaveInfo As Label
    Friend WithEvents cboUserID As System.Windows.Forms.ComboBox
    Friend WithEvents lblUserName As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
End Class
End Namespace
