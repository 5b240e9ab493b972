<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class EntryLearningAimTypeGrade_Details
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.Panelbtns = New System.Windows.Forms.Panel()
        Me.btnSaveandClose = New System.Windows.Forms.Button()
        Me.btnAddAnother = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnNext = New System.Windows.Forms.Button()
        Me.btnBack = New System.Windows.Forms.Button()
        Me.lblSaveInfo = New System.Windows.Forms.Label()
        Me.lblType = New System.Windows.Forms.Label()
        Me.chkIsObsolete = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblIsObsolete = New System.Windows.Forms.Label()
        Me.cboEntryLearningAimTypeID = New System.Windows.Forms.ComboBox()
        Me.lblGrade = New System.Windows.Forms.Label()
        Me.lblPoints = New System.Windows.Forms.Label()
        Me.lblVolume = New System.Windows.Forms.Label()
        Me.txtGrade = New System.Windows.Forms.TextBox()
        Me.txtPoints = New System.Windows.Forms.TextBox()
        Me.txtVolume = New System.Windows.Forms.TextBox()
        Me.txtPointsfrom1718 = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtAltGrade1 = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtAltGrade2 = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtAltGrade3 = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtAltGrade4 = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txtAltGrade5 = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.txtAltGrade6 = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.txtAltGrade7 = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.txtAltGrade8 = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.txtAltGrade9 = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.txtAltGrade10 = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Panelbtns.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panelbtns
        '
        Me.Panelbtns.Controls.Add(Me.btnSaveandClose)
        Me.Panelbtns.Controls.Add(Me.btnAddAnother)
        Me.Panelbtns.Controls.Add(Me.btnCancel)
        Me.Panelbtns.Controls.Add(Me.btnNext)
        Me.Panelbtns.Controls.Add(Me.btnBack)
        Me.Panelbtns.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panelbtns.Location = New System.Drawing.Point(0, 382)
        Me.Panelbtns.Margin = New System.Windows.Forms.Padding(2)
        Me.Panelbtns.Name = "Panelbtns"
        Me.Panelbtns.Size = New System.Drawing.Size(514, 61)
        Me.Panelbtns.TabIndex = 13
        '
        'btnSaveandClose
        '
        Me.btnSaveandClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSaveandClose.BackColor = System.Drawing.Color.SteelBlue
        Me.btnSaveandClose.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSaveandClose.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnSaveandClose.Location = New System.Drawing.Point(338, 14)
        Me.btnSaveandClose.Margin = New System.Windows.Forms.Padding(2)
        Me.btnSaveandClose.Name = "btnSaveandClose"
        Me.btnSaveandClose.Size = New System.Drawing.Size(93, 29)
        Me.btnSaveandClose.TabIndex = 23
        Me.btnSaveandClose.Text = "Save && Close"
        Me.btnSaveandClose.UseVisualStyleBackColor = False
        '
        'btnAddAnother
        '
        Me.btnAddAnother.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAddAnother.BackColor = System.Drawing.Color.SteelBlue
        Me.btnAddAnother.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnAddAnother.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnAddAnother.Location = New System.Drawing.Point(241, 14)
        Me.btnAddAnother.Margin = New System.Windows.Forms.Padding(2)
        Me.btnAddAnother.Name = "btnAddAnother"
        Me.btnAddAnother.Size = New System.Drawing.Size(93, 29)
        Me.btnAddAnother.TabIndex = 22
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
        Me.btnCancel.Location = New System.Drawing.Point(435, 14)
        Me.btnCancel.Margin = New System.Windows.Forms.Padding(2)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(67, 29)
        Me.btnCancel.TabIndex = 24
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
        Me.btnNext.TabIndex = 21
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
        Me.btnBack.TabIndex = 20
        Me.btnBack.Text = "< Back"
        Me.btnBack.UseVisualStyleBackColor = False
        '
        'lblSaveInfo
        '
        Me.lblSaveInfo.AutoSize = True
        Me.lblSaveInfo.BackColor = System.Drawing.Color.Transparent
        Me.lblSaveInfo.ForeColor = System.Drawing.Color.Green
        Me.lblSaveInfo.Location = New System.Drawing.Point(246, 348)
        Me.lblSaveInfo.Name = "lblSaveInfo"
        Me.lblSaveInfo.Size = New System.Drawing.Size(50, 13)
        Me.lblSaveInfo.TabIndex = 48
        Me.lblSaveInfo.Text = "SaveInfo"
        Me.lblSaveInfo.Visible = False
        '
        'lblType
        '
        Me.lblType.AutoSize = True
        Me.lblType.Location = New System.Drawing.Point(12, 12)
        Me.lblType.Name = "lblType"
        Me.lblType.Size = New System.Drawing.Size(31, 13)
        Me.lblType.TabIndex = 35
        Me.lblType.Text = "Type"
        '
        'chkIsObsolete
        '
        Me.chkIsObsolete.AutoSize = True
        Me.chkIsObsolete.Location = New System.Drawing.Point(102, 180)
        Me.chkIsObsolete.Name = "chkIsObsolete"
        Me.chkIsObsolete.Size = New System.Drawing.Size(15, 14)
        Me.chkIsObsolete.TabIndex = 6
        Me.chkIsObsolete.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 78)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(0, 13)
        Me.Label1.TabIndex = 39
        '
        'lblIsObsolete
        '
        Me.lblIsObsolete.AutoSize = True
        Me.lblIsObsolete.Location = New System.Drawing.Point(12, 180)
        Me.lblIsObsolete.Name = "lblIsObsolete"
        Me.lblIsObsolete.Size = New System.Drawing.Size(55, 13)
        Me.lblIsObsolete.TabIndex = 40
        Me.lblIsObsolete.Text = "Obsolete?"
        '
        'cboEntryLearningAimTypeID
        '
        Me.cboEntryLearningAimTypeID.FormattingEnabled = True
        Me.cboEntryLearningAimTypeID.Location = New System.Drawing.Point(102, 9)
        Me.cboEntryLearningAimTypeID.Name = "cboEntryLearningAimTypeID"
        Me.cboEntryLearningAimTypeID.Size = New System.Drawing.Size(395, 21)
        Me.cboEntryLearningAimTypeID.TabIndex = 1
        '
        'lblGrade
        '
        Me.lblGrade.AutoSize = True
        Me.lblGrade.Location = New System.Drawing.Point(12, 45)
        Me.lblGrade.Name = "lblGrade"
        Me.lblGrade.Size = New System.Drawing.Size(36, 13)
        Me.lblGrade.TabIndex = 42
        Me.lblGrade.Text = "Grade"
        '
        'lblPoints
        '
        Me.lblPoints.AutoSize = True
        Me.lblPoints.Location = New System.Drawing.Point(12, 78)
        Me.lblPoints.Name = "lblPoints"
        Me.lblPoints.Size = New System.Drawing.Size(36, 13)
        Me.lblPoints.TabIndex = 43
        Me.lblPoints.Text = "Points"
        '
        'lblVolume
        '
        Me.lblVolume.AutoSize = True
        Me.lblVolume.Location = New System.Drawing.Point(12, 145)
        Me.lblVolume.Name = "lblVolume"
        Me.lblVolume.Size = New System.Drawing.Size(42, 13)
        Me.lblVolume.TabIndex = 44
        Me.lblVolume.Text = "Volume"
        '
        'txtGrade
        '
        Me.txtGrade.Location = New System.Drawing.Point(102, 42)
        Me.txtGrade.Name = "txtGrade"
        Me.txtGrade.Size = New System.Drawing.Size(100, 20)
        Me.txtGrade.TabIndex = 2
        '
        'txtPoints
        '
        Me.txtPoints.Location = New System.Drawing.Point(102, 75)
        Me.txtPoints.Name = "txtPoints"
        Me.txtPoints.Size = New System.Drawing.Size(100, 20)
        Me.txtPoints.TabIndex = 3
        '
        'txtVolume
        '
        Me.txtVolume.Location = New System.Drawing.Point(102, 142)
        Me.txtVolume.Name = "txtVolume"
        Me.txtVolume.Size = New System.Drawing.Size(100, 20)
        Me.txtVolume.TabIndex = 5
        '
        'txtPointsfrom1718
        '
        Me.txtPointsfrom1718.Location = New System.Drawing.Point(102, 107)
        Me.txtPointsfrom1718.Name = "txtPointsfrom1718"
        Me.txtPointsfrom1718.Size = New System.Drawing.Size(100, 20)
        Me.txtPointsfrom1718.TabIndex = 4
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(10, 110)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(86, 13)
        Me.Label2.TabIndex = 46
        Me.Label2.Text = "Points from 1718"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(208, 107)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(277, 26)
        Me.Label3.TabIndex = 47
        Me.Label3.Text = "The Points based on the 9 - 1 scale for the reformed" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "GCSEs and used by the national data f" &
    "rom 1718 onwards"
        '
        'txtAltGrade1
        '
        Me.txtAltGrade1.Location = New System.Drawing.Point(102, 210)
        Me.txtAltGrade1.Name = "txtAltGrade1"
        Me.txtAltGrade1.Size = New System.Drawing.Size(100, 20)
        Me.txtAltGrade1.TabIndex = 7
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(12, 213)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(60, 13)
        Me.Label4.TabIndex = 50
        Me.Label4.Text = "Alt Grade 1"
        '
        'txtAltGrade2
        '
        Me.txtAltGrade2.Location = New System.Drawing.Point(102, 236)
        Me.txtAltGrade2.Name = "txtAltGrade2"
        Me.txtAltGrade2.Size = New System.Drawing.Size(100, 20)
        Me.txtAltGrade2.TabIndex = 8
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(12, 239)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(60, 13)
        Me.Label5.TabIndex = 52
        Me.Label5.Text = "Alt Grade 2"
        '
        'txtAltGrade3
        '
        Me.txtAltGrade3.Location = New System.Drawing.Point(102, 262)
        Me.txtAltGrade3.Name = "txtAltGrade3"
        Me.txtAltGrade3.Size = New System.Drawing.Size(100, 20)
        Me.txtAltGrade3.TabIndex = 9
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(12, 265)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(60, 13)
        Me.Label6.TabIndex = 54
        Me.Label6.Text = "Alt Grade 3"
        '
        'txtAltGrade4
        '
        Me.txtAltGrade4.Location = New System.Drawing.Point(102, 288)
        Me.txtAltGrade4.Name = "txtAltGrade4"
        Me.txtAltGrade4.Size = New System.Drawing.Size(100, 20)
        Me.txtAltGrade4.TabIndex = 10
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(12, 291)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(60, 13)
        Me.Label7.TabIndex = 56
        Me.Label7.Text = "Alt Grade 4"
        '
        'txtAltGrade5
        '
        Me.txtAltGrade5.Location = New System.Drawing.Point(102, 314)
        Me.txtAltGrade5.Name = "txtAltGrade5"
        Me.txtAltGrade5.Size = New System.Drawing.Size(100, 20)
        Me.txtAltGrade5.TabIndex = 11
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(12, 317)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(60, 13)
        Me.Label8.TabIndex = 58
        Me.Label8.Text = "Alt Grade 5"
        '
        'txtAltGrade6
        '
        Me.txtAltGrade6.Location = New System.Drawing.Point(310, 210)
        Me.txtAltGrade6.Name = "txtAltGrade6"
        Me.txtAltGrade6.Size = New System.Drawing.Size(100, 20)
        Me.txtAltGrade6.TabIndex = 12
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(220, 213)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(60, 13)
        Me.Label9.TabIndex = 60
        Me.Label9.Text = "Alt Grade 6"
        '
        'txtAltGrade7
        '
        Me.txtAltGrade7.Location = New System.Drawing.Point(310, 236)
        Me.txtAltGrade7.Name = "txtAltGrade7"
        Me.txtAltGrade7.Size = New System.Drawing.Size(100, 20)
        Me.txtAltGrade7.TabIndex = 13
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(220, 239)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(60, 13)
        Me.Label10.TabIndex = 62
        Me.Label10.Text = "Alt Grade 7"
        '
        'txtAltGrade8
        '
        Me.txtAltGrade8.Location = New System.Drawing.Point(310, 262)
        Me.txtAltGrade8.Name = "txtAltGrade8"
        Me.txtAltGrade8.Size = New System.Drawing.Size(100, 20)
        Me.txtAltGrade8.TabIndex = 14
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(220, 265)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(60, 13)
        Me.Label11.TabIndex = 64
        Me.Label11.Text = "Alt Grade 8"
        '
        'txtAltGrade9
        '
        Me.txtAltGrade9.Location = New System.Drawing.Point(310, 288)
        Me.txtAltGrade9.Name = "txtAltGrade9"
        Me.txtAltGrade9.Size = New System.Drawing.Size(100, 20)
        Me.txtAltGrade9.TabIndex = 15
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(220, 291)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(60, 13)
        Me.Label12.TabIndex = 66
        Me.Label12.Text = "Alt Grade 9"
        '
        'txtAltGrade10
        '
        Me.txtAltGrade10.Location = New System.Drawing.Point(310, 314)
        Me.txtAltGrade10.Name = "txtAltGrade10"
        Me.txtAltGrade10.Size = New System.Drawing.Size(100, 20)
        Me.txtAltGrade10.TabIndex = 16
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(220, 317)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(66, 13)
        Me.Label13.TabIndex = 68
        Me.Label13.Text = "Alt Grade 10"
        '
        'EntryLearningAimTypeGrade_Details
        '
        Me.AcceptButton = Me.btnSaveandClose
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(514, 443)
        Me.Controls.Add(Me.txtAltGrade10)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.txtAltGrade9)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.txtAltGrade8)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.txtAltGrade7)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.txtAltGrade6)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.txtAltGrade5)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.txtAltGrade4)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.txtAltGrade3)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.txtAltGrade2)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.txtAltGrade1)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.lblSaveInfo)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtPointsfrom1718)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtVolume)
        Me.Controls.Add(Me.txtPoints)
        Me.Controls.Add(Me.txtGrade)
        Me.Controls.Add(Me.lblVolume)
        Me.Controls.Add(Me.lblPoints)
        Me.Controls.Add(Me.lblGrade)
        Me.Controls.Add(Me.cboEntryLearningAimTypeID)
        Me.Controls.Add(Me.lblIsObsolete)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.chkIsObsolete)
        Me.Controls.Add(Me.lblType)
        Me.Controls.Add(Me.Panelbtns)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "EntryLearningAimTypeGrade_Details"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Entry Learning Aim Type Grade Details"
        Me.Panelbtns.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Panelbtns As Panel
    Friend WithEvents btnNext As Button
    Friend WithEvents btnBack As Button
    Friend WithEvents btnCancel As Button
    Friend WithEvents lblType As Label
    Friend WithEvents btnAddAnother As Button
    Friend WithEvents btnSaveandClose As Button
    Friend WithEvents chkIsObsolete As CheckBox
    Friend WithEvents Label1 As Label
    Friend WithEvents lblIsObsolete As Label
    Friend WithEvents cboEntryLearningAimTypeID As ComboBox
    Friend WithEvents lblGrade As Label
    Friend WithEvents lblPoints As Label
    Friend WithEvents lblVolume As Label
    Friend WithEvents txtGrade As TextBox
    Friend WithEvents txtPoints As TextBox
    Friend WithEvents txtVolume As TextBox
    Friend WithEvents lblSaveInfo As Label
    Friend WithEvents txtPointsfrom1718 As TextBox
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents txtAltGrade1 As TextBox
    Friend WithEvents Label4 As Label
    Friend WithEvents txtAltGrade2 As TextBox
    Friend WithEvents Label5 As Label
    Friend WithEvents txtAltGrade3 As TextBox
    Friend WithEvents Label6 As Label
    Friend WithEvents txtAltGrade4 As TextBox
    Friend WithEvents Label7 As Label
    Friend WithEvents txtAltGrade5 As TextBox
    Friend WithEvents Label8 As Label
    Friend WithEvents txtAltGrade6 As TextBox
    Friend WithEvents Label9 As Label
    Friend WithEvents txtAltGrade7 As TextBox
    Friend WithEvents Label10 As Label
    Friend WithEvents txtAltGrade8 As TextBox
    Friend WithEvents Label11 As Label
    Friend WithEvents txtAltGrade9 As TextBox
    Friend WithEvents Label12 As Label
    Friend WithEvents txtAltGrade10 As TextBox
    Friend WithEvents Label13 As Label
End Class
