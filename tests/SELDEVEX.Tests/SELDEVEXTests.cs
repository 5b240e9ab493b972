/*
 * Exercises the web library through xUnit tests that each build their own state before calling the
 * code under test. That state is a fake HttpContext assigned to the static HttpContext.Current
 * (sometimes with an in-process session), a temp folder under a GUID-named root that the test
 * deletes at its end, or a redirected IIS configuration. The grid tests share PostedGrid, which
 * pairs a 30-row grid with a previous-request grid holding one filter and the pager position.
 * Other tests use reflection to read permission attributes on controller actions, or to reach
 * non-public members of HttpFileCollection, HttpRequest and HttpPostedFile.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Web;
using SELDEVEX;
using Xunit;

public class SELDEVEXTests
{
    /// <summary>
    /// Both keys are refused for the same product and organisation code: a three-character key and
    /// a fourteen-character one.
    /// </summary>
    [Theory]
    [InlineData("HMT")]
    [InlineData("HMTHMTHMTHMTHM")]
    public void LicenceKeyIsRefused(string key)
    {
        var licence = new LicenceKeyQuavaRo { Product = "WM", OrganisationCode = "ABCDEF", LicenceKey = key };
        Assert.Equal(LicenceKey.LicenceValidity.Invalid, licence.VerifyLicenceKey());
    }

    /// <summary>
    /// The token encrypts the local time shifted by the given minutes; a token made now passes and
    /// one five minutes old fails, so accepted tokens must be less than five minutes old.
    /// </summary>
    [Theory]
    [InlineData(0, true)]
    [InlineData(-5, false)]
    public void TimeTokenIsAcceptedOnlyWhenFresh(int minutes, bool valid)
    {
        string token = EncryptionQuavaRo.Encrypt(DateTime.Now.AddMinutes(minutes).ToString());
        Assert.Equal(valid, EncryptionQuavaRo.DecryptCurrentTimeIsValid(token));
    }

    [Fact]
    public void AddParameterJoinsParametersAndKeepsTheAcademicYear()
    {
        // The current request carries AcademicYearCode, which AddParameter appends after the
        // explicit parameters in their given order, joined with ? then &.
        HttpContext.Current = new HttpContext(new HttpRequest("", "http://localhost/Home?AcademicYearCode=2324", "AcademicYearCode=2324"), new HttpResponse(new StringWriter()));
        string url = URLHelper.AddParameter("Account/ManageUserDetail", new URLParameter { ParameterName = "RecordID", ParameterValue = "7" }, new URLParameter { ParameterName = "Tab", ParameterValue = "2" });
        Assert.Equal("Account/ManageUserDetail?RecordID=7&Tab=2&AcademicYearCode=2324", url);
    }

    [Fact]
    public void GroupMembershipAddedWithoutAReferrerKeepsItsKeys()
    {
        // The request has no referrer; PreAddNew must keep the UserID and PermissionGroupID
        // already set.
        HttpContext.Current = new HttpContext(new HttpRequest("", "http://localhost/Account/ManageUserDetail?RecordID=9", "RecordID=9"), new HttpResponse(new StringWriter()));
        var membership = new vPermissionGroupUser { UserID = 5, PermissionGroupID = 3 };
        membership.PreAddNew();
        Assert.Equal(5, membership.UserID);
        Assert.Equal(3, membership.PermissionGroupID);
    }

    /// <summary>
    /// Minimal row type with one string column and one nullable int column for the filter tests.
    /// </summary>
    public class Row : baseView
    {
        public string Name { get; set; }
        public int? Points { get; set; }
    }

    private static Grid PostedGrid(string filter, out Grid gridOld)
    {
        // For i in 1..30, even i gives "Maths i" and odd i gives "English i", with Points = i; the
        // full and filtered lists start as the same list.
        var rows = Enumerable.Range(1, 30).Select(i => (baseView)new Row { Name = (i % 2 == 0 ? "Maths " : "English ") + i, Points = i }).ToList();
        var grid = new Grid { HasFilter = true, HasPager = true, GridColumns = new List<GridColumn> { new GridColumn { ColumnID = "Name", ColumnName = "Name" } }, DataListAll = rows, DataListFilter = rows };
        // The old grid carries the posted state: a filter on Points when the text starts with ">",
        // otherwise on Name, and page 2 of 10 rows.
        gridOld = new Grid { GridFilters = new List<GridFilter> { new GridFilter { ColumnID = filter.StartsWith(">") ? "Points" : "Name", Filter = filter } }, GridSort = new GridSort(), PagerCurrentPage = 2, PagerRowsPerPage = 10 };
        return grid;
    }

    /// <summary>
    /// Worked counts: "*maths*" matches the 15 even rows, so "not *maths*" leaves the 15 odd ones;
    /// "*maths 2*" matches 2,20,22,24,26,28 and "*english 1*" matches 1,11,13,15,17,19, giving 12;
    /// "&gt;=25" gives 25..30; "english* AND *9" gives 9, 19 and 29. Matching ignores case.
    /// </summary>
    [Theory]
    [InlineData("*maths*", 15)]
    [InlineData("eng*", 15)]
    [InlineData("not *maths*", 15)]
    [InlineData("*maths 2* or *english 1*", 12)]
    [InlineData(">=25", 6)]
    [InlineData("english* AND *9", 3)]
    public void PostedFilterSelectsRows(string filter, int count)
    {
        Grid grid = PostedGrid(filter, out Grid gridOld);
        grid.ApplyFilters(ref gridOld, grid);
        Assert.Equal(count, grid.DataListFilter.Count);
    }

    /// <summary>
    /// Starting from page 2, forward gives 3, backward gives 1, and Filter resets to page 1; rows
    /// per page stays 10 in every case.
    /// </summary>
    [Theory]
    [InlineData("PagerForward", 3)]
    [InlineData("PagerBackward", 1)]
    [InlineData("Filter", 1)]
    public void PostedPagerButtonMovesThePage(string button, int page)
    {
        Grid grid = PostedGrid("*", out Grid gridOld);
        grid = grid.UserInteraction(grid, gridOld, button, new System.Web.Mvc.FormCollection());
        Assert.Equal(page, grid.PagerCurrentPage);
        Assert.Equal(10, grid.PagerRowsPerPage);
    }

    [Fact]
    public void AgentUpgradeCopiesAndDeletesAroundTheKeptConfig()
    {
        string root = Path.Combine(Path.GetTempPath(), "seldevex-" + Guid.NewGuid());
        string source = Path.Combine(root, "ProcessAgent"), target = Path.Combine(root, "Installed");
        Directory.CreateDirectory(Path.Combine(source, "Import"));
        Directory.CreateDirectory(target);
        File.WriteAllText(Path.Combine(source, "ProcessAgent.exe"), "new");
        File.WriteAllText(Path.Combine(source, "ProcessAgent.exe.config"), "packaged");
        File.WriteAllText(Path.Combine(source, "Import", "Staff.txt"), "sql");
        File.WriteAllText(Path.Combine(target, "ProcessAgent.exe"), "old");
        File.WriteAllText(Path.Combine(target, "ProcessAgent.exe.config"), "installed");

        // The target is cleared except for its installed config, then the source is copied except
        // for its packaged config. The installed config text therefore survives, while the
        // executable and the Import subfolder come from the source.
        FileHelper.DeleteAllFilesFromFolder(target, new[] { Path.Combine(target, "ProcessAgent.exe.config") });
        Assert.False(File.Exists(Path.Combine(target, "ProcessAgent.exe")));
        FileHelper.CopyAllFilesAndFolders(source, target, new[] { Path.Combine(source, "ProcessAgent.exe.config") });

        Assert.Equal("new", File.ReadAllText(Path.Combine(target, "ProcessAgent.exe")));
        Assert.Equal("sql", File.ReadAllText(Path.Combine(target, "Import", "Staff.txt")));
        Assert.Equal("installed", File.ReadAllText(Path.Combine(target, "ProcessAgent.exe.config")));
        Directory.Delete(root, true);
    }

    [Fact]
    public void AddedManageAndWallPagesCheckTheirPermission()
    {
        string[] pages = { "Email", "EmailCreatorDetail", "ImportDatasourceDetail", "ImportHistoryDetail", "WallPostCategory", "ResourceExplorer", "WallHome" };
        var actions = typeof(PlanningLive.Controllers.ManageController).GetMethods().Concat(typeof(PlanningLive.Controllers.WallController).GetMethods()).Where(m => pages.Contains(m.Name)).ToList();
        // Eight methods for seven names means at least one name matches more than one method.
        Assert.Equal(8, actions.Count);
        // The name is passed as the failure message, so a failing action reports itself.
        Assert.All(actions, m => Assert.True(m.IsDefined(typeof(PermissionAttribute), false), m.Name));
    }

    [Fact]
    public void CollegeStructureTabsCheckCollegeStructureSelection()
    {
        var tabs = typeof(OneGradeWeb.SearchController).GetMethods().Where(m => m.Name.StartsWith("TabCollegeStructureSelection_")).ToList();
        Assert.Equal(2, tabs.Count);
        foreach (var tab in tabs)
        {
            var attribute = (PermissionAttribute)tab.GetCustomAttributes(typeof(PermissionAttribute), false).Single();
            // Permissions is a non-public instance property, so it is read by reflection; each tab
            // must require exactly the one permission.
            var permissions = (List<Permission>)typeof(PermissionAttribute).GetProperty("Permissions", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance).GetValue(attribute);
            Assert.Equal(new[] { "College Structure Selection" }, permissions.Select(p => p.PermissionName));
        }
    }

    [Fact]
    public void WebsiteInstallReusesAPoolLeftInIIS()
    {
        string root = Path.Combine(Path.GetTempPath(), "seldevex-" + Guid.NewGuid());
        // ServerManager is pointed at an applicationHost.config under the temp root, where a pool
        // with the application's name is added first.
        Environment.SetEnvironmentVariable("IIS_APPLICATIONHOST_CONFIG", Path.Combine(root, "applicationHost.config"));
        using (var serverManager = new Microsoft.Web.Administration.ServerManager())
        {
            serverManager.ApplicationPools.Add("OneGrade");
            serverManager.CommitChanges();
        }

        new SELDEVEX.Installer.InstallerWebApplication { WebAppFilePath = root, WebsiteName = "Default Web Site", BackgroundWorkerInstall = new System.ComponentModel.BackgroundWorker { WorkerReportsProgress = true } }
            .CreateApplication("OneGrade");

        using (var serverManager = new Microsoft.Web.Administration.ServerManager())
        {
            // After CreateApplication there is still exactly one pool with that name, and the new
            // application under the site uses it.
            Assert.Single(serverManager.ApplicationPools, p => p.Name == "OneGrade");
            Assert.Equal("OneGrade", serverManager.Sites["Default Web Site"].Applications.Single(a => a.Path == "/OneGrade").ApplicationPoolName);
        }
        Directory.Delete(root, true);
    }

    [Fact]
    public void SectionQueryEndingInAFilterTakesTheFilterAsAParameter()
    {
        var context = new HttpContext(new HttpRequest("", "http://localhost/Reporting", ""), new HttpResponse(new StringWriter()));
        System.Web.SessionState.SessionStateUtility.AddHttpSessionStateToContext(context, new System.Web.SessionState.HttpSessionStateContainer("g3", new System.Web.SessionState.SessionStateItemCollection(), new HttpStaticObjectsCollection(), 20, true, HttpCookieMode.UseCookies, System.Web.SessionState.SessionStateMode.InProc, false));
        HttpContext.Current = context;
        var section = new DashboardSection { DashboardFilters = new List<DashboardFilter> { new DashboardFilter { FilterCode = "College", Filter = "ABC" } } };

        // The @@College placeholder becomes the parameter @College, and the filter value is
        // carried as that parameter's ReplaceValue rather than written into the SQL.
        Assert.Equal("SELECT * FROM vStudent WHERE CollegeCode = @College", section.ApplyFilterToSQL("SELECT * FROM vStudent WHERE CollegeCode = @@College"));
        Assert.Equal("ABC", section.SQLQueryParameters.Single(p => p.Tag == "@College").ReplaceValue);
    }

    /// <summary>
    /// Builds a request with an in-process session so that SessionHelper can store and read values.
    /// </summary>
    private static void SetContextWithSession(string url, string query)
    {
        var context = new HttpContext(new HttpRequest("", url, query), new HttpResponse(new StringWriter()));
        System.Web.SessionState.SessionStateUtility.AddHttpSessionStateToContext(context, new System.Web.SessionState.HttpSessionStateContainer("s1", new System.Web.SessionState.SessionStateItemCollection(), new HttpStaticObjectsCollection(), 20, true, HttpCookieMode.UseCookies, System.Web.SessionState.SessionStateMode.InProc, false));
        HttpContext.Current = context;
    }

    /// <summary>
    /// An empty state and a state differing from the one stored in session are both answered with
    /// 400.
    /// </summary>
    [Theory]
    [InlineData("")]
    [InlineData("12345")]
    public void Office365ConfirmationWithAnotherStateIsRefused(string state)
    {
        SetContextWithSession("http://localhost/Account/Office365LoginConfirmed", "code=abc&state=" + state);
        SessionHelper.SetSessionValue(SessionHelper.SessionVariable.Office365State, "9f86d081884c7d659a2feaa0c55ad015");
        var result = new PlanningLive.Controllers.AccountController().Office365LoginConfirmed("abc", state);
        Assert.Equal(400, Assert.IsType<System.Web.Mvc.HttpStatusCodeResult>(result).StatusCode);
    }

    [Fact]
    public void ConnectionCheckSendsTheLoggedInAccessToken()
    {
        SetContextWithSession("http://localhost/Home/CheckConnectionToMicrosoftGraphWebsite", "");
        SessionHelper.SetSessionValue(SessionHelper.SessionVariable.Office365AccessToken, "token1");
        SessionHelper.SetSessionValue(SessionHelper.SessionVariable.Office365AccessTokenExpiryDate, DateTime.Now.AddHours(1).ToString());
        int port = new Random().Next(20000, 40000);
        var graph = new System.Net.HttpListener();
        // A local HttpListener on a random port answers the Graph call made during the check.
        graph.Prefixes.Add("http://127.0.0.1:" + port + "/v1.0/");
        graph.Start();
        string graphUrl = Office365.MicrosoftGraphURL;
        try
        {
            Office365.MicrosoftGraphURL = "http://127.0.0.1:" + port + "/v1.0/";
            graph.BeginGetContext(ar =>
            {
                var call = graph.EndGetContext(ar);
                // Only a request whose Authorization header is "Bearer token1" gets a success
                // body, so a "True" result proves the session token was sent.
                byte[] body = System.Text.Encoding.UTF8.GetBytes(call.Request.Headers["Authorization"] == "Bearer token1" ? "{\"value\":[]}" : "{\"error\":{\"code\":\"InvalidAuthenticationToken\"}}");
                call.Response.OutputStream.Write(body, 0, body.Length);
                call.Response.Close();
            }, null);
            Office365.CheckConnectionToMicrosoftGraphWebsite();
            Assert.Equal("True", ApplicationHelper.GetApplicationValue(ApplicationHelper.ApplicationVariable.Office365ConnectionValid));
        }
        finally
        {
            // Restores the static Graph URL and closes the listener even when an assertion fails,
            // so later tests see the usual URL.
            Office365.MicrosoftGraphURL = graphUrl;
            graph.Close();
        }
    }

    [Fact]
    public void NewDatasourcePasswordIsEncryptedOnlyOnceOnAdd()
    {
        // The password is already encrypted before PreAddNew, so a single decrypt afterwards
        // giving the plain text shows PreAddNew did not encrypt it again.
        var datasource = new vImportDatasourceView { Server = "localhost", DatabaseName = "MIS", Username = "import", Password = Security.EncrytPassword("Sql!pass") };
        datasource.PreAddNew();
        Assert.Equal("Sql!pass", Security.DecrytPassword(datasource.Password));

        var windowsDatasource = new vImportDatasourceView { Server = "localhost", DatabaseName = "MIS", WindowsAuthentication = true };
        windowsDatasource.PreAddNew();
        // With Windows authentication and no password, PreAddNew leaves Password null.
        Assert.Null(windowsDatasource.Password);
    }

    [Fact]
    public void UploadAfterAnEmptyFileInputReadsItsOwnFile()
    {
        var nonPublic = System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance;
        var request = new HttpRequest("", "http://localhost/Manage/SaveAttachment", "TableName=Email&ForeignKeyID=4&AttachmentDescription=Notes");
        var files = (HttpFileCollection)Activator.CreateInstance(typeof(HttpFileCollection), true);
        var notes = new MemoryStream(System.Text.Encoding.UTF8.GetBytes("Meeting notes"));
        // Two posted files are built through non-public HttpPostedFile constructors: first an
        // empty unnamed input, then Notes.txt, keyed Upload0 and Upload1 from the running count.
        foreach (var file in new[] { new object[] { "", "application/octet-stream", new MemoryStream(), 0L, 0L }, new object[] { "Notes.txt", "text/plain", notes, 0L, notes.Length } })
            typeof(HttpFileCollection).GetMethod("AddFile", nonPublic).Invoke(files, new[] { "Upload" + files.Count, Activator.CreateInstance(typeof(HttpPostedFile), nonPublic, null, file, null) });
        Assert.Empty(request.Form); // read first, so that the form does not replace the files set next
        // The private files field is replaced so that Request.Files returns the collection built
        // above.
        typeof(HttpRequest).GetField("files", nonPublic).SetValue(request, files);
        HttpContext.Current = new HttpContext(request, new HttpResponse(new StringWriter()));

        Assert.IsType<NullReferenceException>(Record.Exception(() => PagePanelAttachment.SaveAttachment())); // no database connection string here
        // The stream position at its length shows that SaveAttachment read the whole of Notes.txt,
        // not the empty first input, before it failed.
        Assert.Equal(notes.Length, notes.Position);
    }

    [Fact]
    public void HistoryOfASuccessfulTaskRunIsValid()
    {
        var history = new ProcessAgentTaskHistoryView { ProcessAgentTaskID = 2, ProcessAgentTaskTitle = "Email Creator", StartTime = DateTime.Now.AddMinutes(-1), EndTime = DateTime.Now, ProcessAgentTaskHistoryStatusID = 2 };
        // Every attribute on the view's own properties is treated as a validation attribute and
        // run through IsValid(object) with that property's value.
        foreach (var property in typeof(ProcessAgentTaskHistoryView).GetProperties().Where(p => p.DeclaringType == typeof(ProcessAgentTaskHistoryView)))
            foreach (var validation in property.GetCustomAttributes(true))
                Assert.True((bool)validation.GetType().GetMethod("IsValid", new[] { typeof(object) }).Invoke(validation, new[] { property.GetValue(history) }), property.Name);
    }

    [Fact]
    public void FolderDeleteKeepsAnIgnoredSubfolder()
    {
        string root = Path.Combine(Path.GetTempPath(), "seldevex-" + Guid.NewGuid());
        Directory.CreateDirectory(Path.Combine(root, "Logs"));
        Directory.CreateDirectory(Path.Combine(root, "Bin"));
        File.WriteAllText(Path.Combine(root, "Logs", "Today.txt"), "log");
        File.WriteAllText(Path.Combine(root, "Bin", "Old.dll"), "old");

        // The third argument lists folders to keep: Bin is removed with its file, while Logs and
        // its file stay.
        FileHelper.DeleteAllFilesFromFolder(root, new string[0], new[] { Path.Combine(root, "Logs") });

        Assert.False(Directory.Exists(Path.Combine(root, "Bin")));
        Assert.Equal("log", File.ReadAllText(Path.Combine(root, "Logs", "Today.txt")));
        Directory.Delete(root, true);
    }

    public class LinkRow : baseView
    {
        public string Link { get; set; }
    }

    [Fact]
    public void ExternalLinkWithASpaceStaysOneQuotedHref()
    {
        // The link target is read from the row's Link column rather than built from an ID.
        var button = new GridButton { ButtonType = GridButton.buttonType.Link, UseExternalLink = true, UseExternalLinkColumnID = "Link" };
        // The space stays inside the quoted href and the & is written as &amp;.
        Assert.Equal("href=\"https://intranet/Course Guide.pdf?a=1&amp;b=2\"", button.LinkURL(new LinkRow { Link = "https://intranet/Course Guide.pdf?a=1&b=2" }, "ID", null));
    }

    [Fact]
    public void MailLinkKeepsTheWholeSubjectAndBody()
    {
        // Subject and body are percent-encoded (space %20, & %26, ? %3F, # %23, CRLF %0D%0A,
        // commas left as they are), and the body is prefixed with a greeting naming the recipient
        // and a blank line.
        Assert.Equal("mailTo:ann@college.ac.uk?Subject=Maths%20%26%20English%3F%20%231&Body=Hi%20Ann,%0D%0A%0D%0APlease%20see%20me.%0D%0AThanks",
            Email.MailTo("Ann", "ann@college.ac.uk", "Maths & English? #1", "Please see me.\r\nThanks"));
    }

    [Fact]
    public void ApplicationPathWithoutAnEntryAssemblyIsInTheApplicationFolder()
    {
        // Code run in a new AppDomain through DoCallBack has no entry assembly, so ApplicationPath
        // must build the path from the domain's base directory.
        AppDomain web = AppDomain.CreateDomain("web", null, new AppDomainSetup { ApplicationBase = AppDomain.CurrentDomain.BaseDirectory });
        try
        {
            web.DoCallBack(ApplicationPathOfWebsite);
            // For a base directory of "C:\app\", GetDirectoryName yields "C:\app", so the expected
            // path is "C:\app\Website".
            Assert.Equal(Path.GetDirectoryName(AppDomain.CurrentDomain.BaseDirectory) + "\\Website", web.GetData("path"));
        }
        finally
        {
            AppDomain.Unload(web);
        }
    }

    /// <summary>
    /// Runs inside the other domain; the result comes back through SetData and GetData because
    /// DoCallBack returns nothing.
    /// </summary>
    private static void ApplicationPathOfWebsite()
    {
        AppDomain.CurrentDomain.SetData("path", FileHelper.ApplicationPath("Website"));
    }
}
