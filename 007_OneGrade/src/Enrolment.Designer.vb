<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Enrolment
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Enrolment))
        Me.chkShowUnmapped = New System.Windows.Forms.CheckBox()
        Me.ChkShowInvalidGrades = New System.Windows.Forms.CheckBox()
        Me.btnSynchroniseMappings = New System.Windows.Forms.Button()
        Me.chkOfqual = New System.Windows.Forms.CheckBox()
        Me.ImgOfqualInformation = New System.Windows.Forms.PictureBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cboAcademicYearID = New System.Windows.Forms.ComboBox()
        Me.ExtendedDataGridView1 = New OneGrade.ExtendedDataGridView()
        CType(Me.ImgOfqualInformation, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'chkShowUnmapped
        '
        Me.chkShowUnmapped.AutoSize = True
        Me.chkShowUnmapped.Location = New System.Drawing.Point(5, 10)
        Me.chkShowUnmapped.Name = "chkShowUnmapped"
        Me.chkShowUnmapped.Size = New System.Drawing.Size(168, 17)
        Me.chkShowUnmapped.TabIndex = 4
        Me.chkShowUnmapped.Text = "Show Unmapped records only"
        Me.chkShowUnmapped.UseVisualStyleBackColor = True
        '
        'ChkShowInvalidGrades
        '
        Me.ChkShowInvalidGrades.AutoSize = True
        Me.ChkShowInvalidGrades.Location = New System.Drawing.Point(179, 10)
        Me.ChkShowInvalidGrades.Name = "ChkShowInvalidGrades"
        Me.ChkShowInvalidGrades.Size = New System.Drawing.Size(183, 17)
        Me.ChkShowInvalidGrades.TabIndex = 5
        Me.ChkShowInvalidGrades.Text = "Show records with invalid Grades"
        Me.ChkShowInvalidGrades.UseVisualStyleBackColor = True
        '
        'btnSynchroniseMappings
        '
        Me.btnSynchroniseMappings.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnSynchroniseMappings.BackColor = System.Drawing.Color.SteelBlue
        Me.btnSynchroniseMappings.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSynchroniseMappings.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnSynchroniseMappings.Location = New System.Drawing.Point(5, 173)
        Me.btnSynchroniseMappings.Margin = New System.Windows.Forms.Padding(2)
        Me.btnSynchroniseMappings.Name = "btnSynchroniseMappings"
        Me.btnSynchroniseMappings.Size = New System.Drawing.Size(93, 29)
        Me.btnSynchroniseMappings.TabIndex = 9
        Me.btnSynchroniseMappings.Text = "Sync Mappings"
        Me.btnSynchroniseMappings.UseVisualStyleBackColor = False
        '
        'chkOfqual
        '
        Me.chkOfqual.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkOfqual.AutoSize = True
        Me.chkOfqual.Location = New System.Drawing.Point(595, 10)
        Me.chkOfqual.Name = "chkOfqual"
        Me.chkOfqual.Size = New System.Drawing.Size(114, 17)
        Me.chkOfqual.TabIndex = 7
        Me.chkOfqual.Text = "Show Ofqual fields"
        Me.chkOfqual.UseVisualStyleBackColor = True
        '
        'ImgOfqualInformation
        '
        Me.ImgOfqualInformation.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ImgOfqualInformation.BackColor = System.Drawing.Color.Transparent
        Me.ImgOfqualInformation.Image = CType(resources.GetObject("ImgOfqualInformation.Image"), System.Drawing.Image)
        Me.ImgOfqualInformation.InitialImage = CType(resources.GetObject("ImgOfqualInformation.InitialImage"), System.Drawing.Image)
        Me.ImgOfqualInformation.Location = New System.Drawing.Point(562, 6)
        Me.ImgOfqualInformation.Name = "ImgOfqualInformation"
        Me.ImgOfqualInformation.Size = New System.Drawing.Size(21, 21)
        Me.ImgOfqualInformation.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.ImgOfqualInformation.TabIndex = 51
        Me.ImgOfqualInformation.TabStop = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(379, 11)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(79, 13)
        Me.Label3.TabIndex = 54
        Me.Label3.Text = "Academic Year"
        '
        'cboAcademicYearID
        '
        Me.cboAcademicYearID.FormattingEnabled = True
        Me.cboAcademicYearID.Location = New System.Drawing.Point(466, 8)
        Me.cboAcademicYearID.Name = "cboAcademicYearID"
        Me.cboAcademicYearID.Size = New System.Drawing.Size(56, 21)
        Me.cboAcademicYearID.TabIndex = 6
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
        Me.ExtendedDataGridView1.Padding = New System.Windows.Forms.Padding(0, 0, 0, 20)
        Me.ExtendedDataGridView1.ParentGridForm = Nothing
        Me.ExtendedDataGridView1.ReplacementHeaderTextColumnArrayList = Nothing
        Me.ExtendedDataGridView1.RetainFilterFields = False
        Me.ExtendedDataGridView1.ShowFooter = False
        Me.ExtendedDataGridView1.ShowNationalColourCoding = False
        Me.ExtendedDataGridView1.ShowOrigAdj = False
        Me.ExtendedDataGridView1.Size = New System.Drawing.Size(739, 129)
        Me.ExtendedDataGridView1.TabIndex = 8
        Me.ExtendedDataGridView1.WhereClause = ""
        '
        'Enrolment
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(739, 209)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.cboAcademicYearID)
        Me.Controls.Add(Me.ImgOfqualInformation)
        Me.Controls.Add(Me.chkOfqual)
        Me.Controls.Add(Me.btnSynchroniseMappings)
        Me.Controls.Add(Me.ChkShowInvalidGrades)
        Me.Controls.Add(Me.chkShowUnmapped)
        Me.Controls.Add(Me.ExtendedDataGridView1)
        Me.Name = "Enrolment"
        Me.Padding = New System.Windows.Forms.Padding(0, 40, 0, 40)
        Me.Text = "Enrolment"
        CType(Me.ImgOfqualInformation, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ExtendedDataGridView1 As ExtendedDataGridView
    Friend WithEvents chkShowUnmapped As CheckBox
    Friend WithEvents ChkShowInvalidGrades As CheckBox
    Friend WithEvents btnSynchroniseMappings As Button
    Friend WithEvents chkOfqual As CheckBox
    Friend WithEvents ImgOfqualInformation As PictureBox
    Friend WithEvents Label3 As Label
    Friend WithEvents cboAcademicYearID As ComboBox
End Class
