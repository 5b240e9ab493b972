<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class L3VAAnalysis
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
        Me.cboGrouping1 = New System.Windows.Forms.ComboBox()
        Me.cboGrouping2 = New System.Windows.Forms.ComboBox()
        Me.cboGrouping3 = New System.Windows.Forms.ComboBox()
        Me.cboGrouping4 = New System.Windows.Forms.ComboBox()
        Me.btnPopulateGrid = New System.Windows.Forms.Button()
        Me.ExtendedDataGridView1 = New OneGrade.ExtendedDataGridView()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'cboGrouping1
        '
        Me.cboGrouping1.DropDownWidth = 150
        Me.cboGrouping1.FormattingEnabled = True
        Me.cboGrouping1.Location = New System.Drawing.Point(178, 11)
        Me.cboGrouping1.Name = "cboGrouping1"
        Me.cboGrouping1.Size = New System.Drawing.Size(121, 21)
        Me.cboGrouping1.TabIndex = 1
        '
        'cboGrouping2
        '
        Me.cboGrouping2.DropDownWidth = 150
        Me.cboGrouping2.FormattingEnabled = True
        Me.cboGrouping2.Location = New System.Drawing.Point(305, 11)
        Me.cboGrouping2.Name = "cboGrouping2"
        Me.cboGrouping2.Size = New System.Drawing.Size(121, 21)
        Me.cboGrouping2.TabIndex = 2
        '
        'cboGrouping3
        '
        Me.cboGrouping3.DropDownWidth = 150
        Me.cboGrouping3.FormattingEnabled = True
        Me.cboGrouping3.Location = New System.Drawing.Point(432, 11)
        Me.cboGrouping3.Name = "cboGrouping3"
        Me.cboGrouping3.Size = New System.Drawing.Size(121, 21)
        Me.cboGrouping3.TabIndex = 3
        '
        'cboGrouping4
        '
        Me.cboGrouping4.DropDownWidth = 150
        Me.cboGrouping4.FormattingEnabled = True
        Me.cboGrouping4.Location = New System.Drawing.Point(559, 11)
        Me.cboGrouping4.Name = "cboGrouping4"
        Me.cboGrouping4.Size = New System.Drawing.Size(121, 21)
        Me.cboGrouping4.TabIndex = 4
        '
        'btnPopulateGrid
        '
        Me.btnPopulateGrid.BackColor = System.Drawing.Color.SteelBlue
        Me.btnPopulateGrid.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnPopulateGrid.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnPopulateGrid.Location = New System.Drawing.Point(704, 6)
        Me.btnPopulateGrid.Margin = New System.Windows.Forms.Padding(2)
        Me.btnPopulateGrid.Name = "btnPopulateGrid"
        Me.btnPopulateGrid.Size = New System.Drawing.Size(67, 29)
        Me.btnPopulateGrid.TabIndex = 5
        Me.btnPopulateGrid.Text = "Show"
        Me.btnPopulateGrid.UseVisualStyleBackColor = False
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
        Me.ExtendedDataGridView1.Location = New System.Drawing.Point(0, 40)
        Me.ExtendedDataGridView1.Margin = New System.Windows.Forms.Padding(2)
        Me.ExtendedDataGridView1.Name = "ExtendedDataGridView1"
        Me.ExtendedDataGridView1.ParentGridForm = Nothing
        Me.ExtendedDataGridView1.ReplacementHeaderTextColumnArrayList = Nothing
        Me.ExtendedDataGridView1.ShowFooter = False
        Me.ExtendedDataGridView1.Size = New System.Drawing.Size(818, 201)
        Me.ExtendedDataGridView1.TabIndex = 6
        Me.ExtendedDataGridView1.WhereClause = ""
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(4, 14)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(168, 13)
        Me.Label1.TabIndex = 28
        Me.Label1.Text = "Select up to 4 Levels of Grouping:"
        '
        'L3VAAnalysis
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(818, 261)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnPopulateGrid)
        Me.Controls.Add(Me.cboGrouping4)
        Me.Controls.Add(Me.cboGrouping3)
        Me.Controls.Add(Me.cboGrouping2)
        Me.Controls.Add(Me.cboGrouping1)
        Me.Controls.Add(Me.ExtendedDataGridView1)
        Me.Name = "L3VAAnalysis"
        Me.Padding = New System.Windows.Forms.Padding(0, 40, 0, 20)
        Me.Text = "Form2"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ExtendedDataGridView1 As ExtendedDataGridView
    Friend WithEvents cboGrouping1 As System.Windows.Forms.ComboBox
    Friend WithEvents cboGrouping2 As System.Windows.Forms.ComboBox
    Friend WithEvents cboGrouping3 As System.Windows.Forms.ComboBox
    Friend WithEvents cboGrouping4 As System.Windows.Forms.ComboBox
    Friend WithEvents btnPopulateGrid As System.Windows.Forms.Button
    Friend WithEvents Label1 As Label
End Class
