<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VAMapping_Details_Qualification_Details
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
        Dim ChartArea3 As System.Windows.Forms.DataVisualization.Charting.ChartArea = New System.Windows.Forms.DataVisualization.Charting.ChartArea()
        Dim Legend3 As System.Windows.Forms.DataVisualization.Charting.Legend = New System.Windows.Forms.DataVisualization.Charting.Legend()
        Dim Series3 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Me.Chart1 = New System.Windows.Forms.DataVisualization.Charting.Chart()
        Me.Panelbtns = New System.Windows.Forms.Panel()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.btnNext = New System.Windows.Forms.Button()
        Me.btnBack = New System.Windows.Forms.Button()
        Me.txtWholeQualID = New System.Windows.Forms.TextBox()
        Me.txtDescription = New System.Windows.Forms.TextBox()
        Me.txtCases = New System.Windows.Forms.TextBox()
        Me.txtBands = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtAcademicYearID = New System.Windows.Forms.TextBox()
        Me.txtInformation = New System.Windows.Forms.TextBox()
        Me.DetailsDataGrid4 = New OneGrade.DetailsDataGrid()
        Me.txtFullGradeRangeCA = New System.Windows.Forms.TextBox()
        CType(Me.Chart1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panelbtns.SuspendLayout()
        Me.SuspendLayout()
        '
        'Chart1
        '
        Me.Chart1.BackColor = System.Drawing.Color.Transparent
        ChartArea3.Name = "ChartArea1"
        Me.Chart1.ChartAreas.Add(ChartArea3)
        Legend3.Name = "Legend1"
        Me.Chart1.Legends.Add(Legend3)
        Me.Chart1.Location = New System.Drawing.Point(22, 43)
        Me.Chart1.Name = "Chart1"
        Me.Chart1.Palette = System.Windows.Forms.DataVisualization.Charting.ChartColorPalette.Pastel
        Series3.ChartArea = "ChartArea1"
        Series3.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.Line
        Series3.Legend = "Legend1"
        Series3.MarkerColor = System.Drawing.Color.DarkSlateBlue
        Series3.MarkerStyle = System.Windows.Forms.DataVisualization.Charting.MarkerStyle.Circle
        Series3.Name = "Series1"
        Me.Chart1.Series.Add(Series3)
        Me.Chart1.Size = New System.Drawing.Size(588, 350)
        Me.Chart1.TabIndex = 0
        Me.Chart1.Text = "Chart1"
        '
        'Panelbtns
        '
        Me.Panelbtns.Controls.Add(Me.btnClose)
        Me.Panelbtns.Controls.Add(Me.btnNext)
        Me.Panelbtns.Controls.Add(Me.btnBack)
        Me.Panelbtns.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panelbtns.Location = New System.Drawing.Point(0, 407)
        Me.Panelbtns.Margin = New System.Windows.Forms.Padding(2)
        Me.Panelbtns.Name = "Panelbtns"
        Me.Panelbtns.Size = New System.Drawing.Size(956, 61)
        Me.Panelbtns.TabIndex = 2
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
        Me.btnNext.Visible = False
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
        Me.btnBack.Visible = False
        '
        'txtWholeQualID
        '
        Me.txtWholeQualID.BackColor = System.Drawing.Color.White
        Me.txtWholeQualID.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtWholeQualID.Location = New System.Drawing.Point(633, 61)
        Me.txtWholeQualID.Name = "txtWholeQualID"
        Me.txtWholeQualID.Size = New System.Drawing.Size(305, 13)
        Me.txtWholeQualID.TabIndex = 3
        '
        'txtDescription
        '
        Me.txtDescription.BackColor = System.Drawing.Color.White
        Me.txtDescription.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtDescription.Location = New System.Drawing.Point(633, 87)
        Me.txtDescription.Multiline = True
        Me.txtDescription.Name = "txtDescription"
        Me.txtDescription.Size = New System.Drawing.Size(305, 40)
        Me.txtDescription.TabIndex = 4
        '
        'txtCases
        '
        Me.txtCases.BackColor = System.Drawing.Color.White
        Me.txtCases.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtCases.Location = New System.Drawing.Point(729, 133)
        Me.txtCases.Name = "txtCases"
        Me.txtCases.Size = New System.Drawing.Size(104, 13)
        Me.txtCases.TabIndex = 5
        '
        'txtBands
        '
        Me.txtBands.BackColor = System.Drawing.Color.White
        Me.txtBands.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtBands.Location = New System.Drawing.Point(730, 159)
        Me.txtBands.Name = "txtBands"
        Me.txtBands.Size = New System.Drawing.Size(103, 13)
        Me.txtBands.TabIndex = 6
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(633, 133)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(88, 13)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "Number of Cases"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(633, 159)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(89, 13)
        Me.Label2.TabIndex = 8
        Me.Label2.Text = "Number of Bands"
        '
        'txtAcademicYearID
        '
        Me.txtAcademicYearID.BackColor = System.Drawing.Color.White
        Me.txtAcademicYearID.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtAcademicYearID.Location = New System.Drawing.Point(633, 42)
        Me.txtAcademicYearID.Name = "txtAcademicYearID"
        Me.txtAcademicYearID.Size = New System.Drawing.Size(305, 13)
        Me.txtAcademicYearID.TabIndex = 42
        '
        'txtInformation
        '
        Me.txtInformation.BackColor = System.Drawing.Color.White
        Me.txtInformation.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtInformation.Location = New System.Drawing.Point(22, 24)
        Me.txtInformation.Name = "txtInformation"
        Me.txtInformation.Size = New System.Drawing.Size(700, 13)
        Me.txtInformation.TabIndex = 43
        Me.txtInformation.Visible = False
        '
        'DetailsDataGrid4
        '
        Me.DetailsDataGrid4.BackColor = System.Drawing.SystemColors.Control
        Me.DetailsDataGrid4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.DetailsDataGrid4.ColumnArrayList = Nothing
        Me.DetailsDataGrid4.DataSource = Nothing
        Me.DetailsDataGrid4.DefaultSortOrder = ""
        Me.DetailsDataGrid4.ID = 0
        Me.DetailsDataGrid4.Location = New System.Drawing.Point(633, 190)
        Me.DetailsDataGrid4.Margin = New System.Windows.Forms.Padding(2)
        Me.DetailsDataGrid4.Name = "DetailsDataGrid4"
        Me.DetailsDataGrid4.Padding = New System.Windows.Forms.Padding(1)
        Me.DetailsDataGrid4.ShowFooter = False
        Me.DetailsDataGrid4.Size = New System.Drawing.Size(200, 188)
        Me.DetailsDataGrid4.TabIndex = 41
        Me.DetailsDataGrid4.WhereClause = ""
        '
        'txtFullGradeRangeCA
        '
        Me.txtFullGradeRangeCA.BackColor = System.Drawing.Color.White
        Me.txtFullGradeRangeCA.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtFullGradeRangeCA.Location = New System.Drawing.Point(22, 42)
        Me.txtFullGradeRangeCA.Name = "txtFullGradeRangeCA"
        Me.txtFullGradeRangeCA.Size = New System.Drawing.Size(700, 13)
        Me.txtFullGradeRangeCA.TabIndex = 44
        Me.txtFullGradeRangeCA.Visible = False
        '
        'VAMapping_Details_Qualification_Details
        '
        Me.AcceptButton = Me.btnClose
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(956, 468)
        Me.Controls.Add(Me.txtFullGradeRangeCA)
        Me.Controls.Add(Me.txtInformation)
        Me.Controls.Add(Me.txtAcademicYearID)
        Me.Controls.Add(Me.DetailsDataGrid4)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtBands)
        Me.Controls.Add(Me.txtCases)
        Me.Controls.Add(Me.txtDescription)
        Me.Controls.Add(Me.txtWholeQualID)
        Me.Controls.Add(Me.Panelbtns)
        Me.Controls.Add(Me.Chart1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "VAMapping_Details_Qualification_Details"
        Me.ShowIcon = False
        Me.Text = "Qualification National Lines Data"
        CType(Me.Chart1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panelbtns.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Chart1 As DataVisualization.Charting.Chart
    Friend WithEvents Panelbtns As Panel
    Friend WithEvents btnClose As Button
    Friend WithEvents btnNext As Button
    Friend WithEvents btnBack As Button
    Friend WithEvents txtWholeQualID As TextBox
    Friend WithEvents txtDescription As TextBox
    Friend WithEvents txtCases As TextBox
    Friend WithEvents txtBands As TextBox
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents DetailsDataGrid4 As DetailsDataGrid
    Friend WithEvents txtAcademicYearID As System.Windows.Forms.TextBox
    Friend WithEvents txtInformation As System.Windows.Forms.TextBox
    Friend WithEvents txtFullGradeRangeCA As System.Windows.Forms.TextBox
End Class
