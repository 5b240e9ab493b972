<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class InYear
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
        Me.components = New System.ComponentModel.Container()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.lblSaveInfo = New System.Windows.Forms.Label()
        Me.chkPoint1 = New System.Windows.Forms.CheckBox()
        Me.chkPoint2 = New System.Windows.Forms.CheckBox()
        Me.chkPoint3 = New System.Windows.Forms.CheckBox()
        Me.chkPoint4 = New System.Windows.Forms.CheckBox()
        Me.btnShow = New System.Windows.Forms.Button()
        Me.ExtendedDataGridView1 = New OneGrade.ExtendedDataGridView()
        Me.cboAcademicYearID = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.chkPoint8 = New System.Windows.Forms.CheckBox()
        Me.chkPoint7 = New System.Windows.Forms.CheckBox()
        Me.chkPoint6 = New System.Windows.Forms.CheckBox()
        Me.chkPoint5 = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.chkPoint12 = New System.Windows.Forms.CheckBox()
        Me.chkPoint11 = New System.Windows.Forms.CheckBox()
        Me.chkPoint10 = New System.Windows.Forms.CheckBox()
        Me.chkPoint9 = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.BackColor = System.Drawing.SystemColors.Control
        Me.ContextMenuStrip1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.ContextMenuStrip1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(61, 4)
        '
        'lblSaveInfo
        '
        Me.lblSaveInfo.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblSaveInfo.AutoSize = True
        Me.lblSaveInfo.BackColor = System.Drawing.Color.Transparent
        Me.lblSaveInfo.ForeColor = System.Drawing.Color.Green
        Me.lblSaveInfo.Location = New System.Drawing.Point(3, 264)
        Me.lblSaveInfo.Name = "lblSaveInfo"
        Me.lblSaveInfo.Size = New System.Drawing.Size(50, 13)
        Me.lblSaveInfo.TabIndex = 80
        Me.lblSaveInfo.Text = "SaveInfo"
        Me.lblSaveInfo.Visible = False
        '
        'chkPoint1
        '
        Me.chkPoint1.AutoSize = True
        Me.chkPoint1.Location = New System.Drawing.Point(169, 13)
        Me.chkPoint1.Name = "chkPoint1"
        Me.chkPoint1.Size = New System.Drawing.Size(59, 17)
        Me.chkPoint1.TabIndex = 10
        Me.chkPoint1.Text = "Point 1"
        Me.chkPoint1.UseVisualStyleBackColor = True
        '
        'chkPoint2
        '
        Me.chkPoint2.AutoSize = True
        Me.chkPoint2.Location = New System.Drawing.Point(234, 13)
        Me.chkPoint2.Name = "chkPoint2"
        Me.chkPoint2.Size = New System.Drawing.Size(59, 17)
        Me.chkPoint2.TabIndex = 11
        Me.chkPoint2.Text = "Point 2"
        Me.chkPoint2.UseVisualStyleBackColor = True
        '
        'chkPoint3
        '
        Me.chkPoint3.AutoSize = True
        Me.chkPoint3.Location = New System.Drawing.Point(299, 13)
        Me.chkPoint3.Name = "chkPoint3"
        Me.chkPoint3.Size = New System.Drawing.Size(59, 17)
        Me.chkPoint3.TabIndex = 12
        Me.chkPoint3.Text = "Point 3"
        Me.chkPoint3.UseVisualStyleBackColor = True
        '
        'chkPoint4
        '
        Me.chkPoint4.AutoSize = True
        Me.chkPoint4.Location = New System.Drawing.Point(364, 13)
        Me.chkPoint4.Name = "chkPoint4"
        Me.chkPoint4.Size = New System.Drawing.Size(59, 17)
        Me.chkPoint4.TabIndex = 13
        Me.chkPoint4.Text = "Point 4"
        Me.chkPoint4.UseVisualStyleBackColor = True
        '
        'btnShow
        '
        Me.btnShow.BackColor = System.Drawing.Color.SteelBlue
        Me.btnShow.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnShow.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnShow.Location = New System.Drawing.Point(978, 6)
        Me.btnShow.Margin = New System.Windows.Forms.Padding(2)
        Me.btnShow.Name = "btnShow"
        Me.btnShow.Size = New System.Drawing.Size(67, 29)
        Me.btnShow.TabIndex = 60
        Me.btnShow.Text = "Show"
        Me.btnShow.UseVisualStyleBackColor = False
        '
        'ExtendedDataGridView1
        '
        Me.ExtendedDataGridView1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ExtendedDataGridView1.ColorCells = False
        Me.ExtendedDataGridView1.ColumnArrayList = Nothing
        Me.ExtendedDataGridView1.ColumnsToHide = Nothing
        Me.ExtendedDataGridView1.DataSource = Nothing
        Me.ExtendedDataGridView1.DataSourceType = ""
        Me.ExtendedDataGridView1.DataViewName = ""
        Me.ExtendedDataGridView1.DefaultSortOrder = ""
        Me.ExtendedDataGridView1.DetailsForm = Nothing
        Me.ExtendedDataGridView1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ExtendedDataGridView1.FooterFields = ""
        Me.ExtendedDataGridView1.FrozenColumns = 0
        Me.ExtendedDataGridView1.HeaderFontSize = New Decimal(New Integer() {0, 0, 0, 0})
        Me.ExtendedDataGridView1.Location = New System.Drawing.Point(0, 40)
        Me.ExtendedDataGridView1.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.ExtendedDataGridView1.Name = "ExtendedDataGridView1"
        Me.ExtendedDataGridView1.ParentGridForm = Nothing
        Me.ExtendedDataGridView1.ReplacementHeaderTextColumnArrayList = Nothing
        Me.ExtendedDataGridView1.RetainFilterFields = False
        Me.ExtendedDataGridView1.ShowFooter = False
        Me.ExtendedDataGridView1.ShowOrigAdj = False
        Me.ExtendedDataGridView1.Size = New System.Drawing.Size(1089, 222)
        Me.ExtendedDataGridView1.TabIndex = 70
        Me.ExtendedDataGridView1.WhereClause = ""
        '
        'cboAcademicYearID
        '
        Me.cboAcademicYearID.FormattingEnabled = True
        Me.cboAcademicYearID.Location = New System.Drawing.Point(94, 11)
        Me.cboAcademicYearID.Name = "cboAcademicYearID"
        Me.cboAcademicYearID.Size = New System.Drawing.Size(56, 21)
        Me.cboAcademicYearID.TabIndex = 1
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(9, 14)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(79, 13)
        Me.Label3.TabIndex = 49
        Me.Label3.Text = "Academic Year"
        '
        'chkPoint8
        '
        Me.chkPoint8.AutoSize = True
        Me.chkPoint8.Location = New System.Drawing.Point(625, 13)
        Me.chkPoint8.Name = "chkPoint8"
        Me.chkPoint8.Size = New System.Drawing.Size(59, 17)
        Me.chkPoint8.TabIndex = 17
        Me.chkPoint8.Text = "Point 8"
        Me.chkPoint8.UseVisualStyleBackColor = True
        '
        'chkPoint7
        '
        Me.chkPoint7.AutoSize = True
        Me.chkPoint7.Location = New System.Drawing.Point(560, 13)
        Me.chkPoint7.Name = "chkPoint7"
        Me.chkPoint7.Size = New System.Drawing.Size(59, 17)
        Me.chkPoint7.TabIndex = 16
        Me.chkPoint7.Text = "Point 7"
        Me.chkPoint7.UseVisualStyleBackColor = True
        '
        'chkPoint6
        '
        Me.chkPoint6.AutoSize = True
        Me.chkPoint6.Location = New System.Drawing.Point(495, 13)
        Me.chkPoint6.Name = "chkPoint6"
        Me.chkPoint6.Size = New System.Drawing.Size(59, 17)
        Me.chkPoint6.TabIndex = 15
        Me.chkPoint6.Text = "Point 6"
        Me.chkPoint6.UseVisualStyleBackColor = True
        '
        'chkPoint5
        '
        Me.chkPoint5.AutoSize = True
        Me.chkPoint5.Location = New System.Drawing.Point(430, 13)
        Me.chkPoint5.Name = "chkPoint5"
        Me.chkPoint5.Size = New System.Drawing.Size(59, 17)
        Me.chkPoint5.TabIndex = 14
        Me.chkPoint5.Text = "Point 5"
        Me.chkPoint5.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(147, 264)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(517, 13)
        Me.Label1.TabIndex = 81
        Me.Label1.Text = "The Grade Valid? column requires that a Summary be generated on the Estimated vs " & _
    "Actual Analysis screen."
        '
        'chkPoint12
        '
        Me.chkPoint12.AutoSize = True
        Me.chkPoint12.Location = New System.Drawing.Point(886, 13)
        Me.chkPoint12.Name = "chkPoint12"
        Me.chkPoint12.Size = New System.Drawing.Size(65, 17)
        Me.chkPoint12.TabIndex = 21
        Me.chkPoint12.Text = "Point 12"
        Me.chkPoint12.UseVisualStyleBackColor = True
        '
        'chkPoint11
        '
        Me.chkPoint11.AutoSize = True
        Me.chkPoint11.Location = New System.Drawing.Point(821, 13)
        Me.chkPoint11.Name = "chkPoint11"
        Me.chkPoint11.Size = New System.Drawing.Size(65, 17)
        Me.chkPoint11.TabIndex = 20
        Me.chkPoint11.Text = "Point 11"
        Me.chkPoint11.UseVisualStyleBackColor = True
        '
        'chkPoint10
        '
        Me.chkPoint10.AutoSize = True
        Me.chkPoint10.Location = New System.Drawing.Point(756, 13)
        Me.chkPoint10.Name = "chkPoint10"
        Me.chkPoint10.Size = New System.Drawing.Size(65, 17)
        Me.chkPoint10.TabIndex = 19
        Me.chkPoint10.Text = "Point 10"
        Me.chkPoint10.UseVisualStyleBackColor = True
        '
        'chkPoint9
        '
        Me.chkPoint9.AutoSize = True
        Me.chkPoint9.Location = New System.Drawing.Point(691, 13)
        Me.chkPoint9.Name = "chkPoint9"
        Me.chkPoint9.Size = New System.Drawing.Size(59, 17)
        Me.chkPoint9.TabIndex = 18
        Me.chkPoint9.Text = "Point 9"
        Me.chkPoint9.UseVisualStyleBackColor = True
        '
        'InYear
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1089, 282)
        Me.Controls.Add(Me.chkPoint12)
        Me.Controls.Add(Me.chkPoint11)
        Me.Controls.Add(Me.chkPoint10)
        Me.Controls.Add(Me.chkPoint9)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.chkPoint8)
        Me.Controls.Add(Me.chkPoint7)
        Me.Controls.Add(Me.chkPoint6)
        Me.Controls.Add(Me.chkPoint5)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.cboAcademicYearID)
        Me.Controls.Add(Me.btnShow)
        Me.Controls.Add(Me.chkPoint4)
        Me.Controls.Add(Me.chkPoint3)
        Me.Controls.Add(Me.chkPoint2)
        Me.Controls.Add(Me.chkPoint1)
        Me.Controls.Add(Me.lblSaveInfo)
        Me.Controls.Add(Me.ExtendedDataGridView1)
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.Name = "InYear"
        Me.Padding = New System.Windows.Forms.Padding(0, 40, 0, 20)
        Me.Text = "In Year Grades"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents ContextMenuStrip1 As ContextMenuStrip
    Friend WithEvents ExtendedDataGridView1 As ExtendedDataGridView
    Friend WithEvents lblSaveInfo As Label
    Friend WithEvents chkPoint1 As CheckBox
    Friend WithEvents chkPoint2 As CheckBox
    Friend WithEvents chkPoint3 As CheckBox
    Friend WithEvents chkPoint4 As CheckBox
    Friend WithEvents btnShow As Button
    Friend WithEvents cboAcademicYearID As ComboBox
    Friend WithEvents Label3 As Label
    Friend WithEvents chkPoint8 As CheckBox
    Friend WithEvents chkPoint7 As CheckBox
    Friend WithEvents chkPoint6 As CheckBox
    Friend WithEvents chkPoint5 As CheckBox
    Friend WithEvents Label1 As Label
    Friend WithEvents chkPoint12 As CheckBox
    Friend WithEvents chkPoint11 As CheckBox
    Friend WithEvents chkPoint10 As CheckBox
    Friend WithEvents chkPoint9 As CheckBox
End Class
