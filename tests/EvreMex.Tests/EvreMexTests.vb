Imports System.IO.Compression
Imports EvreMex

Public Class EvreMexTests
    Implements IDisposable
    ''' <summary>
    ''' The machine-wide connection file. The tests below delete and rewrite it, so each test
    ''' instance keeps its bytes and puts them back afterwards.
    ''' </summary>
    Shared ReadOnly XmlPath As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\ZalreRex\OneGrade\DataBaseConnection.xml"
    ' The machine's own connection file, as it was before each test; put back (or removed) after it.
    ReadOnly savedSettings As Byte() = If(File.Exists(XmlPath), File.ReadAllBytes(XmlPath), Nothing)

    ''' <summary>
    ''' xUnit disposes the class after each test. If no file existed before the test, any file the
    ''' test created is removed, so the machine ends as it started.
    ''' </summary>
    Sub Dispose() Implements IDisposable.Dispose
        If savedSettings IsNot Nothing Then
            File.WriteAllBytes(XmlPath, savedSettings)
        ElseIf File.Exists(XmlPath) Then
            File.Delete(XmlPath)
        End If
    End Sub

    ''' <summary>
    ''' Whitespace-only text counts as blank. An accepted path gives an empty string rather than a
    ''' message.
    ''' </summary>
    <Theory>
    <InlineData("", "Please enter a valid folder location.")>
    <InlineData("   ", "Please enter a valid folder location.")>
    <InlineData("C:\ZalreRex\OneGrade", "")>
    Public Sub ValidateFolderPath_RefusesBlankPaths(folder As String, expected As String)
        Assert.Equal(expected, ValidateStep.ValidateFolderPath(folder))
    End Sub

    <Theory>
    <InlineData(DialogResult.Yes, True, "")>
    <InlineData(DialogResult.No, False, "If the Folder is not created, you cannot continue the installation.")>
    Public Sub CreateFolderIfNotExists_AsksBeforeCreating(reply As DialogResult, created As Boolean, expected As String)
        ' A new GUID name under the temp folder gives a path that does not exist yet, so the
        ' creation prompt must appear.
        Dim folder = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())
        Dim result = "unset"
        ' Answer's result must equal exactly this one prompt text, answered with reply. Because
        ' result starts as "unset", the next assert fails if the call never ran.
        Assert.Equal({"The folder does not yet exist.  Create?"}, Answer(Sub() result = ValidateStep.CreateFolderIfNotExists(folder), reply))
        Assert.Equal(expected, result)
        Assert.Equal(created, Directory.Exists(folder))
    End Sub

    ''' <summary>
    ''' Each row leaves exactly one field wrong, so only its message is expected. For example, "9"
    ''' is numeric but below the minimum of 10, while "ten" is not a number at all.
    ''' </summary>
    <Theory>
    <InlineData("One Grade", "localhost", "10", "The Database Name must not contain blank spaces.")>
    <InlineData("", "localhost", "10", "Please complete the Database Name.")>
    <InlineData("OneGrade", "", "10", "Please complete the Server Name.")>
    <InlineData("OneGrade", "localhost", "9", "Please enter a numeric Timeout value of 10 or more (default is 10) seconds.")>
    <InlineData("OneGrade", "localhost", "ten", "Please enter a number for the Timeout value in seconds (default is 10).")>
    Public Sub TestConnection_FieldChecksStopBeforeConnecting(database As String, server As String, timeout As String, expected As String)
        ' Messages are trimmed before comparing, so surrounding whitespace in the shown text does
        ' not matter.
        Assert.Equal({expected}, TestConnection(database, server, timeout).Select(Function(s) s.Trim()))
    End Sub

    <Theory>
    <InlineData("")>
    <InlineData("pa;ss=""1")>
    Public Sub TestConnection_WithoutServer_ReportsItInItsOwnWords(password As String)
        Dim shown = TestConnection("OneGrade", "localhost", "10", password)
        Assert.StartsWith("There was a problem connecting To the SQL Server.", shown.Single())
    End Sub

    ''' <summary>
    ''' The page is hosted in a shown Form, and its controls are reached by name through Find. An
    ''' empty password ticks chkWinAuth, so the "sa" user name only matters when a password is
    ''' given.
    ''' </summary>
    Private Function TestConnection(database As String, server As String, timeout As String, Optional password As String = "") As List(Of String)
        Using host As New Form, page As New Step3_Database
            host.Controls.Add(page)
            host.Show()
            Find(page, "txtDatabase").Text = database
            Find(page, "txtServer").Text = server
            Find(page, "txttimeout").Text = timeout
            Find(page, "chkWinAuth").Checked = password = ""
            Find(page, "txtUserName").Text = "sa"
            Find(page, "txtPassword").Text = password
            Return Answer(AddressOf CType(Find(page, "btnTestConnection"), Button).PerformClick)
        End Using
    End Function

    <Fact>
    Public Sub ClientInstall_StopsWhenTheProgramFilesCannotBeCopied()
        ' GlobalVariables are shared by every test, so the flags are set here rather than left
        ' from an earlier test. The folder path is new and is not created before InstallGUI runs.
        GlobalVariables.StopInstall = False
        GlobalVariables.GUIFolder = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())
        Using page As New Step5_Finish
            Assert.StartsWith("There was a problem copying the Application files", Answer(AddressOf page.InstallGUI).Single())
        End Using
    End Sub

    <Fact>
    Public Sub ClientInstall_GoesFromStartToFinish_AndLeavesTheConnectionFileWhere007ReadsIt()
        Dim baseDir = AppDomain.CurrentDomain.BaseDirectory
        Dim payload = Path.Combine(baseDir, "SamplePayload")
        ' ZipFile.Open in Create mode fails if the file already exists, so any zip left from an
        ' earlier run is deleted first.
        File.Delete(Path.Combine(baseDir, "OneGrade_1_0_0_0.zip"))
        Using zip = ZipFile.Open(Path.Combine(baseDir, "OneGrade_1_0_0_0.zip"), ZipArchiveMode.Create)
            For Each entry In Directory.GetFileSystemEntries(payload, "*", SearchOption.AllDirectories)
                ' This strips the payload folder and its separator and uses "/" as zip paths do.
                ' For example, payload\bin\OneGrade.exe becomes "bin/OneGrade.exe", and a folder
                ' gets a trailing "/" entry.
                Dim name = entry.Substring(payload.Length + 1).Replace(Path.DirectorySeparatorChar, "/"c)
                If Directory.Exists(entry) Then zip.CreateEntry(name & "/") Else zip.CreateEntryFromFile(entry, name)
            Next
        End Using
        ' 007 (DBConnectionString) reads this file; the installer copies it only when it is absent.
        File.Delete(xmlPath)
        ' Unlike the failure test, this target folder exists before the wizard runs.
        Dim guiFolder = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())).FullName
        GlobalVariables.DoDatabase = False
        GlobalVariables.StopInstall = False

        ' The clicks go welcome, Install, Client and folder, then the summary label is checked.
        ' The final Next goes through Answer so that any message boxes it raises are handled.
        Dim wizard = DefaultForm(Of Main)()
        wizard.Show()
        Dim nextButton As Button = Find(wizard, "btnNext")
        nextButton.PerformClick()
        Find(wizard, "rbInstall").Checked = True
        nextButton.PerformClick()
        Find(wizard, "chkClient").Checked = True
        nextButton.PerformClick()
        Find(wizard, "txtGUIFolderLocation").Text = guiFolder
        nextButton.PerformClick()
        Assert.Equal("The Client Application shall be installed on this PC in " & guiFolder & ".", Find(wizard, "lblGUI").Text)
        Answer(AddressOf nextButton.PerformClick)

        ' After finishing, the wizard should show the last page with a Close button. OneGrade.exe
        ' should be in the target folder, and the extraction folder beside the zip should be gone.
        Assert.True(Find(wizard, "Step5_Finish1").Visible)
        Assert.Equal("Close", nextButton.Text)
        Assert.True(File.Exists(Path.Combine(guiFolder, "OneGrade.exe")))
        Assert.False(Directory.Exists(Path.Combine(baseDir, "OneGrade_1_0_0_0")))
        ' The fresh connection file should name localhost and OneGrade, with an empty user name, a
        ' timeout of 10 and a trusted connection.
        Dim doc = XDocument.Load(xmlPath)
        Dim first = Function(name As String) doc.Descendants(name).First().Value
        Assert.Equal({"localhost", "OneGrade", "", "10"}, {first("servername"), first("databasename"), first("username"), first("timeout")})
        Assert.True(CBool(first("trustedconnection")))
    End Sub
End Class
