Partial Class DeltaImportData
    Inherits System.Windows.Forms.Form

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents dgTooltip As System.Windows.Forms.ToolTip
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents pnlStep1 As System.Windows.Forms.Panel
    Friend WithEvents gbImport As System.Windows.Forms.GroupBox
    Friend WithEvents rbStudentInformationFlags As System.Windows.Forms.RadioButton
    Friend WithEvents rbStudentInterventions As System.Windows.Forms.RadioButton
    Friend WithEvents rbEnrolmentInformation As System.Windows.Forms.RadioButton
    Friend WithEvents rbStudentValues As System.Windows.Forms.RadioButton
    Friend WithEvents btnSaveSettings As System.Windows.Forms.Button
    Friend WithEvents gb_SQLSettings As System.Windows.Forms.GroupBox
    Friend WithEvents txtDataSource As System.Windows.Forms.TextBox
    Friend WithEvents btnChooseDataSource As System.Windows.Forms.Button
    Friend WithEvents lblDataSource As System.Windows.Forms.Label
    Friend WithEvents lblPassword As System.Windows.Forms.Label
    Friend WithEvents lblUserName As System.Windows.Forms.Label
    Friend WithEvents txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents txtUserName As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents chkWinAuth As System.Windows.Forms.CheckBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtDatabase As System.Windows.Forms.TextBox
    Friend WithEvents txtServer As System.Windows.Forms.TextBox
    Friend WithEvents gbCSV_Settings As System.Windows.Forms.GroupBox
    Friend WithEvents txtFilePathplusFile As System.Windows.Forms.TextBox
    Friend WithEvents btnSelectFile As System.Windows.Forms.Button
    Friend WithEvents gbDataSource As System.Windows.Forms.GroupBox
    Friend WithEvents rbCSV As System.Windows.Forms.RadioButton
    Friend WithEvents rbSQLServer As System.Windows.Forms.RadioButton
    Friend WithEvents pnlStep2 As System.Windows.Forms.Panel
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents btnContinueImport As System.Windows.Forms.Button
    Friend WithEvents lblImportInformation As System.Windows.Forms.Label
    Friend WithEvents ChkShowPreview As System.Windows.Forms.CheckBox
    Friend WithEvents btnImportData As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btnReturntoStep1 As System.Windows.Forms.Button
    Friend WithEvents lblRowCount As System.Windows.Forms.Label
    Friend WithEvents lblProgressBar As System.Windows.Forms.Label
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents lblTimeout As System.Windows.Forms.Label
    Friend WithEvents txttimeout As System.Windows.Forms.TextBox
    Friend WithEvents lblAcYrIDcsv As System.Windows.Forms.Label
    Friend WithEvents cboAcademicYearIDcsv As System.Windows.Forms.ComboBox
    Friend WithEvents btnSystemSettings As System.Windows.Forms.Button
    Friend WithEvents lblSystemSettingInfo As System.Windows.Forms.Label
    Friend WithEvents lblLocaleInformation As System.Windows.Forms.Label
    Friend WithEvents ImgInformation As PictureBox
    Friend WithEvents txtDate As DateTimePicker
    Friend WithEvents lblWeekNo As Label
    Friend WithEvents txtImportDateWeekNo As TextBox
    Friend WithEvents txtImportDateAcYr As TextBox
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents btnDetails As Button
    Friend WithEvents LblSummariseData As Label
    Friend WithEvents btnSummarise As Button
    Friend WithEvents lblImportDetails As Label
    Friend WithEvents ToolTipSummarise As ToolTip

    Public ReadOnly Property SQLConnString As String
        Get
            Return SQLConnectionString()
        End Get
    End Property

    Public ReadOnly Property ImportID As Integer
        Get
            Return GetImport()
        End Get
    End Property

    Public Sub New()
        InitializeComponent()
        Try
            AddHandler rbStudentValues.CheckedChanged, AddressOf rb_ImportCheckChanged
            AddHandler rbEnrolmentInformation.CheckedChanged, AddressOf rb_ImportCheckChanged
            AddHandler rbStudentInterventions.CheckedChanged, AddressOf rb_ImportCheckChanged
            AddHandler rbStudentInformationFlags.CheckedChanged, AddressOf rb_ImportCheckChanged
            AddHandler rbCSV.CheckedChanged, AddressOf rb_DataSourceCheckChanged
            AddHandler rbSQLServer.CheckedChanged, AddressOf rb_DataSourceCheckChanged
            Load_cboAcademicYearID()
            Dim strServerToolTip As String = ""
            strServerToolTip = "For a named server (database not on an instance), enter SERVERNAME" & vbCrLf &
                "For a named server (database on an instance), enter SERVERNAME\INSTANCENAME" & vbCrLf &
                "For an IP address (database not on an instance, default port), enter 99.99.99.99" & vbCrLf &
                "For an IP address (database not on an instance, port 1400), enter 99.99.99.99,1400" & vbCrLf &
                "For an IP address (database on an instance, port 1400), enter 99.99.99.99\INSTANCENAME,1400"
            Dim ServerToolTip As New ToolTip() With {.IsBalloon = True, .UseFading = True, .AutoPopDelay = 8000}
            ServerToolTip.SetToolTip(txtServer, strServerToolTip)
            If System.Globalization.CultureInfo.CurrentCulture.ToString() <> "en-GB" Then
                lblLocaleInformation.Visible = True
                lblLocaleInformation.Text = "The Locale of the user logged in to the PC is not English UK and should be changed." & vbCrLf & "Imports containing dates will fail."
            End If
            GetValue_AcYrWeekNum()
            ShowLatestImports()
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub
End Class
