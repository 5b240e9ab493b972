<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' The machine's own connection file, as it was before each test; put back (or removed) after it.
Public MustInherit Class SettingsFileKept
    Implements IDisposable
    ''' <summary>
    ''' Shared, so WriteSettings and every subclass's Dispose use this one path under the
    ''' machine-wide application data folder.
    ''' </summary>
    Protected Shared ReadOnly XmlPath As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "ZalreRex", "OneGrade", "DataBaseConnection.xml")
    ''' <summary>
    ''' Read when the test class is constructed, and xUnit builds a new instance for each test, so
    ''' this holds the file as it was just before that test. Nothing means no file existed then.
    ''' </summary>
    ReadOnly savedSettings As Byte() = If(File.Exists(XmlPath), File.ReadAllBytes(XmlPath), Nothing)

    ''' <summary>
    ''' xUnit disposes the instance after its test, so the test's settings file never outlives it.
    ''' </summary>
    Overridable Sub Dispose() Implements IDisposable.Dispose
        If savedSettings IsNot Nothing Then
            File.WriteAllBytes(XmlPath, savedSettings)
        ElseIf File.Exists(XmlPath) Then
            ' There was no file before the test, so one the test wrote is removed and the machine
            ' is left as it was.
            File.Delete(XmlPath)
        End If
    End Sub
End Class

' OneGrade's screens run here as the program joins them, on an STA thread of their own; the message boxes and
' error dialogs they show (Mono's MessageBoxForm, ErrMessagebox) are closed as they open and their texts kept.
Public Class OneGradeTests
    Inherits SettingsFileKept

    ''' <summary>Runs act on a new STA thread, closing each dialog it shows; returns the dialogs' texts.</summary>
    Shared Function RunUi(act As Action) As List(Of String)
        ' Both are filled on the UI thread and read here only after Join, so no locking is needed.
        ' failure carries an exception across the threads to be rethrown below.
        Dim texts As New List(Of String), failure As Exception = Nothing
        ' Forms and message boxes need a single-threaded apartment and their own message loop,
        ' which the test runner's thread is not known to give.
        Dim t As New Threading.Thread(
            Sub()
                ' A Windows Forms timer ticks through the message loop of the thread that made it.
                ' A modal dialog shown inside act runs that loop, so the timer still ticks while
                ' the dialog blocks. The Using stops the ticks once act returns.
                Using timer As New Timer With {.Interval = 50}
                    AddHandler timer.Tick, Sub()
                                               ' Only visible modal forms are treated as dialogs,
                                               ' so forms the tests open with Show are left alone.
                                               ' ToList takes a copy because closing a form changes
                                               ' OpenForms during the loop.
                                               For Each f In Application.OpenForms.Cast(Of Form).Where(Function(x) x.Modal AndAlso x.Visible).ToList()
                                                   ' Reads a private instance field by name. The ?.
                                                   ' gives Nothing when the form's type has no such
                                                   ' field.
                                                   Dim field = Function(name As String) f.GetType().GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance)?.GetValue(f)
                                                   ' A form without msgbox_text is taken as an error
                                                   ' dialog. Its text comes from a txtMessage control,
                                                   ' or is Nothing when there is none, which is why
                                                   ' some asserts check s IsNot Nothing.
                                                   If field("msgbox_text") Is Nothing Then
                                                       texts.Add(f.Controls.Find("txtMessage", True).FirstOrDefault()?.Text)
                                                       f.Close()
                                                   Else ' a message box: answered with its first button (OK)
                                                       texts.Add(CStr(field("msgbox_text")))
                                                       ' The array can hold Nothing entries, so the first
                                                       ' real button is clicked. The click answers the box
                                                       ' and returns control to the code that showed it.
                                                       CType(field("buttons"), Button()).First(Function(b) b IsNot Nothing).PerformClick()
                                                   End If
                                               Next
                                           End Sub
                    ' Started before act, so dialogs shown while a constructor runs are also
                    ' caught.
                    timer.Start()
                    ' An unhandled exception on this extra thread would end the test process
                    ' instead of failing the test, so it is caught and handed back.
                    Try
                        act()
                    Catch ex As Exception
                        failure = ex
                    End Try
                End Using
            End Sub)
        ' Must be set before Start; the apartment state cannot be changed once the thread runs.
        t.SetApartmentState(Threading.ApartmentState.STA)
        t.Start()
        t.Join()
        ' The original exception is kept as the inner exception, so its message and stack still
        ' show in the failure.
        If failure IsNot Nothing Then Throw New Exception("UI thread failed", failure)
        Return texts
    End Function

    ''' <summary>The settings file in the form the installer writes, pointed at this machine.</summary>
    Shared Sub WriteSettings()
        ' Creates the folder when nothing has been installed here, and does nothing when it
        ' exists.
        Directory.CreateDirectory(Path.GetDirectoryName(XmlPath))
        File.WriteAllText(XmlPath, "<databaseconnectioninfo><servername>localhost</servername><databasename>OneGrade</databasename>" &
                          "<trustedconnection>True</trustedconnection><username></username><password></password><timeout>10</timeout></databaseconnectioninfo>")
    End Sub

    <Fact>
    Sub LoginWithNoDatabaseServerOpensTheDatabaseConnectionScreen()
        ' Written again in each test, because the previous test's Dispose may have removed or
        ' restored a different file.
        WriteSettings()
        ' A shared global that an earlier test in the same process may have set. Tests run one at
        ' a time because they share such state and the one settings file.
        GlobalVariables.DBConnectProblemOnLogon = ""
        Dim tabs As List(Of String) = Nothing, menuEnabled As Boolean = True
        Dim shown = RunUi(Sub()
                              Using m As New Main
                                  tabs = CType(m.Controls.Find("TabControl1", True)(0), TabControl).TabPages.Cast(Of TabPage).Select(Function(p) p.Text).ToList()
                                  menuEnabled = m.Controls.Find("MenuStrip1", True)(0).Enabled
                              End Using
                          End Sub)
        Assert.Contains(shown, Function(s) s.StartsWith("A connection could not be made to the database."))
        ' The flag is kept as the string "True", not as a Boolean.
        Assert.Equal("True", GlobalVariables.DBConnectProblemOnLogon)
        Assert.Equal({"Database Connection Settings"}, tabs)
        Assert.False(menuEnabled)
    End Sub

    ' The screen saves only after its connection test succeeds; with no SQL Server here a good entry reaches
    ' SqlClient and gets the program's own failure message, an empty server name is refused before that.
    <Theory>
    <InlineData("localhost", "There was a problem connecting To the SQL Server.")>
    <InlineData("", "Please complete the Server Name.")>
    Sub DatabaseConnectionScreenTestsTheEntryAndDBConnectionStringReadsTheFile(server As String, message As String)
        WriteSettings()
        ' Kept so the test can show the file is unchanged: the screen writes only after a
        ' successful connection test.
        Dim before = File.ReadAllText(XmlPath)
        Dim loaded As String = Nothing
        Dim shown = RunUi(Sub()
                              Using f As New DatabaseConnectionSettings
                                  ' Shown first, because Button.PerformClick raises Click only
                                  ' when the button can be selected.
                                  f.Show()
                                  ' Read before being overwritten, to prove the screen loaded the
                                  ' server name from the file.
                                  loaded = f.Controls.Find("txtServer", True)(0).Text
                                  f.Controls.Find("txtServer", True)(0).Text = server
                                  CType(f.Controls.Find("btnTestConnection", True)(0), Button).PerformClick()
                              End Using
                          End Sub)
        Assert.Equal("localhost", loaded)
        Assert.Contains(shown, Function(s) s.StartsWith(message))
        Assert.Equal(before, File.ReadAllText(XmlPath))
        ' Reads the same file and builds the string from its server, database, trusted-connection
        ' and timeout values.
        Dim conn As New DBConnectionString
        Assert.Equal("Server=localhost;Database=OneGrade;Trusted_Connection=True;Connect Timeout=10", conn.DatabaseConnectionString)
        Assert.Equal("OneGrade", conn.DatabaseName)
    End Sub

    ' An unset OneGradePlus URL (read here as "", as for an empty stored value) is reported, not thrown from the click.
    <Fact>
    Sub OpenOneGradePlusWithNoUrlShowsTheErrorBox()
        WriteSettings()
        Dim shown = RunUi(Sub()
                              Using f As New Home
                                  f.Show()
                                  EngMatDeltaImportTests.Click(f.Controls.Find("btnOpenOneGradePlus", True)(0))
                              End Using
                          End Sub)
        ' The check skips Nothing, since an error dialog without txtMessage adds Nothing to the
        ' list.
        Assert.Contains(shown, Function(s) s IsNot Nothing AndAlso s.StartsWith("There was a problem opening OneGrade Plus."))
    End Sub

    <Theory>
    <InlineData("NOTAKEY")>
    <InlineData("NOT A LICENCE KEY")>
    Sub MadeUpLicenceKeyIsRefused(key As String)
        ' Cleared first, so a False afterwards shows the failed check did not set it.
        GlobalVariables.VALicenceOK = False
        Dim k As New LicenceKey With {.Product = "VA", .OrganisationCode = "ABCDEF", .LicenceKeyCode = key}
        Assert.False(k.VerifyLicenceKey())
        Assert.False(GlobalVariables.VALicenceOK)
    End Sub

    <Fact>
    Sub EveryMainMenuItemOpensItsForm()
        WriteSettings()
        Dim failed As New List(Of String)
        Dim shown = RunUi(Sub()
                              ' The main form is taken from the program's default-instance
                              ' property, reached through reflection and a late-bound .Main,
                              ' because menu handlers open their forms through default instances
                              ' on this thread.
                              Using m As Main = CType(GetType(Main).Assembly.GetType("OneGrade.My.MyProject").GetProperty("Forms", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing).Main, Main)
                                  Dim strip = CType(m.Controls.Find("MenuStrip1", True)(0), MenuStrip), tabControl = CType(m.Controls.Find("TabControl1", True)(0), TabControl)
                                  ' walk calls itself through the captured variable, which is
                                  ' assigned before its first call, so the whole menu tree is
                                  ' collected.
                                  Dim all As New List(Of ToolStripMenuItem), walk As Action(Of ToolStripItemCollection) =
                                      Sub(items)
                                          ' OfType skips separators and other non-menu items.
                                          For Each i In items.OfType(Of ToolStripMenuItem)()
                                              all.Add(i) : walk(i.DropDownItems)
                                          Next
                                      End Sub
                                  walk(strip.Items)
                                  strip.Enabled = True ' as after a good log-in; this start found no database
                                  For Each item In all
                                      Dim before = tabControl.SelectedTab
                                      ' Calls the protected OnClick directly, raising Click
                                      ' without the enabled and shown checks that
                                      ' ToolStripItem.PerformClick makes.
                                      GetType(ToolStripItem).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(item, {EventArgs.Empty})
                                      ' Only leaf items must open a form. A leaf fails when the
                                      ' selected tab does not change, or when the new tab's first
                                      ' control is not a hosted Form.
                                      If item.DropDownItems.Count = 0 AndAlso (tabControl.SelectedTab Is before OrElse Not TypeOf tabControl.SelectedTab.Controls(0) Is Form) Then failed.Add(item.Text)
                                  Next
                                  ' "User Accounts" heads a submenu and opens SystemUserAccount itself.
                                  If Not tabControl.TabPages.Cast(Of TabPage).Any(Function(p) p.Text = "System User Account") Then failed.Add("User Accounts")
                              End Using
                          End Sub)
        Assert.Empty(failed)
        Assert.DoesNotContain(shown, Function(s) s IsNot Nothing AndAlso s.StartsWith("There was a problem opening the screen"))
    End Sub
End Class
