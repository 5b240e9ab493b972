Imports OneGradeUpgrader

Public Class Step3DatabaseTests
    ''' <summary>
    ''' Every failing test below ends with this second message after its first.
    ''' </summary>
    Private Const NoConnection As String = "There was a problem connecting to the database"

    <Theory>
    <InlineData("OneGrade", "localhost", "9", True, "Please enter a numeric Timeout value of 10 or more (default is 10) seconds.")>
    <InlineData("OneGrade", "localhost", "", True, "Please complete the Timeout value in seconds (default is 10).")>
    <InlineData("OneGrade", "", "10", True, "Please complete the Server Name.")>
    <InlineData("", "localhost", "10", True, "Please complete the Database Name." & vbCrLf & "Please enter the Database Name")>
    <InlineData("OneGrade", "localhost", "10", False, "Please complete the UserName." & vbCrLf & "Please complete the Password.")>
    Public Sub TestConnection_FieldChecksStopBeforeConnecting(database As String, server As String, timeout As String, winAuth As Boolean, expected As String)
        ' Each message is trimmed before comparing. For example, a timeout of "9" fails the
        ' at-least-10 check, and only that message plus NoConnection appear, showing no connection
        ' was tried.
        Assert.Equal({expected, NoConnection}, TestConnection(database, server, timeout, winAuth).Select(Function(s) s.Trim()))
    End Sub

    <Theory>
    <InlineData(True, "")>
    <InlineData(False, "pa;ss=""1")>
    Public Sub TestConnection_WithoutServer_ReportsItInItsOwnWordsAndKeepsNextOff(winAuth As Boolean, password As String)
        ' The second password holds a semicolon, an equals sign and a quote, which all have
        ' meaning in a connection string. The program's own message must still come back.
        Dim shown = TestConnection("OneGrade", "localhost", "10", winAuth, password)
        Assert.StartsWith("There was a problem connecting To the SQL Server.", shown(0))
        Assert.Equal(NoConnection, shown(1))
        ' Next stays disabled until a connection test succeeds.
        Assert.False(CType(Find(DefaultForm(Of Main)(), "btnNext"), Button).Enabled)
    End Sub

    <Fact>
    Public Sub VersionCheck_RefusesAnUnreadableVersion()
        Dim result = ""
        Answer(Sub() result = New Step3_Database().VersionCheck())
        Assert.StartsWith("The Database Version (0.0.0.0) is lower than expected.", result)
    End Sub

    Private Function TestConnection(database As String, server As String, timeout As String, winAuth As Boolean, Optional password As String = "") As List(Of String)
        Dim wizard = DefaultForm(Of Main)()
        wizard.Show()
        Find(wizard, "txtDatabase").Text = database
        Find(wizard, "txtServer").Text = server
        Find(wizard, "txttimeout").Text = timeout
        Find(wizard, "chkWinAuth").Checked = winAuth
        ' A user name is entered only when a password is given. The empty-password,
        ' SQL-authentication case therefore hits both the user-name and password checks.
        Find(wizard, "txtUserName").Text = If(password = "", "", "sa")
        Find(wizard, "txtPassword").Text = password
        ' AddressOf binds to this found button, so Answer runs that instance's click.
        Return Answer(AddressOf CType(Find(wizard, "btnTestConnection"), Button).PerformClick)
    End Function
End Class
