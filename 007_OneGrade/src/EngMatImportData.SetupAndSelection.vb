' Sets up the import selection form: the constructor wires the radio-button handlers, fills the
' academic-year and grade-point combos, adds a server tooltip and a locale warning, and shows a
' summary of the latest Eng/Mat imports. Checking an import radio button maps it to an import ID
' through GetImport, reloads that import's saved settings, limits which data sources may be picked
' and explains the current system-setting behaviour. Checking a data source reloads the settings
' again and shows the matching settings panel. The SQL connection string offered to callers is
' rebuilt on every read from the server, database, credential and timeout boxes.
Imports System.Data.SqlClient

Imports ValnoRa

Partial Public Class EngMatImportData
    Inherits System.Windows.Forms.Form

    'Property definitions accessible outside of this module
    Public ReadOnly Property SQLConnString() As String
        Get
            ' Rebuilt from the text boxes on every read, so a caller gets whatever the user has
            ' typed at that moment.
            Return SQLConnectionString()
        End Get
    End Property
    Public ReadOnly Property ImportID() As Integer
        Get
            ' Reading this goes through GetImport, so it has the same side effects: it disables
            ' CboInYearGradePoint unless the in-year grade import is checked, and it shows the CSV
            ' academic-year combo for the KS5 import.
            Return GetImport()
        End Get
    End Property
    Private m_strImportSource As String = "" 'Holds the name of the import source to append to Import History Record
    Private m_strImportDetails As String = "" 'Holds the details of the last successful import to say what is to be imported e.g. Course, Enrolment etc to place on form
    Private m_str_CheckGroups_ReturnText As String = ""
    Private m_bln_CheckGroups_StopImport As Boolean = False
    Private m_dt_CheckGroups_GroupsWithMorethanOneCourse As New DataTable
    Public Sub New()
        ' Load the designer generated code at commencement
        InitializeComponent()

        Try
            ' Set up Click Event Handlers For Radio buttons
            AddHandler rbStudent.CheckedChanged, AddressOf rb_ImportCheckChanged
            AddHandler rbEnrolment.CheckedChanged, AddressOf rb_ImportCheckChanged
            AddHandler rbQOE.CheckedChanged, AddressOf rb_ImportCheckChanged
            AddHandler rbCourse.CheckedChanged, AddressOf rb_ImportCheckChanged
            AddHandler rbInYearGrade.CheckedChanged, AddressOf rb_ImportCheckChanged
            AddHandler rbKS5Pup.CheckedChanged, AddressOf rb_ImportCheckChanged
            AddHandler rbStaffUser.CheckedChanged, AddressOf rb_ImportCheckChanged
            AddHandler rbStudentUser.CheckedChanged, AddressOf rb_ImportCheckChanged
            AddHandler rbStaffTeachingGroup.CheckedChanged, AddressOf rb_ImportCheckChanged
            AddHandler rbPersonalTargetGrade.CheckedChanged, AddressOf rb_ImportCheckChanged

            AddHandler rbCSV.CheckedChanged, AddressOf rb_DataSourceCheckChanged
            AddHandler rbSQLServer.CheckedChanged, AddressOf rb_DataSourceCheckChanged

            ' Load_cboAcademicYearID reports its own errors, so a failed year load does not stop
            ' the tooltip, locale check and import summary below.
            Load_cboAcademicYearID()
            LoadInYearVAValues()

            Dim strServerTip As String = ""
            strServerTip = "For a named server (database not on an instance), enter SERVERNAME" & vbCrLf _
                & "For a named server (database on an instance), enter SERVERNAME\INSTANCENAME" & vbCrLf _
                & "For an IP address (database not on an instance, default port), enter 99.99.99.99" & vbCrLf _
                    & "For an IP address (database not on an instance, port 1400), enter 99.99.99.99,1400" & vbCrLf _
                & "For an IP address (database on an instance, port 1400), enter 99.99.99.99\INSTANCENAME,1400"


            ' An AutoPopDelay of 8000 ms keeps the five-line server hint on screen for 8 seconds.
            Dim ttServer As New ToolTip With {
                .IsBalloon = True, .UseFading = True,
                .AutoPopDelay = 8000
            }
            ttServer.SetToolTip(Me.txtServer, strServerTip)

            ' CultureInfo.ToString gives the culture name, so any culture other than exactly
            ' en-GB, en-US included, shows the warning label.
            If System.Globalization.CultureInfo.CurrentCulture.ToString <> "en-GB" Then
                lblLocaleInformation.Visible = True
                lblLocaleInformation.Text = "The Locale of the user" & vbCrLf & "logged in to the PC" & vbCrLf & "is not English UK" & vbCrLf & "and should be changed." & vbCrLf & "Imports containing dates will fail."
            End If

            ShowLatestImports()
        Catch ex As Exception
            ' An exception here skips the remaining setup steps, but the form is still created.
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try


    End Sub
    ''' <summary>
    ''' Fills lblImportDetails with one line per Eng/Mat import (enrolment, student, qualifications
    ''' on entry) and then refreshes the summary time.
    ''' </summary>
    Private Sub ShowLatestImports()
        Try
            Dim strSQL As String = ""


            ' The inner query numbers ImportHistory rows per ImportName, newest ImportDate first,
            ' and keeps row 1, so each import contributes only its latest run. REPLACE rewrites
            ' the Import table names into the display names used in the history, so the RIGHT JOIN
            ' matches them; an import with no history still shows its name and year IDs.
            strSQL = "SELECT
            STUFF(
			(SELECT DISTINCT
				CHAR(10) + 
				CAST(ImportMain.ImportName AS CHAR(20)) + ' ' + 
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
					AND t.ImportName IN ('Eng/Mat Enrolment', 'Eng/Mat Student', 'Eng/Mat Quals On Ent')
				) ImportDetails

				RIGHT JOIN 
					(SELECT REPLACE(ImportName, 'EngMatEnrolment', 'Eng/Mat Enrolment') AS ImportName, ISNULL(LastImportedAcYrIDs,'') AS LastImportedAcYrIDs 
					FROM Import WHERE ImportName IN ('EngMatEnrolment') 
					UNION SELECT REPLACE(ImportName, 'EngMatStudent', 'Eng/Mat Student') AS ImportName, ISNULL(LastImportedAcYrIDs,'') AS LastImportedAcYrIDs 
					FROM Import WHERE ImportName IN ('EngMatStudent') 
					UNION SELECT REPLACE(ImportName, 'EngMatQOE', 'Eng/Mat Quals On Ent') AS ImportName, ISNULL(LastImportedAcYrIDs,'') AS LastImportedAcYrIDs 
					FROM Import WHERE ImportName IN ('EngMatQOE') 
					
					) ImportMain

					ON ImportDetails.ImportName = ImportMain.ImportName

			FOR XML PATH('')
			) 
			,1,1,'')
		AS ImportInformation"

            ' FOR XML PATH('') joins the rows into one string, each prefixed with CHAR(10), and
            ' STUFF removes the first character so no blank line leads. For example, a student
            ' import run 3 days ago shows the name padded to 20 characters by CHAR(20), then "3
            ' days ago ", the source in brackets, and the academic year IDs.
            lblImportDetails.Text = SQLData.GetSingleSQLStringValue(strSQL)

            ' Reached only if the query succeeded. Any exception lands in the empty Catch, which
            ' leaves the label unchanged, skips this call and shows no message.
            LoadSummaryTime()
        Catch ex As Exception

        End Try
    End Sub

#Region "FORM Layout Events and Functions - leave"
    ''' <summary>
    ''' Binds the visible academic years, in their configured [Order], to both the SQL and the CSV
    ''' academic-year combos. Nothing is loaded and no message is shown when DBConnectionString
    ''' reports that the connection is not OK.
    ''' </summary>
    Private Sub Load_cboAcademicYearID()
        'Establish connectionstring from xml file
        Dim clsDBConnectionString As New DBConnectionString()
        Dim strConnectionString As String = clsDBConnectionString.DatabaseConnectionString
        'Check connection is OK
        If clsDBConnectionString.ConnectionOK Then
            Try
                'Set SQL string to retrieve all visible academic year IDs from SQL Server
                Dim sql As String = "SELECT AcademicYearID FROM AcademicYear WHERE Visible = 1 ORDER BY [Order] "
                'Declare SQL connection
                Using cn As New SqlConnection(strConnectionString)
                    'Open SQL connection
                    cn.Open()
                    'Declare SQL command and pass to it the SQL string and the connection
                    Using cm As New SqlCommand(sql, cn)
                        'Declare SQL Data Reader
                        Dim dr As SqlDataReader
                        'Pass the result of the SQL command to the SQL Data Reader
                        dr = cm.ExecuteReader()

                        ' Declare new data table
                        Dim dt As New DataTable
                        ' Add data from sql to datatable
                        dt.Load(dr)

                        ' Set a few properties of your combo
                        Me.cboAcademicYearID.ValueMember = "AcademicYearID"
                        Me.cboAcademicYearID.DisplayMember = "AcademicYearID"
                        ' And set the datasource after the combo has been populated by the datatable
                        Me.cboAcademicYearID.DataSource = dt

                        ' Set a few properties of your combo
                        Me.cboAcademicYearIDcsv.ValueMember = "AcademicYearID"
                        Me.cboAcademicYearIDcsv.DisplayMember = "AcademicYearID"
                        ' And set the datasource after the combo has been populated by the datatable
                        Me.cboAcademicYearIDcsv.DataSource = dt.Copy()

                    End Using
                End Using
            Catch ex As Exception
                ' Errors from opening, querying or binding are shown here, so the constructor
                ' carries on.
                ErrMsgbox.Show("There was a problem connecting to the SQL Server Database." + vbCrLf + ex.Message, ex.StackTrace)
            End Try

        End If

    End Sub

    ''' <summary>
    ''' Offers grade points 1 to 12. The combo's value is the key string "1" to "12" and the text
    ''' shown is "Point n".
    ''' </summary>
    Private Sub LoadInYearVAValues()
        Dim dicSource As New Dictionary(Of String, String)

        dicSource.Add("1", "Point 1")
        dicSource.Add("2", "Point 2")
        dicSource.Add("3", "Point 3")
        dicSource.Add("4", "Point 4")
        dicSource.Add("5", "Point 5")
        dicSource.Add("6", "Point 6")
        dicSource.Add("7", "Point 7")
        dicSource.Add("8", "Point 8")
        dicSource.Add("9", "Point 9")
        dicSource.Add("10", "Point 10")
        dicSource.Add("11", "Point 11")
        dicSource.Add("12", "Point 12")

        ' A BindingSource over the dictionary exposes KeyValuePair items, which is why the members
        ' are the Key and Value property names.
        CboInYearGradePoint.DataSource = New BindingSource(dicSource, Nothing)
        CboInYearGradePoint.DisplayMember = "Value"
        CboInYearGradePoint.ValueMember = "Key"
    End Sub

    ''' <summary>
    ''' Only a confirmed choice changes txtFilePathplusFile; cancelling leaves any earlier path in
    ''' place.
    ''' </summary>
    Private Sub btnSelectFile_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSelectFile.Click
        Try
            Dim strFilePath As String = ""
            'Declare file dialog
            Dim fileDialog As New OpenFileDialog

            'Set file extension
            fileDialog.Filter = "CSV|*.csv"

            'Open File dialog
            If fileDialog.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                'Get file path
                strFilePath = fileDialog.FileName
                'put file path in text box
                txtFilePathplusFile.Text = strFilePath
            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Works like the CSV picker but filters to .xls and writes to txtXLSFilePathplusFile.
    ''' </summary>
    Private Sub btnSelectXLSFile_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSelectXLSFile.Click
        Try
            Dim strFilePath As String = ""
            'Declare file dialog
            Dim fileDialog As New OpenFileDialog

            'Set file extension
            fileDialog.Filter = "XLS|*.xls"

            'Open File dialog
            If fileDialog.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                'Get file path
                strFilePath = fileDialog.FileName
                'put file path in text box
                txtXLSFilePathplusFile.Text = strFilePath
            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' CheckedChanged fires for the button losing its check as well as for the one gaining it. The
    ''' block under the Checked test therefore runs once per selection, while the label and
    ''' settings-button logic below runs for both events; it reads the current checked state each
    ''' time, so both passes give the same result.
    ''' </summary>
    Private Sub rb_ImportCheckChanged(sender As Object, e As EventArgs)
        Try
            If DirectCast(sender, RadioButton).Checked Then 'Run if any RadioButtons Selected
                ' GetImport runs before ReadImportSettings so the settings loaded belong to the
                ' newly checked import. This handler passes True, while the data-source handler
                ' passes False.
                Dim intImportID As Integer = GetImport()
                'Show Settings Panel - Screen 2
                gbDataSource.Visible = True
                'Load last settings for that import
                ReadImportSettings(intImportID, True)
                'Enable or disable Save settings button
                EnableDisableSaveSettingsBtn()
                'Set data source defaults
                rbSQLServer.Enabled = True
                rbXLS.Enabled = False
                ImgInformation.Visible = False

                'KS5 Pupil is only available as a CSV import and Cannot be run for Previous Academic years
                If rbKS5Pup.Checked = True Then
                    rbCSV.Enabled = True
                    ' Checking rbCSV raises rb_DataSourceCheckChanged at once if it was not
                    ' already checked, and that handler re-enables rbSQLServer. The two lines
                    ' after this must stay after it so that only CSV remains available.
                    rbCSV.Checked = True
                    rbXLS.Enabled = False
                    rbSQLServer.Enabled = False
                    ImgInformation.Visible = True
                    lblKS5PupInfo.Visible = True
                End If

                'Remember previous academic year ID selection
                If rbKS5Pup.Checked = True Then
                    cboAcademicYearIDcsv.Visible = True
                    lblAcYrIDcsv.Visible = True
                End If

                ' The staff user, student user and staff teaching group imports are not in this
                ' list, so they leave the CSV year combo and labels as the previous selection left
                ' them.
                If rbEnrolment.Checked = True Or rbStudent.Checked = True Or rbQOE.Checked = True Or rbCourse.Checked = True Or rbInYearGrade.Checked = True Or rbPersonalTargetGrade.Checked = True Then
                    cboAcademicYearIDcsv.Visible = False
                    lblAcYrIDcsv.Visible = False
                    lblKS5PupInfo.Visible = False
                End If


            End If
            'Reset all switchable dialogs to default
            btnSystemSettings.Visible = False
            ' Default position when no settings button is shown; each import that shows
            ' btnSystemSettings moves the label to x 447.
            lblSystemSettingInfo.Location = New Point(349, 160)

            If rbEnrolment.Checked = True Then
                btnSystemSettings.Visible = True
                lblSystemSettingInfo.Location = New Point(447, 160)
                ' The flag text is converted implicitly to Boolean, so it must hold True/False or
                ' a number (0 is False, any other number True); anything else throws and is
                ' reported by the Catch. Flag 8 chooses between per-student replacement and
                ' replacing all enrolments for the imported years.
                If SQLData.GetSingleSQLStringValue("SELECT [Value] FROM SystemSettingFlag WHERE [ID] = 8") Then
                    lblSystemSettingInfo.Text = "Enrolments already imported for a student will be removed and replaced only if the student appears in the import Dataset."
                Else
                    lblSystemSettingInfo.Text = "All existing enrolments will be removed for the Academic Year(s) within the import Dataset."
                End If
            End If

            If rbQOE.Checked = True Then
                btnSystemSettings.Visible = True
                lblSystemSettingInfo.Location = New Point(447, 160)
                If SQLData.GetSingleSQLStringValue("SELECT [Value] FROM SystemSettingFlag WHERE [ID] = 2") Then
                    lblSystemSettingInfo.Text = "All QOE already imported for a student will be removed and replaced if the student appears in the import Dataset."
                Else
                    lblSystemSettingInfo.Text = "Existing QOE will be updated and appended to for students appearing in the import Dataset."
                End If

            End If

            If rbInYearGrade.Checked = True Then
                btnSystemSettings.Visible = True
                lblSystemSettingInfo.Location = New Point(447, 160)
                If SQLData.GetSingleSQLStringValue("SELECT [Value] FROM SystemSettingFlag WHERE [ID] = 4") Then
                    lblSystemSettingInfo.Text = "InYear grades will be overwritten if they appear in the import Dataset."
                Else
                    lblSystemSettingInfo.Text = "InYear grades will NOT be overwritten if they appear in the import Dataset."
                End If

            End If

            ' The student, course, KS5 and student-user imports have no setting to change, so only
            ' the text is set and the button stays hidden.
            If rbStudent.Checked = True Then
                lblSystemSettingInfo.Text = "Existing Student data will be updated and new students added from the import Dataset."
            End If

            If rbCourse.Checked = True Then
                lblSystemSettingInfo.Text = "Existing Courses will be updated and new ones added from the import Dataset."
            End If

            If rbKS5Pup.Checked = True Then
                lblSystemSettingInfo.Text = "Existing records will be updated and new ones added from the import Dataset."
            End If

            If rbStaffUser.Checked = True Then
                btnSystemSettings.Visible = True
                lblSystemSettingInfo.Location = New Point(447, 160)
                If SQLData.GetSingleSQLStringValue("Select [Value] FROM SystemSettingFlag WHERE [ID] = 33") Then
                    lblSystemSettingInfo.Text = "Any Users not in the import dataset will be set to Obsolete."
                Else
                    lblSystemSettingInfo.Text = "Any Users not in the import dataset will not be changed."
                End If

                ' This second check refines the first. When flags 33 and 34 are both true, the
                ' administrator exemption is added; when 33 is false, the unchanged wording stays;
                ' and when 33 is true but 34 false, the obsolete text set above remains. Flag 33
                ' is queried again on each test.
                If CBool(SQLData.GetSingleSQLStringValue("Select [Value] FROM SystemSettingFlag WHERE [ID] = 33")) AndAlso CBool(SQLData.GetSingleSQLStringValue("Select [Value] FROM SystemSettingFlag WHERE [ID] = 34")) Then
                    lblSystemSettingInfo.Text = "Any Users not in the import dataset will be set to Obsolete.  Administrator Users will not be affected."
                ElseIf Not CBool(SQLData.GetSingleSQLStringValue("Select [Value] FROM SystemSettingFlag WHERE [ID] = 33")) Then
                    lblSystemSettingInfo.Text = "Any Users not in the import dataset will not be changed."
                End If
            End If

            If rbStudentUser.Checked = True Then
                lblSystemSettingInfo.Text = "Existing Student Users will be updated And new ones added from the import Dataset."
            End If

            If rbStaffTeachingGroup.Checked = True Then
                btnSystemSettings.Visible = True
                lblSystemSettingInfo.Location = New Point(447, 160)
                If SQLData.GetSingleSQLStringValue("Select [Value] FROM SystemSettingFlag WHERE [ID] = 13") Then
                    lblSystemSettingInfo.Text = "All existing Staff - Teaching Group relationships shall be removed and replaced with new ones" + vbCrLf + "from the import Dataset for Academic Year(s) within the import Dataset."
                Else
                    lblSystemSettingInfo.Text = "Existing Staff - Teaching Group relationships will Not be removed." + vbCrLf + "Any new Staff - Teaching Group relationships shall be added from the import Dataset."
                End If
            End If

            If rbPersonalTargetGrade.Checked = True Then
                btnSystemSettings.Visible = True
                lblSystemSettingInfo.Location = New Point(447, 160)
                If SQLData.GetSingleSQLStringValue("SELECT [Value] FROM SystemSettingFlag WHERE [ID] = 23") Then
                    lblSystemSettingInfo.Text = "Personal Target Grades will be overwritten if they appear in the import Dataset."
                Else
                    lblSystemSettingInfo.Text = "Personal Target Grades will NOT be overwritten if they appear in the import Dataset."
                End If
            End If

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try

    End Sub

    'Get the ImportID from ImportName
    Private Function GetImport() As Integer
        'Declare variables
        Dim intImportID As Integer = 0
        ' Radio buttons in one group box exclude each other, so at most one checked button is
        ' found, and its Name drives the mapping below.
        Dim rbSelected As RadioButton = gbImport.Controls.OfType(Of RadioButton).FirstOrDefault(Function(r) r.Checked)

        ' Disabled on every call and re-enabled only for the in-year grade import, so switching
        ' away from that import greys the grade point combo.
        CboInYearGradePoint.Enabled = False

        'Map import to ImportID
        Select Case rbSelected.Name
            Case "rbStudent"
                intImportID = 9
            Case "rbEnrolment"
                intImportID = 10
            Case "rbQOE"
                intImportID = 11
            Case "rbCourse"
                intImportID = 4
            Case "rbInYearGrade"
                intImportID = 12
                CboInYearGradePoint.Enabled = True
            Case "rbKS5Pup"
                intImportID = 13
                cboAcademicYearIDcsv.Visible = True
                lblAcYrIDcsv.Visible = True
            Case "rbStaffUser"
                intImportID = 15
            Case "rbStudentUser"
                intImportID = 16
            Case "rbStaffTeachingGroup"
                intImportID = 18
            Case "rbPersonalTargetGrade"
                intImportID = 20
        End Select
        ' Names not listed return 0. For example, rbEnrolment gives 10 and rbPersonalTargetGrade
        ' gives 20; these IDs are what ReadImportSettings receives and what ImportID exposes.
        Return intImportID
    End Function

#Region "Toggled Radiobuttonchecks - Leave"
    ''' <summary>
    ''' Like the import handler, it acts only for the button that became checked and calls GetImport
    ''' to find which import's settings to reload.
    ''' </summary>
    Private Sub rb_DataSourceCheckChanged(sender As Object _
                                          , e As EventArgs)
        Try


            If DirectCast(sender, RadioButton).Checked Then 'Run if any RadioButtons Selected
                Dim intImportID As Integer = GetImport()
                'Load last settings for that import
                ReadImportSettings(intImportID, False)
                ' Each panel's visibility follows its own button, so only the panel for the
                ' checked source shows.
                gbCSV_Settings.Visible = rbCSV.Checked
                gb_SQLSettings.Visible = rbSQLServer.Checked
                gb_XLSSettings.Visible = rbXLS.Checked
                'Enable Save settings button
                btnSaveSettings.Enabled = True
                'Set data source defaults
                rbCSV.Enabled = True
                ' These defaults run after every source change. For XLS, the SQL source is then
                ' disabled again, and for KS5 the import handler disables it after this returns.
                rbSQLServer.Enabled = True
                'Change if source is XLS
                If rbXLS.Checked Then
                    rbCSV.Enabled = True
                    rbSQLServer.Enabled = False
                End If
            End If

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Enabled only when some import and some data source are both checked; an empty choice in
    ''' either group disables it.
    ''' </summary>
    Private Sub EnableDisableSaveSettingsBtn()
        'Enable only when an import and a data source are selected
        If rbStudent.Checked = True Or rbEnrolment.Checked = True Or rbQOE.Checked = True Or rbCourse.Checked = True Or rbInYearGrade.Checked = True Or rbKS5Pup.Checked = True Or rbStaffUser.Checked = True Or rbStudentUser.Checked = True Or rbStaffTeachingGroup.Checked = True Or rbPersonalTargetGrade.Checked = True Then

            If rbSQLServer.Checked = True Or rbCSV.Checked = True Or rbXLS.Checked = True Then
                btnSaveSettings.Enabled = True
            Else
                btnSaveSettings.Enabled = False
            End If
        Else
            btnSaveSettings.Enabled = False
        End If


    End Sub
#End Region

    'Disable the username/password when windows auth is to be used for SQL
    Private Sub chkWinAuth_CheckedChanged(sender As Object, e As EventArgs) Handles chkWinAuth.CheckedChanged
        ' The credentials are only greyed out and keep their text, which SQLConnectionString
        ' ignores while the box is checked.
        Try
            'disable user name textbox
            txtUserName.Enabled = Not chkWinAuth.Checked
            'disable password textbox
            txtPassword.Enabled = Not chkWinAuth.Checked
            'disable user name label
            lblUserName.Enabled = Not chkWinAuth.Checked
            'disable password label
            lblPassword.Enabled = Not chkWinAuth.Checked
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub
    Private Function SQLConnectionString() As String
        Select Case True
            Case chkWinAuth.Checked
                If txtServer.Text.Split("."c).Length - 1 >= 3 Then
                    SQLConnectionString = "Data Source = " + QuoteConnValue(txtServer.Text) + ";Network Library=DBMSSOCN;Initial Catalog = " + txtDatabase.Text + ";Trusted_Connection=True;Connect Timeout=" + SQLConnectionStringTimeout().ToString() & ""
                Else
                    SQLConnectionString = "Server=" + QuoteConnValue(txtServer.Text) + ";Database=" + txtDatabase.Text + ";Trusted_Connection=True;Connect Timeout=" + SQLConnectionStringTimeout().ToString() & ""
                End If
            Case Else
                If txtServer.Text.Split("."c).Length - 1 >= 3 Then
                    SQLConnectionString = "Data Source = " + QuoteConnValue(txtServer.Text) + ";Network Library=DBMSSOCN;Initial Catalog = " + txtDatabase.Text + ";User ID=" + QuoteConnValue(txtUserName.Text) + ";Password=" + QuoteConnValue(txtPassword.Text) + ";Connect Timeout=" + SQLConnectionStringTimeout().ToString() & ""
                Else
                    SQLConnectionString = "Server=" + QuoteConnValue(txtServer.Text) + ";Database=" + txtDatabase.Text + ";User Id=" + QuoteConnValue(txtUserName.Text) + ";Password=" + QuoteConnValue(txtPassword.Text) + ";Connect Timeout=" + SQLConnectionStringTimeout().ToString() & ""
                End If
        End Select
        ' The function name serves as the result variable, and every branch of the Select assigns
        ' it before this line.
        Return SQLConnectionString
    End Function
    Private Function QuoteConnValue(value As String) As String
        ' Wraps the value in double quotes and doubles any inner quote, which the
        ' connection-string parser reads back as a single quote; a semicolon inside the quotes is
        ' then not taken as a separator. For example, pa"ss becomes "pa""ss".
        Return """" & value.Replace("""", """""") & """"
    End Function
    ''' <summary>
    ''' Falls back to 10 seconds for blank, non-numeric or below-10 input, so the timeout is at
    ''' least 10. Otherwise CInt rounds to the nearest integer with ties to even, so 12.5 gives 12
    ''' and 13.5 gives 14. A value beyond the Integer range makes CInt throw OverflowException.
    ''' </summary>
    Private Function SQLConnectionStringTimeout() As Integer
        If String.IsNullOrWhiteSpace(txttimeout.Text) Then
            SQLConnectionStringTimeout = 10
        Else
            If Not IsNumeric(txttimeout.Text) Then
                SQLConnectionStringTimeout = 10
            Else
                If CType(txttimeout.Text, Double) < 10 Then
                    SQLConnectionStringTimeout = 10
                Else
                    SQLConnectionStringTimeout = CInt(txttimeout.Text)
                End If
            End If
        End If
        Return SQLConnectionStringTimeout
    End Function

#End Region '05 Form Layout Events and Functions - leave


End Class
