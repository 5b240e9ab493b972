<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class DeltaCategory_Details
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DeltaCategory_Details))
        Me.Panelbtns = New System.Windows.Forms.Panel()
        Me.lblSaveInfo = New System.Windows.Forms.Label()
        Me.btnSaveandClose = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnNext = New System.Windows.Forms.Button()
        Me.btnBack = New System.Windows.Forms.Button()
        Me.lblSystemName = New System.Windows.Forms.Label()
        Me.txtSystemName = New System.Windows.Forms.TextBox()
        Me.lblIsActive = New System.Windows.Forms.Label()
        Me.chkIsActive = New System.Windows.Forms.CheckBox()
        Me.chkIsFixed = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblIsFixed = New System.Windows.Forms.Label()
        Me.lblDisplayName = New System.Windows.Forms.Label()
        Me.txtDisplayName = New System.Windows.Forms.TextBox()
        Me.lblShortName = New System.Windows.Forms.Label()
        Me.txtShortDisplayName = New System.Windows.Forms.TextBox()
        Me.lblWeighting = New System.Windows.Forms.Label()
        Me.txtWeighting = New System.Windows.Forms.TextBox()
        Me.lblTaperDays = New System.Windows.Forms.Label()
        Me.txtTaperDays = New System.Windows.Forms.TextBox()
        Me.lblIsExternalDataSource = New System.Windows.Forms.Label()
        Me.chkIsExternalDataSource = New System.Windows.Forms.CheckBox()
        Me.btnRefreshBandingsDataGrid = New System.Windows.Forms.Button()
        Me.btnMaintainBandings = New System.Windows.Forms.Button()
        Me.lblDeltaCategoryBandingsTitle = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.lblOrderBy = New System.Windows.Forms.Label()
        Me.txtOrderBy = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.chkContributeToStudentScore = New System.Windows.Forms.CheckBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.grdDeltaCategoryBandings = New OneGrade.ExtendedDataGridView()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Panelbtns.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panelbtns
        '
        Me.Panelbtns.Controls.Add(Me.lblSaveInfo)
        Me.Panelbtns.Controls.Add(Me.btnSaveandClose)
        Me.Panelbtns.Controls.Add(Me.btnCancel)
        Me.Panelbtns.Controls.Add(Me.btnNext)
        Me.Panelbtns.Controls.Add(Me.btnBack)
        Me.Panelbtns.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panelbtns.Location = New System.Drawing.Point(0, 534)
        Me.Panelbtns.Margin = New System.Windows.Forms.Padding(2)
        Me.Panelbtns.Name = "Panelbtns"
        Me.Panelbtns.Size = New System.Drawing.Size(585, 61)
        Me.Panelbtns.TabIndex = 30
        '
        'lblSaveInfo
        '
        Me.lblSaveInfo.AutoSize = True
        Me.lblSaveInfo.BackColor = System.Drawing.Color.Transparent
        Me.lblSaveInfo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSaveInfo.ForeColor = System.Drawing.Color.Green
        Me.lblSaveInfo.Location = New System.Drawing.Point(404, -1)
        Me.lblSaveInfo.Name = "lblSaveInfo"
        Me.lblSaveInfo.Size = New System.Drawing.Size(50, 13)
        Me.lblSaveInfo.TabIndex = 48
        Me.lblSaveInfo.Text = "SaveInfo"
        Me.lblSaveInfo.Visible = False
        '
        'btnSaveandClose
        '
        Me.btnSaveandClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnSaveandClose.BackColor = System.Drawing.Color.SteelBlue
        Me.btnSaveandClose.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSaveandClose.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSaveandClose.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnSaveandClose.Location = New System.Drawing.Point(405, 14)
        Me.btnSaveandClose.Margin = New System.Windows.Forms.Padding(2)
        Me.btnSaveandClose.Name = "btnSaveandClose"
        Me.btnSaveandClose.Size = New System.Drawing.Size(93, 29)
        Me.btnSaveandClose.TabIndex = 37
        Me.btnSaveandClose.Text = "Save && Close"
        Me.btnSaveandClose.UseVisualStyleBackColor = False
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.BackColor = System.Drawing.Color.SteelBlue
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnCancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCancel.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnCancel.Location = New System.Drawing.Point(502, 14)
        Me.btnCancel.Margin = New System.Windows.Forms.Padding(2)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(67, 29)
        Me.btnCancel.TabIndex = 38
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = False
        '
        'btnNext
        '
        Me.btnNext.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnNext.BackColor = System.Drawing.Color.SteelBlue
        Me.btnNext.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnNext.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnNext.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnNext.Location = New System.Drawing.Point(84, 14)
        Me.btnNext.Margin = New System.Windows.Forms.Padding(2)
        Me.btnNext.Name = "btnNext"
        Me.btnNext.Size = New System.Drawing.Size(67, 29)
        Me.btnNext.TabIndex = 36
        Me.btnNext.Text = "Next >"
        Me.btnNext.UseVisualStyleBackColor = False
        '
        'btnBack
        '
        Me.btnBack.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnBack.BackColor = System.Drawing.Color.SteelBlue
        Me.btnBack.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnBack.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnBack.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnBack.Location = New System.Drawing.Point(13, 14)
        Me.btnBack.Margin = New System.Windows.Forms.Padding(2)
        Me.btnBack.Name = "btnBack"
        Me.btnBack.Size = New System.Drawing.Size(67, 29)
        Me.btnBack.TabIndex = 35
        Me.btnBack.Text = "< Back"
        Me.btnBack.UseVisualStyleBackColor = False
        '
        'lblSystemName
        '
        Me.lblSystemName.AutoSize = True
        Me.lblSystemName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSystemName.Location = New System.Drawing.Point(12, 12)
        Me.lblSystemName.Name = "lblSystemName"
        Me.lblSystemName.Size = New System.Drawing.Size(83, 13)
        Me.lblSystemName.TabIndex = 35
        Me.lblSystemName.Text = "System Name"
        '
        'txtSystemName
        '
        Me.txtSystemName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtSystemName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSystemName.Location = New System.Drawing.Point(134, 10)
        Me.txtSystemName.Name = "txtSystemName"
        Me.txtSystemName.Size = New System.Drawing.Size(375, 20)
        Me.txtSystemName.TabIndex = 1
        '
        'lblIsActive
        '
        Me.lblIsActive.AutoSize = True
        Me.lblIsActive.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblIsActive.Location = New System.Drawing.Point(12, 149)
        Me.lblIsActive.Name = "lblIsActive"
        Me.lblIsActive.Size = New System.Drawing.Size(54, 13)
        Me.lblIsActive.TabIndex = 37
        Me.lblIsActive.Text = "Is Active?"
        '
        'chkIsActive
        '
        Me.chkIsActive.AutoSize = True
        Me.chkIsActive.Location = New System.Drawing.Point(134, 148)
        Me.chkIsActive.Name = "chkIsActive"
        Me.chkIsActive.Size = New System.Drawing.Size(15, 14)
        Me.chkIsActive.TabIndex = 11
        Me.chkIsActive.UseVisualStyleBackColor = True
        '
        'chkIsFixed
        '
        Me.chkIsFixed.AutoSize = True
        Me.chkIsFixed.Location = New System.Drawing.Point(134, 171)
        Me.chkIsFixed.Name = "chkIsFixed"
        Me.chkIsFixed.Size = New System.Drawing.Size(15, 14)
        Me.chkIsFixed.TabIndex = 13
        Me.chkIsFixed.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 78)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(0, 13)
        Me.Label1.TabIndex = 39
        '
        'lblIsFixed
        '
        Me.lblIsFixed.AutoSize = True
        Me.lblIsFixed.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblIsFixed.Location = New System.Drawing.Point(12, 171)
        Me.lblIsFixed.Name = "lblIsFixed"
        Me.lblIsFixed.Size = New System.Drawing.Size(49, 13)
        Me.lblIsFixed.TabIndex = 40
        Me.lblIsFixed.Text = "Is Fixed?"
        '
        'lblDisplayName
        '
        Me.lblDisplayName.AutoSize = True
        Me.lblDisplayName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDisplayName.Location = New System.Drawing.Point(12, 38)
        Me.lblDisplayName.Name = "lblDisplayName"
        Me.lblDisplayName.Size = New System.Drawing.Size(116, 13)
        Me.lblDisplayName.TabIndex = 42
        Me.lblDisplayName.Text = "Long Display Name"
        '
        'txtDisplayName
        '
        Me.txtDisplayName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtDisplayName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDisplayName.Location = New System.Drawing.Point(134, 36)
        Me.txtDisplayName.Name = "txtDisplayName"
        Me.txtDisplayName.Size = New System.Drawing.Size(375, 20)
        Me.txtDisplayName.TabIndex = 3
        '
        'lblShortName
        '
        Me.lblShortName.AutoSize = True
        Me.lblShortName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblShortName.Location = New System.Drawing.Point(12, 64)
        Me.lblShortName.Name = "lblShortName"
        Me.lblShortName.Size = New System.Drawing.Size(118, 13)
        Me.lblShortName.TabIndex = 44
        Me.lblShortName.Text = "Short Display Name"
        '
        'txtShortDisplayName
        '
        Me.txtShortDisplayName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtShortDisplayName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtShortDisplayName.Location = New System.Drawing.Point(134, 62)
        Me.txtShortDisplayName.Name = "txtShortDisplayName"
        Me.txtShortDisplayName.Size = New System.Drawing.Size(375, 20)
        Me.txtShortDisplayName.TabIndex = 5
        '
        'lblWeighting
        '
        Me.lblWeighting.AutoSize = True
        Me.lblWeighting.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWeighting.ForeColor = System.Drawing.Color.ForestGreen
        Me.lblWeighting.Location = New System.Drawing.Point(12, 90)
        Me.lblWeighting.Name = "lblWeighting"
        Me.lblWeighting.Size = New System.Drawing.Size(64, 13)
        Me.lblWeighting.TabIndex = 46
        Me.lblWeighting.Text = "Weighting"
        '
        'txtWeighting
        '
        Me.txtWeighting.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtWeighting.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtWeighting.Location = New System.Drawing.Point(134, 88)
        Me.txtWeighting.Name = "txtWeighting"
        Me.txtWeighting.Size = New System.Drawing.Size(375, 20)
        Me.txtWeighting.TabIndex = 7
        '
        'lblTaperDays
        '
        Me.lblTaperDays.AutoSize = True
        Me.lblTaperDays.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTaperDays.ForeColor = System.Drawing.Color.ForestGreen
        Me.lblTaperDays.Location = New System.Drawing.Point(342, 231)
        Me.lblTaperDays.Name = "lblTaperDays"
        Me.lblTaperDays.Size = New System.Drawing.Size(72, 13)
        Me.lblTaperDays.TabIndex = 48
        Me.lblTaperDays.Text = "Taper Days"
        Me.lblTaperDays.Visible = False
        '
        'txtTaperDays
        '
        Me.txtTaperDays.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtTaperDays.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtTaperDays.Location = New System.Drawing.Point(420, 229)
        Me.txtTaperDays.Name = "txtTaperDays"
        Me.txtTaperDays.Size = New System.Drawing.Size(38, 20)
        Me.txtTaperDays.TabIndex = 10
        Me.txtTaperDays.Visible = False
        '
        'lblIsExternalDataSource
        '
        Me.lblIsExternalDataSource.AutoSize = True
        Me.lblIsExternalDataSource.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblIsExternalDataSource.Location = New System.Drawing.Point(207, 149)
        Me.lblIsExternalDataSource.Name = "lblIsExternalDataSource"
        Me.lblIsExternalDataSource.Size = New System.Drawing.Size(122, 13)
        Me.lblIsExternalDataSource.TabIndex = 50
        Me.lblIsExternalDataSource.Text = "Is External DataSource?"
        '
        'chkIsExternalDataSource
        '
        Me.chkIsExternalDataSource.AutoSize = True
        Me.chkIsExternalDataSource.Location = New System.Drawing.Point(335, 149)
        Me.chkIsExternalDataSource.Name = "chkIsExternalDataSource"
        Me.chkIsExternalDataSource.Size = New System.Drawing.Size(15, 14)
        Me.chkIsExternalDataSource.TabIndex = 12
        Me.chkIsExternalDataSource.UseVisualStyleBackColor = True
        '
        'btnRefreshBandingsDataGrid
        '
        Me.btnRefreshBandingsDataGrid.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnRefreshBandingsDataGrid.BackColor = System.Drawing.Color.SteelBlue
        Me.btnRefreshBandingsDataGrid.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnRefreshBandingsDataGrid.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnRefreshBandingsDataGrid.Image = My.Resources.Resources.refresh
        Me.btnRefreshBandingsDataGrid.Location = New System.Drawing.Point(210, 505)
        Me.btnRefreshBandingsDataGrid.Margin = New System.Windows.Forms.Padding(2)
        Me.btnRefreshBandingsDataGrid.Name = "btnRefreshBandingsDataGrid"
        Me.btnRefreshBandingsDataGrid.Size = New System.Drawing.Size(23, 21)
        Me.btnRefreshBandingsDataGrid.TabIndex = 24
        Me.btnRefreshBandingsDataGrid.Text = "..."
        Me.btnRefreshBandingsDataGrid.UseVisualStyleBackColor = False
        '
        'btnMaintainBandings
        '
        Me.btnMaintainBandings.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnMaintainBandings.BackColor = System.Drawing.Color.SteelBlue
        Me.btnMaintainBandings.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnMaintainBandings.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnMaintainBandings.Location = New System.Drawing.Point(13, 501)
        Me.btnMaintainBandings.Margin = New System.Windows.Forms.Padding(2)
        Me.btnMaintainBandings.Name = "btnMaintainBandings"
        Me.btnMaintainBandings.Size = New System.Drawing.Size(191, 29)
        Me.btnMaintainBandings.TabIndex = 22
        Me.btnMaintainBandings.Text = "Maintain Bandings for this Category"
        Me.btnMaintainBandings.UseVisualStyleBackColor = False
        '
        'lblDeltaCategoryBandingsTitle
        '
        Me.lblDeltaCategoryBandingsTitle.AutoSize = True
        Me.lblDeltaCategoryBandingsTitle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDeltaCategoryBandingsTitle.Location = New System.Drawing.Point(10, 239)
        Me.lblDeltaCategoryBandingsTitle.Name = "lblDeltaCategoryBandingsTitle"
        Me.lblDeltaCategoryBandingsTitle.Size = New System.Drawing.Size(127, 13)
        Me.lblDeltaCategoryBandingsTitle.TabIndex = 207
        Me.lblDeltaCategoryBandingsTitle.Text = "Delta Category Bandings:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(513, 38)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(60, 13)
        Me.Label2.TabIndex = 208
        Me.Label2.Text = "(100 chars)"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(513, 64)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(54, 13)
        Me.Label3.TabIndex = 209
        Me.Label3.Text = "(12 chars)"
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Location = New System.Drawing.Point(406, 509)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(169, 13)
        Me.Label26.TabIndex = 210
        Me.Label26.Text = "(Bold - Required, Green - Numeric)"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(10, 213)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(570, 13)
        Me.Label5.TabIndex = 211
        Me.Label5.Text = "Note: If you change the settings above, remember to Recalculate Delta Scores on th" & _
    "e Delta Category Bandings screen."
        '
        'lblOrderBy
        '
        Me.lblOrderBy.AutoSize = True
        Me.lblOrderBy.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblOrderBy.ForeColor = System.Drawing.Color.ForestGreen
        Me.lblOrderBy.Location = New System.Drawing.Point(12, 116)
        Me.lblOrderBy.Name = "lblOrderBy"
        Me.lblOrderBy.Size = New System.Drawing.Size(56, 13)
        Me.lblOrderBy.TabIndex = 212
        Me.lblOrderBy.Text = "Order By"
        '
        'txtOrderBy
        '
        Me.txtOrderBy.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtOrderBy.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtOrderBy.Location = New System.Drawing.Point(134, 114)
        Me.txtOrderBy.Name = "txtOrderBy"
        Me.txtOrderBy.Size = New System.Drawing.Size(375, 20)
        Me.txtOrderBy.TabIndex = 9
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(185, 172)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(144, 13)
        Me.Label4.TabIndex = 214
        Me.Label4.Text = "Contribute to Student Score?"
        '
        'chkContributeToStudentScore
        '
        Me.chkContributeToStudentScore.AutoSize = True
        Me.chkContributeToStudentScore.Location = New System.Drawing.Point(335, 172)
        Me.chkContributeToStudentScore.Name = "chkContributeToStudentScore"
        Me.chkContributeToStudentScore.Size = New System.Drawing.Size(15, 14)
        Me.chkContributeToStudentScore.TabIndex = 15
        Me.chkContributeToStudentScore.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(352, 172)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(191, 26)
        Me.Label6.TabIndex = 215
        Me.Label6.Text = "(Is this a Category the student can see " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "and contribute to the Student Score?)"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(352, 141)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(223, 26)
        Me.Label7.TabIndex = 216
        Me.Label7.Text = "(If information is available in OneGrade," & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "untick to use that data for this Delta Ca" & _
    "tegory)"
        '
        'grdDeltaCategoryBandings
        '
        Me.grdDeltaCategoryBandings.BackColor = System.Drawing.Color.WhiteSmoke
        Me.grdDeltaCategoryBandings.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.grdDeltaCategoryBandings.ColorCells = False
        Me.grdDeltaCategoryBandings.ColumnArrayList = Nothing
        Me.grdDeltaCategoryBandings.ColumnsToHide = Nothing
        Me.grdDeltaCategoryBandings.ColumnsToIncludeinSQLbutNotDisplay = Nothing
        Me.grdDeltaCategoryBandings.DataSource = Nothing
        Me.grdDeltaCategoryBandings.DataSourceType = ""
        Me.grdDeltaCategoryBandings.DataViewName = ""
        Me.grdDeltaCategoryBandings.DefaultSortOrder = ""
        Me.grdDeltaCategoryBandings.DetailsForm = Nothing
        Me.grdDeltaCategoryBandings.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grdDeltaCategoryBandings.FooterFields = ""
        Me.grdDeltaCategoryBandings.FrozenColumns = 0
        Me.grdDeltaCategoryBandings.HeaderFontSize = New Decimal(New Integer() {0, 0, 0, 0})
        Me.grdDeltaCategoryBandings.Location = New System.Drawing.Point(13, 254)
        Me.grdDeltaCategoryBandings.Margin = New System.Windows.Forms.Padding(2)
        Me.grdDeltaCategoryBandings.Name = "grdDeltaCategoryBandings"
        Me.grdDeltaCategoryBandings.ParentGridForm = Nothing
        Me.grdDeltaCategoryBandings.ReplacementHeaderTextColumnArrayList = Nothing
        Me.grdDeltaCategoryBandings.RetainFilterFields = False
        Me.grdDeltaCategoryBandings.ShowFooter = False
        Me.grdDeltaCategoryBandings.ShowNationalColourCoding = False
        Me.grdDeltaCategoryBandings.ShowOrigAdj = False
        Me.grdDeltaCategoryBandings.Size = New System.Drawing.Size(561, 184)
        Me.grdDeltaCategoryBandings.TabIndex = 20
        Me.grdDeltaCategoryBandings.WhereClause = ""
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(25, 440)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(544, 52)
        Me.Label8.TabIndex = 217
        Me.Label8.Text = resources.GetString("Label8.Text")
        '
        'DeltaCategory_Details
        '
        Me.AcceptButton = Me.btnSaveandClose
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(585, 595)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.chkContributeToStudentScore)
        Me.Controls.Add(Me.txtOrderBy)
        Me.Controls.Add(Me.lblOrderBy)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label26)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.lblDeltaCategoryBandingsTitle)
        Me.Controls.Add(Me.btnRefreshBandingsDataGrid)
        Me.Controls.Add(Me.btnMaintainBandings)
        Me.Controls.Add(Me.grdDeltaCategoryBandings)
        Me.Controls.Add(Me.lblIsExternalDataSource)
        Me.Controls.Add(Me.chkIsExternalDataSource)
        Me.Controls.Add(Me.lblTaperDays)
        Me.Controls.Add(Me.txtTaperDays)
        Me.Controls.Add(Me.lblWeighting)
        Me.Controls.Add(Me.txtWeighting)
        Me.Controls.Add(Me.lblShortName)
        Me.Controls.Add(Me.txtShortDisplayName)
        Me.Controls.Add(Me.lblDisplayName)
        Me.Controls.Add(Me.txtDisplayName)
        Me.Controls.Add(Me.lblIsFixed)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.chkIsFixed)
        Me.Controls.Add(Me.chkIsActive)
        Me.Controls.Add(Me.lblIsActive)
        Me.Controls.Add(Me.lblSystemName)
        Me.Controls.Add(Me.Panelbtns)
        Me.Controls.Add(Me.txtSystemName)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DeltaCategory_Details"
        Me.ShowIcon = False
        Me.Text = "Delta Category Details"
        Me.Panelbtns.ResumeLayout(False)
        Me.Panelbtns.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Panelbtns As System.Windows.Forms.Panel
    Friend WithEvents btnNext As System.Windows.Forms.Button
    Friend WithEvents btnBack As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents lblSystemName As System.Windows.Forms.Label
    Friend WithEvents txtSystemName As System.Windows.Forms.TextBox
    Friend WithEvents lblIsActive As System.Windows.Forms.Label
    Friend WithEvents chkIsActive As System.Windows.Forms.CheckBox
    Friend WithEvents btnSaveandClose As System.Windows.Forms.Button
    Friend WithEvents chkIsFixed As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblIsFixed As System.Windows.Forms.Label
    Friend WithEvents lblSaveInfo As System.Windows.Forms.Label
    Friend WithEvents lblDisplayName As System.Windows.Forms.Label
    Friend WithEvents txtDisplayName As System.Windows.Forms.TextBox
    Friend WithEvents lblShortName As System.Windows.Forms.Label
    Friend WithEvents txtShortDisplayName As System.Windows.Forms.TextBox
    Friend WithEvents lblWeighting As System.Windows.Forms.Label
    Friend WithEvents txtWeighting As System.Windows.Forms.TextBox
    Friend WithEvents lblTaperDays As System.Windows.Forms.Label
    Friend WithEvents txtTaperDays As System.Windows.Forms.TextBox
    Friend WithEvents lblIsExternalDataSource As System.Windows.Forms.Label
    Friend WithEvents chkIsExternalDataSource As System.Windows.Forms.CheckBox
    Friend WithEvents grdDeltaCategoryBandings As ExtendedDataGridView
    Friend WithEvents btnRefreshBandingsDataGrid As System.Windows.Forms.Button
    Friend WithEvents btnMaintainBandings As System.Windows.Forms.Button
    Friend WithEvents lblDeltaCategoryBandingsTitle As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents lblOrderBy As System.Windows.Forms.Label
    Friend WithEvents txtOrderBy As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents chkContributeToStudentScore As System.Windows.Forms.CheckBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
End Class
