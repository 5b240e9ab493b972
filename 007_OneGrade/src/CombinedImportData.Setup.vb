' Sets up the combined import form and fills it with data when it is built. The constructor wires
' every import-type radio button to rb_ImportCheckChanged and every data-source radio button to
' rb_DataSourceCheckChanged. It then selects Student, binds the academic-year combos from the
' database, and adds the server tooltip, the locale warning and the licence-based enabling. The
' browse buttons copy a chosen file or folder path into the matching text box. ShowLatestImports
' builds a multi-line summary of the last Student, Enrolment and Quals On Entry imports in one
' query, then refreshes the summary times.
Partial Public Class CombinedImportData
    Inherits System.Windows.Forms.Form

#Region "External Properties"

    ''' <summary>
    ''' Calls SQLConnectionString on every read, so callers always get the current value rather than
    ''' a cached copy.
    ''' </summary>
    Public ReadOnly Property SQLConnString() As String
        Get
            Return SQLConnectionString()
        End Get
    End Property

    ''' <summary>
    ''' Runs GetImport on each read; nothing is stored on the form.
    ''' </summary>
    Public ReadOnly Property ImportID() As Integer
        Get
            Return GetImport()
        End Get
    End Property

#End Region

#Region "External Variables"
    Public m_JobID As Integer = 0
#End Region

#Region "Public Sub New"

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Every setup step shares this one Try, so an exception in any step skips the steps after
        ' it and shows the message and stack trace through ErrMsgbox.
        Try
            ' The import-type buttons all share one handler. CheckedChanged fires both for the
            ' button being cleared and for the one being set, so the handler runs twice on each
            ' switch.
            AddHandler rbStudent.CheckedChanged, AddressOf rb_ImportCheckChanged
            AddHandler rbEnrolment.CheckedChanged, AddressOf rb_ImportCheckChanged
            AddHandler rbQOE.CheckedChanged, AddressOf rb_ImportCheckChanged
            AddHandler rbCourse.CheckedChanged, AddressOf rb_ImportCheckChanged
            AddHandler rbStaffUser.CheckedChanged, AddressOf rb_ImportCheckChanged
            AddHandler rbStudentUser.CheckedChanged, AddressOf rb_ImportCheckChanged
            AddHandler rbStaffTeachingGroup.CheckedChanged, AddressOf rb_ImportCheckChanged

            AddHandler rbCSV.CheckedChanged, AddressOf rb_DataSourceCheckChanged
            AddHandler rbSQLServer.CheckedChanged, AddressOf rb_DataSourceCheckChanged
            AddHandler rbXLS.CheckedChanged, AddressOf rb_DataSourceCheckChanged
            AddHandler rbFolder.CheckedChanged, AddressOf rb_DataSourceCheckChanged

            AddHandler rbDeltaStudentValues.CheckedChanged, AddressOf rb_ImportCheckChanged
            AddHandler rbDeltaEnrolmentInformation.CheckedChanged, AddressOf rb_ImportCheckChanged
            AddHandler rbDeltaStudentInterventions.CheckedChanged, AddressOf rb_ImportCheckChanged
            AddHandler rbDeltaStudentInformationFlags.CheckedChanged, AddressOf rb_ImportCheckChanged

            AddHandler rbStudentAttendanceByRegister.CheckedChanged, AddressOf rb_ImportCheckChanged
            AddHandler rbStudentAttendanceByCourse.CheckedChanged, AddressOf rb_ImportCheckChanged
            AddHandler rbStudentImage.CheckedChanged, AddressOf rb_ImportCheckChanged

            ' If rbStudent is already checked, setting True raises no CheckedChanged event. The
            ' direct call after it makes sure the Student layout is applied either way.
            rbStudent.Checked = True
            rb_ImportCheckChanged(rbStudent, EventArgs.Empty)

            Load_cboAcademicYearID()

            Dim Tip As String = ""

            ' Lists the server formats the connection accepts: a plain name, name\instance, an IP
            ' address, or an IP address with a comma and a port.
            Tip = "For a named server (database not on an instance), enter SERVERNAME" & vbCrLf & "For a named server (database on an instance), enter SERVERNAME\INSTANCENAME" & vbCrLf & "For an IP address (database not on an instance, default port), enter 99.99.99.99" & vbCrLf & "For an IP address (database not on an instance, port 1400), enter 99.99.99.99,1400" & vbCrLf & "For an IP address (database on an instance, port 1400), enter 99.99.99.99\INSTANCENAME,1400"

            ' AutoPopDelay is in milliseconds, so the five-line balloon stays up for 8 seconds.
            Dim TT As New ToolTip() With {
                .IsBalloon = True,
                .UseFading = True,
                .AutoPopDelay = 8000
            }

            TT.SetToolTip(txtServer, Tip)

            ' Any culture name other than en-GB, such as en-US, shows the warning. This only
            ' informs the user and does not block an import.
            If System.Globalization.CultureInfo.CurrentCulture.ToString() <> "en-GB" Then
                lblLocaleInformation.Visible = True
                lblLocaleInformation.Text = "The Locale of the user" & vbCrLf & "logged in to the PC" & vbCrLf & "is not English UK" & vbCrLf & "and should be changed." & vbCrLf & "Imports containing dates will fail."
            End If
            ' Fills the import summary label and the summary times before the licence checks run.
            ShowLatestImports()
            GetValue_AcYrWeekNum()

            'Disable elements depending on licence
            If DLImportDisabled = False Then
                rbDeltaStudentValues.Enabled = True
                rbDeltaEnrolmentInformation.Enabled = True
                rbDeltaStudentInformationFlags.Enabled = True
                rbDeltaStudentInterventions.Enabled = True
                lblDLLicenceInfo.Visible = False
            Else
                rbDeltaStudentValues.Enabled = False
                rbDeltaEnrolmentInformation.Enabled = False
                rbDeltaStudentInformationFlags.Enabled = False
                rbDeltaStudentInterventions.Enabled = False
                lblDLLicenceInfo.Visible = True
            End If

            'If EM licence is present
            lblEMLicenceInfo.Visible = If(EMImportDisabled = False, False, True)
            'If VA licence is present
            lblVALicenceInfo.Visible = If(VAImportDisabled = False, False, True)

            Dim importSpecsLink As String = "https://docs.example/wp-content/uploads/2026/06/OneGrade-Combined-Import-And-Scheduler-Guide.pdf"
            ' Makes characters 0 to 33 of the label text the clickable area, with the guide
            ' address stored as that link's LinkData.
            lblImportSpecs.Links.Add(0, 34, importSpecsLink)
            LoadTooltips()
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try

    End Sub
#End Region

#Region "Load_cboAcademicYearID"

    Private Sub Load_cboAcademicYearID()

        Dim con As New DBConnectionString
        Dim dbString As String = con.DatabaseConnectionString

        ' The query runs only when the connection check passes. Otherwise both combos stay unbound
        ' and no message is shown here.
        If con.ConnectionOK = True Then
            Try
                ' Only visible years are returned, sorted by the Order column rather than by ID.
                Dim s As String = "SELECT AcademicYearID FROM AcademicYear WHERE Visible = 1 ORDER BY [Order] "

                Using connection As New SqlClient.SqlConnection(dbString)
                    connection.Open()

                    Using command As New SqlClient.SqlCommand(s, connection)

                        Dim reader As SqlClient.SqlDataReader = command.ExecuteReader
                        Dim table As New DataTable()
                        table.Load(reader)

                        ' The members are set before DataSource so the first bind already uses the
                        ' AcademicYearID column.
                        cboAcademicYearID.ValueMember = "AcademicYearID"
                        cboAcademicYearID.DisplayMember = "AcademicYearID"
                        cboAcademicYearID.DataSource = table

                        cboAcademicYearIDcsv.ValueMember = "AcademicYearID"
                        cboAcademicYearIDcsv.DisplayMember = "AcademicYearID"
                        ' The second combo gets its own copy of the table. Two combos bound to one
                        ' DataTable share a currency manager, so picking a year in one would
                        ' change the other.
                        cboAcademicYearIDcsv.DataSource = table.Copy()

                    End Using
                End Using

            Catch ex As Exception
                ErrMsgbox.Show("There was a problem connecting to the SQL Server Database." & vbCrLf & ex.Message, ex.StackTrace)
            End Try
        End If
    End Sub

#End Region

#Region "Select File"

    Private Sub btnSelectFile_Click(sender As Object, e As EventArgs) Handles btnSelectFile.Click
        Try
            Dim file_path As String = ""
            Dim dlg As New OpenFileDialog
            ' The filter shows the label CSV and lists only .csv files. Cancelling the dialog
            ' leaves the text box unchanged.
            dlg.Filter = "CSV|*.csv"
            If (dlg.ShowDialog() = Windows.Forms.DialogResult.OK) Then
                file_path = dlg.FileName
                txtFilePathplusFile.Text = file_path
            End If

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try

    End Sub

    Private Sub btnSelectXLSFile_Click(sender As Object, e As EventArgs) Handles btnSelectXLSFile.Click
        Try
            Dim file_path As String = ""
            Dim dlg As New OpenFileDialog
            ' Same pattern as the CSV picker, restricted to .xls files and writing to the XLS path
            ' box.
            dlg.Filter = "XLS|*.xls"
            If (dlg.ShowDialog() = Windows.Forms.DialogResult.OK) Then
                file_path = dlg.FileName
                txtXLSFilePathplusFile.Text = file_path
            End If

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try

    End Sub

    Private Sub btnSelectFolderLocation_Click(sender As Object, e As EventArgs) Handles btnSelectFolderLocation.Click
        Try
            Dim folder_location As String = ""
            Dim dlg As New FolderBrowserDialog
            ' The chosen folder path is stored only when the user confirms with OK.
            If (dlg.ShowDialog() = Windows.Forms.DialogResult.OK) Then
                folder_location = dlg.SelectedPath
                txtFolderLocation.Text = folder_location
            End If

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

#End Region

#Region "Show Latest Imports"

    Private Sub ShowLatestImports()

        Try

            Dim strLatestImports As String = ""
            ' For each Import row named Enrolment, Student or QOE, ROW_NUMBER keeps only the
            ' newest ImportHistory row per name. QOE is renamed to Quals On Entry so it matches
            ' the history name. The RIGHT JOIN keeps imports that have no history; those lines
            ' show only the name and year IDs. Each line is the name padded to 15 characters by
            ' CHAR(15), the days since import, the source in brackets and the last imported year
            ' IDs. An import dated three days before GETDATE gives DATEDIFF 3 and the text "3 days
            ' ago ". FOR XML PATH joins the lines, each prefixed by CHAR(10), and STUFF removes
            ' the leading newline.
            strLatestImports = SQLData.GetSingleSQLStringValue("SELECT
			STUFF(
			(SELECT DISTINCT
				CHAR(10) + 
				CAST(ImportMain.ImportName AS CHAR(15)) + ' ' + 
				CASE WHEN ImportDetails.ImportDate IS NULL THEN '' ELSE CAST(DATEDIFF(d,ImportDetails.ImportDate,GetDate()) AS VARCHAR(4)) + ' days ago ' END +
				CASE WHEN ImportDetails.ImportSource IS NULL THEN '' ELSE '(' + ISNULL(ImportSource,'') +')' + ' ' END +
				ISNULL(ImportMain.LastImportedAcYrIDs,'')
			FROM
				(
				SELECT 
					ImportName, ImportDate, ImportBy, ImportSource
				FROM
					(SELECT ROW_NUMBER() OVER(PARTITION BY ImportName ORDER BY ImportDate DESC) AS rownum, ImportName, ImportDate, ImportBy, ImportSource
					FROM ImportHistory )  t
				WHERE 
					t.rownum = 1
					AND t.ImportName IN ('Enrolment', 'Student', 'Quals On Entry')
				) ImportDetails

				RIGHT JOIN 

					(SELECT REPLACE(ImportName, 'QOE', 'Quals On Entry') AS ImportName, ISNULL(LastImportedAcYrIDs,'') AS LastImportedAcYrIDs 
					FROM Import WHERE ImportName IN ('Enrolment', 'Student', 'QOE') ) ImportMain

					ON ImportDetails.ImportName = ImportMain.ImportName
			FOR XML PATH('')
			) 
			,1,1,'')
		AS ImportInformation")

            ' The label shows the newline-separated lines exactly as the query returns them.
            lblImportDetails.Text = strLatestImports

            ' These loads sit inside the same Try as the query, so a failing summary query skips
            ' both of them.
            LoadSummaryTime()
            LoadSummaryTimeEM()

        Catch ex As Exception
        End Try

    End Sub

#End Region

End Class
