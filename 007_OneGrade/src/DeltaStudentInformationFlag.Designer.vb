<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DeltaStudentInformationFlag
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
        Me.ExtendedDataGridView1 = New OneGrade.ExtendedDataGridView()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cboAcademicYearID = New System.Windows.Forms.ComboBox()
        Me.SuspendLayout()
        '
        'ExtendedDataGridView1
        '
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
        Me.ExtendedDataGridView1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ExtendedDataGridView1.FooterFields = ""
        Me.ExtendedDataGridView1.FrozenColumns = 0
        Me.ExtendedDataGridView1.HeaderFontSize = New Decimal(New Integer() {0, 0, 0, 0})
        Me.ExtendedDataGridView1.Location = New System.Drawing.Point(0, 40)
        Me.ExtendedDataGridView1.Margin = New System.Windows.Forms.Padding(2)
        Me.ExtendedDataGridView1.Name = "ExtendedDataGridView1"
        Me.ExtendedDataGridView1.ParentGridForm = Nothing
        Me.ExtendedDataGridView1.ReplacementHeaderTextColumnArrayList = Nothing
        Me.ExtendedDataGridView1.RetainFilterFields = False
        Me.ExtendedDataGridView1.ShowFooter = False
        Me.ExtendedDataGridView1.ShowNationalColourCoding = False
        Me.ExtendedDataGridView1.ShowOrigAdj = False
        Me.ExtendedDataGridView1.Size = New System.Drawing.Size(693, 125)
        Me.ExtendedDataGridView1.TabIndex = 0
        Me.ExtendedDataGridView1.WhereClause = ""
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(14, 14)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(79, 13)
        Me.Label3.TabIndex = 56
        Me.Label3.Text = "Academic Year"
        '
        'cboAcademicYearID
        '
        Me.cboAcademicYearID.FormattingEnabled = True
        Me.cboAcademicYearID.Location = New System.Drawing.Point(99, 11)
        Me.cboAcademicYearID.Name = "cboAcademicYearID"
        Me.cboAcademicYearID.Size = New System.Drawing.Size(56, 21)
        Me.cboAcademicYearID.TabIndex = 55
        '
        'DeltaStudentInformationFlag
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(693, 205)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.cboAcademicYearID)
        Me.Controls.Add(Me.ExtendedDataGridView1)
        Me.Name = "DeltaStudentInformationFlag"
        Me.Padding = New System.Windows.Forms.Padding(0, 40, 0, 40)
        Me.Text = "Delta Student Information Flag"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents ExtendedDataGridView1 As ExtendedDataGridView
    Friend WithEvents Label3 As Label
    Friend WithEvents cboAcademicYearID As System.Windows.Forms.ComboBox
End Class
