' Drives the combined import form's import-type and data-source radio buttons, loads each import's
' saved settings from the Import table and builds the SQL Server connection string used to test an
' external source. Checking an import type turns the checked button into a numeric import ID
' through GetImport. It then loads that import's schedule, reads its stored settings with
' SetDataSource True so the saved source button gets checked, and rewrites the schedule caption
' and system-setting explanation. Checking a data-source button reads the same settings again
' without touching the source choice, and shows only that source's settings panel. The Choose Data
' Source button validates the server, credential and timeout boxes before trying a connection
' built from them.
Imports OneGrade
Imports System.Data.SqlClient

Namespace Global.OneGrade
Partial Public Class CombinedImportData
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reconfigures the form when an import-type button changes. A radio group raises the event for
    ''' both the button losing and the button gaining the check. The setup block runs only for the
    ''' newly checked one, but the caption and label code below runs on both events and always
    ''' reflects whichever button is checked at that moment.
    ''' </summary>
    Private Sub rb_ImportCheckChanged(ByVal sender As Object, ByVal e As EventArgs)

        Try

            Dim rb As RadioButton = DirectCast(sender, RadioButton)

            If rb.Checked = True Then
                Dim intImportType As Integer
                intImportType = GetImport()
                ' The schedule is loaded before the settings are read. ReadImportSettings may
                ' check a data-source button, so source panels can change during that call before
                ' the enable rules below are applied.
                LoadSchedule(intImportType)
                gbDataSource.Visible = True
                ReadImportSettings(intImportType, True)
                EnableDisableSaveSettingsBtn()
                ' SQL Server is enabled and XLS is disabled for every import type here. CSV and
                ' Folder are disabled only for Student Image, and rb_DataSourceCheckChanged may
                ' enable them again later.
                rbSQLServer.Enabled = True
                rbXLS.Enabled = False
                rbCSV.Enabled = Not rbStudentImage.Checked
                rbFolder.Enabled = Not rbStudentImage.Checked
                lblL3VAInfo.Visible = False
                ImgInformation.Visible = False
                If rbStudentImage.Checked Then
                    rbCSV.Visible = False
                Else
                    rbCSV.Visible = True
                End If

                ' All fourteen import types hide the academic-year combo. ReadImportSettings shows
                ' it again only for import IDs 5, 7 and 8 with CSV checked.
                If rbEnrolment.Checked = True Or
                    rbStudent.Checked = True Or
                    rbQOE.Checked = True Or
                    rbCourse.Checked = True Or
                    rbStaffUser.Checked = True Or
                    rbStudentUser.Checked = True Or
                    rbStaffTeachingGroup.Checked = True Or
                    rbDeltaEnrolmentInformation.Checked = True Or
                    rbDeltaStudentInformationFlags.Checked = True Or
                    rbDeltaStudentInterventions.Checked = True Or
                    rbDeltaStudentValues.Checked = True Or
                    rbStudentAttendanceByRegister.Checked = True Or
                    rbStudentAttendanceByCourse.Checked = True Or
                    rbStudentImage.Checked = True Then
                    cboAcademicYearIDcsv.Visible = False
                    lblAcYrIDcsv.Visible = False

                End If

            End If

            ' ElseIf picks the first checked button. Only one button in the group can be checked,
            ' so at most one caption is set, and with none checked the caption keeps its previous
            ' text.
            If rbEnrolment.Checked = True Then
                grpSchedule.Text = "Schedule - Enrolment"
            ElseIf rbStudent.Checked = True Then
                grpSchedule.Text = "Schedule - Student"
            ElseIf rbQOE.Checked = True Then
                grpSchedule.Text = "Schedule - Quals on Entry"
            ElseIf rbCourse.Checked = True Then
                grpSchedule.Text = "Schedule - Course"
            ElseIf rbStaffUser.Checked = True Then
                grpSchedule.Text = "Schedule - Staff User"
            ElseIf rbStudentUser.Checked = True Then
                grpSchedule.Text = "Schedule - StudentUser"
            ElseIf rbStaffTeachingGroup.Checked = True Then
                grpSchedule.Text = "Schedule - Staff Teaching Group"
            ElseIf rbDeltaEnrolmentInformation.Checked = True Then
                grpSchedule.Text = "Schedule - Delta Enrolment Information"
            ElseIf rbDeltaStudentInformationFlags.Checked = True Then
                grpSchedule.Text = "Schedule - Delta Student Information Flags"
            ElseIf rbDeltaStudentInterventions.Checked = True Then
                grpSchedule.Text = "Schedule - Delta Student Interventions"
            ElseIf rbDeltaStudentValues.Checked = True Then
                grpSchedule.Text = "Schedule - Delta Student Values"
            ElseIf rbStudentAttendanceByRegister.Checked = True Then
                grpSchedule.Text = "Schedule - Student Attendance By Register"
            ElseIf rbStudentAttendanceByCourse.Checked = True Then
                grpSchedule.Text = "Schedule - Student Attendance By Course"
            ElseIf rbStudentImage.Checked Then
                grpSchedule.Text = "Schedule - Student Image"
            End If
            '-----------------------------------------------
            'Display the Current System Setting
            '-----------------------------------------------
            btnSystemSettings.Visible = False
            ' The settings button is hidden and the label moved back to its default spot on every
            ' change. Without this, a button or position left by the previous import type would
            ' persist.
            lblSystemSettingInfo.Location = New Point(349, 153)

            ' Each of the fourteen import types sets the label text in one of the blocks below, so
            ' no text from the previous type survives once a type is checked.
            If rbEnrolment.Checked = True Then
                lblSystemSettingInfo.Location = New Point(447, 153)
                lblSystemSettingInfo.Text = "All existing enrolments will be removed For the Ac Yr(s) in the import data." & vbCrLf & "(This cannot be changed)"
            End If

            If rbQOE.Checked = True Then
                btnSystemSettings.Visible = True
                lblSystemSettingInfo.Location = New Point(447, 153)
                ' The flag value returned by the query is converted implicitly to Boolean to pick
                ' the wording. Flag 2 selects between replacing a student's QOE and updating and
                ' appending to it. A value that cannot convert raises an error that the Catch
                ' below reports.
                If SQLData.GetSingleSQLStringValue("Select [Value] FROM SystemSettingFlag WHERE [ID] = 2") Then
                    lblSystemSettingInfo.Text = "All QOE already imported For a student will be removed and" & vbCrLf & "replaced if the student appears in the import dataset."
                Else
                    lblSystemSettingInfo.Text = "Existing QOE will be updated and appended to for" & vbCrLf & "students appearing In the import dataset."
                End If
            End If
            If rbStudent.Checked = True Then
                lblSystemSettingInfo.Text = "Existing Student data will be updated And New students added from the import Dataset."
            End If
            If rbCourse.Checked = True Then
                lblSystemSettingInfo.Text = "Existing Courses will be updated and new ones added from the import dataset."
            End If
            '-------------------------------------------
            'Staff User
            '-------------------------------------------
            If rbStaffUser.Checked Then
                btnSystemSettings.Visible = True
                lblSystemSettingInfo.Location = New Point(447, 160)
                ' Flag 33 decides whether missing users become Obsolete. Flag 34 is only consulted
                ' when 33 is set, and its two-line message moves the label up from Y 160 to Y 153
                ' so both lines fit.
                If SQLData.GetSingleSQLStringValue("Select [Value] FROM SystemSettingFlag WHERE [ID] = 33") Then
                    lblSystemSettingInfo.Text = "Any Users not in the import dataset will be set to Obsolete."
                    If SQLData.GetSingleSQLStringValue("Select [Value] FROM SystemSettingFlag WHERE [ID] = 34") Then
                        lblSystemSettingInfo.Location = New Point(447, 153)
                        lblSystemSettingInfo.Text = "Any Users not in the import dataset will be set to Obsolete." & vbCrLf & "Administrator Users will not be affected."
                    End If
                Else
                    lblSystemSettingInfo.Text = "Any Users not in the import dataset will not be changed."
                End If
            End If
            '-------------------------------------------

            If rbStudentUser.Checked = True Then
                lblSystemSettingInfo.Text = "Existing Student Users will be updated And new ones added from the import Dataset."
            End If
            If rbStaffTeachingGroup.Checked = True Then
                btnSystemSettings.Visible = True
                lblSystemSettingInfo.Location = New Point(447, 153)
                ' Flag 13 selects between replacing all Staff - Teaching Group links for the
                ' imported academic years and only adding new ones.
                If SQLData.GetSingleSQLStringValue("Select [Value] FROM SystemSettingFlag WHERE [ID] = 13") Then
                    lblSystemSettingInfo.Text = "All existing Staff - Teaching Group relationships shall be removed and replaced With new ones" & vbCrLf & "from the import dataset For Academic Year(s) within the import dataset."
                Else
                    lblSystemSettingInfo.Text = "Existing Staff - Group relationships will not be removed." & vbCrLf & "New Staff - Group relationships shall be added from the import data."
                End If
            End If
            If rbDeltaEnrolmentInformation.Checked = True Then
                ' The Delta import types show no explanation, which clears text left by a previous
                ' type.
                lblSystemSettingInfo.Text = ""
            End If
            If rbDeltaStudentInformationFlags.Checked = True Then
                lblSystemSettingInfo.Text = ""
            End If
            If rbDeltaStudentInterventions.Checked = True Then
                lblSystemSettingInfo.Text = ""
            End If
            If rbDeltaStudentValues.Checked = True Then
                lblSystemSettingInfo.Text = ""
            End If
            If rbStudentAttendanceByRegister.Checked = True Then
                lblSystemSettingInfo.Text = "Existing Attendance data by Register will be removed"
            End If
            If rbStudentAttendanceByCourse.Checked = True Then
                lblSystemSettingInfo.Text = "Existing Attendance data by Course will be removed"
            End If
            If rbStudentImage.Checked = True Then
                lblSystemSettingInfo.Text = "Images will be replaced by new ones in the Import dataset." & vbCrLf & "Existing Images not in Import dataset will be retained."
            End If
            '----------------------------------------------
            If rbDeltaStudentValues.Checked = True Then
                ' Only Delta Student Values shows the academic year and week number boxes.
                ' GetValue_AcYrWeekNum is what fills them.
                txtImportDateAcYr.Visible = True
                lblWeekNo.Visible = True
                txtImportDateWeekNo.Visible = True

            Else
                txtImportDateAcYr.Visible = False
                lblWeekNo.Visible = False
                txtImportDateWeekNo.Visible = False
            End If
        Catch ex As Exception
            ' Any failure is reported and the handler stops, so controls updated before the error
            ' keep their new state.
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
            Exit Sub
        End Try

    End Sub
    ''' <summary>
    ''' Asks the database for the academic year and week number that contain the current time and
    ''' writes them into the import date boxes. If the connection check fails, the query errors or
    ''' it returns no rows, both boxes are set to empty strings.
    ''' </summary>
    Private Sub GetValue_AcYrWeekNum()
        Dim AcYr As String = ""
        Dim WkNum As String = ""

        Const ValueDate As String = "@ValueDate"

        Dim connDB As New DBConnectionString
        Dim dbConnection As String = connDB.DatabaseConnectionString

        If connDB.ConnectionOK Then

            Try
                Using connection As New SqlConnection(dbConnection)
                    Using command As New SqlCommand("Select AcademicYearID, WeekNum FROM tfn_GetAcYrWeekNumfromDate(@ValueDate)", connection)

                        command.Parameters.Add(ValueDate, SqlDbType.DateTime)

                        ' The parameter is sent as a typed DateTime, so the server function
                        ' receives a date value rather than text in a locale format.
                        command.Parameters(ValueDate).Value = System.DateTime.Now

                        command.CommandType = CommandType.Text

                        connection.Open()

                        Dim reader As SqlDataReader = command.ExecuteReader()

                        ' If the function returns more than one row, the values from the last row
                        ' read are the ones kept.
                        While reader.Read()
                            AcYr = reader("AcademicYearID").ToString
                            WkNum = reader("WeekNum").ToString
                        End While

                        connection.Close()

                    End Using

                End Using

            Catch ex As Exception
                ErrMsgbox.Show("The AcademicYear And Week Num could not be read from the database." & vbCrLf & ex.Message, ex.StackTrace)
            Finally
            End Try

        End If
        txtImportDateAcYr.Text = AcYr
        txtImportDateWeekNo.Text = WkNum

    End Sub

    ''' <summary>
    ''' Maps the first checked button in gbImport, by its control name, to the import ID used as the
    ''' Import table key. For example, rbCourse gives 4 and rbStudentImage gives 36. A checked
    ''' button whose name is not listed leaves the result 0, and no Import row is read for ID 0
    ''' because ReadImportSettings applies settings only when ID is above 0.
    ''' </summary>
    Private Function GetImport() As Integer

        '-----------
        Dim intImportType As Integer = 0
        '-----------

        Dim CheckedButton = gbImport.Controls.OfType(Of RadioButton)().FirstOrDefault(Function(r) r.Checked).Name
        Select Case CheckedButton
            Case "rbStudent"
                intImportType = 21 'Students
            Case "rbEnrolment"
                intImportType = 22 'Enrolment
            Case "rbQOE"
                intImportType = 23 'QualsOnEntry
            Case "rbCourse"
                intImportType = 4 'Course
            Case "rbStaffUser"
                intImportType = 15
            Case "rbStudentUser"
                intImportType = 16
            Case "rbStaffTeachingGroup"
                intImportType = 25
            Case "rbDeltaStudentValues"
                intImportType = 27
            Case "rbDeltaEnrolmentInformation"
                intImportType = 28
            Case "rbDeltaStudentInterventions"
                intImportType = 29
            Case "rbDeltaStudentInformationFlags"
                intImportType = 30
            Case "rbStudentAttendanceByRegister"
                intImportType = 34
            Case "rbStudentAttendanceByCourse"
                intImportType = 35
            Case "rbStudentImage"
                intImportType = 36
        End Select

        GetImport = intImportType

    End Function

    ''' <summary>
    ''' Reacts to a data-source button change. Settings are re-read with SetDataSource False so the
    ''' saved source cannot override the user's choice or re-check buttons from inside this handler.
    ''' Then only the checked source's panel is shown and saving is allowed.
    ''' </summary>
    Private Sub rb_DataSourceCheckChanged(ByVal sender As Object, ByVal e As EventArgs)

        Try

            Dim radioButton As RadioButton = DirectCast(sender, RadioButton)

            If radioButton.Checked = True Then
                Dim intImportType As Integer
                intImportType = GetImport()
                ReadImportSettings(intImportType, False)
                gbCSV_Settings.Visible = rbCSV.Checked
                gb_SQLSettings.Visible = rbSQLServer.Checked
                gb_XLSSettings.Visible = rbXLS.Checked
                gb_FolderSettings.Visible = rbFolder.Checked
                btnSaveSettings.Enabled = True
                ' CSV, SQL Server and Folder are enabled first and then restricted below, so a restriction
                ' left by the previous import type or source does not stick.
                rbCSV.Enabled = True
                rbSQLServer.Enabled = True
                rbFolder.Enabled = True
                ' Student Image cannot use Folder or CSV, so after the reset above those two stay
                ' disabled for it.
                If rbStudentImage.Checked Then
                    rbFolder.Enabled = False
                    rbCSV.Enabled = False
                End If


                ' When XLS is the source, CSV is enabled again (even for Student Image) and SQL
                ' Server is disabled.
                If rbXLS.Checked Then
                    rbCSV.Enabled = True
                    rbSQLServer.Enabled = False
                End If

            End If

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' Saving needs both an import type and a data source checked. Without either, the button is
    ''' disabled.
    ''' </summary>
    Private Sub EnableDisableSaveSettingsBtn()
        If rbStudent.Checked = True Or
            rbEnrolment.Checked = True Or
            rbQOE.Checked = True Or
            rbCourse.Checked = True Or
            rbStaffUser.Checked = True Or
            rbStudentUser.Checked = True Or
            rbStaffTeachingGroup.Checked = True Or
            rbDeltaEnrolmentInformation.Checked = True Or
            rbDeltaStudentInformationFlags.Checked = True Or
            rbDeltaStudentInterventions.Checked = True Or
            rbDeltaStudentValues.Checked = True Or
            rbStudentAttendanceByRegister.Checked = True Or
            rbStudentAttendanceByCourse.Checked = True Or
            rbStudentImage.Checked Then
            If rbSQLServer.Checked = True Or
                rbCSV.Checked = True Or
                rbXLS.Checked = True Or
                rbFolder.Checked Then
                btnSaveSettings.Enabled = True
            Else
                btnSaveSettings.Enabled = False
            End If
        Else
            btnSaveSettings.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Windows authentication needs no user name or password, so those boxes and their labels are
    ''' disabled while it is ticked and enabled again when it is cleared.
    ''' </summary>
    Private Sub chkWinAuth_CheckedChanged(sender As Object, e As EventArgs) Handles chkWinAuth.CheckedChanged

        Try
            txtUserName.Enabled = If(chkWinAuth.Checked = True, False, True)
            txtPassword.Enabled = If(chkWinAuth.Checked = True, False, True)
            lblUserName.Enabled = If(chkWinAuth.Checked = True, False, True)
            lblPassword.Enabled = If(chkWinAuth.Checked = True, False, True)
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
            Exit Sub

        End Try


    End Sub
    ''' <summary>
    ''' Builds the connection string from the SQL Server panel. A server name with three or more
    ''' dots is treated as a dotted address and uses the Data Source form with the DBMSSOCN (TCP/IP)
    ''' network library. Any other name uses the Server= form. For example, a.b.c.d splits into 4
    ''' pieces, giving a count of 3 and the Data Source form. The timeout always comes from
    ''' SQLConnectionStringTimeout, so it is at least 10.
    ''' </summary>
    Private Function SQLConnectionString() As String

        Dim bolExit As Boolean = True
        Dim sqlConnect As String = ""
        '-----------------------------------------------------
        Dim strServer As String = txtServer.Text
        Dim strDatabase As String = txtDatabase.Text
        Dim bolWinAuthentication As Boolean = chkWinAuth.Checked
        Dim strUsername As String = txtUserName.Text
        Dim strPassword As String = txtPassword.Text
        Dim strTimeout As String = SQLConnectionStringTimeout().ToString


        Select Case bolWinAuthentication
            Case True
                ' bolExit is fixed at True, so within Case True this test always passes and the
                ' Windows authentication branch is always built.
                If bolWinAuthentication = bolExit Then
                    'Windows Authentication
                    If strServer.Split(CChar(".")).Length - 1 >= 3 Then
                        sqlConnect = "Data Source = " & QuoteConnValue(strServer) & ";Network Library=DBMSSOCN;" &
                                     "Initial Catalog = " & strDatabase &
                                     ";Trusted_Connection=True;Connect Timeout=" & strTimeout
                    Else
                        sqlConnect = "Server=" & QuoteConnValue(strServer) &
                                     ";Database=" & strDatabase &
                                     ";Trusted_Connection=True;Connect Timeout=" & strTimeout

                    End If

                End If

            Case Else
                If strServer.Split(CChar(".")).Length - 1 >= 3 Then
                    ' SQL authentication passes the user name and password through QuoteConnValue,
                    ' so semicolons or equals signs inside them stay part of the value.
                    sqlConnect = "Data Source = " & QuoteConnValue(strServer) & ";Network Library=DBMSSOCN;" &
                                 "Initial Catalog = " & strDatabase & ";User ID=" & QuoteConnValue(strUsername) & ";Password=" & QuoteConnValue(strPassword) &
                                 ";Connect Timeout=" & strTimeout
                Else
                    sqlConnect = "Server=" & QuoteConnValue(strServer) &
                                 ";Database=" & strDatabase &
                                 ";User Id=" & QuoteConnValue(strUsername) & ";Password=" & QuoteConnValue(strPassword) &
                                 ";Connect Timeout=" & strTimeout
                End If

        End Select

        SQLConnectionString = sqlConnect

    End Function

    ''' <summary>
    ''' Wraps a value in double quotes and doubles any quote inside it. For example, ab"c becomes
    ''' "ab""c", which the connection string parser reads back as ab"c.
    ''' </summary>
    Private Function QuoteConnValue(value As String) As String
        Return """" & value.Replace("""", """""") & """"
    End Function

    ''' <summary>
    ''' Returns the connection timeout in seconds. A blank, non-numeric or below-10 entry gives 10.
    ''' A valid entry is rounded by CInt, which uses banker's rounding, so 12.5 gives 12 and 13.5
    ''' gives 14.
    ''' </summary>
    Private Function SQLConnectionStringTimeout() As Integer
        If String.IsNullOrWhiteSpace(txttimeout.Text) Then
            SQLConnectionStringTimeout = 10
            Exit Function
        Else
            Dim strTimeout As String = txttimeout.Text
            If Not IsNumeric(txttimeout.Text) Then
                SQLConnectionStringTimeout = 10
                Exit Function
            End If
            If CDbl(strTimeout) < CDbl(10) Then
                SQLConnectionStringTimeout = 10
                Exit Function
            Else
                SQLConnectionStringTimeout = CInt(strTimeout)

            End If
        End If
    End Function

    ''' <summary>
    ''' Reads the Import row for ImportTypeID and copies its values into the panel of whichever
    ''' source is checked at call time. When SetDataSource is True, it then checks the source button
    ''' recorded in ImportSource. ID stays 0 if there is no row, the connection check fails or the
    ''' read errors, and in that case no control is changed.
    ''' </summary>
    Private Sub ReadImportSettings(ImportTypeID As Integer, SetDataSource As Boolean)

        Dim ImportName As String = ""
        Dim ImportSource As String = ""
        Dim CSVFilePath As String = ""
        Dim DatabaseName As String = ""
        Dim ServerName As String = ""
        ' WinAuth starts True, so Windows authentication is the default until a row is read.
        Dim WinAuth As Boolean = True
        Dim UserName As String = ""
        Dim Password As String = ""
        Dim DataSource As String = ""
        Dim XLSFilePath As String = ""
        Dim AcademicYearID As String = ""
        Dim FolderPath As String = ""
        Dim TimeOut As String = ""
        Dim ID As Integer = 0

        Const importID As String = "@ID"

        Dim connDB As New DBConnectionString
        Dim dbConnection As String = connDB.DatabaseConnectionString

        If connDB.ConnectionOK Then

            Try
                Using connection As New SqlConnection(dbConnection)
                    Using command As New SqlCommand("Select * FROM Import WHERE ID = @ID", connection)

                        command.Parameters.Add(importID, SqlDbType.Int)

                        command.Parameters(importID).Value = ImportTypeID

                        command.CommandType = CommandType.Text

                        connection.Open()

                        Dim reader As SqlDataReader = command.ExecuteReader()

                        While reader.Read()
                            ImportName = reader("ImportName").ToString
                            ImportSource = reader("ImportSource").ToString
                            CSVFilePath = reader("CSVFilePath").ToString
                            DatabaseName = reader("DatabaseName").ToString
                            ServerName = reader("ServerName").ToString
                            WinAuth = CBool(reader("WinAuth"))
                            UserName = reader("UserName").ToString()
                            Password = reader("Password").ToString()
                            TimeOut = reader("Timeout").ToString
                            DataSource = reader("DataSource").ToString
                            XLSFilePath = reader("XLSFilePath").ToString
                            AcademicYearID = reader("AcademicYearID").ToString
                            FolderPath = reader("FolderPath").ToString
                            ' ID is the last column read. If an earlier conversion fails, such as
                            ' CBool on a null WinAuth, the row's ID is never set and none of its
                            ' values are applied.
                            ID = CType(reader("ID"), Integer)


                        End While

                        connection.Close()

                    End Using

                End Using

            Catch ex As Exception
                ErrMsgbox.Show("The settings could Not be read from the database." & vbCrLf & ex.Message, ex.StackTrace)
            Finally
            End Try

        End If

        If ID > 0 Then
            ' Only the panel of the source checked at call time is filled. A source button checked
            ' further down does not get its fields filled within this call.
            If rbCSV.Checked Then
                txtFilePathplusFile.Text = If(String.IsNullOrWhiteSpace(CSVFilePath), "", CSVFilePath)
                ' The CSV academic-year combo is shown only for import IDs 7, 5 and 8, and hidden
                ' for every other ID.
                If ID = 7 Or ID = 5 Or ID = 8 Then
                    cboAcademicYearIDcsv.Visible = True
                    lblAcYrIDcsv.Visible = True
                    cboAcademicYearIDcsv.SelectedValue = If(String.IsNullOrWhiteSpace(AcademicYearID), "", AcademicYearID)
                Else
                    cboAcademicYearIDcsv.Visible = False
                    lblAcYrIDcsv.Visible = False
                End If
            End If
            If rbSQLServer.Checked Then
                txtServer.Text = If(String.IsNullOrWhiteSpace(ServerName), "", ServerName)
                txtDatabase.Text = If(String.IsNullOrWhiteSpace(DatabaseName), "", DatabaseName)
                chkWinAuth.Checked = WinAuth
                txtUserName.Text = If(String.IsNullOrWhiteSpace(UserName), "", UserName)
                If String.IsNullOrWhiteSpace(Password) Then
                    txtPassword.Text = ""
                Else
                    Try
                        ' The stored password is decrypted before display. If decryption fails,
                        ' the error is shown and the box is left empty, so the user must re-enter
                        ' the password.
                        txtPassword.Text = EncryptDecrypt.Decrypt(Password, "<PASSWORD_DECRYPTION_KEY>")
                    Catch ex As Exception
                        ErrMsgbox.Show("The password could Not be retrived And decrypted from the database." & vbCrLf & ex.Message, ex.StackTrace)
                        txtPassword.Text = ""
                    End Try
                End If
                ' A missing timeout is shown as 10, matching the minimum that
                ' SQLConnectionStringTimeout enforces.
                txttimeout.Text = If(String.IsNullOrWhiteSpace(TimeOut), "10", TimeOut)
                txtDataSource.Text = If(String.IsNullOrWhiteSpace(DataSource), "", DataSource)
            End If
            If rbXLS.Checked Then
                txtXLSFilePathplusFile.Text = If(String.IsNullOrWhiteSpace(XLSFilePath), "", XLSFilePath)
                cboAcademicYearID.SelectedValue = If(String.IsNullOrWhiteSpace(AcademicYearID), "", AcademicYearID)
            End If

            If rbFolder.Checked Then
                txtFolderLocation.Text = If(String.IsNullOrWhiteSpace(FolderPath), "", FolderPath)
            End If


            '-----------------------------------------
            If SetDataSource Then
                If Not String.IsNullOrWhiteSpace(ImportSource) Then
                    ' The source codes CSV, SQL, XLS and PTH select the CSV, SQL Server, XLS and
                    ' Folder buttons. An unknown code changes nothing.
                    Select Case ImportSource
                        Case "CSV"
                            rbCSV.Checked = True
                            EnableDisableSaveSettingsBtn()
                            Exit Sub
                        Case "SQL"
                            rbSQLServer.Checked = True
                            EnableDisableSaveSettingsBtn()
                            Exit Sub
                        Case "XLS"
                            rbXLS.Checked = True
                            EnableDisableSaveSettingsBtn()
                            Exit Sub
                        Case "PTH"
                            rbFolder.Checked = True
                            EnableDisableSaveSettingsBtn()
                    End Select
                Else
                    ' With no saved source, the CSV, SQL Server and Folder buttons are cleared.
                    ' The save button state is then left to the caller, which in
                    ' rb_ImportCheckChanged calls EnableDisableSaveSettingsBtn next.
                    rbCSV.Checked = False
                    rbSQLServer.Checked = False
                    rbFolder.Checked = False
                End If
            End If

        End If

    End Sub

    ''' <summary>
    ''' Validates the SQL Server panel and gathers every problem into one message. The timeout
    ''' checks use the same blank, non-numeric and below-10 rules as SQLConnectionStringTimeout.
    ''' Only when all fields pass does it try to open a connection, and it opens the
    ''' CombinedImportData_Details form only if the connection opens.
    ''' </summary>
    Private Sub btnChooseDataSource_Click(sender As Object, e As EventArgs) Handles btnChooseDataSource.Click

        Cursor.Current = Cursors.WaitCursor

        Dim strNullErr = ""
        If String.IsNullOrWhiteSpace(txtServer.Text) Then strNullErr = strNullErr & "Please complete the Server Name." & vbCrLf
        If String.IsNullOrWhiteSpace(txtDatabase.Text) Then strNullErr = strNullErr & "Please complete the Database Name." & vbCrLf
        If chkWinAuth.Checked = False Then
            If String.IsNullOrWhiteSpace(txtUserName.Text) Then strNullErr = strNullErr & "Please complete the UserName." & vbCrLf
            If String.IsNullOrWhiteSpace(txtPassword.Text) Then strNullErr = strNullErr & "Please complete the Password." & vbCrLf
        End If
        If String.IsNullOrWhiteSpace(txttimeout.Text) Then
            strNullErr = strNullErr & "Please complete the Timeout value In seconds (Default Is 10)." & vbCrLf
        ElseIf Not IsNumeric(txttimeout.Text) Then
            strNullErr = strNullErr & "Please enter a number For the Timeout value In seconds (Default Is 10)." & vbCrLf
        ElseIf CDbl(txttimeout.Text) < CDbl(10) Then
            strNullErr = strNullErr & "Please enter a numeric Timeout value Of 10 Or more (Default Is 10) seconds." & vbCrLf
        End If
        If Len(strNullErr) > 0 Then
            MsgBox(strNullErr, MsgBoxStyle.Information, "SQL Connection")
        Else

            'Open a connection to the SQL Database
            Dim dbConnect As New SqlConnection()

            ' A newly created SqlConnection is always Closed, so this branch always runs.
            If dbConnect.State = ConnectionState.Closed Then
                dbConnect.ConnectionString = SQLConnectionString()
                Try
                    dbConnect.Open()
                    ' The details form is opened only after Open succeeds. The test connection is
                    ' disposed in Finally right after, so it is not passed on to that form.
                    FormHandler.OpenForm(Me, "CombinedImportData_Details")
                Catch ex As Exception
                    ErrMsgbox.Show("There was a problem connecting To the SQL Server." & vbCrLf & ex.Message, ex.StackTrace)
                Finally
                    dbConnect.Dispose()
                    dbConnect = Nothing
                    Cursor.Current = Cursors.Default
                End Try
            End If
        End If

        ' The cursor is reset here as well, so the validation-failure path also restores the
        ' default cursor.
        Cursor.Current = Cursors.Default

    End Sub

    ''' <summary>
    ''' Reports whether a connection string can be opened. Any exception from Open, including a
    ''' malformed string, gives False. The connection is disposed either way, so nothing stays open
    ''' after the check.
    ''' </summary>
    Private Function IsConnectionOK(strConnection) As Boolean

        IsConnectionOK = False

        'Open a connection to the SQL Database
        Dim dbConnect As New SqlConnection()

        If dbConnect.State = ConnectionState.Closed Then
            dbConnect.ConnectionString = strConnection
            Try
                dbConnect.Open()
                IsConnectionOK = True
            Catch ex As Exception
                IsConnectionOK = False
            Finally
                dbConnect.Dispose()
            End Try
        End If

    End Function

End Class
End Namespace
