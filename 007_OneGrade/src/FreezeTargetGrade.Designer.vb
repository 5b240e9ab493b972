<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FreezeTargetGrade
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FreezeTargetGrade))
        Me.btnSet = New System.Windows.Forms.Button()
        Me.btnUnSet = New System.Windows.Forms.Button()
        Me.lblSaveInfo = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cboAcademicYearID = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.ExtendedDataGridView1 = New OneGrade.ExtendedDataGridView()
        Me.SuspendLayout()
        '
        'btnSet
        '
        Me.btnSet.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnSet.BackColor = System.Drawing.Color.SteelBlue
        Me.btnSet.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSet.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnSet.Location = New System.Drawing.Point(11, 220)
        Me.btnSet.Margin = New System.Windows.Forms.Padding(2)
        Me.btnSet.Name = "btnSet"
        Me.btnSet.Size = New System.Drawing.Size(67, 29)
        Me.btnSet.TabIndex = 35
        Me.btnSet.Text = "Set"
        Me.btnSet.UseVisualStyleBackColor = False
        '
        'btnUnSet
        '
        Me.btnUnSet.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnUnSet.BackColor = System.Drawing.Color.SteelBlue
        Me.btnUnSet.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnUnSet.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnUnSet.Location = New System.Drawing.Point(82, 220)
        Me.btnUnSet.Margin = New System.Windows.Forms.Padding(2)
        Me.btnUnSet.Name = "btnUnSet"
        Me.btnUnSet.Size = New System.Drawing.Size(67, 29)
        Me.btnUnSet.TabIndex = 36
        Me.btnUnSet.Text = "Un-Set"
        Me.btnUnSet.UseVisualStyleBackColor = False
        '
        'lblSaveInfo
        '
        Me.lblSaveInfo.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblSaveInfo.AutoSize = True
        Me.lblSaveInfo.BackColor = System.Drawing.Color.Transparent
        Me.lblSaveInfo.ForeColor = System.Drawing.Color.Green
        Me.lblSaveInfo.Location = New System.Drawing.Point(154, 220)
        Me.lblSaveInfo.Name = "lblSaveInfo"
        Me.lblSaveInfo.Size = New System.Drawing.Size(50, 13)
        Me.lblSaveInfo.TabIndex = 47
        Me.lblSaveInfo.Text = "SaveInfo"
        Me.lblSaveInfo.Visible = False
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(210, 212)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(834, 39)
        Me.Label1.TabIndex = 48
        Me.Label1.Text = resources.GetString("Label1.Text")
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(6, 11)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(79, 13)
        Me.Label3.TabIndex = 56
        Me.Label3.Text = "Academic Year"
        '
        'cboAcademicYearID
        '
        Me.cboAcademicYearID.FormattingEnabled = True
        Me.cboAcademicYearID.Location = New System.Drawing.Point(93, 8)
        Me.cboAcademicYearID.Name = "cboAcademicYearID"
        Me.cboAcademicYearID.Size = New System.Drawing.Size(56, 21)
        Me.cboAcademicYearID.TabIndex = 55
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(166, 8)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(697, 13)
        Me.Label2.TabIndex = 57
        Me.Label2.Text = "This screen uses Summary data, so ensure that a summary is created using the ""Est" & _
    "imated vs Actual Analysis"" screen from the Value Added menu."
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(166, 25)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(878, 13)
        Me.Label4.TabIndex = 58
        Me.Label4.Text = "Note that only L3VA and CA target grades can be frozen.  Freezing other VA Types " & _
    "has no effect.  After Freezing grades, Resummarise using the ""Estimated vs Actua" & _
    "l Analaysis"" screen."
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
        Me.ExtendedDataGridView1.Size = New System.Drawing.Size(1049, 168)
        Me.ExtendedDataGridView1.TabIndex = 0
        Me.ExtendedDataGridView1.WhereClause = ""
        '
        'FreezeTargetGrade
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1049, 256)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.cboAcademicYearID)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lblSaveInfo)
        Me.Controls.Add(Me.btnUnSet)
        Me.Controls.Add(Me.btnSet)
        Me.Controls.Add(Me.ExtendedDataGridView1)
        Me.Name = "FreezeTargetGrade"
        Me.Padding = New System.Windows.Forms.Padding(0, 40, 0, 48)
        Me.Text = "Freeze Target Grade"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ExtendedDataGridView1 As ExtendedDataGridView
    Friend WithEvents btnSet As System.Windows.Forms.Button
    Friend WithEvents btnUnSet As System.Windows.Forms.Button
    Friend WithEvents lblSaveInfo As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cboAcademicYearID As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As Label
    Friend WithEvents Label4 As Label
End Class
