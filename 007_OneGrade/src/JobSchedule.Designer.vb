<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JobSchedule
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
        Me.components = New System.ComponentModel.Container()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.lblSaveInfo = New System.Windows.Forms.Label()
        Me.lblPollInformation = New System.Windows.Forms.Label()
        Me.btnRefresh = New System.Windows.Forms.Button()
        Me.btnAddJobToQueue = New System.Windows.Forms.Button()
        Me.lblDataSource = New System.Windows.Forms.Label()
        Me.btnSendTestEmail = New System.Windows.Forms.Button()
        Me.lblServiceRunning = New System.Windows.Forms.Label()
        Me.lblImportSpecs = New System.Windows.Forms.LinkLabel()
        Me.ExtendedDataGridView1 = New OneGrade.ExtendedDataGridView()
        Me.SuspendLayout()
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.BackColor = System.Drawing.SystemColors.Control
        Me.ContextMenuStrip1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.ContextMenuStrip1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(61, 4)
        '
        'lblSaveInfo
        '
        Me.lblSaveInfo.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblSaveInfo.AutoSize = True
        Me.lblSaveInfo.BackColor = System.Drawing.Color.Transparent
        Me.lblSaveInfo.ForeColor = System.Drawing.Color.Green
        Me.lblSaveInfo.Location = New System.Drawing.Point(252, 239)
        Me.lblSaveInfo.Name = "lblSaveInfo"
        Me.lblSaveInfo.Size = New System.Drawing.Size(50, 13)
        Me.lblSaveInfo.TabIndex = 49
        Me.lblSaveInfo.Text = "SaveInfo"
        Me.lblSaveInfo.Visible = False
        '
        'lblPollInformation
        '
        Me.lblPollInformation.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblPollInformation.AutoSize = True
        Me.lblPollInformation.BackColor = System.Drawing.Color.Transparent
        Me.lblPollInformation.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPollInformation.ForeColor = System.Drawing.Color.DarkBlue
        Me.lblPollInformation.Location = New System.Drawing.Point(252, 252)
        Me.lblPollInformation.Name = "lblPollInformation"
        Me.lblPollInformation.Size = New System.Drawing.Size(79, 13)
        Me.lblPollInformation.TabIndex = 51
        Me.lblPollInformation.Text = "Poll Information"
        '
        'btnRefresh
        '
        Me.btnRefresh.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnRefresh.BackColor = System.Drawing.Color.SteelBlue
        Me.btnRefresh.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnRefresh.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnRefresh.Location = New System.Drawing.Point(182, 244)
        Me.btnRefresh.Margin = New System.Windows.Forms.Padding(2)
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.Size = New System.Drawing.Size(65, 29)
        Me.btnRefresh.TabIndex = 54
        Me.btnRefresh.Text = "Refresh"
        Me.btnRefresh.UseVisualStyleBackColor = False
        '
        'btnAddJobToQueue
        '
        Me.btnAddJobToQueue.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnAddJobToQueue.BackColor = System.Drawing.Color.SteelBlue
        Me.btnAddJobToQueue.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnAddJobToQueue.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnAddJobToQueue.Location = New System.Drawing.Point(2, 244)
        Me.btnAddJobToQueue.Margin = New System.Windows.Forms.Padding(2)
        Me.btnAddJobToQueue.Name = "btnAddJobToQueue"
        Me.btnAddJobToQueue.Size = New System.Drawing.Size(164, 29)
        Me.btnAddJobToQueue.TabIndex = 53
        Me.btnAddJobToQueue.Text = "Add Selected Job to Queue"
        Me.btnAddJobToQueue.UseVisualStyleBackColor = False
        '
        'lblDataSource
        '
        Me.lblDataSource.AutoSize = True
        Me.lblDataSource.Location = New System.Drawing.Point(160, 5)
        Me.lblDataSource.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblDataSource.Name = "lblDataSource"
        Me.lblDataSource.Size = New System.Drawing.Size(847, 13)
        Me.lblDataSource.TabIndex = 54
        Me.lblDataSource.Text = "A Job will only run once a day.  If you wish to run a job again in the same day, " & _
    "select it and press the ""Add Selected Job to Queue"" button to allow the Service " & _
    "to run the job again."
        '
        'btnSendTestEmail
        '
        Me.btnSendTestEmail.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSendTestEmail.BackColor = System.Drawing.Color.SteelBlue
        Me.btnSendTestEmail.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSendTestEmail.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnSendTestEmail.Location = New System.Drawing.Point(904, 244)
        Me.btnSendTestEmail.Margin = New System.Windows.Forms.Padding(2)
        Me.btnSendTestEmail.Name = "btnSendTestEmail"
        Me.btnSendTestEmail.Size = New System.Drawing.Size(103, 29)
        Me.btnSendTestEmail.TabIndex = 55
        Me.btnSendTestEmail.Text = "Send Test Email"
        Me.btnSendTestEmail.UseVisualStyleBackColor = False
        '
        'lblServiceRunning
        '
        Me.lblServiceRunning.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblServiceRunning.AutoSize = True
        Me.lblServiceRunning.BackColor = System.Drawing.Color.Transparent
        Me.lblServiceRunning.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblServiceRunning.ForeColor = System.Drawing.Color.DarkGreen
        Me.lblServiceRunning.Location = New System.Drawing.Point(252, 265)
        Me.lblServiceRunning.Name = "lblServiceRunning"
        Me.lblServiceRunning.Size = New System.Drawing.Size(79, 13)
        Me.lblServiceRunning.TabIndex = 56
        Me.lblServiceRunning.Text = "Poll Information"
        '
        'lblImportSpecs
        '
        Me.lblImportSpecs.AutoSize = True
        Me.lblImportSpecs.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblImportSpecs.Location = New System.Drawing.Point(3, 3)
        Me.lblImportSpecs.Name = "lblImportSpecs"
        Me.lblImportSpecs.Size = New System.Drawing.Size(134, 15)
        Me.lblImportSpecs.TabIndex = 71
        Me.lblImportSpecs.TabStop = True
        Me.lblImportSpecs.Text = "Scheduling Information"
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
        Me.ExtendedDataGridView1.Location = New System.Drawing.Point(0, 20)
        Me.ExtendedDataGridView1.Margin = New System.Windows.Forms.Padding(2)
        Me.ExtendedDataGridView1.Name = "ExtendedDataGridView1"
        Me.ExtendedDataGridView1.ParentGridForm = Nothing
        Me.ExtendedDataGridView1.ReplacementHeaderTextColumnArrayList = Nothing
        Me.ExtendedDataGridView1.RetainFilterFields = False
        Me.ExtendedDataGridView1.ShowFooter = False
        Me.ExtendedDataGridView1.ShowNationalColourCoding = False
        Me.ExtendedDataGridView1.ShowOrigAdj = False
        Me.ExtendedDataGridView1.Size = New System.Drawing.Size(1009, 217)
        Me.ExtendedDataGridView1.TabIndex = 1
        Me.ExtendedDataGridView1.WhereClause = ""
        '
        'JobSchedule
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1009, 279)
        Me.Controls.Add(Me.lblImportSpecs)
        Me.Controls.Add(Me.lblServiceRunning)
        Me.Controls.Add(Me.btnSendTestEmail)
        Me.Controls.Add(Me.lblDataSource)
        Me.Controls.Add(Me.btnAddJobToQueue)
        Me.Controls.Add(Me.btnRefresh)
        Me.Controls.Add(Me.lblPollInformation)
        Me.Controls.Add(Me.lblSaveInfo)
        Me.Controls.Add(Me.ExtendedDataGridView1)
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.Name = "JobSchedule"
        Me.Padding = New System.Windows.Forms.Padding(0, 20, 0, 42)
        Me.Text = "Job Schedule"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ExtendedDataGridView1 As ExtendedDataGridView
    Friend WithEvents lblSaveInfo As Label
    Friend WithEvents lblPollInformation As Label
    Friend WithEvents btnRefresh As Button
    Friend WithEvents btnAddJobToQueue As Button
    Friend WithEvents lblDataSource As Label
    Friend WithEvents btnSendTestEmail As Button
    Friend WithEvents lblServiceRunning As Label
    Friend WithEvents lblImportSpecs As LinkLabel
End Class
