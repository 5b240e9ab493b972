<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DataManagement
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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.cboAcademicYearID = New System.Windows.Forms.ComboBox()
        Me.btnRemoveVAEnrolment = New System.Windows.Forms.Button()
        Me.btnRemoveEMEnrolment = New System.Windows.Forms.Button()
        Me.btnRepopulateOGP = New System.Windows.Forms.Button()
        Me.lblRepopulateOGPtables = New System.Windows.Forms.Label()
        Me.lblEMDeleteEnrolmentInfo = New System.Windows.Forms.Label()
        Me.lblVADeleteEnrolmentInfo = New System.Windows.Forms.Label()
        Me.gb_Encrypt = New System.Windows.Forms.GroupBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.btnShowOrphanedInYearGrades = New System.Windows.Forms.Button()
        Me.ExtendedDataGridView1 = New OneGrade.ExtendedDataGridView()
        Me.gb_Encrypt.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(25, 57)
        Me.Label1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(292, 13)
        Me.Label1.TabIndex = 16
        Me.Label1.Text = "Remove VA Enrolment data for the selected Academic Year:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(25, 89)
        Me.Label3.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(294, 13)
        Me.Label3.TabIndex = 20
        Me.Label3.Text = "Remove EM Enrolment data for the selected Academic Year:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(25, 122)
        Me.Label4.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(266, 13)
        Me.Label4.TabIndex = 25
        Me.Label4.Text = "Repopulate OGP data for the selected Academic Year:"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(11, 316)
        Me.Label5.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(0, 13)
        Me.Label5.TabIndex = 8
        '
        'cboAcademicYearID
        '
        Me.cboAcademicYearID.FormattingEnabled = True
        Me.cboAcademicYearID.Location = New System.Drawing.Point(145, 18)
        Me.cboAcademicYearID.Name = "cboAcademicYearID"
        Me.cboAcademicYearID.Size = New System.Drawing.Size(56, 21)
        Me.cboAcademicYearID.TabIndex = 11
        '
        'btnRemoveVAEnrolment
        '
        Me.btnRemoveVAEnrolment.BackColor = System.Drawing.Color.SteelBlue
        Me.btnRemoveVAEnrolment.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnRemoveVAEnrolment.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnRemoveVAEnrolment.Location = New System.Drawing.Point(331, 49)
        Me.btnRemoveVAEnrolment.Margin = New System.Windows.Forms.Padding(2)
        Me.btnRemoveVAEnrolment.Name = "btnRemoveVAEnrolment"
        Me.btnRemoveVAEnrolment.Size = New System.Drawing.Size(68, 29)
        Me.btnRemoveVAEnrolment.TabIndex = 17
        Me.btnRemoveVAEnrolment.Text = "Go"
        Me.btnRemoveVAEnrolment.UseVisualStyleBackColor = False
        '
        'btnRemoveEMEnrolment
        '
        Me.btnRemoveEMEnrolment.BackColor = System.Drawing.Color.SteelBlue
        Me.btnRemoveEMEnrolment.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnRemoveEMEnrolment.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnRemoveEMEnrolment.Location = New System.Drawing.Point(331, 81)
        Me.btnRemoveEMEnrolment.Margin = New System.Windows.Forms.Padding(2)
        Me.btnRemoveEMEnrolment.Name = "btnRemoveEMEnrolment"
        Me.btnRemoveEMEnrolment.Size = New System.Drawing.Size(68, 29)
        Me.btnRemoveEMEnrolment.TabIndex = 21
        Me.btnRemoveEMEnrolment.Text = "Go"
        Me.btnRemoveEMEnrolment.UseVisualStyleBackColor = False
        '
        'btnRepopulateOGP
        '
        Me.btnRepopulateOGP.BackColor = System.Drawing.Color.SteelBlue
        Me.btnRepopulateOGP.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnRepopulateOGP.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnRepopulateOGP.Location = New System.Drawing.Point(331, 114)
        Me.btnRepopulateOGP.Margin = New System.Windows.Forms.Padding(2)
        Me.btnRepopulateOGP.Name = "btnRepopulateOGP"
        Me.btnRepopulateOGP.Size = New System.Drawing.Size(68, 29)
        Me.btnRepopulateOGP.TabIndex = 26
        Me.btnRepopulateOGP.Text = "Go"
        Me.btnRepopulateOGP.UseVisualStyleBackColor = False
        '
        'lblRepopulateOGPtables
        '
        Me.lblRepopulateOGPtables.AutoSize = True
        Me.lblRepopulateOGPtables.BackColor = System.Drawing.Color.Transparent
        Me.lblRepopulateOGPtables.ForeColor = System.Drawing.Color.Green
        Me.lblRepopulateOGPtables.Location = New System.Drawing.Point(404, 122)
        Me.lblRepopulateOGPtables.Name = "lblRepopulateOGPtables"
        Me.lblRepopulateOGPtables.Size = New System.Drawing.Size(48, 13)
        Me.lblRepopulateOGPtables.TabIndex = 27
        Me.lblRepopulateOGPtables.Text = "OGPInfo"
        Me.lblRepopulateOGPtables.Visible = False
        '
        'lblEMDeleteEnrolmentInfo
        '
        Me.lblEMDeleteEnrolmentInfo.AutoSize = True
        Me.lblEMDeleteEnrolmentInfo.BackColor = System.Drawing.Color.Transparent
        Me.lblEMDeleteEnrolmentInfo.ForeColor = System.Drawing.Color.Green
        Me.lblEMDeleteEnrolmentInfo.Location = New System.Drawing.Point(404, 89)
        Me.lblEMDeleteEnrolmentInfo.Name = "lblEMDeleteEnrolmentInfo"
        Me.lblEMDeleteEnrolmentInfo.Size = New System.Drawing.Size(48, 13)
        Me.lblEMDeleteEnrolmentInfo.TabIndex = 22
        Me.lblEMDeleteEnrolmentInfo.Text = "OGPInfo"
        Me.lblEMDeleteEnrolmentInfo.Visible = False
        '
        'lblVADeleteEnrolmentInfo
        '
        Me.lblVADeleteEnrolmentInfo.AutoSize = True
        Me.lblVADeleteEnrolmentInfo.BackColor = System.Drawing.Color.Transparent
        Me.lblVADeleteEnrolmentInfo.ForeColor = System.Drawing.Color.Green
        Me.lblVADeleteEnrolmentInfo.Location = New System.Drawing.Point(404, 57)
        Me.lblVADeleteEnrolmentInfo.Name = "lblVADeleteEnrolmentInfo"
        Me.lblVADeleteEnrolmentInfo.Size = New System.Drawing.Size(48, 13)
        Me.lblVADeleteEnrolmentInfo.TabIndex = 18
        Me.lblVADeleteEnrolmentInfo.Text = "OGPInfo"
        Me.lblVADeleteEnrolmentInfo.Visible = False
        '
        'gb_Encrypt
        '
        Me.gb_Encrypt.Controls.Add(Me.btnShowOrphanedInYearGrades)
        Me.gb_Encrypt.Controls.Add(Me.Label6)
        Me.gb_Encrypt.Controls.Add(Me.lblRepopulateOGPtables)
        Me.gb_Encrypt.Controls.Add(Me.cboAcademicYearID)
        Me.gb_Encrypt.Controls.Add(Me.lblEMDeleteEnrolmentInfo)
        Me.gb_Encrypt.Controls.Add(Me.Label2)
        Me.gb_Encrypt.Controls.Add(Me.lblVADeleteEnrolmentInfo)
        Me.gb_Encrypt.Controls.Add(Me.Label3)
        Me.gb_Encrypt.Controls.Add(Me.btnRepopulateOGP)
        Me.gb_Encrypt.Controls.Add(Me.Label1)
        Me.gb_Encrypt.Controls.Add(Me.btnRemoveEMEnrolment)
        Me.gb_Encrypt.Controls.Add(Me.Label4)
        Me.gb_Encrypt.Controls.Add(Me.btnRemoveVAEnrolment)
        Me.gb_Encrypt.Location = New System.Drawing.Point(11, 8)
        Me.gb_Encrypt.Margin = New System.Windows.Forms.Padding(2)
        Me.gb_Encrypt.Name = "gb_Encrypt"
        Me.gb_Encrypt.Padding = New System.Windows.Forms.Padding(2)
        Me.gb_Encrypt.Size = New System.Drawing.Size(661, 188)
        Me.gb_Encrypt.TabIndex = 15
        Me.gb_Encrypt.TabStop = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(25, 21)
        Me.Label2.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(115, 13)
        Me.Label2.TabIndex = 10
        Me.Label2.Text = "Select Academic Year:"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(25, 155)
        Me.Label6.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(306, 13)
        Me.Label6.TabIndex = 28
        Me.Label6.Text = "Show Orphaned InYearGrades for the selected Academic Year:"
        '
        'btnShowOrphanedInYearGrades
        '
        Me.btnShowOrphanedInYearGrades.BackColor = System.Drawing.Color.SteelBlue
        Me.btnShowOrphanedInYearGrades.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnShowOrphanedInYearGrades.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnShowOrphanedInYearGrades.Location = New System.Drawing.Point(331, 147)
        Me.btnShowOrphanedInYearGrades.Margin = New System.Windows.Forms.Padding(2)
        Me.btnShowOrphanedInYearGrades.Name = "btnShowOrphanedInYearGrades"
        Me.btnShowOrphanedInYearGrades.Size = New System.Drawing.Size(68, 29)
        Me.btnShowOrphanedInYearGrades.TabIndex = 29
        Me.btnShowOrphanedInYearGrades.Text = "Show"
        Me.btnShowOrphanedInYearGrades.UseVisualStyleBackColor = False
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
        Me.ExtendedDataGridView1.Location = New System.Drawing.Point(0, 200)
        Me.ExtendedDataGridView1.Margin = New System.Windows.Forms.Padding(2)
        Me.ExtendedDataGridView1.Name = "ExtendedDataGridView1"
        Me.ExtendedDataGridView1.ParentGridForm = Nothing
        Me.ExtendedDataGridView1.ReplacementHeaderTextColumnArrayList = Nothing
        Me.ExtendedDataGridView1.RetainFilterFields = False
        Me.ExtendedDataGridView1.ShowFooter = False
        Me.ExtendedDataGridView1.ShowNationalColourCoding = False
        Me.ExtendedDataGridView1.ShowOrigAdj = False
        Me.ExtendedDataGridView1.Size = New System.Drawing.Size(1252, 381)
        Me.ExtendedDataGridView1.TabIndex = 25
        Me.ExtendedDataGridView1.WhereClause = ""
        '
        'DataManagement
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(1252, 581)
        Me.ControlBox = False
        Me.Controls.Add(Me.ExtendedDataGridView1)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.gb_Encrypt)
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.Name = "DataManagement"
        Me.Padding = New System.Windows.Forms.Padding(0, 200, 0, 0)
        Me.Text = "Data Management"
        Me.gb_Encrypt.ResumeLayout(False)
        Me.gb_Encrypt.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label1 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents btnRemoveVAEnrolment As Button
    Friend WithEvents btnRemoveEMEnrolment As Button
    Friend WithEvents btnRepopulateOGP As Button
    Friend WithEvents lblRepopulateOGPtables As Label
    Friend WithEvents lblEMDeleteEnrolmentInfo As Label
    Friend WithEvents lblVADeleteEnrolmentInfo As Label
    Friend WithEvents gb_Encrypt As GroupBox
    Friend WithEvents cboAcademicYearID As ComboBox
    Friend WithEvents Label2 As Label
    Friend WithEvents btnShowOrphanedInYearGrades As Button
    Friend WithEvents Label6 As Label
    Friend WithEvents ExtendedDataGridView1 As ExtendedDataGridView
End Class
