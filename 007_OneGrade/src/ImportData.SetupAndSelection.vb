' Sets up the import form and keeps its controls in step with the chosen import type and data
' source. The constructor wires the import radio buttons to rb_ImportCheckChanged and the source
' radio buttons to rb_DataSourceCheckChanged, fills the academic-year and in-year point combos,
' and shows a summary of recent imports. Both handlers call GetImport to turn the checked import
' button into a numeric ID and pass it to ReadImportSettings. They then enable or hide the
' sources, panels and labels that apply to that import. rb_ImportCheckChanged also reads
' SystemSettingFlag rows to describe how the chosen import treats existing data.
Imports System.IO
Imports System.Data.SqlClient
Imports ValnoRa
Imports System.Web
Imports System.Globalization

Partial Public Class ImportData
	Inherits System.Windows.Forms.Form

	Private m_strImportSource As String = ""
	Private m_strImportDetails As String = ""
	Private m_str_CheckGroups_ReturnText As String = ""
	Private m_bln_CheckGroups_StopImport As Boolean = False
	''' <summary>
	''' Starts as an empty table rather than Nothing, so it can be read before anything fills it.
	''' </summary>
	Private m_dt_CheckGroups_GroupsWithMorethanOneCourse As DataTable = New DataTable

	''' <summary>
	''' Calls SQLConnectionString on every read; nothing is cached.
	''' </summary>
	Public ReadOnly Property SQLConnString As String
		Get
			Return SQLConnectionString()
		End Get
	End Property
	''' <summary>
	''' Reading this property goes through GetImport, so it also enables or disables
	''' CboInYearGradePoint as a side effect.
	''' </summary>
	Public ReadOnly Property ImportID As Integer
		Get
			Return GetImport()
		End Get
	End Property

	''' <summary>
	''' A failure at any step jumps to the catch, shows ErrMsgbox, and skips the setup steps after
	''' it.
	''' </summary>
	Public Sub New()
		' This call is required by the designer.
		InitializeComponent()

		' Add any initialization after the InitializeComponent() call.
		Try

			AddHandler rbStudent.CheckedChanged, AddressOf rb_ImportCheckChanged
			AddHandler rbEnrolment.CheckedChanged, AddressOf rb_ImportCheckChanged
			AddHandler rbQOE.CheckedChanged, AddressOf rb_ImportCheckChanged
			AddHandler rbQOEPoints.CheckedChanged, AddressOf rb_ImportCheckChanged
			AddHandler rbCourse.CheckedChanged, AddressOf rb_ImportCheckChanged
			AddHandler rbL3VAStudent.CheckedChanged, AddressOf rb_ImportCheckChanged
			AddHandler rbInYearGrade.CheckedChanged, AddressOf rb_ImportCheckChanged
			AddHandler rbKS5Aim.CheckedChanged, AddressOf rb_ImportCheckChanged
			AddHandler rbKS5Pup.CheckedChanged, AddressOf rb_ImportCheckChanged
			AddHandler rbStaffUser.CheckedChanged, AddressOf rb_ImportCheckChanged
			AddHandler rbStudentUser.CheckedChanged, AddressOf rb_ImportCheckChanged
			AddHandler rbStaffTeachingGroup.CheckedChanged, AddressOf rb_ImportCheckChanged
			AddHandler rbPersonalTargetGrade.CheckedChanged, AddressOf rb_ImportCheckChanged

			AddHandler rbCSV.CheckedChanged, AddressOf rb_DataSourceCheckChanged
			AddHandler rbSQLServer.CheckedChanged, AddressOf rb_DataSourceCheckChanged
			AddHandler rbXLS.CheckedChanged, AddressOf rb_DataSourceCheckChanged

			AddHandler rbUnit.CheckedChanged, AddressOf rb_ImportCheckChanged
			AddHandler rbQualificationUnit.CheckedChanged, AddressOf rb_ImportCheckChanged
			AddHandler rbQualExpiry.CheckedChanged, AddressOf rb_ImportCheckChanged
			' CheckedChanged fires only when the value changes, so the handler is also called
			' directly. This makes the initial import setup run even if rbStudent was already
			' checked.
			rbStudent.Checked = True
			rb_ImportCheckChanged(rbStudent, EventArgs.Empty)

			Load_cboAcademicYearID()

			LoadInYearVAValues()

			Dim szTT As String = ""

			szTT = "For a named server (database not on an instance), enter SERVERNAME" & vbNewLine &
				"For a named server (database on an instance), enter SERVERNAME\INSTANCENAME" & vbNewLine &
				"For an IP address (database not on an instance, default port), enter 99.99.99.99" & vbNewLine &
				"For an IP address (database not on an instance, port 1400), enter 99.99.99.99,1400" & vbNewLine &
				"For an IP address (database on an instance, port 1400), enter 99.99.99.99\INSTANCENAME,1400"

			' Create the ToolTip.
			Dim toolTip1 As New ToolTip()

			' Set up the ToolTip text for the Object.
			toolTip1.IsBalloon = True
			toolTip1.UseFading = True
			' 8000 ms keeps the five-line server format help on screen long enough to read.
			toolTip1.AutoPopDelay = 8000

			toolTip1.SetToolTip(txtServer, szTT)

			' This compares the full culture name, so any other culture shows the warning,
			' including other English ones such as en-US.
			If CultureInfo.CurrentCulture.ToString <> "en-GB" Then
				lblLocaleInformation.Visible = True
				lblLocaleInformation.Text = "The Locale of the user" & vbNewLine &
				"logged in to the PC" & vbNewLine &
				"is not English UK" & vbNewLine &
				"and should be changed." & vbNewLine &
				"Imports containing dates will fail."
			End If

			' Runs last, after the combos and handlers are set up, and also refreshes the summary
			' time through LoadSummaryTime.
			ShowLatestImports()


		Catch ex As Exception
			ErrMsgbox.Show(ex.Message, ex.StackTrace)
		End Try


	End Sub
	Private Sub ShowLatestImports()
		Try

			Dim szLastImports As String = ""

			' One query builds the whole summary. ROW_NUMBER keeps only the newest ImportHistory
			' row per ImportName. The RIGHT JOIN onto Import keeps Enrolment, Student and QOE even
			' if they were never run, with QOE renamed so it matches the history name 'Quals On
			' Entry'. Each line holds the name padded to 15 characters by CHAR(15), the days since
			' the import, the source in brackets and the last academic years. FOR XML PATH('')
			' joins the lines, and STUFF removes the leading CHAR(10).
			szLastImports = SQLData.GetSingleSQLStringValue("SELECT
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

			lblImportDetails.Text = szLastImports

			' Any error in the query or here is swallowed. The label then keeps its earlier text,
			' and LoadSummaryTime is not reached.
			LoadSummaryTime()

		Catch ex As Exception

		End Try
	End Sub
	Private Sub Load_cboAcademicYearID()
		Dim CurrentConn As DBConnectionString = New DBConnectionString
		Dim connectionString As String = CurrentConn.DatabaseConnectionString
		Dim sql As String

		' If the connection check fails, both academic-year combos stay unbound and no message is
		' shown.
		If CurrentConn.ConnectionOK Then
			Try
				sql = "SELECT AcademicYearID FROM AcademicYear WHERE Visible = 1 ORDER BY [Order] "

				Using conn As New SqlConnection(connectionString)
					conn.Open()
					Using cmd As New SqlCommand(sql, conn)
						Dim dataReader = cmd.ExecuteReader()
						Dim dt As New DataTable
						dt.Load(dataReader)

						' The ID is both the shown text and the value, so SelectedValue equals
						' what the user sees.
						cboAcademicYearID.ValueMember = "AcademicYearID"
						cboAcademicYearID.DisplayMember = "AcademicYearID"
						cboAcademicYearID.DataSource = dt

						cboAcademicYearIDcsv.ValueMember = "AcademicYearID"
						cboAcademicYearIDcsv.DisplayMember = "AcademicYearID"
						' The CSV combo gets its own copy of the table. If both combos shared one
						' data source, they would share a CurrencyManager, and picking a year in
						' one would move the other.
						cboAcademicYearIDcsv.DataSource = dt.Copy()
					End Using
				End Using
			Catch ex As Exception
				ErrMsgbox.Show("There was a problem connecting to the SQL Server Database." & vbNewLine & ex.Message, ex.StackTrace)
			End Try
		End If
	End Sub

	''' <summary>
	''' Fills CboInYearGradePoint with string keys "1" to "12" and labels "Point 1" to "Point 12".
	''' </summary>
	Private Sub LoadInYearVAValues()
		Dim _ReportDictionary As New Dictionary(Of String, String)
		_ReportDictionary.Add("1", "Point 1")
		_ReportDictionary.Add("2", "Point 2")
		_ReportDictionary.Add("3", "Point 3")
		_ReportDictionary.Add("4", "Point 4")
		_ReportDictionary.Add("5", "Point 5")
		_ReportDictionary.Add("6", "Point 6")
		_ReportDictionary.Add("7", "Point 7")
		_ReportDictionary.Add("8", "Point 8")
		_ReportDictionary.Add("9", "Point 9")
		_ReportDictionary.Add("10", "Point 10")
		_ReportDictionary.Add("11", "Point 11")
		_ReportDictionary.Add("12", "Point 12")

		' A BindingSource over a Dictionary lists KeyValuePair items. That is why Value is
		' displayed and Key is the value, so SelectedValue is a string such as "7".
		Dim CboInYearGradePointBindingsource As New BindingSource(_ReportDictionary, Nothing)
		CboInYearGradePoint.DataSource = CboInYearGradePointBindingsource
		CboInYearGradePoint.DisplayMember = "Value"
		CboInYearGradePoint.ValueMember = "Key"
	End Sub
	Private Sub btnSelectFile_Click(sender As Object, e As EventArgs) Handles btnSelectFile.Click
		Try
			Dim szFilePath As String = ""

			Dim file = New OpenFileDialog
			file.Filter = "CSV|*.csv"

			' The path changes only on OK; cancelling keeps any path already in the text box.
			If file.ShowDialog = Windows.Forms.DialogResult.OK Then
				szFilePath = file.FileName
				txtFilePathplusFile.Text = szFilePath
			End If

		Catch ex As Exception
			ErrMsgbox.Show(ex.Message, ex.StackTrace)
		End Try
	End Sub
	Private Sub btnSelectXLSFile_Click(sender As Object, e As EventArgs) Handles btnSelectXLSFile.Click
		Try
			Dim szFilePath As String = ""

			Dim File = New OpenFileDialog
			' The filter matches only the older .xls extension.
			File.Filter = "XLS|*.xls"

			If File.ShowDialog = Windows.Forms.DialogResult.OK Then
				szFilePath = File.FileName
				txtXLSFilePathplusFile.Text = szFilePath
			End If

		Catch ex As Exception
			ErrMsgbox.Show(ex.Message, ex.StackTrace)
		End Try
	End Sub

	''' <summary>
	''' Shared by every import radio button and fired for both the button being unchecked and the
	''' one being checked. The first block runs only for the newly checked sender, so settings are
	''' read once per switch. The label block from btnSystemSettings onward runs on both events and
	''' looks at the current Checked states, not at the sender.
	''' </summary>
	Private Sub rb_ImportCheckChanged(sender As Object, e As EventArgs)
		Try
			If CType(sender, RadioButton).Checked Then

				Dim intImportID As Integer = GetImport()

				gbDataSource.Visible = True

				'check if there are any settings saved for the chosen import
				ReadImportSettings(intImportID, True)

				EnableDisableSaveSettingsBtn()

				' These are the defaults for every import: SQL Server allowed and XLS blocked. The
				' L3VA and KS5 branches below override them.
				rbSQLServer.Enabled = True
				rbXLS.Enabled = False

				lblL3VAInfo.Visible = False
				ImgInformation.Visible = False

				' L3VA is the only import that can use XLS, and it cannot use SQL Server.
				If rbL3VAStudent.Checked Then
					rbXLS.Enabled = True
					rbCSV.Enabled = True
					lblL3VAInfo.Visible = True
					lblL3VAInfo.Text = "csv format is used from 17/18" & vbNewLine &
					"xls format was used before 17/18" & vbNewLine &
					"Before import, open the csv file" & vbNewLine &
					"in Notepad and remove any extra" & vbNewLine &
					"characters from the end of the file" & vbNewLine &
					"(e.g. hard return, spaces)."
					ImgInformation.Visible = True
					rbSQLServer.Enabled = False
				End If

				If rbKS5Aim.Checked Or rbKS5Pup.Checked Then
					rbCSV.Enabled = True
					' Forcing CSV checked raises rb_DataSourceCheckChanged if CSV was not already
					' selected, so the CSV panel and settings update too.
					rbCSV.Checked = True
					rbXLS.Enabled = False
					rbSQLServer.Enabled = False
					ImgInformation.Visible = True
				End If

				If rbKS5Pup.Checked Then
					lblL3VAInfo.Visible = True
					lblL3VAInfo.Text = "Used for tables checking" & vbNewLine &
					"KS5Pup19 = 18/19" & vbNewLine &
					"Before import, open the csv file" & vbNewLine &
					"in Notepad and remove any extra" & vbNewLine &
					"characters from the end of the file" & vbNewLine &
					"(e.g. hard return, spaces)."
				End If
				If rbKS5Aim.Checked Then
					lblL3VAInfo.Visible = True
					lblL3VAInfo.Text = "KS5Aim19 = 18/19" & vbNewLine &
					"Before import, open the csv file" & vbNewLine &
					"in Notepad and remove any extra" & vbNewLine &
					"characters from the end of the file" & vbNewLine &
					"(e.g. hard return, spaces)."
				End If

				' These imports never use the CSV academic-year combo. For L3VA with CSV,
				' rb_DataSourceCheckChanged shows it again. KS5 and the unit imports leave its
				' visibility as it was.
				If rbEnrolment.Checked Or rbStudent.Checked Or rbQOE.Checked Or
					rbCourse.Checked Or rbQOEPoints.Checked Or rbInYearGrade.Checked Or
					rbStaffUser.Checked Or rbStudentUser.Checked Or rbStaffTeachingGroup.Checked Or
					rbPersonalTargetGrade.Checked Then
					cboAcademicYearIDcsv.Visible = False
					lblAcYrIDcsv.Visible = False
				End If
			End If

			' Resets the layout first. Imports with a configurable behaviour show
			' btnSystemSettings and move the label right from x 349 to 447 to make room for it.
			btnSystemSettings.Visible = False
			lblSystemSettingInfo.Location = New Point(349, 160)

			If rbEnrolment.Checked Then
				btnSystemSettings.Visible = True
				lblSystemSettingInfo.Location = New Point(447, 160)
				' Each configurable import reads its own SystemSettingFlag row, converted with
				' CBool, to pick the wording. Here a true flag 8 means only students in the
				' dataset lose their existing enrolments.
				If CBool(SQLData.GetSingleSQLStringValue("Select [Value] FROM SystemSettingFlag WHERE [ID] = 8")) = True Then
					lblSystemSettingInfo.Text = "Enrolments already imported For a student will be removed and replaced only If the student appears in the Import Dataset."
				Else
					lblSystemSettingInfo.Text = "All existing enrolments will be removed For the Academic Year(s) within the Import Dataset."
				End If

			End If
			If rbQOE.Checked Then
				btnSystemSettings.Visible = True
				lblSystemSettingInfo.Location = New Point(447, 160)
				If CBool(SQLData.GetSingleSQLStringValue("Select [Value] FROM SystemSettingFlag WHERE [ID] = 2")) = True Then
					lblSystemSettingInfo.Text = "All QOE already imported For a student will be removed and replaced If the student appears In the import Dataset."
				Else
					lblSystemSettingInfo.Text = "Existing QOE will be updated And appended to for students appearing In the import Dataset."
				End If

			End If
			If rbInYearGrade.Checked Then
				btnSystemSettings.Visible = True
				lblSystemSettingInfo.Location = New Point(447, 160)

				If CBool(SQLData.GetSingleSQLStringValue("Select [Value] FROM SystemSettingFlag WHERE [ID] = 4")) = True Then
					lblSystemSettingInfo.Text = "InYear grades will be overwritten if they appear in the import Dataset."
				Else
					lblSystemSettingInfo.Text = "InYear grades will NOT be overwritten if they appear in the import Dataset."
				End If
			End If
			' Student has no settings button, so the label stays at x 349.
			If rbStudent.Checked Then

				lblSystemSettingInfo.Text = "Existing Student data will be updated and new students added from the import Dataset."


			End If
			If rbQOEPoints.Checked Then
				btnSystemSettings.Visible = True
				lblSystemSettingInfo.Location = New Point(447, 160)

				If CBool(SQLData.GetSingleSQLStringValue("Select [Value] FROM SystemSettingFlag WHERE [ID] = 9")) = True Then
					lblSystemSettingInfo.Text = "All existing Student QOE points will be updated and new ones added from the import Dataset."
				Else
					lblSystemSettingInfo.Text = "Existing Student QOE points will be updated and new ones added from the import Dataset." & vbNewLine &
					"QOE points edited within OneGrade will Not be overwritten."
				End If
			End If
			If rbCourse.Checked Then
				lblSystemSettingInfo.Text = "Existing Courses will be updated And new ones added from the import Dataset."
			End If
			If rbL3VAStudent.Checked Or rbKS5Aim.Checked Or rbKS5Pup.Checked Then
				lblSystemSettingInfo.Text = "Existing records will be updated And new ones added from the import Dataset."
			End If
			If rbStaffUser.Checked Then
				btnSystemSettings.Visible = True
				lblSystemSettingInfo.Location = New Point(447, 160)

				If CBool(SQLData.GetSingleSQLStringValue("Select [Value] FROM SystemSettingFlag WHERE [ID] = 33")) = True Then
					lblSystemSettingInfo.Text = "Any Users not in the import dataset will be set to Obsolete."
				Else
					lblSystemSettingInfo.Text = "Any Users not in the import dataset will not be changed."
				End If

				' This second check overrides the text just set. Only when both flag 33 and flag
				' 34 are true does the administrator exemption appear; flag 34 alone changes
				' nothing.
				If CBool(SQLData.GetSingleSQLStringValue("Select [Value] FROM SystemSettingFlag WHERE [ID] = 33")) = True AndAlso CBool(SQLData.GetSingleSQLStringValue("Select [Value] FROM SystemSettingFlag WHERE [ID] = 34")) = True Then
					lblSystemSettingInfo.Text = "Any Users not in the import dataset will be set to Obsolete.  Administrator Users will not be affected."
				End If
			End If
			If rbStudentUser.Checked Then
				lblSystemSettingInfo.Text = "Existing Student Users will be updated And new ones added from the import Dataset."
			End If
			If rbStaffTeachingGroup.Checked Then
				btnSystemSettings.Visible = True
				lblSystemSettingInfo.Location = New Point(447, 160)

				If CBool(SQLData.GetSingleSQLStringValue("Select [Value] FROM SystemSettingFlag WHERE [ID] = 13")) = True Then
					lblSystemSettingInfo.Text = "All existing Staff - Teaching Group relationships shall be removed and replaced with new ones" & vbNewLine &
					"from the import Dataset for Academic Year(s) within the import Dataset."
				Else
					lblSystemSettingInfo.Text = "Existing Staff - Teaching Group relationships will not be removed." & vbNewLine &
					"Any new Staff - Teaching Group relationships shall be added from the import Dataset."
				End If
			End If
			' rbUnit, rbQualificationUnit and rbQualExpiry have no branch here, so
			' lblSystemSettingInfo keeps the text it had before and sits at x 349.
			If rbPersonalTargetGrade.Checked Then
				btnSystemSettings.Visible = True
				lblSystemSettingInfo.Location = New Point(447, 160)

				If CBool(SQLData.GetSingleSQLStringValue("Select [Value] FROM SystemSettingFlag WHERE [ID] = 23")) = True Then
					lblSystemSettingInfo.Text = "Personal Target grades will be overwritten if they appear in the import Dataset."
				Else
					lblSystemSettingInfo.Text = "Personal Target grades will NOT be overwritten if they appear in the import Dataset."
				End If
			End If

		Catch ex As Exception
			ErrMsgbox.Show(ex.Message, ex.StackTrace)
		End Try
	End Sub

	''' <summary>
	''' Maps the first checked RadioButton in gbImport to the import ID used by ReadImportSettings
	''' and ImportID. For example, rbQOEPoints gives 14. The IDs are not consecutive, and a checked
	''' button with an unlisted name gives 0. If no button is checked, rb is Nothing and rb.Name
	''' throws, which lands in the caller's catch.
	''' </summary>
	Private Function GetImport() As Integer
		Dim intResult As Integer = 0

		'create a list of radiobuttons
		Dim lstImports As IEnumerable(Of RadioButton) = gbImport.Controls.OfType(Of RadioButton)()

		'Grab the first button that's checked
		Dim rb As RadioButton = lstImports.FirstOrDefault(Function(r) r.Checked)

		'disable the cboinyeargradepoint
		CboInYearGradePoint.Enabled = False
		' The combo is disabled on every call and re-enabled only for rbInYearGrade, so it tracks
		' the selection each time this runs.
		Select Case rb.Name
			Case "rbStudent"
				intResult = 1
			Case "rbEnrolment"
				intResult = 2
			Case "rbQOE"
				intResult = 3
			Case "rbCourse"
				intResult = 4
			Case "rbL3VAStudent"
				intResult = 5
			Case "rbInYearGrade"
				intResult = 6
				CboInYearGradePoint.Enabled = True
			Case "rbKS5Aim"
				intResult = 7
			Case "rbKS5Pup"
				intResult = 8
			Case "rbQOEPoints"
				intResult = 14
			Case "rbStaffUser"
				intResult = 15
			Case "rbStudentUser"
				intResult = 16
			Case "rbStaffTeachingGroup"
				intResult = 17
			Case "rbPersonalTargetGrade"
				intResult = 19
			Case "rbUnit"
				intResult = 31
			Case "rbQualificationUnit"
				intResult = 32
			Case "rbQualExpiry"
				intResult = 33
		End Select

		Return intResult

	End Function

	''' <summary>
	''' Runs only for the newly checked source button. It reloads the saved settings for the current
	''' import and shows only the panel for the chosen source.
	''' </summary>
	Private Sub rb_DataSourceCheckChanged(sender As Object, e As EventArgs)
		Try
			If CType(sender, RadioButton).Checked Then


				Dim intImportID As Integer = GetImport()

				'read settings
				ReadImportSettings(intImportID, False)

				gbCSV_Settings.Visible = rbCSV.Checked
				gb_SQLSettings.Visible = rbSQLServer.Checked
				gb_XLSSettings.Visible = rbXLS.Checked

				btnSaveSettings.Enabled = True

				' CSV and SQL Server are re-enabled before the restrictions below apply; rbXLS is
				' left as rb_ImportCheckChanged set it.
				rbCSV.Enabled = True
				rbSQLServer.Enabled = True

				If rbXLS.Checked Then
					' Choosing XLS forces the L3VA import. Setting Checked runs
					' rb_ImportCheckChanged at once, before the following lines, so the settings
					' below override anything that handler set.
					rbL3VAStudent.Checked = True
					rbCSV.Enabled = True
					rbSQLServer.Enabled = False
				End If

				If rbL3VAStudent.Checked Then
					rbSQLServer.Enabled = False
					cboAcademicYearID.Visible = True
				End If


				' The CSV academic-year combo is shown only for the L3VA and CSV pair. For the
				' imports it lists, rb_ImportCheckChanged hides it again.
				If rbL3VAStudent.Checked And rbCSV.Checked Then
					cboAcademicYearIDcsv.Visible = True
					lblAcYrIDcsv.Visible = True
				End If

			End If

		Catch ex As Exception
			ErrMsgbox.Show(ex.Message, ex.StackTrace)
		End Try
	End Sub

End Class
