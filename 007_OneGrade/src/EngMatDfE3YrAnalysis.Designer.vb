<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class EngMatDfE3YrAnalysis
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim Label3 As System.Windows.Forms.Label
        Me.btnPopulateGrid = New System.Windows.Forms.Button()
        Me.cboRemoveColumn = New System.Windows.Forms.ComboBox()
        Me.cboAddColumn = New System.Windows.Forms.ComboBox()
        Me.btnAddColumn = New System.Windows.Forms.Button()
        Me.tnRemoveColumn = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.LblSummariseData = New System.Windows.Forms.Label()
        Me.LlbSummariseInfo = New System.Windows.Forms.Label()
        Me.btnSummarise = New System.Windows.Forms.Button()
        Me.lblEngMat = New System.Windows.Forms.Label()
        Me.cboEngMat = New System.Windows.Forms.ComboBox()
        Me.ListClaimYear = New System.Windows.Forms.ListBox()
        Me.ExtendedDataGridView1 = New OneGrade.ExtendedDataGridView()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.chkShowDfEInfo = New System.Windows.Forms.CheckBox()
        Me.lblSystemSetting_PointsInfo = New System.Windows.Forms.Label()
        Me.ToolTipSummarise = New System.Windows.Forms.ToolTip(Me.components)
        Label3 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'Label3
        '
        Label3.AutoSize = True
        Label3.Location = New System.Drawing.Point(8, 12)
        Label3.Name = "Label3"
        Label3.Size = New System.Drawing.Size(65, 26)
        Label3.TabIndex = 29
        Label3.Text = "Claim Year" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(multi-select)"
        '
        'btnPopulateGrid
        '
        Me.btnPopulateGrid.BackColor = System.Drawing.Color.SteelBlue
        Me.btnPopulateGrid.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnPopulateGrid.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnPopulateGrid.Location = New System.Drawing.Point(264, 39)
        Me.btnPopulateGrid.Margin = New System.Windows.Forms.Padding(2)
        Me.btnPopulateGrid.Name = "btnPopulateGrid"
        Me.btnPopulateGrid.Size = New System.Drawing.Size(67, 29)
        Me.btnPopulateGrid.TabIndex = 3
        Me.btnPopulateGrid.Text = "Show"
        Me.btnPopulateGrid.UseVisualStyleBackColor = False
        '
        'cboRemoveColumn
        '
        Me.cboRemoveColumn.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cboRemoveColumn.DropDownWidth = 175
        Me.cboRemoveColumn.FormattingEnabled = True
        Me.cboRemoveColumn.Location = New System.Drawing.Point(401, 230)
        Me.cboRemoveColumn.Name = "cboRemoveColumn"
        Me.cboRemoveColumn.Size = New System.Drawing.Size(121, 21)
        Me.cboRemoveColumn.TabIndex = 22
        '
        'cboAddColumn
        '
        Me.cboAddColumn.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cboAddColumn.DropDownWidth = 175
        Me.cboAddColumn.FormattingEnabled = True
        Me.cboAddColumn.Location = New System.Drawing.Point(90, 230)
        Me.cboAddColumn.Name = "cboAddColumn"
        Me.cboAddColumn.Size = New System.Drawing.Size(121, 21)
        Me.cboAddColumn.TabIndex = 20
        '
        'btnAddColumn
        '
        Me.btnAddColumn.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnAddColumn.BackColor = System.Drawing.Color.SteelBlue
        Me.btnAddColumn.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnAddColumn.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnAddColumn.Location = New System.Drawing.Point(216, 225)
        Me.btnAddColumn.Margin = New System.Windows.Forms.Padding(2)
        Me.btnAddColumn.Name = "btnAddColumn"
        Me.btnAddColumn.Size = New System.Drawing.Size(67, 29)
        Me.btnAddColumn.TabIndex = 21
        Me.btnAddColumn.Text = "Add"
        Me.btnAddColumn.UseVisualStyleBackColor = False
        '
        'tnRemoveColumn
        '
        Me.tnRemoveColumn.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.tnRemoveColumn.BackColor = System.Drawing.Color.SteelBlue
        Me.tnRemoveColumn.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.tnRemoveColumn.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.tnRemoveColumn.Location = New System.Drawing.Point(527, 225)
        Me.tnRemoveColumn.Margin = New System.Windows.Forms.Padding(2)
        Me.tnRemoveColumn.Name = "tnRemoveColumn"
        Me.tnRemoveColumn.Size = New System.Drawing.Size(67, 29)
        Me.tnRemoveColumn.TabIndex = 23
        Me.tnRemoveColumn.Text = "Remove"
        Me.tnRemoveColumn.UseVisualStyleBackColor = False
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(8, 233)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(76, 13)
        Me.Label1.TabIndex = 34
        Me.Label1.Text = "Add a Column:"
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(299, 233)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(97, 13)
        Me.Label2.TabIndex = 35
        Me.Label2.Text = "Remove a Column:"
        '
        'LblSummariseData
        '
        Me.LblSummariseData.AutoSize = True
        Me.LblSummariseData.Location = New System.Drawing.Point(630, 16)
        Me.LblSummariseData.Name = "LblSummariseData"
        Me.LblSummariseData.Size = New System.Drawing.Size(113, 13)
        Me.LblSummariseData.TabIndex = 46
        Me.LblSummariseData.Text = "Date Last Summarised"
        '
        'LlbSummariseInfo
        '
        Me.LlbSummariseInfo.AutoSize = True
        Me.LlbSummariseInfo.Location = New System.Drawing.Point(350, 8)
        Me.LlbSummariseInfo.Name = "LlbSummariseInfo"
        Me.LlbSummariseInfo.Size = New System.Drawing.Size(182, 52)
        Me.LlbSummariseInfo.TabIndex = 45
        Me.LlbSummariseInfo.Text = "This screen uses summarised data.  " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "If any data has been imported or " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "mapped since the last summa" & _
    "risation " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "please press the Summarise button:"
        '
        'btnSummarise
        '
        Me.btnSummarise.BackColor = System.Drawing.Color.SteelBlue
        Me.btnSummarise.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSummarise.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnSummarise.Location = New System.Drawing.Point(537, 8)
        Me.btnSummarise.Margin = New System.Windows.Forms.Padding(2)
        Me.btnSummarise.Name = "btnSummarise"
        Me.btnSummarise.Size = New System.Drawing.Size(88, 29)
        Me.btnSummarise.TabIndex = 5
        Me.btnSummarise.Text = "Summarise"
        Me.btnSummarise.UseVisualStyleBackColor = False
        '
        'lblEngMat
        '
        Me.lblEngMat.AutoSize = True
        Me.lblEngMat.Location = New System.Drawing.Point(203, 12)
        Me.lblEngMat.Name = "lblEngMat"
        Me.lblEngMat.Size = New System.Drawing.Size(66, 13)
        Me.lblEngMat.TabIndex = 52
        Me.lblEngMat.Text = "Eng / Maths"
        '
        'cboEngMat
        '
        Me.cboEngMat.FormattingEnabled = True
        Me.cboEngMat.Location = New System.Drawing.Point(275, 8)
        Me.cboEngMat.Name = "cboEngMat"
        Me.cboEngMat.Size = New System.Drawing.Size(56, 21)
        Me.cboEngMat.TabIndex = 2
        '
        'ListClaimYear
        '
        Me.ListClaimYear.FormattingEnabled = True
        Me.ListClaimYear.Location = New System.Drawing.Point(71, 8)
        Me.ListClaimYear.Name = "ListClaimYear"
        Me.ListClaimYear.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.ListClaimYear.Size = New System.Drawing.Size(120, 82)
        Me.ListClaimYear.TabIndex = 1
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
        Me.ExtendedDataGridView1.Location = New System.Drawing.Point(0, 100)
        Me.ExtendedDataGridView1.Margin = New System.Windows.Forms.Padding(2)
        Me.ExtendedDataGridView1.Name = "ExtendedDataGridView1"
        Me.ExtendedDataGridView1.ParentGridForm = Nothing
        Me.ExtendedDataGridView1.ReplacementHeaderTextColumnArrayList = Nothing
        Me.ExtendedDataGridView1.RetainFilterFields = False
        Me.ExtendedDataGridView1.ShowFooter = False
        Me.ExtendedDataGridView1.ShowNationalColourCoding = False
        Me.ExtendedDataGridView1.ShowOrigAdj = False
        Me.ExtendedDataGridView1.Size = New System.Drawing.Size(1016, 116)
        Me.ExtendedDataGridView1.TabIndex = 16
        Me.ExtendedDataGridView1.WhereClause = ""
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(350, 77)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(273, 13)
        Me.Label4.TabIndex = 54
        Me.Label4.Text = "Note: Information only displayed for Approved CoF Quals"
        '
        'chkShowDfEInfo
        '
        Me.chkShowDfEInfo.AutoSize = True
        Me.chkShowDfEInfo.Location = New System.Drawing.Point(236, 73)
        Me.chkShowDfEInfo.Name = "chkShowDfEInfo"
        Me.chkShowDfEInfo.Size = New System.Drawing.Size(95, 17)
        Me.chkShowDfEInfo.TabIndex = 4
        Me.chkShowDfEInfo.Text = "Show DfE Info"
        Me.chkShowDfEInfo.UseVisualStyleBackColor = True
        '
        'lblSystemSetting_PointsInfo
        '
        Me.lblSystemSetting_PointsInfo.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblSystemSetting_PointsInfo.AutoSize = True
        Me.lblSystemSetting_PointsInfo.Location = New System.Drawing.Point(599, 233)
        Me.lblSystemSetting_PointsInfo.Name = "lblSystemSetting_PointsInfo"
        Me.lblSystemSetting_PointsInfo.Size = New System.Drawing.Size(28, 13)
        Me.lblSystemSetting_PointsInfo.TabIndex = 57
        Me.lblSystemSetting_PointsInfo.Text = "Text"
        '
        'ToolTipSummarise
        '
        Me.ToolTipSummarise.IsBalloon = True
        Me.ToolTipSummarise.UseFading = False
        '
        'EngMatDfE3YrAnalysis
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1016, 261)
        Me.Controls.Add(Me.lblSystemSetting_PointsInfo)
        Me.Controls.Add(Me.chkShowDfEInfo)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.ListClaimYear)
        Me.Controls.Add(Me.lblEngMat)
        Me.Controls.Add(Me.cboEngMat)
        Me.Controls.Add(Me.LblSummariseData)
        Me.Controls.Add(Me.LlbSummariseInfo)
        Me.Controls.Add(Me.btnSummarise)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.tnRemoveColumn)
        Me.Controls.Add(Me.btnAddColumn)
        Me.Controls.Add(Me.cboRemoveColumn)
        Me.Controls.Add(Me.cboAddColumn)
        Me.Controls.Add(Label3)
        Me.Controls.Add(Me.btnPopulateGrid)
        Me.Controls.Add(Me.ExtendedDataGridView1)
        Me.Name = "EngMatDfE3YrAnalysis"
        Me.Padding = New System.Windows.Forms.Padding(0, 100, 0, 45)
        Me.Text = "English / Maths 3Yr Analysis"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents ExtendedDataGridView1 As ExtendedDataGridView
    Friend WithEvents btnPopulateGrid As Button
    Friend WithEvents cboRemoveColumn As ComboBox
    Friend WithEvents cboAddColumn As ComboBox
    Friend WithEvents btnAddColumn As Button
    Friend WithEvents tnRemoveColumn As Button
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents LblSummariseData As Label
    Friend WithEvents LlbSummariseInfo As Label
    Friend WithEvents btnSummarise As Button
    Friend WithEvents lblEngMat As Label
    Friend WithEvents cboEngMat As ComboBox
    Friend WithEvents ListClaimYear As ListBox
    Friend WithEvents Label4 As Label
    Friend WithEvents chkShowDfEInfo As CheckBox
    Friend WithEvents lblSystemSetting_PointsInfo As Label
    Friend WithEvents ToolTipSummarise As ToolTip
End Class
