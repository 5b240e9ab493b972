<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EngMatInYearAnalysisEnrolment_Details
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
        Me.btnClose = New System.Windows.Forms.Button()
        Me.btnNext = New System.Windows.Forms.Button()
        Me.btnBack = New System.Windows.Forms.Button()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.Enrolments = New System.Windows.Forms.TabPage()
        Me.chkShowAllEnrolments = New System.Windows.Forms.CheckBox()
        Me.ExtendedDataGridView1 = New OneGrade.ExtendedDataGridView()
        Me.QualsOnEntry = New System.Windows.Forms.TabPage()
        Me.chkShowAllQOE = New System.Windows.Forms.CheckBox()
        Me.ExtendedDataGridView2 = New OneGrade.ExtendedDataGridView()
        Me.lblStartPointsInfo = New System.Windows.Forms.Label()
        Me.Panelbtns.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.Enrolments.SuspendLayout()
        Me.QualsOnEntry.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panelbtns
        '
        Me.Panelbtns.Controls.Add(Me.lblStartPointsInfo)
        Me.Panelbtns.Controls.Add(Me.btnClose)
        Me.Panelbtns.Controls.Add(Me.btnNext)
        Me.Panelbtns.Controls.Add(Me.btnBack)
        Me.Panelbtns.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panelbtns.Location = New System.Drawing.Point(0, 389)
        Me.Panelbtns.Margin = New System.Windows.Forms.Padding(2)
        Me.Panelbtns.Name = "Panelbtns"
        Me.Panelbtns.Size = New System.Drawing.Size(974, 61)
        Me.Panelbtns.TabIndex = 13
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnClose.BackColor = System.Drawing.Color.SteelBlue
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnClose.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnClose.Location = New System.Drawing.Point(886, 14)
        Me.btnClose.Margin = New System.Windows.Forms.Padding(2)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(67, 29)
        Me.btnClose.TabIndex = 22
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = False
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
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.Enrolments)
        Me.TabControl1.Controls.Add(Me.QualsOnEntry)
        Me.TabControl1.Location = New System.Drawing.Point(12, 12)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(950, 362)
        Me.TabControl1.TabIndex = 1
        '
        'Enrolments
        '
        Me.Enrolments.Controls.Add(Me.chkShowAllEnrolments)
        Me.Enrolments.Controls.Add(Me.ExtendedDataGridView1)
        Me.Enrolments.Location = New System.Drawing.Point(4, 22)
        Me.Enrolments.Name = "Enrolments"
        Me.Enrolments.Padding = New System.Windows.Forms.Padding(3)
        Me.Enrolments.Size = New System.Drawing.Size(942, 336)
        Me.Enrolments.TabIndex = 0
        Me.Enrolments.Text = "Enrolments"
        Me.Enrolments.UseVisualStyleBackColor = True
        '
        'chkShowAllEnrolments
        '
        Me.chkShowAllEnrolments.AutoSize = True
        Me.chkShowAllEnrolments.Location = New System.Drawing.Point(6, 7)
        Me.chkShowAllEnrolments.Name = "chkShowAllEnrolments"
        Me.chkShowAllEnrolments.Size = New System.Drawing.Size(194, 17)
        Me.chkShowAllEnrolments.TabIndex = 5
        Me.chkShowAllEnrolments.Text = "Show All Enrolments for this student"
        Me.chkShowAllEnrolments.UseVisualStyleBackColor = True
        '
        'ExtendedDataGridView1
        '
        Me.ExtendedDataGridView1.BackColor = System.Drawing.SystemColors.Control
        Me.ExtendedDataGridView1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ExtendedDataGridView1.ColorCells = False
        Me.ExtendedDataGridView1.ColumnArrayList = Nothing
        Me.ExtendedDataGridView1.ColumnsToHide = Nothing
        Me.ExtendedDataGridView1.DataSource = Nothing
        Me.ExtendedDataGridView1.DataSourceType = ""
        Me.ExtendedDataGridView1.DataViewName = ""
        Me.ExtendedDataGridView1.DefaultSortOrder = ""
        Me.ExtendedDataGridView1.DetailsForm = Nothing
        Me.ExtendedDataGridView1.FooterFields = ""
        Me.ExtendedDataGridView1.FrozenColumns = 0
        Me.ExtendedDataGridView1.HeaderFontSize = New Decimal(New Integer() {0, 0, 0, 0})
        Me.ExtendedDataGridView1.Location = New System.Drawing.Point(6, 29)
        Me.ExtendedDataGridView1.Margin = New System.Windows.Forms.Padding(2)
        Me.ExtendedDataGridView1.Name = "ExtendedDataGridView1"
        Me.ExtendedDataGridView1.ParentGridForm = Nothing
        Me.ExtendedDataGridView1.ReplacementHeaderTextColumnArrayList = Nothing
        Me.ExtendedDataGridView1.RetainFilterFields = False
        Me.ExtendedDataGridView1.ShowFooter = False
        Me.ExtendedDataGridView1.ShowOrigAdj = False
        Me.ExtendedDataGridView1.Size = New System.Drawing.Size(931, 301)
        Me.ExtendedDataGridView1.TabIndex = 6
        Me.ExtendedDataGridView1.WhereClause = ""
        '
        'QualsOnEntry
        '
        Me.QualsOnEntry.Controls.Add(Me.chkShowAllQOE)
        Me.QualsOnEntry.Controls.Add(Me.ExtendedDataGridView2)
        Me.QualsOnEntry.Location = New System.Drawing.Point(4, 22)
        Me.QualsOnEntry.Name = "QualsOnEntry"
        Me.QualsOnEntry.Padding = New System.Windows.Forms.Padding(3)
        Me.QualsOnEntry.Size = New System.Drawing.Size(942, 336)
        Me.QualsOnEntry.TabIndex = 1
        Me.QualsOnEntry.Text = "Quals on Entry"
        Me.QualsOnEntry.UseVisualStyleBackColor = True
        '
        'chkShowAllQOE
        '
        Me.chkShowAllQOE.AutoSize = True
        Me.chkShowAllQOE.Location = New System.Drawing.Point(6, 7)
        Me.chkShowAllQOE.Name = "chkShowAllQOE"
        Me.chkShowAllQOE.Size = New System.Drawing.Size(213, 17)
        Me.chkShowAllQOE.TabIndex = 7
        Me.chkShowAllQOE.Text = "Show All Quals On Entry for this student"
        Me.chkShowAllQOE.UseVisualStyleBackColor = True
        '
        'ExtendedDataGridView2
        '
        Me.ExtendedDataGridView2.BackColor = System.Drawing.SystemColors.Control
        Me.ExtendedDataGridView2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ExtendedDataGridView2.ColorCells = False
        Me.ExtendedDataGridView2.ColumnArrayList = Nothing
        Me.ExtendedDataGridView2.ColumnsToHide = Nothing
        Me.ExtendedDataGridView2.DataSource = Nothing
        Me.ExtendedDataGridView2.DataSourceType = ""
        Me.ExtendedDataGridView2.DataViewName = ""
        Me.ExtendedDataGridView2.DefaultSortOrder = ""
        Me.ExtendedDataGridView2.DetailsForm = Nothing
        Me.ExtendedDataGridView2.FooterFields = ""
        Me.ExtendedDataGridView2.FrozenColumns = 0
        Me.ExtendedDataGridView2.HeaderFontSize = New Decimal(New Integer() {0, 0, 0, 0})
        Me.ExtendedDataGridView2.Location = New System.Drawing.Point(6, 29)
        Me.ExtendedDataGridView2.Margin = New System.Windows.Forms.Padding(2)
        Me.ExtendedDataGridView2.Name = "ExtendedDataGridView2"
        Me.ExtendedDataGridView2.ParentGridForm = Nothing
        Me.ExtendedDataGridView2.ReplacementHeaderTextColumnArrayList = Nothing
        Me.ExtendedDataGridView2.RetainFilterFields = False
        Me.ExtendedDataGridView2.ShowFooter = False
        Me.ExtendedDataGridView2.ShowOrigAdj = False
        Me.ExtendedDataGridView2.Size = New System.Drawing.Size(931, 301)
        Me.ExtendedDataGridView2.TabIndex = 8
        Me.ExtendedDataGridView2.WhereClause = ""
        '
        'lblStartPointsInfo
        '
        Me.lblStartPointsInfo.AutoSize = True
        Me.lblStartPointsInfo.Location = New System.Drawing.Point(202, 22)
        Me.lblStartPointsInfo.Name = "lblStartPointsInfo"
        Me.lblStartPointsInfo.Size = New System.Drawing.Size(76, 13)
        Me.lblStartPointsInfo.TabIndex = 23
        Me.lblStartPointsInfo.Text = "StartPointsInfo"
        '
        'EngMatInYearAnalysisEnrolment_Details
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(974, 450)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.Panelbtns)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "EngMatInYearAnalysisEnrolment_Details"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "English / Maths In Year Analysis Enrolment Details"
        Me.Panelbtns.ResumeLayout(False)
        Me.Panelbtns.PerformLayout()
        Me.TabControl1.ResumeLayout(False)
        Me.Enrolments.ResumeLayout(False)
        Me.Enrolments.PerformLayout()
        Me.QualsOnEntry.ResumeLayout(False)
        Me.QualsOnEntry.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panelbtns As System.Windows.Forms.Panel
    Friend WithEvents btnNext As System.Windows.Forms.Button
    Friend WithEvents btnBack As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents Enrolments As System.Windows.Forms.TabPage
    Friend WithEvents QualsOnEntry As System.Windows.Forms.TabPage
    Friend WithEvents chkShowAllQOE As System.Windows.Forms.CheckBox
    Friend WithEvents ExtendedDataGridView2 As ExtendedDataGridView
    Friend WithEvents chkShowAllEnrolments As System.Windows.Forms.CheckBox
    Friend WithEvents ExtendedDataGridView1 As ExtendedDataGridView
    Friend WithEvents lblStartPointsInfo As System.Windows.Forms.Label
End Class
