<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class MarkbookDataTransfer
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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MarkbookDataTransfer))
        Me.gb_Encrypt = New System.Windows.Forms.GroupBox()
        Me.btnTest = New System.Windows.Forms.Button()
        Me.btnTransfer = New System.Windows.Forms.Button()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txtServerDB = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.lblRowCount = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.cboAcademicYearID = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lblAcYrsTransferredMkBkData = New System.Windows.Forms.Label()
        Me.lblAcYrsAnyMkBkData = New System.Windows.Forms.Label()
        Me.btnDeleteAllMarkbookData = New System.Windows.Forms.Button()
        Me.btnDeleteTransferredMarkbookData = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.btnDeleteTransferredMarkbookDataExceptUserData = New System.Windows.Forms.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.gb_Encrypt.SuspendLayout()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'gb_Encrypt
        '
        Me.gb_Encrypt.Controls.Add(Me.btnTest)
        Me.gb_Encrypt.Controls.Add(Me.btnTransfer)
        Me.gb_Encrypt.Controls.Add(Me.Label7)
        Me.gb_Encrypt.Controls.Add(Me.txtServerDB)
        Me.gb_Encrypt.Location = New System.Drawing.Point(11, 353)
        Me.gb_Encrypt.Margin = New System.Windows.Forms.Padding(2)
        Me.gb_Encrypt.Name = "gb_Encrypt"
        Me.gb_Encrypt.Padding = New System.Windows.Forms.Padding(2)
        Me.gb_Encrypt.Size = New System.Drawing.Size(572, 53)
        Me.gb_Encrypt.TabIndex = 20
        Me.gb_Encrypt.TabStop = False
        '
        'btnTest
        '
        Me.btnTest.AllowDrop = True
        Me.btnTest.BackColor = System.Drawing.Color.SteelBlue
        Me.btnTest.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnTest.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnTest.Location = New System.Drawing.Point(419, 12)
        Me.btnTest.Margin = New System.Windows.Forms.Padding(2)
        Me.btnTest.Name = "btnTest"
        Me.btnTest.Size = New System.Drawing.Size(68, 29)
        Me.btnTest.TabIndex = 22
        Me.btnTest.Text = "Test"
        Me.btnTest.UseVisualStyleBackColor = False
        '
        'btnTransfer
        '
        Me.btnTransfer.AllowDrop = True
        Me.btnTransfer.BackColor = System.Drawing.Color.SteelBlue
        Me.btnTransfer.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnTransfer.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnTransfer.Location = New System.Drawing.Point(491, 12)
        Me.btnTransfer.Margin = New System.Windows.Forms.Padding(2)
        Me.btnTransfer.Name = "btnTransfer"
        Me.btnTransfer.Size = New System.Drawing.Size(68, 29)
        Me.btnTransfer.TabIndex = 23
        Me.btnTransfer.Text = "Transfer"
        Me.btnTransfer.UseVisualStyleBackColor = False
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(15, 20)
        Me.Label7.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(114, 13)
        Me.Label7.TabIndex = 31
        Me.Label7.Text = "[Server].Database.dbo"
        '
        'txtServerDB
        '
        Me.txtServerDB.Location = New System.Drawing.Point(137, 17)
        Me.txtServerDB.Margin = New System.Windows.Forms.Padding(2)
        Me.txtServerDB.Name = "txtServerDB"
        Me.txtServerDB.Size = New System.Drawing.Size(274, 20)
        Me.txtServerDB.TabIndex = 21
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(11, 61)
        Me.Label1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(320, 13)
        Me.Label1.TabIndex = 34
        Me.Label1.Text = "Current Data Summary within the OneGrade Markbook (by Course)"
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.AllowUserToDeleteRows = False
        Me.DataGridView1.AllowUserToResizeRows = False
        Me.DataGridView1.BackgroundColor = System.Drawing.Color.WhiteSmoke
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.Color.LightSteelBlue
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridView1.DefaultCellStyle = DataGridViewCellStyle1
        Me.DataGridView1.Location = New System.Drawing.Point(11, 79)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.Size = New System.Drawing.Size(572, 269)
        Me.DataGridView1.TabIndex = 12
        Me.DataGridView1.Visible = False
        '
        'lblRowCount
        '
        Me.lblRowCount.AutoSize = True
        Me.lblRowCount.Location = New System.Drawing.Point(12, 276)
        Me.lblRowCount.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblRowCount.Name = "lblRowCount"
        Me.lblRowCount.Size = New System.Drawing.Size(0, 13)
        Me.lblRowCount.TabIndex = 36
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(611, 192)
        Me.Label3.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(418, 156)
        Me.Label3.TabIndex = 37
        Me.Label3.Text = resources.GetString("Label3.Text")
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.cboAcademicYearID)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Location = New System.Drawing.Point(11, 3)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(201, 55)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        '
        'cboAcademicYearID
        '
        Me.cboAcademicYearID.FormattingEnabled = True
        Me.cboAcademicYearID.Location = New System.Drawing.Point(129, 19)
        Me.cboAcademicYearID.Name = "cboAcademicYearID"
        Me.cboAcademicYearID.Size = New System.Drawing.Size(56, 21)
        Me.cboAcademicYearID.TabIndex = 2
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(9, 22)
        Me.Label2.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(115, 13)
        Me.Label2.TabIndex = 40
        Me.Label2.Text = "Select Academic Year:"
        '
        'lblAcYrsTransferredMkBkData
        '
        Me.lblAcYrsTransferredMkBkData.AutoSize = True
        Me.lblAcYrsTransferredMkBkData.Location = New System.Drawing.Point(248, 20)
        Me.lblAcYrsTransferredMkBkData.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblAcYrsTransferredMkBkData.Name = "lblAcYrsTransferredMkBkData"
        Me.lblAcYrsTransferredMkBkData.Size = New System.Drawing.Size(174, 13)
        Me.lblAcYrsTransferredMkBkData.TabIndex = 41
        Me.lblAcYrsTransferredMkBkData.Text = "AcYrs With Transferred MkBk Data"
        '
        'lblAcYrsAnyMkBkData
        '
        Me.lblAcYrsAnyMkBkData.AutoSize = True
        Me.lblAcYrsAnyMkBkData.Location = New System.Drawing.Point(248, 35)
        Me.lblAcYrsAnyMkBkData.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblAcYrsAnyMkBkData.Name = "lblAcYrsAnyMkBkData"
        Me.lblAcYrsAnyMkBkData.Size = New System.Drawing.Size(138, 13)
        Me.lblAcYrsAnyMkBkData.TabIndex = 42
        Me.lblAcYrsAnyMkBkData.Text = "AcYrs With Any MkBk Data"
        '
        'btnDeleteAllMarkbookData
        '
        Me.btnDeleteAllMarkbookData.AllowDrop = True
        Me.btnDeleteAllMarkbookData.BackColor = System.Drawing.Color.SteelBlue
        Me.btnDeleteAllMarkbookData.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnDeleteAllMarkbookData.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnDeleteAllMarkbookData.Location = New System.Drawing.Point(614, 18)
        Me.btnDeleteAllMarkbookData.Margin = New System.Windows.Forms.Padding(2)
        Me.btnDeleteAllMarkbookData.Name = "btnDeleteAllMarkbookData"
        Me.btnDeleteAllMarkbookData.Size = New System.Drawing.Size(187, 46)
        Me.btnDeleteAllMarkbookData.TabIndex = 13
        Me.btnDeleteAllMarkbookData.Text = "Delete All Markbook Data for selected Academic Year"
        Me.btnDeleteAllMarkbookData.UseVisualStyleBackColor = False
        '
        'btnDeleteTransferredMarkbookData
        '
        Me.btnDeleteTransferredMarkbookData.AllowDrop = True
        Me.btnDeleteTransferredMarkbookData.BackColor = System.Drawing.Color.SteelBlue
        Me.btnDeleteTransferredMarkbookData.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnDeleteTransferredMarkbookData.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnDeleteTransferredMarkbookData.Location = New System.Drawing.Point(614, 68)
        Me.btnDeleteTransferredMarkbookData.Margin = New System.Windows.Forms.Padding(2)
        Me.btnDeleteTransferredMarkbookData.Name = "btnDeleteTransferredMarkbookData"
        Me.btnDeleteTransferredMarkbookData.Size = New System.Drawing.Size(187, 46)
        Me.btnDeleteTransferredMarkbookData.TabIndex = 14
        Me.btnDeleteTransferredMarkbookData.Text = "Delete Transferred Markbook Data for selected Academic Year"
        Me.btnDeleteTransferredMarkbookData.UseVisualStyleBackColor = False
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(587, 369)
        Me.Label4.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(476, 26)
        Me.Label4.TabIndex = 43
        Me.Label4.Text = "If the ProMonitor Database is on the same server as OneGrade, just enter ProMonito" &
    "r.dbo" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "If the ProMonitor Database is on a different server to OneGrade, enter" &
    " [Servername].ProMonitor.dbo"
        '
        'btnDeleteTransferredMarkbookDataExceptUserData
        '
        Me.btnDeleteTransferredMarkbookDataExceptUserData.AllowDrop = True
        Me.btnDeleteTransferredMarkbookDataExceptUserData.BackColor = System.Drawing.Color.SteelBlue
        Me.btnDeleteTransferredMarkbookDataExceptUserData.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnDeleteTransferredMarkbookDataExceptUserData.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnDeleteTransferredMarkbookDataExceptUserData.Location = New System.Drawing.Point(614, 121)
        Me.btnDeleteTransferredMarkbookDataExceptUserData.Margin = New System.Windows.Forms.Padding(2)
        Me.btnDeleteTransferredMarkbookDataExceptUserData.Name = "btnDeleteTransferredMarkbookDataExceptUserData"
        Me.btnDeleteTransferredMarkbookDataExceptUserData.Size = New System.Drawing.Size(187, 59)
        Me.btnDeleteTransferredMarkbookDataExceptUserData.TabIndex = 15
        Me.btnDeleteTransferredMarkbookDataExceptUserData.Text = "Delete all Transferred Markbook Data for selected Academic Year EXCEPT User Edite" &
    "d Data"
        Me.btnDeleteTransferredMarkbookDataExceptUserData.UseVisualStyleBackColor = False
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(805, 22)
        Me.Label5.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(176, 26)
        Me.Label5.TabIndex = 44
        Me.Label5.Text = "This will delete ALL Markbook data " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "for the Academic Year"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(805, 68)
        Me.Label6.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(233, 26)
        Me.Label6.TabIndex = 45
        Me.Label6.Text = "This will delete ALL Transferred Markbook data " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "for the Academi" &
    "c Year"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(805, 121)
        Me.Label8.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(264, 65)
        Me.Label8.TabIndex = 46
        Me.Label8.Text = resources.GetString("Label8.Text")
        '
        'MarkbookDataTransfer
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(1069, 437)
        Me.ControlBox = False
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.btnDeleteTransferredMarkbookDataExceptUserData)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.btnDeleteTransferredMarkbookData)
        Me.Controls.Add(Me.btnDeleteAllMarkbookData)
        Me.Controls.Add(Me.lblAcYrsAnyMkBkData)
        Me.Controls.Add(Me.lblAcYrsTransferredMkBkData)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.lblRowCount)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.DataGridView1)
        Me.Controls.Add(Me.gb_Encrypt)
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.Name = "MarkbookDataTransfer"
        Me.Text = "Data Management"
        Me.gb_Encrypt.ResumeLayout(False)
        Me.gb_Encrypt.PerformLayout()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents gb_Encrypt As GroupBox
    Friend WithEvents Label7 As Label
    Friend WithEvents txtServerDB As TextBox
    Friend WithEvents Label1 As Label
    Friend WithEvents DataGridView1 As DataGridView
    Friend WithEvents lblRowCount As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents btnTransfer As Button
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents cboAcademicYearID As ComboBox
    Friend WithEvents Label2 As Label
    Friend WithEvents lblAcYrsTransferredMkBkData As Label
    Friend WithEvents lblAcYrsAnyMkBkData As Label
    Friend WithEvents btnDeleteAllMarkbookData As Button
    Friend WithEvents btnDeleteTransferredMarkbookData As Button
    Friend WithEvents Label4 As Label
    Friend WithEvents btnTest As Button
    Friend WithEvents btnDeleteTransferredMarkbookDataExceptUserData As Button
    Friend WithEvents Label5 As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents Label8 As Label
End Class
