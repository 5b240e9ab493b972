<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LearningAim_Details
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
        Dim ChartArea1 As System.Windows.Forms.DataVisualization.Charting.ChartArea = New System.Windows.Forms.DataVisualization.Charting.ChartArea()
        Dim Legend1 As System.Windows.Forms.DataVisualization.Charting.Legend = New System.Windows.Forms.DataVisualization.Charting.Legend()
        Dim Series1 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Me.Panelbtns = New System.Windows.Forms.Panel()
        Me.lblInfo = New System.Windows.Forms.Label()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.btnNext = New System.Windows.Forms.Button()
        Me.btnBack = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtBands = New System.Windows.Forms.TextBox()
        Me.txtCases = New System.Windows.Forms.TextBox()
        Me.Chart1 = New System.Windows.Forms.DataVisualization.Charting.Chart()
        Me.txtLearningAimDescription = New System.Windows.Forms.TextBox()
        Me.DetailsDataGrid4 = New OneGrade.DetailsDataGrid()
        Me.DetailsDataGrid1 = New OneGrade.DetailsDataGrid()
        Me.lblScope = New System.Windows.Forms.Label()
        Me.DetailsDataGrid2 = New OneGrade.DetailsDataGrid()
        Me.Panelbtns.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.Chart1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Panelbtns
        '
        Me.Panelbtns.Controls.Add(Me.lblInfo)
        Me.Panelbtns.Controls.Add(Me.btnClose)
        Me.Panelbtns.Controls.Add(Me.btnNext)
        Me.Panelbtns.Controls.Add(Me.btnBack)
        Me.Panelbtns.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panelbtns.Location = New System.Drawing.Point(0, 387)
        Me.Panelbtns.Margin = New System.Windows.Forms.Padding(2)
        Me.Panelbtns.Name = "Panelbtns"
        Me.Panelbtns.Size = New System.Drawing.Size(956, 61)
        Me.Panelbtns.TabIndex = 2
        '
        'lblInfo
        '
        Me.lblInfo.AutoSize = True
        Me.lblInfo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInfo.Location = New System.Drawing.Point(330, 22)
        Me.lblInfo.Name = "lblInfo"
        Me.lblInfo.Size = New System.Drawing.Size(45, 13)
        Me.lblInfo.TabIndex = 11
        Me.lblInfo.Text = "Label3"
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnClose.BackColor = System.Drawing.Color.SteelBlue
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnClose.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnClose.Location = New System.Drawing.Point(861, 14)
        Me.btnClose.Margin = New System.Windows.Forms.Padding(2)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(67, 29)
        Me.btnClose.TabIndex = 10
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
        Me.btnNext.TabIndex = 9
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
        Me.btnBack.TabIndex = 8
        Me.btnBack.Text = "< Back"
        Me.btnBack.UseVisualStyleBackColor = False
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.txtBands)
        Me.Panel1.Controls.Add(Me.txtCases)
        Me.Panel1.Controls.Add(Me.Chart1)
        Me.Panel1.Location = New System.Drawing.Point(130, 131)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(826, 251)
        Me.Panel1.TabIndex = 44
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(612, 218)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(89, 13)
        Me.Label2.TabIndex = 50
        Me.Label2.Text = "Number of Bands"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(612, 192)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(88, 13)
        Me.Label1.TabIndex = 49
        Me.Label1.Text = "Number of Cases"
        '
        'txtBands
        '
        Me.txtBands.BackColor = System.Drawing.Color.White
        Me.txtBands.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtBands.Location = New System.Drawing.Point(709, 218)
        Me.txtBands.Name = "txtBands"
        Me.txtBands.Size = New System.Drawing.Size(103, 13)
        Me.txtBands.TabIndex = 6
        '
        'txtCases
        '
        Me.txtCases.BackColor = System.Drawing.Color.White
        Me.txtCases.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtCases.Location = New System.Drawing.Point(708, 192)
        Me.txtCases.Name = "txtCases"
        Me.txtCases.Size = New System.Drawing.Size(104, 13)
        Me.txtCases.TabIndex = 5
        '
        'Chart1
        '
        Me.Chart1.BackColor = System.Drawing.Color.Transparent
        ChartArea1.Name = "ChartArea1"
        Me.Chart1.ChartAreas.Add(ChartArea1)
        Legend1.Name = "Legend1"
        Me.Chart1.Legends.Add(Legend1)
        Me.Chart1.Location = New System.Drawing.Point(45, 0)
        Me.Chart1.Name = "Chart1"
        Me.Chart1.Palette = System.Windows.Forms.DataVisualization.Charting.ChartColorPalette.Pastel
        Series1.ChartArea = "ChartArea1"
        Series1.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.Line
        Series1.Legend = "Legend1"
        Series1.MarkerColor = System.Drawing.Color.DarkSlateBlue
        Series1.MarkerStyle = System.Windows.Forms.DataVisualization.Charting.MarkerStyle.Circle
        Series1.Name = "Series1"
        Me.Chart1.Series.Add(Series1)
        Me.Chart1.Size = New System.Drawing.Size(518, 249)
        Me.Chart1.TabIndex = 7
        Me.Chart1.Text = "Chart1"
        '
        'txtLearningAimDescription
        '
        Me.txtLearningAimDescription.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtLearningAimDescription.Location = New System.Drawing.Point(12, 12)
        Me.txtLearningAimDescription.Name = "txtLearningAimDescription"
        Me.txtLearningAimDescription.Size = New System.Drawing.Size(930, 13)
        Me.txtLearningAimDescription.TabIndex = 1
        '
        'DetailsDataGrid4
        '
        Me.DetailsDataGrid4.BackColor = System.Drawing.SystemColors.Control
        Me.DetailsDataGrid4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.DetailsDataGrid4.ColumnArrayList = Nothing
        Me.DetailsDataGrid4.DataSource = Nothing
        Me.DetailsDataGrid4.DefaultSortOrder = ""
        Me.DetailsDataGrid4.ID = 0
        Me.DetailsDataGrid4.Location = New System.Drawing.Point(745, 31)
        Me.DetailsDataGrid4.Margin = New System.Windows.Forms.Padding(2)
        Me.DetailsDataGrid4.Name = "DetailsDataGrid4"
        Me.DetailsDataGrid4.Padding = New System.Windows.Forms.Padding(1)
        Me.DetailsDataGrid4.ShowFooter = False
        Me.DetailsDataGrid4.Size = New System.Drawing.Size(200, 269)
        Me.DetailsDataGrid4.TabIndex = 4
        Me.DetailsDataGrid4.WhereClause = ""
        '
        'DetailsDataGrid1
        '
        Me.DetailsDataGrid1.BackColor = System.Drawing.SystemColors.Control
        Me.DetailsDataGrid1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.DetailsDataGrid1.ColumnArrayList = Nothing
        Me.DetailsDataGrid1.DataSource = Nothing
        Me.DetailsDataGrid1.DefaultSortOrder = ""
        Me.DetailsDataGrid1.ID = 0
        Me.DetailsDataGrid1.Location = New System.Drawing.Point(11, 31)
        Me.DetailsDataGrid1.Margin = New System.Windows.Forms.Padding(2)
        Me.DetailsDataGrid1.Name = "DetailsDataGrid1"
        Me.DetailsDataGrid1.Padding = New System.Windows.Forms.Padding(1)
        Me.DetailsDataGrid1.ShowFooter = False
        Me.DetailsDataGrid1.Size = New System.Drawing.Size(722, 95)
        Me.DetailsDataGrid1.TabIndex = 2
        Me.DetailsDataGrid1.WhereClause = ""
        '
        'lblScope
        '
        Me.lblScope.AutoSize = True
        Me.lblScope.Location = New System.Drawing.Point(9, 137)
        Me.lblScope.Name = "lblScope"
        Me.lblScope.Size = New System.Drawing.Size(82, 13)
        Me.lblScope.TabIndex = 57
        Me.lblScope.Text = "Years in Scope:"
        '
        'DetailsDataGrid2
        '
        Me.DetailsDataGrid2.BackColor = System.Drawing.SystemColors.Control
        Me.DetailsDataGrid2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.DetailsDataGrid2.ColumnArrayList = Nothing
        Me.DetailsDataGrid2.DataSource = Nothing
        Me.DetailsDataGrid2.DefaultSortOrder = ""
        Me.DetailsDataGrid2.ID = 0
        Me.DetailsDataGrid2.Location = New System.Drawing.Point(12, 152)
        Me.DetailsDataGrid2.Margin = New System.Windows.Forms.Padding(2)
        Me.DetailsDataGrid2.Name = "DetailsDataGrid2"
        Me.DetailsDataGrid2.Padding = New System.Windows.Forms.Padding(1)
        Me.DetailsDataGrid2.ShowFooter = False
        Me.DetailsDataGrid2.Size = New System.Drawing.Size(102, 148)
        Me.DetailsDataGrid2.TabIndex = 3
        Me.DetailsDataGrid2.WhereClause = ""
        '
        'LearningAim_Details
        '
        Me.AcceptButton = Me.btnClose
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(956, 448)
        Me.Controls.Add(Me.lblScope)
        Me.Controls.Add(Me.DetailsDataGrid2)
        Me.Controls.Add(Me.DetailsDataGrid4)
        Me.Controls.Add(Me.txtLearningAimDescription)
        Me.Controls.Add(Me.DetailsDataGrid1)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Panelbtns)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "LearningAim_Details"
        Me.ShowIcon = False
        Me.Text = "Learning Aim Details"
        Me.Panelbtns.ResumeLayout(False)
        Me.Panelbtns.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.Chart1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Panelbtns As System.Windows.Forms.Panel
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnNext As System.Windows.Forms.Button
    Friend WithEvents btnBack As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtBands As System.Windows.Forms.TextBox
    Friend WithEvents txtCases As System.Windows.Forms.TextBox
    Friend WithEvents Chart1 As System.Windows.Forms.DataVisualization.Charting.Chart
    Friend WithEvents txtLearningAimDescription As System.Windows.Forms.TextBox
    Friend WithEvents DetailsDataGrid1 As OneGrade.DetailsDataGrid
    Friend WithEvents lblInfo As System.Windows.Forms.Label
    Friend WithEvents DetailsDataGrid4 As OneGrade.DetailsDataGrid
    Friend WithEvents lblScope As System.Windows.Forms.Label
    Friend WithEvents DetailsDataGrid2 As OneGrade.DetailsDataGrid
End Class
