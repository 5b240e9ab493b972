<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class KS5AimStudent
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
        Me.chkShowUnmapped = New System.Windows.Forms.CheckBox()
        Me.tbStudent = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.ExtendedDataGridView1 = New OneGrade.ExtendedDataGridView()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.ExtendedDataGridViewTL = New OneGrade.ExtendedDataGridView()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.ExtendedDataGridViewTC = New OneGrade.ExtendedDataGridView()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.ExtendedDataGridViewL2Voc = New OneGrade.ExtendedDataGridView()
        Me.chkTCplusL2Other = New System.Windows.Forms.CheckBox()
        Me.tbStudent.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.SuspendLayout()
        '
        'chkShowUnmapped
        '
        Me.chkShowUnmapped.AutoSize = True
        Me.chkShowUnmapped.Location = New System.Drawing.Point(5, 10)
        Me.chkShowUnmapped.Name = "chkShowUnmapped"
        Me.chkShowUnmapped.Size = New System.Drawing.Size(168, 17)
        Me.chkShowUnmapped.TabIndex = 3
        Me.chkShowUnmapped.Text = "Show Unmapped records only"
        Me.chkShowUnmapped.UseVisualStyleBackColor = True
        '
        'tbStudent
        '
        Me.tbStudent.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.tbStudent.Controls.Add(Me.TabPage1)
        Me.tbStudent.Controls.Add(Me.TabPage2)
        Me.tbStudent.Controls.Add(Me.TabPage3)
        Me.tbStudent.Controls.Add(Me.TabPage4)
        Me.tbStudent.Location = New System.Drawing.Point(5, 33)
        Me.tbStudent.Name = "tbStudent"
        Me.tbStudent.SelectedIndex = 0
        Me.tbStudent.Size = New System.Drawing.Size(561, 235)
        Me.tbStudent.TabIndex = 4
        '
        'TabPage1
        '
        Me.TabPage1.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage1.Controls.Add(Me.ExtendedDataGridView1)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(553, 209)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Student and Mapping"
        '
        'ExtendedDataGridView1
        '
        Me.ExtendedDataGridView1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ExtendedDataGridView1.ColorCells = False
        Me.ExtendedDataGridView1.ColumnArrayList = Nothing
        Me.ExtendedDataGridView1.ColumnsToHide = Nothing
        Me.ExtendedDataGridView1.DataSource = Nothing
        Me.ExtendedDataGridView1.DataSourceType = ""
        Me.ExtendedDataGridView1.DefaultSortOrder = ""
        Me.ExtendedDataGridView1.DetailsForm = Nothing
        Me.ExtendedDataGridView1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ExtendedDataGridView1.FooterFields = ""
        Me.ExtendedDataGridView1.FrozenColumns = 0
        Me.ExtendedDataGridView1.HeaderFontSize = New Decimal(New Integer() {0, 0, 0, 0})
        Me.ExtendedDataGridView1.Location = New System.Drawing.Point(3, 3)
        Me.ExtendedDataGridView1.Margin = New System.Windows.Forms.Padding(2)
        Me.ExtendedDataGridView1.Name = "ExtendedDataGridView1"
        Me.ExtendedDataGridView1.ParentGridForm = Nothing
        Me.ExtendedDataGridView1.ReplacementHeaderTextColumnArrayList = Nothing
        Me.ExtendedDataGridView1.ShowFooter = False
        Me.ExtendedDataGridView1.Size = New System.Drawing.Size(547, 203)
        Me.ExtendedDataGridView1.TabIndex = 1
        Me.ExtendedDataGridView1.WhereClause = ""
        '
        'TabPage2
        '
        Me.TabPage2.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage2.Controls.Add(Me.ExtendedDataGridViewTL)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(553, 209)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Tech Level"
        '
        'ExtendedDataGridViewTL
        '
        Me.ExtendedDataGridViewTL.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ExtendedDataGridViewTL.ColorCells = False
        Me.ExtendedDataGridViewTL.ColumnArrayList = Nothing
        Me.ExtendedDataGridViewTL.ColumnsToHide = Nothing
        Me.ExtendedDataGridViewTL.DataSource = Nothing
        Me.ExtendedDataGridViewTL.DataSourceType = ""
        Me.ExtendedDataGridViewTL.DefaultSortOrder = ""
        Me.ExtendedDataGridViewTL.DetailsForm = Nothing
        Me.ExtendedDataGridViewTL.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ExtendedDataGridViewTL.FooterFields = ""
        Me.ExtendedDataGridViewTL.FrozenColumns = 0
        Me.ExtendedDataGridViewTL.HeaderFontSize = New Decimal(New Integer() {0, 0, 0, 0})
        Me.ExtendedDataGridViewTL.Location = New System.Drawing.Point(3, 3)
        Me.ExtendedDataGridViewTL.Margin = New System.Windows.Forms.Padding(2)
        Me.ExtendedDataGridViewTL.Name = "ExtendedDataGridViewTL"
        Me.ExtendedDataGridViewTL.ParentGridForm = Nothing
        Me.ExtendedDataGridViewTL.ReplacementHeaderTextColumnArrayList = Nothing
        Me.ExtendedDataGridViewTL.ShowFooter = False
        Me.ExtendedDataGridViewTL.Size = New System.Drawing.Size(547, 203)
        Me.ExtendedDataGridViewTL.TabIndex = 0
        Me.ExtendedDataGridViewTL.WhereClause = ""
        '
        'TabPage3
        '
        Me.TabPage3.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage3.Controls.Add(Me.ExtendedDataGridViewTC)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(553, 209)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Tech Cert"
        '
        'ExtendedDataGridViewTC
        '
        Me.ExtendedDataGridViewTC.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ExtendedDataGridViewTC.ColorCells = False
        Me.ExtendedDataGridViewTC.ColumnArrayList = Nothing
        Me.ExtendedDataGridViewTC.ColumnsToHide = Nothing
        Me.ExtendedDataGridViewTC.DataSource = Nothing
        Me.ExtendedDataGridViewTC.DataSourceType = ""
        Me.ExtendedDataGridViewTC.DefaultSortOrder = ""
        Me.ExtendedDataGridViewTC.DetailsForm = Nothing
        Me.ExtendedDataGridViewTC.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ExtendedDataGridViewTC.FooterFields = ""
        Me.ExtendedDataGridViewTC.FrozenColumns = 0
        Me.ExtendedDataGridViewTC.HeaderFontSize = New Decimal(New Integer() {0, 0, 0, 0})
        Me.ExtendedDataGridViewTC.Location = New System.Drawing.Point(3, 3)
        Me.ExtendedDataGridViewTC.Margin = New System.Windows.Forms.Padding(2)
        Me.ExtendedDataGridViewTC.Name = "ExtendedDataGridViewTC"
        Me.ExtendedDataGridViewTC.ParentGridForm = Nothing
        Me.ExtendedDataGridViewTC.ReplacementHeaderTextColumnArrayList = Nothing
        Me.ExtendedDataGridViewTC.ShowFooter = False
        Me.ExtendedDataGridViewTC.Size = New System.Drawing.Size(547, 203)
        Me.ExtendedDataGridViewTC.TabIndex = 0
        Me.ExtendedDataGridViewTC.WhereClause = ""
        '
        'TabPage4
        '
        Me.TabPage4.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage4.Controls.Add(Me.chkTCplusL2Other)
        Me.TabPage4.Controls.Add(Me.ExtendedDataGridViewL2Voc)
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage4.Size = New System.Drawing.Size(553, 209)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "Other L2 Vocational"
        '
        'ExtendedDataGridViewL2Voc
        '
        Me.ExtendedDataGridViewL2Voc.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.ExtendedDataGridViewL2Voc.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ExtendedDataGridViewL2Voc.ColorCells = False
        Me.ExtendedDataGridViewL2Voc.ColumnArrayList = Nothing
        Me.ExtendedDataGridViewL2Voc.ColumnsToHide = Nothing
        Me.ExtendedDataGridViewL2Voc.DataSource = Nothing
        Me.ExtendedDataGridViewL2Voc.DataSourceType = ""
        Me.ExtendedDataGridViewL2Voc.DefaultSortOrder = ""
        Me.ExtendedDataGridViewL2Voc.DetailsForm = Nothing
        Me.ExtendedDataGridViewL2Voc.FooterFields = ""
        Me.ExtendedDataGridViewL2Voc.FrozenColumns = 0
        Me.ExtendedDataGridViewL2Voc.HeaderFontSize = New Decimal(New Integer() {0, 0, 0, 0})
        Me.ExtendedDataGridViewL2Voc.Location = New System.Drawing.Point(3, 29)
        Me.ExtendedDataGridViewL2Voc.Margin = New System.Windows.Forms.Padding(2)
        Me.ExtendedDataGridViewL2Voc.Name = "ExtendedDataGridViewL2Voc"
        Me.ExtendedDataGridViewL2Voc.ParentGridForm = Nothing
        Me.ExtendedDataGridViewL2Voc.ReplacementHeaderTextColumnArrayList = Nothing
        Me.ExtendedDataGridViewL2Voc.ShowFooter = False
        Me.ExtendedDataGridViewL2Voc.Size = New System.Drawing.Size(547, 177)
        Me.ExtendedDataGridViewL2Voc.TabIndex = 0
        Me.ExtendedDataGridViewL2Voc.WhereClause = ""
        '
        'chkTCplusL2Other
        '
        Me.chkTCplusL2Other.AutoSize = True
        Me.chkTCplusL2Other.Location = New System.Drawing.Point(7, 7)
        Me.chkTCplusL2Other.Name = "chkTCplusL2Other"
        Me.chkTCplusL2Other.Size = New System.Drawing.Size(239, 17)
        Me.chkTCplusL2Other.TabIndex = 1
        Me.chkTCplusL2Other.Text = "Show Other L2 Vocational and  L2 Tech Cert"
        Me.chkTCplusL2Other.UseVisualStyleBackColor = True
        '
        'KS5AimStudent
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(569, 270)
        Me.Controls.Add(Me.tbStudent)
        Me.Controls.Add(Me.chkShowUnmapped)
        Me.Name = "KS5AimStudent"
        Me.Padding = New System.Windows.Forms.Padding(0, 40, 0, 20)
        Me.Text = "KS5AimStudent"
        Me.tbStudent.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage4.ResumeLayout(False)
        Me.TabPage4.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents chkShowUnmapped As CheckBox
    Friend WithEvents tbStudent As TabControl
    Friend WithEvents TabPage1 As TabPage
    Friend WithEvents ExtendedDataGridView1 As ExtendedDataGridView
    Friend WithEvents TabPage2 As TabPage
    Friend WithEvents TabPage3 As TabPage
    Friend WithEvents TabPage4 As TabPage
    Friend WithEvents ExtendedDataGridViewTL As ExtendedDataGridView
    Friend WithEvents ExtendedDataGridViewTC As ExtendedDataGridView
    Friend WithEvents ExtendedDataGridViewL2Voc As ExtendedDataGridView
    Friend WithEvents chkTCplusL2Other As CheckBox
End Class
