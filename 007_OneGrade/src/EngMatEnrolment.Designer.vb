<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EngMatEnrolment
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
    Me.ChkShowInvalidGrades = New System.Windows.Forms.CheckBox()
    Me.ExtendedDataGridView1 = New OneGrade.ExtendedDataGridView()
    Me.lblSystemSetting_PointsInfo = New System.Windows.Forms.Label()
    Me.SuspendLayout()
    '
    'ChkShowInvalidGrades
    '
    Me.ChkShowInvalidGrades.AutoSize = True
    Me.ChkShowInvalidGrades.Location = New System.Drawing.Point(3, 9)
    Me.ChkShowInvalidGrades.Name = "ChkShowInvalidGrades"
    Me.ChkShowInvalidGrades.Size = New System.Drawing.Size(183, 17)
    Me.ChkShowInvalidGrades.TabIndex = 5
    Me.ChkShowInvalidGrades.Text = "Show records with invalid Grades"
    Me.ChkShowInvalidGrades.UseVisualStyleBackColor = True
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
    Me.ExtendedDataGridView1.HeaderFontSize = CType(0,Decimal)
    Me.ExtendedDataGridView1.Location = New System.Drawing.Point(0, 40)
    Me.ExtendedDataGridView1.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
    Me.ExtendedDataGridView1.Name = "ExtendedDataGridView1"
    Me.ExtendedDataGridView1.ParentGridForm = Nothing
    Me.ExtendedDataGridView1.ReplacementHeaderTextColumnArrayList = Nothing
    Me.ExtendedDataGridView1.RetainFilterFields = false
    Me.ExtendedDataGridView1.ShowFooter = false
    Me.ExtendedDataGridView1.ShowOrigAdj = false
    Me.ExtendedDataGridView1.Size = New System.Drawing.Size(454, 146)
    Me.ExtendedDataGridView1.TabIndex = 0
    Me.ExtendedDataGridView1.WhereClause = ""
    '
    'lblSystemSetting_PointsInfo
    '
    Me.lblSystemSetting_PointsInfo.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left),System.Windows.Forms.AnchorStyles)
    Me.lblSystemSetting_PointsInfo.AutoSize = true
    Me.lblSystemSetting_PointsInfo.Location = New System.Drawing.Point(0, 192)
    Me.lblSystemSetting_PointsInfo.Name = "lblSystemSetting_PointsInfo"
    Me.lblSystemSetting_PointsInfo.Size = New System.Drawing.Size(39, 13)
    Me.lblSystemSetting_PointsInfo.TabIndex = 6
    Me.lblSystemSetting_PointsInfo.Text = "Label1"
    '
    'EngMatEnrolment
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6!, 13!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.ClientSize = New System.Drawing.Size(454, 206)
    Me.Controls.Add(Me.lblSystemSetting_PointsInfo)
    Me.Controls.Add(Me.ChkShowInvalidGrades)
    Me.Controls.Add(Me.ExtendedDataGridView1)
    Me.Name = "EngMatEnrolment"
    Me.Padding = New System.Windows.Forms.Padding(0, 40, 0, 20)
    Me.Text = "English / Maths Enrolments"
    Me.ResumeLayout(false)
    Me.PerformLayout

End Sub
    Friend WithEvents ExtendedDataGridView1 As ExtendedDataGridView
    Friend WithEvents ChkShowInvalidGrades As CheckBox
    Friend WithEvents lblSystemSetting_PointsInfo As Label
End Class
