' Drives the home screen: on load it fills status labels for the signed-in user, the application
' and the database, one line per installed licence key, and the import service's last poll, then
' sets up help links and tooltips. LoadData checks the connection and the database first and only
' reaches PopulateLicence when those pass. PopulateLicence writes the two class-level flags that
' LoadData then uses to show or hide the web-cache and OP buttons. Maintenance buttons clear the
' website cache over HTTP, reindex the database, rerun the OGP table procedure for each visible
' academic year, or open other forms in tabs, and three one-shot timers hide each result label
' four seconds later.
Imports System.Data
Imports System.Data.SqlClient
Imports System.Net
Imports System.Web
Imports System.Drawing
Public Class Home

    ''' <summary>
    ''' Starts True and is set False by PopulateLicence when the WM key is missing or out of date.
    ''' LoadData copies it to btnClearWebCache.Visible only after PopulateLicence returns.
    ''' </summary>
    Private WebLicenceAvailable As Boolean = True
    ''' <summary>
    ''' Starts True and is set False by PopulateLicence when the OP key is missing or out of date.
    ''' LoadData then uses it to show or hide both OP buttons.
    ''' </summary>
    Private OPLicenceAvailable As Boolean = True

    ''' <summary>
    ''' GetPollStatus is a separate call, so it still runs when LoadData leaves early through one of
    ''' its Exit Sub paths.
    ''' </summary>
    Private Sub Home_Load(ByVal sender As Object,
                          ByVal e As System.EventArgs) Handles MyBase.Load

        LoadData()
        LoadBtnTooltips()
        GetPollStatus()
        'Add the links for each LinkLabel...
        Try
            ' Links.Add takes a start index, a length and the link data. For example, (7, 13)
            ' makes characters 7 through 19 of the label text clickable. The stored URL comes back
            ' as e.Link.LinkData in the label's LinkClicked handler, which passes it to
            ' Process.Start. If any Add throws, the empty catch ends the block, and the links
            ' added before it stay in place.
            lblLatestReleaseNotes.Links.Add(7, 13, "https://www.vendor.example/wp-content/uploads/2026/09/Release-Notes-v1_42_1.pdf")
            lblLatestUserGuide.Links.Add(7, 10, "https://www.vendor.example/wp-content/uploads/2026/04/OneGrade-User-Guide-v1.41.0-April-2026.pdf")
            lblLatestEMUserGuide.Links.Add(7, 26, "https://www.vendor.example/wp-content/uploads/2026/06/OneGrade-EM-User-Guide-v1.42-June-2026.pdf")
            lblLatestDeltaUserGuide.Links.Add(7, 16, "https://www.vendor.example/wp-content/uploads/2026/06/OneGrade-Delta-User-Guide-v1.42-June-2026.pdf")
            lblZalreRexcouk.Links.Add(0, 4, "https://www.vendor.example/")
            LinkLabelEmail.Links.Add(0, 30, "mailto:onegrade@vendor.example")
            lblQuickGuide9.Links.Add(0, 4, "https://www.vendor.example/wp-content/uploads/2022/03/QuickGuide9_The_OneGrade_Value_Added_Data_Flow.pdf")
            lblCombinedImportGuide.Links.Add(0, 4, "https://www.vendor.example/wp-content/uploads/2026/06/OneGrade-Combined-Import-And-Scheduler-Guide.pdf")
            lblStoringPasswords.Links.Add(0, 45, "https://www.vendor.example/wp-content/uploads/2026/01/Storing-Passwords-in-OneGrade.pdf")

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Builds two separate balloon tooltips that fade and stay up for 8000 ms (8 seconds) per
    ''' hover, each attached to one maintenance button.
    ''' </summary>
    Private Sub LoadBtnTooltips()
        Dim ttTextBtnReIndexDatabase As String = "After Data Import or Summarisation, ReIndex the database to ensure good performance."
        Dim ToolTip1 = New ToolTip With {.IsBalloon = True, .UseFading = True, .AutoPopDelay = 8000}
        ToolTip1.SetToolTip(btnReIndexDatabase, ttTextBtnReIndexDatabase)
        Dim ttTextWebCache As String = "After changing Permissions, Licence Keys, System Settings or Values, clear the Web Cache so changes are reflected."
        Dim ToolTip2 = New ToolTip With {.IsBalloon = True, .UseFading = True, .AutoPopDelay = 8000}
        ToolTip2.SetToolTip(btnClearWebCache, ttTextWebCache)
    End Sub

    ''' <summary>
    ''' Fills the labels in a fixed order: user, application version, connection status, database
    ''' name, database version, then licences. Each check that fails stops the later labels from
    ''' being refreshed, so those labels keep whatever text they had before. Any exception is shown
    ''' in the error box with its stack trace.
    ''' </summary>
    Private Sub LoadData()

        Try
            'Usernames
            Dim retUserNames As String = ""
            ' Single quotes in the user name are doubled so that the name stays inside the SQL
            ' string literal.
            retUserNames = GetSingleSQLStringValue("SELECT ISNULL(Forenames,'') + ' ' + ISNULL(Surname,'') FROM SystemUserAccount WHERE UserName = '" & Replace(SystemUserName, "'", "''") & "'")
            ' ISNULL turns missing name parts into empty strings. When both parts are NULL the
            ' query returns a single space, which trims to length 0, so no bracketed full name is
            ' added.
            If Len(Trim(retUserNames)) > 0 Then
                retUserNames = "  (" & retUserNames & ")"
            Else
                retUserNames = ""

            End If
            lblUserName.Text = "You are logged in as: " & SystemUserName & retUserNames

            'Application Version
            lblGUIVersion.Text = Application.ProductVersion.ToString

            ' The same DBConnectionString instance supplies both ConnectionOK and DatabaseName for
            ' the labels below.
            Dim dbc As DBConnectionString = New DBConnectionString
            If dbc.ConnectionOK Then
                lblDBConnection.Text = "OK"
            Else
                lblDBConnection.Text = "Cannot connect to database.  Please use System Maintenance | Database Configuration from the main menu."
            End If

            'Database Name
            If dbc.ConnectionOK Then
                ' A non-empty result from DatabaseCheck is shown in place of the database name. It
                ' then ends LoadData, so the version, licence and button visibility are not
                ' updated.
                Dim strDatabaseCheck As String = SystemChecks.DatabaseCheck()
                If Len(strDatabaseCheck) > 0 Then
                    lblDBName.Text = strDatabaseCheck
                    Exit Sub
                Else
                    lblDBName.Text = dbc.DatabaseName
                End If

                'Database Version
                Dim strDBVersion As String = SystemChecks.DBVersion()
                lblDBVersion.Text = strDBVersion

                'Licence Key
                Dim h As String = (SystemChecks.LicenceCheck)
                ' Any licence-check message ends LoadData, except the exact expired text. An
                ' expired key still goes on to PopulateLicence, so the per-product expiry details
                ' are listed.
                If Len(h) > 0 And h <> "The Licence Key has expired." Then
                    lblLicenceKey.Text = h
                    Exit Sub
                Else
                    ' The flags are read only after PopulateLicence, because that method is where
                    ' they can change from True to False.
                    PopulateLicence()
                    btnClearWebCache.Visible = WebLicenceAvailable
                    btnOpenOneGradePlus.Visible = OPLicenceAvailable
                    btnRepopulateOGPTables.Visible = OPLicenceAvailable
                End If

            Else
                'failed connection
                lblDBName.Text = "n/a"

            End If
        Catch ex As Exception
            ErrMsgbox.Show("There was a problem retriving the information" & vbCrLf & ex.Message, ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Handles the product codes VA, EM, WM, OP, DL and MB in that order. For each code it reads
    ''' the key and the organisation code from SystemLicenceKey. A product with an empty key is
    ''' skipped. Otherwise the key is verified and a block is appended to lblLicenceKey with the
    ''' organisation code and the expiry state. The key lengths read for earlier products decide
    ''' whether a separator line break is added before later blocks.
    ''' </summary>
    Private Sub PopulateLicence()
        ' The colour is reset here because the blocks below only ever switch it to red. One
        ' out-of-date product turns the whole label red.
        lblLicenceKey.ForeColor = Color.Black
        lblLicenceKey.Text = ""

        Dim retVALicenceKey As String = "", retVAOrganisationCode As String = ""
        retVALicenceKey = GetSingleSQLStringValue("SELECT LicenceKey FROM SystemLicenceKey WHERE ProductCode = 'VA'")
        retVAOrganisationCode = GetSingleSQLStringValue("SELECT OrganisationCode FROM SystemLicenceKey WHERE ProductCode = 'VA'")
        Dim retVAProductCode As String = "VA"

        ' The length of this VA key is reused by every later block to decide whether a separator
        ' is needed.
        If Len(retVALicenceKey) > 0 Then
            Dim vkey As New LicenceKey
            vkey.LicenceKeyCode = retVALicenceKey
            vkey.OrganisationCode = retVAOrganisationCode
            vkey.Product = retVAProductCode
            ' ExpiryDate and Expiry are read only after VerifyLicenceKey has run on the populated
            ' key.
            vkey.VerifyLicenceKey()
            Dim expDate As Date = vkey.ExpiryDate
            Dim today As Date = Date.Now
            ' TimeSpan.Days truncates toward zero. If the expiry is midnight today and the time is
            ' now 14:00, the span is about -0.58 days, which gives Days = 0, so the key is flagged
            ' only once a full 24 hours have passed.
            Dim days As Integer = expDate.Subtract(today).Days
            ' The date is formatted day first, for example 05/03/2027, no matter what the current
            ' culture is.
            Dim VAlicenceState As String = "Expiry Date: " & expDate.ToString("dd/MM/yyyy") & vbCrLf

            If days < 0 Then
                VAlicenceState = VAlicenceState & "The VA Licence Key is out of date." & vbCrLf & "The Import facility is now disabled." & vbCrLf & "Please contact Northwind Learning to renew."
                lblLicenceKey.ForeColor = Color.Red

            End If
            ' When Expiry matches this fixed code, the whole state text is replaced, including any
            ' out-of-date lines. However, a red colour set just above is kept.
            If vkey.Expiry = "1299" Then VAlicenceState = "(No Expiry)"

            ' VA assigns the text with = rather than appending, so it always starts the label
            ' content.
            lblLicenceKey.Text = "VA Registered to: " & retVAOrganisationCode & ".  " & vbCrLf & VAlicenceState

        End If

        'EM
        Dim retEMLicenceKey As String = "", retEMOrganisationCode As String = ""
        retEMLicenceKey = GetSingleSQLStringValue("SELECT LicenceKey FROM SystemLicenceKey WHERE ProductCode = 'EM'")
        retEMOrganisationCode = GetSingleSQLStringValue("SELECT OrganisationCode FROM SystemLicenceKey WHERE ProductCode = 'EM'")
        Dim retEMProductCode As String = "EM"
        If Len(retEMLicenceKey) > 0 Then
            Dim emkey As New LicenceKey
            emkey.LicenceKeyCode = retEMLicenceKey
            emkey.OrganisationCode = retEMOrganisationCode
            emkey.Product = retEMProductCode
            emkey.VerifyLicenceKey()
            Dim expDate As Date = emkey.ExpiryDate
            Dim today As Date = Date.Now
            Dim days As Integer = expDate.Subtract(today).Days
            Dim EMlicenceState As String = "Expiry Date: " & expDate.ToString("dd/MM/yyyy") & vbCrLf

            If days < 0 Then
                EMlicenceState = EMlicenceState & "The EM Licence Key is out of date." & vbCrLf & "The Import facility is now disabled." & vbCrLf & "Please contact Northwind Learning to renew."
                lblLicenceKey.ForeColor = Color.Red
            End If
            If emkey.Expiry = "1299" Then EMlicenceState = "(No Expiry)"

            ' Puts a line break before the EM block only when a VA block was written above it.
            If Len(retVALicenceKey) > 0 Then
                lblLicenceKey.Text &= vbCrLf
            End If
            lblLicenceKey.Text &= "EM Registered to: " & retEMOrganisationCode & ".  " & vbCrLf & EMlicenceState
        End If

        'WM
        Dim retWMLicenceKey As String = "", retWMOrganisationCode As String = ""
        retWMLicenceKey = GetSingleSQLStringValue("SELECT LicenceKey FROM SystemLicenceKey WHERE ProductCode = 'WM'")
        retWMOrganisationCode = GetSingleSQLStringValue("SELECT OrganisationCode FROM SystemLicenceKey WHERE ProductCode = 'WM'")
        Dim retWMProductCode As String = "WM"
        If Len(retWMLicenceKey) > 0 Then
            Dim wmkey As New LicenceKey
            wmkey.LicenceKeyCode = retWMLicenceKey
            wmkey.OrganisationCode = retWMOrganisationCode
            wmkey.Product = retWMProductCode
            wmkey.VerifyLicenceKey()
            Dim expDate As Date = wmkey.ExpiryDate
            Dim today As Date = Date.Now
            Dim days As Integer = expDate.Subtract(today).Days
            Dim WMlicenceState As String = "Expiry Date: " & expDate.ToString("dd/MM/yyyy") & vbCrLf

            If days < 0 Then
                WMlicenceState = WMlicenceState & "The WM Licence Key is out of date." & vbCrLf & "Please contact Northwind Learning to renew."
                lblLicenceKey.ForeColor = Color.Red
                ' An out-of-date WM key hides the clear-cache button. VA, EM, DL and MB only
                ' change the text and the colour.
                WebLicenceAvailable = False
            End If
            If wmkey.Expiry = "1299" Then WMlicenceState = "(No Expiry)"

            If Len(retVALicenceKey) > 0 Or Len(retEMLicenceKey) > 0 Then
                lblLicenceKey.Text &= vbCrLf
            End If
            lblLicenceKey.Text &= "WM Registered to: " & retWMOrganisationCode & ".  " & vbCrLf & WMlicenceState
        Else
            ' With no WM key at all, the cache button is hidden as well.
            WebLicenceAvailable = False
        End If

        'OP
        Dim retOPLicenceKey As String = "", retOPOrganisationCode As String = ""
        retOPLicenceKey = GetSingleSQLStringValue("SELECT LicenceKey FROM SystemLicenceKey WHERE ProductCode = 'OP'")
        retOPOrganisationCode = GetSingleSQLStringValue("SELECT OrganisationCode FROM SystemLicenceKey WHERE ProductCode = 'OP'")
        Dim retOPProductCode As String = "OP"

        If Len(retOPLicenceKey) > 0 Then
            Dim opkey As New LicenceKey
            opkey.LicenceKeyCode = retOPLicenceKey
            opkey.OrganisationCode = retOPOrganisationCode
            opkey.Product = retOPProductCode
            opkey.VerifyLicenceKey()
            Dim expDate As Date = opkey.ExpiryDate
            Dim today As Date = Date.Now
            Dim days As Integer = expDate.Subtract(today).Days
            Dim OPlicenceState As String = "Expiry Date: " & expDate.ToString("dd/MM/yyyy") & vbCrLf

            If days < 0 Then
                OPlicenceState = OPlicenceState & "The OP Licence Key is out of date." & vbCrLf & "The Import facility is now disabled." & vbCrLf & "Please contact Northwind Learning to renew."
                lblLicenceKey.ForeColor = Color.Red
                ' An out-of-date OP key hides both OP buttons once LoadData applies the flag.
                OPLicenceAvailable = False

            End If
            If opkey.Expiry = "1299" Then OPlicenceState = "(No Expiry)"

            If Len(retVALicenceKey) > 0 Or Len(retEMLicenceKey) > 0 Then
                lblLicenceKey.Text &= vbCrLf
            End If
            lblLicenceKey.Text &= "OP Registered to: " & retOPOrganisationCode & ".  " & vbCrLf & OPlicenceState

        Else
            ' With no OP key, the OP buttons are hidden too.
            OPLicenceAvailable = False
        End If

        'DL
        Dim retDLLicenceKey As String = "", retDLOrganisationCode As String = ""
        retDLLicenceKey = GetSingleSQLStringValue("SELECT LicenceKey FROM SystemLicenceKey WHERE ProductCode = 'DL'")
        retDLOrganisationCode = GetSingleSQLStringValue("SELECT OrganisationCode FROM SystemLicenceKey WHERE ProductCode = 'DL'")
        Dim retDLProductCode As String = "DL"
        If Len(retDLLicenceKey) > 0 Then
            Dim dlkey As New LicenceKey
            dlkey.LicenceKeyCode = retDLLicenceKey
            dlkey.OrganisationCode = retDLOrganisationCode
            dlkey.Product = retDLProductCode
            dlkey.VerifyLicenceKey()
            Dim expDate As Date = dlkey.ExpiryDate
            Dim today As Date = Date.Now
            Dim days As Integer = expDate.Subtract(today).Days
            Dim DLlicenceState As String = "Expiry Date: " & expDate.ToString("dd/MM/yyyy") & vbCrLf

            If days < 0 Then
                DLlicenceState = DLlicenceState & "The DL Licence Key is out of date." & vbCrLf & "The Import facility is now disabled." & vbCrLf & "Please contact Northwind Learning to renew."
                lblLicenceKey.ForeColor = Color.Red
            End If
            If dlkey.Expiry = "1299" Then DLlicenceState = "(No Expiry)"

            If Len(retVALicenceKey) > 0 Or Len(retEMLicenceKey) > 0 Or Len(retOPLicenceKey) > 0 Then
                lblLicenceKey.Text &= vbCrLf
            End If
            lblLicenceKey.Text &= "DL Registered to: " & retDLOrganisationCode & ".  " & vbCrLf & DLlicenceState
        End If

        'MB
        Dim retMBLicenceKey As String = "", retMBOrganisationCode As String = ""
        retMBLicenceKey = GetSingleSQLStringValue("SELECT LicenceKey FROM SystemLicenceKey WHERE ProductCode = 'MB'")
        retMBOrganisationCode = GetSingleSQLStringValue("SELECT OrganisationCode FROM SystemLicenceKey WHERE ProductCode = 'MB'")
        Dim retMBProductCode As String = "MB"
        If Len(retMBLicenceKey) > 0 Then
            Dim mbkey As New LicenceKey
            mbkey.LicenceKeyCode = retMBLicenceKey
            mbkey.OrganisationCode = retMBOrganisationCode
            mbkey.Product = retMBProductCode
            mbkey.VerifyLicenceKey()
            Dim expDate As Date = mbkey.ExpiryDate
            Dim today As Date = Date.Now
            Dim days As Integer = expDate.Subtract(today).Days
            Dim MBlicenceState As String = "Expiry Date: " & expDate.ToString("dd/MM/yyyy") & vbCrLf

            If days < 0 Then
                MBlicenceState = MBlicenceState & "The MB Licence Key is out of date." & vbCrLf & "Please contact Northwind Learning to renew."
                lblLicenceKey.ForeColor = Color.Red

            End If
            If mbkey.Expiry = "1299" Then MBlicenceState = "(No Expiry)"

            If Len(retVALicenceKey) > 0 Or Len(retEMLicenceKey) > 0 Or Len(retOPLicenceKey) > 0 Or Len(retMBLicenceKey) > 0 Then
                lblLicenceKey.Text &= vbCrLf
            End If
            lblLicenceKey.Text &= "MB Registered to: " & retMBOrganisationCode & ".  " & vbCrLf & MBlicenceState

        End If

    End Sub

    ''' <summary>
    ''' Every link handler opens the LinkData of the clicked link through Process.Start, so one
    ''' label could hold several links, each with its own target.
    ''' </summary>
    Private Sub lblLatestReleaseNotes_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lblLatestReleaseNotes.LinkClicked
        System.Diagnostics.Process.Start(e.Link.LinkData.ToString())
    End Sub
    Private Sub lblLatestUserGuide_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lblLatestUserGuide.LinkClicked
        System.Diagnostics.Process.Start(e.Link.LinkData.ToString())
    End Sub
    Private Sub lblLatestEMUserGuide_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lblLatestEMUserGuide.LinkClicked
        System.Diagnostics.Process.Start(e.Link.LinkData.ToString())
    End Sub
    Private Sub lblLatestDeltaUserGuide_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lblLatestDeltaUserGuide.LinkClicked
        System.Diagnostics.Process.Start(e.Link.LinkData.ToString())
    End Sub
    Private Sub lblZalreRexcouk_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lblZalreRexcouk.LinkClicked
        System.Diagnostics.Process.Start(e.Link.LinkData.ToString())
    End Sub
    Private Sub LinkLabelEmail_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabelEmail.LinkClicked
        System.Diagnostics.Process.Start(e.Link.LinkData.ToString())
    End Sub
    Private Sub lblQuickGuide9_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lblQuickGuide9.LinkClicked
        System.Diagnostics.Process.Start(e.Link.LinkData.ToString())
    End Sub
    Private Sub lblCombinedImportGuide_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)
        System.Diagnostics.Process.Start(e.Link.LinkData.ToString())
    End Sub

    Private Sub lblStoringPasswords_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lblStoringPasswords.LinkClicked
        System.Diagnostics.Process.Start(e.Link.LinkData.ToString())
    End Sub

    Private Sub lblCombinedImportGuide_LinkClicked_1(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lblCombinedImportGuide.LinkClicked
        System.Diagnostics.Process.Start(e.Link.LinkData.ToString())
    End Sub




    Private Sub btnDatabaseConfiguration_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDatabaseConfiguration.Click
        Dim frm As New Form
        frm = DatabaseConnectionSettings
        ' The form's default instance is handed to Main.OpenFormInTab together with the tab
        ' caption.
        Main.OpenFormInTab(frm, "Database Connection Settings")
        frm = Nothing
    End Sub

    Private Sub btnLicenceKey_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLicenceKey.Click
        Dim frm As New Form
        frm = SystemLicenceKey
        Main.OpenFormInTab(frm, "Licence Key")
        frm = Nothing
    End Sub

    ''' <summary>
    ''' Calls the website's cache-clearing endpoint, shows the first 50 characters of the HTTP
    ''' status description, and starts TimerDisplay to hide that message after 4 seconds.
    ''' </summary>
    Private Sub btnClearWebCache_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClearWebCache.Click
        Try
            Cursor.Current = Cursors.WaitCursor
            lblWebCacheInfo.Text = "Please Wait..."
            ' Update repaints the label at once, because the blocking web call that follows stops
            ' the UI thread from painting.
            lblWebCacheInfo.Update()
            lblWebCacheInfo.Visible = True
            ' LEN of an empty or NULL setting is not above 0, so in both cases the CASE falls back
            ' to DefaultValue.
            Dim weburl As String = GetSingleSQLStringValue("SELECT CASE WHEN LEN(SystemSettingValue) > 0 THEN SystemSettingValue ELSE DefaultValue END FROM SystemSettingValue WHERE SystemSettingName = 'Website Root URL'")
            ' The current time, as text, is encrypted and then URL-encoded, so the result can
            ' travel safely as the sid query value.
            Dim sid As String = HttpUtility.UrlEncode(EncryptDecrypt.Encrypt(DateTime.Now.ToString))
            weburl &= "/Anonymous/ClearCache?sid=" & sid
            Dim req As WebRequest = WebRequest.Create(weburl)
            ' Timeout is in milliseconds, so the request waits at most 10 seconds.
            req.Timeout = 10000
            ' The request authenticates as the Windows user running the application.
            req.Credentials = CredentialCache.DefaultCredentials
            ' GetResponse throws for a timeout or an error status, which sends control to the
            ' catch block and its IIS hint.
            Dim rsp As HttpWebResponse = req.GetResponse
            TimerDisplay.Interval = 4000
            ' Mid is 1-based, so this keeps characters 1 to 50 of the status text.
            lblWebCacheInfo.Text = Mid(rsp.StatusDescription.ToString, 1, 50)
            TimerDisplay.Enabled = True
        Catch ex As Exception
            lblWebCacheInfo.Text = ""
            ' The cursor is reset before the error box opens, so the box does not appear with a
            ' wait cursor. Finally resets it again in both the success and the failure path.
            Cursor.Current = Cursors.Default
            ErrMsgbox.Show("There was a problem retriving the information." & vbCrLf & "Ensure the website URL is correct (System Values screen) and restart the Application Pool in IIS." & vbCrLf & ex.Message, ex.StackTrace)
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' This is a Windows Forms timer, so Tick runs on the UI thread. Turning it off inside Tick
    ''' makes it fire only once per action.
    ''' </summary>
    Friend WithEvents TimerDisplay As New Timer
    Private Sub TimerDisplay_Tick(sender As Object, e As EventArgs) Handles TimerDisplay.Tick
        TimerDisplay.Enabled = False
        lblWebCacheInfo.Visible = False
    End Sub

    Private Sub btnOpenOneGradePlus_Click(sender As Object, e As EventArgs) Handles btnOpenOneGradePlus.Click
        ' COALESCE falls back only on NULL, so an empty stored value is passed to Process.Start
        ' unchanged, which fails and is shown in the error box.
        Dim OPCURL As String = GetSingleSQLStringValue("SELECT COALESCE(SystemSettingValue,DefaultValue) FROM SystemSettingValue WHERE SystemSettingName = 'OneGradePlus Root URL'")
        Try
            Process.Start(OPCURL)
        Catch ex As Exception
            ErrMsgbox.Show("There was a problem opening OneGrade Plus." & vbCrLf & "Ensure the OneGradePlus Root URL is correct (System Values screen)." & vbCrLf & ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Refresh action. The colour is reset here as well, because LoadData can leave before
    ''' PopulateLicence runs its own reset.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        lblLicenceKey.ForeColor = Color.Black
        LoadData()
        GetPollStatus()
    End Sub

    Private Sub ReIndexDatabase_Click(sender As Object, e As EventArgs) Handles btnReIndexDatabase.Click
        Try
            Cursor.Current = Cursors.WaitCursor
            lblDBReindex.Text = "Please Wait..."
            lblDBReindex.Update()
            lblDBReindex.Visible = True
            ' ReIndexDatabase returns the message that is shown. TimerDisplay2 hides it after 4
            ' seconds. When an exception occurs, the timer is not started and the cursor is still
            ' restored.
            Dim msg As String = ReIndexDatabase()
            TimerDisplay2.Interval = 4000
            lblDBReindex.Text = msg
            TimerDisplay2.Enabled = True
        Catch ex As Exception
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    Friend WithEvents TimerDisplay2 As New Timer
    Private Sub TimerDisplay2_Tick(sender As Object, e As EventArgs) Handles TimerDisplay2.Tick
        TimerDisplay2.Enabled = False
        lblDBReindex.Visible = False
    End Sub

    Private Sub btnGlossary_Click(sender As Object, e As EventArgs) Handles btnGlossary.Click
        FormHandler.OpenForm(Me, "Home_Details")
    End Sub

    Private Sub btnStatistics_Click(sender As Object, e As EventArgs) Handles btnStatistics.Click
        Dim frm As New Form
        frm = Statistics
        Main.OpenFormInTab(frm, "Statistics")
        frm = Nothing
    End Sub


    ''' <summary>
    ''' Runs sp_WebPlus_DeleteEmptyGroups for one academic year. The connection is opened outside
    ''' the Try, so a failure to connect goes to the caller, while command failures show the error
    ''' box. Using closes the connection either way.
    ''' </summary>
    Private Sub DeleteEmpty_OGP_Group(strAcYrID)
        Dim dbc As New DBConnectionString
        Dim cst As String = dbc.DatabaseConnectionString
        Using cn As New SqlConnection(cst)
            cn.Open()
            Try
                Cursor.Current = Cursors.WaitCursor
                Using cm As New SqlCommand("EXEC sp_WebPlus_DeleteEmptyGroups @AcYrID", cn)
                    ' The parameter is untyped, so CStr sends it to SQL as a string.
                    cm.Parameters.AddWithValue("@AcYrID", CStr(strAcYrID))
                    ' The command timeout comes from the same DBConnectionString object that
                    ' supplied the connection string.
                    cm.CommandTimeout = dbc.Timeout
                    cm.CommandType = CommandType.Text
                    cm.ExecuteNonQuery()
                End Using
            Catch ex As Exception
                ErrMsgbox.Show("There was a problem clearing OGP_Group data " & strAcYrID & vbCrLf & ex.Message, ex.StackTrace)
            Finally
                Cursor.Current = Cursors.Default
            End Try
        End Using
    End Sub


    ''' <summary>
    ''' Same pattern as DeleteEmpty_OGP_Group, but it runs
    ''' sp_WebPlus_Populate_OGP_Tables_After_Import for the given academic year ID.
    ''' </summary>
    Private Sub PopulateOGPTables(strAcYrID)
        Dim dbc As New DBConnectionString
        Dim cst As String = dbc.DatabaseConnectionString
        Using cn As New SqlConnection(cst)
            cn.Open()
            Try
                Cursor.Current = Cursors.WaitCursor
                Using cm As New SqlCommand("EXEC sp_WebPlus_Populate_OGP_Tables_After_Import @AcYrID", cn)
                    cm.Parameters.AddWithValue("@AcYrID", CStr(strAcYrID))
                    cm.CommandTimeout = dbc.Timeout
                    cm.CommandType = CommandType.Text
                    cm.ExecuteNonQuery()
                End Using
            Catch ex As Exception
                ErrMsgbox.Show("There was a problem Populating the OGP Tables " & strAcYrID & vbCrLf & ex.Message, ex.StackTrace)
            Finally
                Cursor.Current = Cursors.Default
            End Try
        End Using
    End Sub

    Private Sub btnRepopulateOGPTables_Click(sender As Object, e As EventArgs) Handles btnRepopulateOGPTables.Click
        ' Nothing happens unless the user picks OK in the confirmation box.
        If MsgBox("This will update the OGP_xx tables used by the " & vbCrLf & "OneGradePlus Web App.  This should not normally be " & vbCrLf & "necessary because this task is completed after an " & vbCrLf & "Enrolment or Student Import.", MsgBoxStyle.Question + MsgBoxStyle.OkCancel, "OneGrade") = MsgBoxResult.Ok Then

            lblRepopulateOGPtables.Visible = True
            lblRepopulateOGPtables.Text = "Please wait..."

            ' Selects each academic year that has at least one Student row and whose
            ' AcademicYear.Visible is 1. DISTINCT keeps it to one procedure run per year.
            Dim dt As DataTable = GetSQLDataTable("SELECT DISTINCT Student.AcademicYearID FROM Student INNER JOIN AcademicYear ON AcademicYear.AcademicYearID = Student.AcademicYearID WHERE AcademicYear.Visible = 1")
            For Each row In dt.Rows
                ' PopulateOGPTables catches its own command errors, so a failing year shows an
                ' error box and the loop goes on to the next year.
                PopulateOGPTables(row.itemarray(0).ToString)

            Next

            TimerDisplay3.Interval = 4000
            ' OK is shown once the loop finishes, whether or not any year reported an error.
            lblRepopulateOGPtables.Text = "OK"
            TimerDisplay3.Enabled = True


        End If
    End Sub

    Friend WithEvents TimerDisplay3 As New Timer
    Private Sub TimerDisplay3_Tick(sender As Object, e As EventArgs) Handles TimerDisplay3.Tick
        TimerDisplay3.Enabled = False
        lblRepopulateOGPtables.Visible = False
    End Sub

    ''' <summary>
    ''' Shows when the import service last responded, based on its JobPoll row.
    ''' </summary>
    Private Sub GetPollStatus()
        Try
            Dim returnString As String = ""
            Dim pollDetail As String = GetSingleSQLStringValue("SELECT PollDetails FROM JobPoll WHERE Name = 'OneGradeImportService'")
            ' An empty lookup result is reported as no service and shown in black.
            If pollDetail = "" Then
                lblServiceRunning.Text = "No Service Found"
                lblServiceRunning.ForeColor = Color.Black
            Else
                ' Takes the 19 characters that start at index 18 of PollDetails, so the text must
                ' be at least 37 characters long. Those characters are parsed with CDate under the
                ' current culture and then formatted again for display.
                Dim strLatest As String = CDate(pollDetail.ToString().Substring(18, 19)).ToString
                returnString = "Latest Response: " & strLatest
                lblServiceRunning.Text = returnString
                lblServiceRunning.ForeColor = Color.DarkGreen
            End If
        Catch ex As Exception
            ' Any failure, such as text that is too short or not a date, blanks the label and sets
            ' it to dark red.
            lblServiceRunning.Text = ""
            lblServiceRunning.ForeColor = Color.DarkRed

        End Try
    End Sub

End Class
