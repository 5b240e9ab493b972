<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class InYearGradeSettings_Details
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
        Me.btnSave = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnNext = New System.Windows.Forms.Button()
        Me.btnBack = New System.Windows.Forms.Button()
        Me.lblType = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtDefaultDescription = New System.Windows.Forms.TextBox()
        Me.txtInYearGradeDescription = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtAcademicYearID = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtInYearGradeID = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.chkShowByDefault = New System.Windows.Forms.CheckBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.chkIsEditable = New System.Windows.Forms.CheckBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Panelbtns.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panelbtns
        '
        Me.Panelbtns.Controls.Add(Me.lblSaveInfo)
        Me.Panelbtns.Controls.Add(Me.btnSave)
        Me.Panelbtns.Controls.Add(Me.btnCancel)
        Me.Panelbtns.Controls.Add(Me.btnNext)
        Me.Panelbtns.Controls.Add(Me.btnBack)
        Me.Panelbtns.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panelbtns.Location = New System.Drawing.Point(0, 210)
        Me.Panelbtns.Margin = New System.Windows.Forms.Padding(2)
        Me.Panelbtns.Name = "Panelbtns"
        Me.Panelbtns.Size = New System.Drawing.Size(666, 61)
        Me.Panelbtns.TabIndex = 13
        '
        'lblSaveInfo
        '
        Me.lblSaveInfo.AutoSize = True
        Me.lblSaveInfo.BackColor = System.Drawing.Color.Transparent
        Me.lblSaveInfo.ForeColor = System.Drawing.Color.Green
        Me.lblSaveInfo.Location = New System.Drawing.Point(165, 22)
        Me.lblSaveInfo.Name = "lblSaveInfo"
        Me.lblSaveInfo.Size = New System.Drawing.Size(50, 13)
        Me.lblSaveInfo.TabIndex = 47
        Me.lblSaveInfo.Text = "SaveInfo"
        Me.lblSaveInfo.Visible = False
        '
        'btnSave
        '
        Me.btnSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSave.BackColor = System.Drawing.Color.SteelBlue
        Me.btnSave.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSave.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnSave.Location = New System.Drawing.Point(490, 14)
        Me.btnSave.Margin = New System.Windows.Forms.Padding(2)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(93, 29)
        Me.btnSave.TabIndex = 15
        Me.btnSave.Text = "Save && Close"
        Me.btnSave.UseVisualStyleBackColor = False
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.BackColor = System.Drawing.Color.SteelBlue
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnCancel.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnCancel.Location = New System.Drawing.Point(587, 14)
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
        'lblType
        '
        Me.lblType.AutoSize = True
        Me.lblType.Location = New System.Drawing.Point(16, 93)
        Me.lblType.Name = "lblType"
        Me.lblType.Size = New System.Drawing.Size(60, 13)
        Me.lblType.TabIndex = 35
        Me.lblType.Text = "Description"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 78)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(0, 13)
        Me.Label1.TabIndex = 39
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(16, 66)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(97, 13)
        Me.Label2.TabIndex = 43
        Me.Label2.Text = "Default Description"
        '
        'txtDefaultDescription
        '
        Me.txtDefaultDescription.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtDefaultDescription.Location = New System.Drawing.Point(122, 64)
        Me.txtDefaultDescription.Name = "txtDefaultDescription"
        Me.txtDefaultDescription.ReadOnly = True
        Me.txtDefaultDescription.Size = New System.Drawing.Size(532, 20)
        Me.txtDefaultDescription.TabIndex = 3
        '
        'txtInYearGradeDescription
        '
        Me.txtInYearGradeDescription.Location = New System.Drawing.Point(122, 90)
        Me.txtInYearGradeDescription.Name = "txtInYearGradeDescription"
        Me.txtInYearGradeDescription.Size = New System.Drawing.Size(532, 20)
        Me.txtInYearGradeDescription.TabIndex = 4
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(16, 14)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(93, 13)
        Me.Label3.TabIndex = 47
        Me.Label3.Text = "Academic Year ID"
        '
        'txtAcademicYearID
        '
        Me.txtAcademicYearID.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtAcademicYearID.Location = New System.Drawing.Point(122, 12)
        Me.txtAcademicYearID.Name = "txtAcademicYearID"
        Me.txtAcademicYearID.ReadOnly = True
        Me.txtAcademicYearID.Size = New System.Drawing.Size(532, 20)
        Me.txtAcademicYearID.TabIndex = 1
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(16, 40)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(84, 13)
        Me.Label4.TabIndex = 49
        Me.Label4.Text = "InYear Grade ID"
        '
        'txtInYearGradeID
        '
        Me.txtInYearGradeID.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtInYearGradeID.Location = New System.Drawing.Point(122, 38)
        Me.txtInYearGradeID.Name = "txtInYearGradeID"
        Me.txtInYearGradeID.ReadOnly = True
        Me.txtInYearGradeID.Size = New System.Drawing.Size(532, 20)
        Me.txtInYearGradeID.TabIndex = 2
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(16, 123)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(92, 13)
        Me.Label5.TabIndex = 50
        Me.Label5.Text = "Show By Default?"
        '
        'chkShowByDefault
        '
        Me.chkShowByDefault.AutoSize = True
        Me.chkShowByDefault.Location = New System.Drawing.Point(122, 122)
        Me.chkShowByDefault.Name = "chkShowByDefault"
        Me.chkShowByDefault.Size = New System.Drawing.Size(15, 14)
        Me.chkShowByDefault.TabIndex = 5
        Me.chkShowByDefault.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(16, 174)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(529, 13)
        Me.Label6.TabIndex = 51
        Me.Label6.Text = "OneGrade Web users: For changes to take effect, clear the Web Cache using the but" &
    "ton on the Home screen."
        '
        'chkIsEditable
        '
        Me.chkIsEditable.AutoSize = True
        Me.chkIsEditable.Location = New System.Drawing.Point(122, 148)
        Me.chkIsEditable.Name = "chkIsEditable"
        Me.chkIsEditable.Size = New System.Drawing.Size(15, 14)
        Me.chkIsEditable.TabIndex = 6
        Me.chkIsEditable.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(16, 149)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(62, 13)
        Me.Label7.TabIndex = 53
        Me.Label7.Text = "Is Editable?"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(153, 149)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(152, 13)
        Me.Label8.TabIndex = 54
        Me.Label8.Text = "(applies to OneGradePlus only)"
        '
        'InYearGradeSettings_Details
        '
        Me.AcceptButton = Me.btnSave
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(666, 271)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.chkIsEditable)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.chkShowByDefault)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.txtInYearGradeID)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtAcademicYearID)
        Me.Controls.Add(Me.txtInYearGradeDescription)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtDefaultDescription)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lblType)
        Me.Controls.Add(Me.Panelbtns)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "InYearGradeSettings_Details"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "InYear Grade Settings Details"
        Me.Panelbtns.ResumeLayout(False)
        Me.Panelbtns.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Panelbtns As Panel
    Friend WithEvents btnNext As Button
    Friend WithEvents btnBack As Button
    Friend WithEvents btnCancel As Button
    Friend WithEvents lblType As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents txtDefaultDescription As TextBox
    Friend WithEvents txtInYearGradeDescription As TextBox
    Friend WithEvents btnSave As Button
    Friend WithEvents lblSaveInfo As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents txtAcademicYearID As TextBox
    Friend WithEvents Label4 As Label
    Friend WithEvents txtInYearGradeID As TextBox
    Friend WithEvents Label5 As Label
    Friend WithEvents chkShowByDefault As CheckBox
    Friend WithEvents Label6 As Label
    Friend WithEvents chkIsEditable As CheckBox
    Friend WithEvents Label7 As Label
    Friend WithEvents Label8 As Label
End Class
