<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VAMapping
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
        Me.lblSaveInfo = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cboAcademicYearID = New System.Windows.Forms.ComboBox()
        Me.chkShowUnmapped = New System.Windows.Forms.CheckBox()
        Me.btnSynchroniseMappings = New System.Windows.Forms.Button()
        Me.SuspendLayout()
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
        Me.ExtendedDataGridView1.Size = New System.Drawing.Size(559, 126)
        Me.ExtendedDataGridView1.TabIndex = 10
        Me.ExtendedDataGridView1.WhereClause = ""
        '
        'lblSaveInfo
        '
        Me.lblSaveInfo.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblSaveInfo.AutoSize = True
        Me.lblSaveInfo.BackColor = System.Drawing.Color.Transparent
        Me.lblSaveInfo.ForeColor = System.Drawing.Color.Green
        Me.lblSaveInfo.Location = New System.Drawing.Point(112, 168)
        Me.lblSaveInfo.Name = "lblSaveInfo"
        Me.lblSaveInfo.Size = New System.Drawing.Size(50, 13)
        Me.lblSaveInfo.TabIndex = 20
        Me.lblSaveInfo.Text = "SaveInfo"
        Me.lblSaveInfo.Visible = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(11, 14)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(79, 13)
        Me.Label3.TabIndex = 58
        Me.Label3.Text = "Academic Year"
        '
        'cboAcademicYearID
        '
        Me.cboAcademicYearID.FormattingEnabled = True
        Me.cboAcademicYearID.Location = New System.Drawing.Point(96, 11)
        Me.cboAcademicYearID.Name = "cboAcademicYearID"
        Me.cboAcademicYearID.Size = New System.Drawing.Size(56, 21)
        Me.cboAcademicYearID.TabIndex = 26
        '
        'chkShowUnmapped
        '
        Me.chkShowUnmapped.AutoSize = True
        Me.chkShowUnmapped.Location = New System.Drawing.Point(169, 13)
        Me.chkShowUnmapped.Name = "chkShowUnmapped"
        Me.chkShowUnmapped.Size = New System.Drawing.Size(168, 17)
        Me.chkShowUnmapped.TabIndex = 27
        Me.chkShowUnmapped.Text = "Show Unmapped records only"
        Me.chkShowUnmapped.UseVisualStyleBackColor = True
        '
        'btnSynchroniseMappings
        '
        Me.btnSynchroniseMappings.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnSynchroniseMappings.BackColor = System.Drawing.Color.SteelBlue
        Me.btnSynchroniseMappings.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSynchroniseMappings.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnSynchroniseMappings.Location = New System.Drawing.Point(5, 170)
        Me.btnSynchroniseMappings.Margin = New System.Windows.Forms.Padding(2)
        Me.btnSynchroniseMappings.Name = "btnSynchroniseMappings"
        Me.btnSynchroniseMappings.Size = New System.Drawing.Size(93, 29)
        Me.btnSynchroniseMappings.TabIndex = 25
        Me.btnSynchroniseMappings.Text = "Sync Mappings"
        Me.btnSynchroniseMappings.UseVisualStyleBackColor = False
        '
        'VAMapping
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(559, 206)
        Me.Controls.Add(Me.btnSynchroniseMappings)
        Me.Controls.Add(Me.chkShowUnmapped)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.cboAcademicYearID)
        Me.Controls.Add(Me.lblSaveInfo)
        Me.Controls.Add(Me.ExtendedDataGridView1)
        Me.Name = "VAMapping"
        Me.Padding = New System.Windows.Forms.Padding(0, 40, 0, 40)
        Me.Text = "Value Addded Mapping"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ExtendedDataGridView1 As ExtendedDataGridView
    Friend WithEvents lblSaveInfo As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents cboAcademicYearID As ComboBox
    Friend WithEvents chkShowUnmapped As CheckBox
    Friend WithEvents btnSynchroniseMappings As Button
End Class
