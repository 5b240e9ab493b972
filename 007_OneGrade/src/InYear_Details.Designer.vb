<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class InYear_Details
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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtStudent = New System.Windows.Forms.TextBox()
        Me.txtCourse = New System.Windows.Forms.TextBox()
        Me.txtPoint1Grade = New System.Windows.Forms.TextBox()
        Me.lblPoint1 = New System.Windows.Forms.Label()
        Me.lblPoint2 = New System.Windows.Forms.Label()
        Me.txtPoint2Grade = New System.Windows.Forms.TextBox()
        Me.lblPoint3 = New System.Windows.Forms.Label()
        Me.txtPoint3Grade = New System.Windows.Forms.TextBox()
        Me.lblPoint4 = New System.Windows.Forms.Label()
        Me.txtPoint4Grade = New System.Windows.Forms.TextBox()
        Me.lblAllowableGrades = New System.Windows.Forms.Label()
        Me.ExtendedDataGridView1 = New OneGrade.ExtendedDataGridView()
        Me.lblPoint8 = New System.Windows.Forms.Label()
        Me.txtPoint8Grade = New System.Windows.Forms.TextBox()
        Me.lblPoint7 = New System.Windows.Forms.Label()
        Me.txtPoint7Grade = New System.Windows.Forms.TextBox()
        Me.lblPoint6 = New System.Windows.Forms.Label()
        Me.txtPoint6Grade = New System.Windows.Forms.TextBox()
        Me.lblPoint5 = New System.Windows.Forms.Label()
        Me.txtPoint5Grade = New System.Windows.Forms.TextBox()
        Me.lblPoint12 = New System.Windows.Forms.Label()
        Me.txtPoint12Grade = New System.Windows.Forms.TextBox()
        Me.lblPoint11 = New System.Windows.Forms.Label()
        Me.txtPoint11Grade = New System.Windows.Forms.TextBox()
        Me.lblPoint10 = New System.Windows.Forms.Label()
        Me.txtPoint10Grade = New System.Windows.Forms.TextBox()
        Me.lblPoint9 = New System.Windows.Forms.Label()
        Me.txtPoint9Grade = New System.Windows.Forms.TextBox()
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
        Me.Panelbtns.Location = New System.Drawing.Point(0, 563)
        Me.Panelbtns.Margin = New System.Windows.Forms.Padding(2)
        Me.Panelbtns.Name = "Panelbtns"
        Me.Panelbtns.Size = New System.Drawing.Size(587, 61)
        Me.Panelbtns.TabIndex = 29
        '
        'lblSaveInfo
        '
        Me.lblSaveInfo.AutoSize = True
        Me.lblSaveInfo.BackColor = System.Drawing.Color.Transparent
        Me.lblSaveInfo.ForeColor = System.Drawing.Color.Green
        Me.lblSaveInfo.Location = New System.Drawing.Point(165, 22)
        Me.lblSaveInfo.Name = "lblSaveInfo"
        Me.lblSaveInfo.Size = New System.Drawing.Size(50, 13)
        Me.lblSaveInfo.TabIndex = 32
        Me.lblSaveInfo.Text = "SaveInfo"
        Me.lblSaveInfo.Visible = False
        '
        'btnSave
        '
        Me.btnSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSave.BackColor = System.Drawing.Color.SteelBlue
        Me.btnSave.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSave.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnSave.Location = New System.Drawing.Point(411, 14)
        Me.btnSave.Margin = New System.Windows.Forms.Padding(2)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(93, 29)
        Me.btnSave.TabIndex = 33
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
        Me.btnCancel.Location = New System.Drawing.Point(508, 14)
        Me.btnCancel.Margin = New System.Windows.Forms.Padding(2)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(67, 29)
        Me.btnCancel.TabIndex = 34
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
        Me.btnNext.TabIndex = 31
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
        Me.btnBack.TabIndex = 30
        Me.btnBack.Text = "< Back"
        Me.btnBack.UseVisualStyleBackColor = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 78)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(0, 13)
        Me.Label1.TabIndex = 39
        '
        'txtStudent
        '
        Me.txtStudent.Location = New System.Drawing.Point(34, 13)
        Me.txtStudent.Name = "txtStudent"
        Me.txtStudent.ReadOnly = True
        Me.txtStudent.Size = New System.Drawing.Size(541, 20)
        Me.txtStudent.TabIndex = 1
        '
        'txtCourse
        '
        Me.txtCourse.Location = New System.Drawing.Point(34, 39)
        Me.txtCourse.Name = "txtCourse"
        Me.txtCourse.ReadOnly = True
        Me.txtCourse.Size = New System.Drawing.Size(541, 20)
        Me.txtCourse.TabIndex = 2
        '
        'txtPoint1Grade
        '
        Me.txtPoint1Grade.Location = New System.Drawing.Point(34, 91)
        Me.txtPoint1Grade.Name = "txtPoint1Grade"
        Me.txtPoint1Grade.Size = New System.Drawing.Size(165, 20)
        Me.txtPoint1Grade.TabIndex = 4
        '
        'lblPoint1
        '
        Me.lblPoint1.AutoSize = True
        Me.lblPoint1.Location = New System.Drawing.Point(31, 75)
        Me.lblPoint1.Name = "lblPoint1"
        Me.lblPoint1.Size = New System.Drawing.Size(72, 13)
        Me.lblPoint1.TabIndex = 3
        Me.lblPoint1.Text = "Point 1 Grade"
        '
        'lblPoint2
        '
        Me.lblPoint2.AutoSize = True
        Me.lblPoint2.Location = New System.Drawing.Point(31, 116)
        Me.lblPoint2.Name = "lblPoint2"
        Me.lblPoint2.Size = New System.Drawing.Size(72, 13)
        Me.lblPoint2.TabIndex = 5
        Me.lblPoint2.Text = "Point 2 Grade"
        '
        'txtPoint2Grade
        '
        Me.txtPoint2Grade.Location = New System.Drawing.Point(34, 132)
        Me.txtPoint2Grade.Name = "txtPoint2Grade"
        Me.txtPoint2Grade.Size = New System.Drawing.Size(165, 20)
        Me.txtPoint2Grade.TabIndex = 6
        '
        'lblPoint3
        '
        Me.lblPoint3.AutoSize = True
        Me.lblPoint3.Location = New System.Drawing.Point(31, 155)
        Me.lblPoint3.Name = "lblPoint3"
        Me.lblPoint3.Size = New System.Drawing.Size(72, 13)
        Me.lblPoint3.TabIndex = 7
        Me.lblPoint3.Text = "Point 3 Grade"
        '
        'txtPoint3Grade
        '
        Me.txtPoint3Grade.Location = New System.Drawing.Point(34, 171)
        Me.txtPoint3Grade.Name = "txtPoint3Grade"
        Me.txtPoint3Grade.Size = New System.Drawing.Size(165, 20)
        Me.txtPoint3Grade.TabIndex = 8
        '
        'lblPoint4
        '
        Me.lblPoint4.AutoSize = True
        Me.lblPoint4.Location = New System.Drawing.Point(31, 195)
        Me.lblPoint4.Name = "lblPoint4"
        Me.lblPoint4.Size = New System.Drawing.Size(72, 13)
        Me.lblPoint4.TabIndex = 9
        Me.lblPoint4.Text = "Point 4 Grade"
        '
        'txtPoint4Grade
        '
        Me.txtPoint4Grade.Location = New System.Drawing.Point(34, 211)
        Me.txtPoint4Grade.Name = "txtPoint4Grade"
        Me.txtPoint4Grade.Size = New System.Drawing.Size(165, 20)
        Me.txtPoint4Grade.TabIndex = 10
        '
        'lblAllowableGrades
        '
        Me.lblAllowableGrades.AutoSize = True
        Me.lblAllowableGrades.Location = New System.Drawing.Point(220, 75)
        Me.lblAllowableGrades.Name = "lblAllowableGrades"
        Me.lblAllowableGrades.Size = New System.Drawing.Size(89, 13)
        Me.lblAllowableGrades.TabIndex = 24
        Me.lblAllowableGrades.Text = "Allowable Grades"
        '
        'ExtendedDataGridView1
        '
        Me.ExtendedDataGridView1.BackColor = System.Drawing.SystemColors.Control
        Me.ExtendedDataGridView1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ExtendedDataGridView1.ColorCells = False
        Me.ExtendedDataGridView1.ColumnArrayList = Nothing
        Me.ExtendedDataGridView1.ColumnsToHide = Nothing
        Me.ExtendedDataGridView1.ColumnsToIncludeinSQLbutNotDisplay = Nothing
        Me.ExtendedDataGridView1.DataSource = Nothing
        Me.ExtendedDataGridView1.DataSourceType = ""
        Me.ExtendedDataGridView1.DataViewName = ""
        Me.ExtendedDataGridView1.DefaultSortOrder = ""
        Me.ExtendedDataGridView1.DetailsForm = Nothing
        Me.ExtendedDataGridView1.FooterFields = ""
        Me.ExtendedDataGridView1.FrozenColumns = 0
        Me.ExtendedDataGridView1.HeaderFontSize = New Decimal(New Integer() {0, 0, 0, 0})
        Me.ExtendedDataGridView1.Location = New System.Drawing.Point(223, 91)
        Me.ExtendedDataGridView1.Margin = New System.Windows.Forms.Padding(2)
        Me.ExtendedDataGridView1.Name = "ExtendedDataGridView1"
        Me.ExtendedDataGridView1.ParentGridForm = Nothing
        Me.ExtendedDataGridView1.ReplacementHeaderTextColumnArrayList = Nothing
        Me.ExtendedDataGridView1.RetainFilterFields = False
        Me.ExtendedDataGridView1.ShowFooter = False
        Me.ExtendedDataGridView1.ShowNationalColourCoding = False
        Me.ExtendedDataGridView1.ShowOrigAdj = False
        Me.ExtendedDataGridView1.Size = New System.Drawing.Size(352, 465)
        Me.ExtendedDataGridView1.TabIndex = 28
        Me.ExtendedDataGridView1.WhereClause = ""
        '
        'lblPoint8
        '
        Me.lblPoint8.AutoSize = True
        Me.lblPoint8.Location = New System.Drawing.Point(31, 360)
        Me.lblPoint8.Name = "lblPoint8"
        Me.lblPoint8.Size = New System.Drawing.Size(72, 13)
        Me.lblPoint8.TabIndex = 17
        Me.lblPoint8.Text = "Point 8 Grade"
        '
        'txtPoint8Grade
        '
        Me.txtPoint8Grade.Location = New System.Drawing.Point(34, 376)
        Me.txtPoint8Grade.Name = "txtPoint8Grade"
        Me.txtPoint8Grade.Size = New System.Drawing.Size(165, 20)
        Me.txtPoint8Grade.TabIndex = 18
        '
        'lblPoint7
        '
        Me.lblPoint7.AutoSize = True
        Me.lblPoint7.Location = New System.Drawing.Point(31, 320)
        Me.lblPoint7.Name = "lblPoint7"
        Me.lblPoint7.Size = New System.Drawing.Size(72, 13)
        Me.lblPoint7.TabIndex = 15
        Me.lblPoint7.Text = "Point 7 Grade"
        '
        'txtPoint7Grade
        '
        Me.txtPoint7Grade.Location = New System.Drawing.Point(34, 336)
        Me.txtPoint7Grade.Name = "txtPoint7Grade"
        Me.txtPoint7Grade.Size = New System.Drawing.Size(165, 20)
        Me.txtPoint7Grade.TabIndex = 16
        '
        'lblPoint6
        '
        Me.lblPoint6.AutoSize = True
        Me.lblPoint6.Location = New System.Drawing.Point(31, 281)
        Me.lblPoint6.Name = "lblPoint6"
        Me.lblPoint6.Size = New System.Drawing.Size(72, 13)
        Me.lblPoint6.TabIndex = 13
        Me.lblPoint6.Text = "Point 6 Grade"
        '
        'txtPoint6Grade
        '
        Me.txtPoint6Grade.Location = New System.Drawing.Point(34, 297)
        Me.txtPoint6Grade.Name = "txtPoint6Grade"
        Me.txtPoint6Grade.Size = New System.Drawing.Size(165, 20)
        Me.txtPoint6Grade.TabIndex = 14
        '
        'lblPoint5
        '
        Me.lblPoint5.AutoSize = True
        Me.lblPoint5.Location = New System.Drawing.Point(31, 240)
        Me.lblPoint5.Name = "lblPoint5"
        Me.lblPoint5.Size = New System.Drawing.Size(72, 13)
        Me.lblPoint5.TabIndex = 11
        Me.lblPoint5.Text = "Point 5 Grade"
        '
        'txtPoint5Grade
        '
        Me.txtPoint5Grade.Location = New System.Drawing.Point(34, 256)
        Me.txtPoint5Grade.Name = "txtPoint5Grade"
        Me.txtPoint5Grade.Size = New System.Drawing.Size(165, 20)
        Me.txtPoint5Grade.TabIndex = 12
        '
        'lblPoint12
        '
        Me.lblPoint12.AutoSize = True
        Me.lblPoint12.Location = New System.Drawing.Point(31, 520)
        Me.lblPoint12.Name = "lblPoint12"
        Me.lblPoint12.Size = New System.Drawing.Size(78, 13)
        Me.lblPoint12.TabIndex = 46
        Me.lblPoint12.Text = "Point 12 Grade"
        '
        'txtPoint12Grade
        '
        Me.txtPoint12Grade.Location = New System.Drawing.Point(34, 536)
        Me.txtPoint12Grade.Name = "txtPoint12Grade"
        Me.txtPoint12Grade.Size = New System.Drawing.Size(165, 20)
        Me.txtPoint12Grade.TabIndex = 26
        '
        'lblPoint11
        '
        Me.lblPoint11.AutoSize = True
        Me.lblPoint11.Location = New System.Drawing.Point(31, 480)
        Me.lblPoint11.Name = "lblPoint11"
        Me.lblPoint11.Size = New System.Drawing.Size(78, 13)
        Me.lblPoint11.TabIndex = 44
        Me.lblPoint11.Text = "Point 11 Grade"
        '
        'txtPoint11Grade
        '
        Me.txtPoint11Grade.Location = New System.Drawing.Point(34, 496)
        Me.txtPoint11Grade.Name = "txtPoint11Grade"
        Me.txtPoint11Grade.Size = New System.Drawing.Size(165, 20)
        Me.txtPoint11Grade.TabIndex = 24
        '
        'lblPoint10
        '
        Me.lblPoint10.AutoSize = True
        Me.lblPoint10.Location = New System.Drawing.Point(31, 441)
        Me.lblPoint10.Name = "lblPoint10"
        Me.lblPoint10.Size = New System.Drawing.Size(78, 13)
        Me.lblPoint10.TabIndex = 42
        Me.lblPoint10.Text = "Point 10 Grade"
        '
        'txtPoint10Grade
        '
        Me.txtPoint10Grade.Location = New System.Drawing.Point(34, 457)
        Me.txtPoint10Grade.Name = "txtPoint10Grade"
        Me.txtPoint10Grade.Size = New System.Drawing.Size(165, 20)
        Me.txtPoint10Grade.TabIndex = 22
        '
        'lblPoint9
        '
        Me.lblPoint9.AutoSize = True
        Me.lblPoint9.Location = New System.Drawing.Point(31, 400)
        Me.lblPoint9.Name = "lblPoint9"
        Me.lblPoint9.Size = New System.Drawing.Size(72, 13)
        Me.lblPoint9.TabIndex = 40
        Me.lblPoint9.Text = "Point 9 Grade"
        '
        'txtPoint9Grade
        '
        Me.txtPoint9Grade.Location = New System.Drawing.Point(34, 416)
        Me.txtPoint9Grade.Name = "txtPoint9Grade"
        Me.txtPoint9Grade.Size = New System.Drawing.Size(165, 20)
        Me.txtPoint9Grade.TabIndex = 20
        '
        'InYear_Details
        '
        Me.AcceptButton = Me.btnSave
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(587, 624)
        Me.Controls.Add(Me.lblPoint12)
        Me.Controls.Add(Me.txtPoint12Grade)
        Me.Controls.Add(Me.lblPoint11)
        Me.Controls.Add(Me.txtPoint11Grade)
        Me.Controls.Add(Me.lblPoint10)
        Me.Controls.Add(Me.txtPoint10Grade)
        Me.Controls.Add(Me.lblPoint9)
        Me.Controls.Add(Me.txtPoint9Grade)
        Me.Controls.Add(Me.lblPoint8)
        Me.Controls.Add(Me.txtPoint8Grade)
        Me.Controls.Add(Me.lblPoint7)
        Me.Controls.Add(Me.txtPoint7Grade)
        Me.Controls.Add(Me.lblPoint6)
        Me.Controls.Add(Me.txtPoint6Grade)
        Me.Controls.Add(Me.lblPoint5)
        Me.Controls.Add(Me.txtPoint5Grade)
        Me.Controls.Add(Me.lblAllowableGrades)
        Me.Controls.Add(Me.ExtendedDataGridView1)
        Me.Controls.Add(Me.lblPoint4)
        Me.Controls.Add(Me.txtPoint4Grade)
        Me.Controls.Add(Me.lblPoint3)
        Me.Controls.Add(Me.txtPoint3Grade)
        Me.Controls.Add(Me.lblPoint2)
        Me.Controls.Add(Me.txtPoint2Grade)
        Me.Controls.Add(Me.lblPoint1)
        Me.Controls.Add(Me.txtPoint1Grade)
        Me.Controls.Add(Me.txtCourse)
        Me.Controls.Add(Me.txtStudent)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Panelbtns)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "InYear_Details"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "In Year Grade Details"
        Me.Panelbtns.ResumeLayout(False)
        Me.Panelbtns.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Panelbtns As System.Windows.Forms.Panel
    Friend WithEvents btnNext As System.Windows.Forms.Button
    Friend WithEvents btnBack As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents lblSaveInfo As System.Windows.Forms.Label
    Friend WithEvents txtStudent As System.Windows.Forms.TextBox
    Friend WithEvents txtCourse As System.Windows.Forms.TextBox
    Friend WithEvents txtPoint1Grade As System.Windows.Forms.TextBox
    Friend WithEvents lblPoint1 As System.Windows.Forms.Label
    Friend WithEvents lblPoint2 As System.Windows.Forms.Label
    Friend WithEvents txtPoint2Grade As System.Windows.Forms.TextBox
    Friend WithEvents lblPoint3 As System.Windows.Forms.Label
    Friend WithEvents txtPoint3Grade As System.Windows.Forms.TextBox
    Friend WithEvents lblPoint4 As System.Windows.Forms.Label
    Friend WithEvents txtPoint4Grade As System.Windows.Forms.TextBox
    Friend WithEvents ExtendedDataGridView1 As ExtendedDataGridView
    Friend WithEvents lblAllowableGrades As System.Windows.Forms.Label
    Friend WithEvents lblPoint8 As System.Windows.Forms.Label
    Friend WithEvents txtPoint8Grade As System.Windows.Forms.TextBox
    Friend WithEvents lblPoint7 As System.Windows.Forms.Label
    Friend WithEvents txtPoint7Grade As System.Windows.Forms.TextBox
    Friend WithEvents lblPoint6 As System.Windows.Forms.Label
    Friend WithEvents txtPoint6Grade As System.Windows.Forms.TextBox
    Friend WithEvents lblPoint5 As System.Windows.Forms.Label
    Friend WithEvents txtPoint5Grade As System.Windows.Forms.TextBox
    Friend WithEvents lblPoint12 As System.Windows.Forms.Label
    Friend WithEvents txtPoint12Grade As System.Windows.Forms.TextBox
    Friend WithEvents lblPoint11 As System.Windows.Forms.Label
    Friend WithEvents txtPoint11Grade As System.Windows.Forms.TextBox
    Friend WithEvents lblPoint10 As System.Windows.Forms.Label
    Friend WithEvents txtPoint10Grade As System.Windows.Forms.TextBox
    Friend WithEvents lblPoint9 As System.Windows.Forms.Label
    Friend WithEvents txtPoint9Grade As System.Windows.Forms.TextBox
End Class
