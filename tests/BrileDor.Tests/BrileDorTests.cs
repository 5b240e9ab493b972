/*
 * Drives the web application's controllers and helpers outside a web server, through xUnit. Each
 * test first sets the app settings it depends on with Setting. It then builds a fresh request with
 * an in-process session through NewRequest, stores a login with SecurityHelper, and calls an
 * action directly. Finally it checks the returned result, the view bag or the session messages.
 * Several tests point the connection string at port 1 of localhost, so any database call fails
 * within seconds and the test can check how that failure is reported. Setting and NewRequest both
 * change process-wide state, so the tests must not run side by side.
 */
using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Configuration;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Threading.Tasks;
using System.Web;
using System.Web.Mvc;
using System.Web.Routing;
using System.Web.SessionState;
using BrileDor.Controllers;
using BrileDor.Helpers;
using BrileDor.Models;
using IxdeRex;
using Kendo.Mvc.UI;
using Microsoft.Owin.Host.SystemWeb;
using TC.DAL.DataMGT;
using TC.DAL.DataMGT.DTO;
using TC.DAL.Utils;
using Xunit;

namespace BrileDor.Tests
{
    /// <summary>
    /// xUnit runs the tests of one collection one at a time; this is needed because Setting
    /// rewrites the process-wide AppSettings and NewRequest replaces the static
    /// HttpContext.Current.
    /// </summary>
    [Collection("HttpContext")]
    public class BrileDorTests
    {
        static BrileDorTests()
        {
            // What the web server sets for an application, so that System.Web's configuration works in the test run.
            AppDomain.CurrentDomain.SetData(".appPath", AppDomain.CurrentDomain.BaseDirectory);
            // Together with .appPath, this makes the test output folder the application root,
            // mounted at the site root.
            AppDomain.CurrentDomain.SetData(".appVPath", "/");
        }

        /// <summary>
        /// Once loaded, AppSettings is read-only, and writing to it throws. Clearing the non-public
        /// IsReadOnly flag of NameObjectCollectionBase by reflection allows the write. The new
        /// value stays for the rest of the process, so a test that depends on a key must set that
        /// key itself rather than rely on a default.
        /// </summary>
        static void Setting(string key, string value)
        {
            NameValueCollection s = ConfigurationManager.AppSettings;
            typeof(NameObjectCollectionBase).GetProperty("IsReadOnly", BindingFlags.NonPublic | BindingFlags.Instance).SetValue(s, false);
            s[key] = value;
        }

        /// <summary>A request with a session, as the web server gives the helpers.</summary>
        static HttpContext NewRequest()
        {
            // The request has an empty file path and query and the root URL of localhost; whatever
            // the response writes goes to a StringWriter that nothing reads.
            var context = new HttpContext(new HttpRequest("", "http://localhost/", ""), new HttpResponse(new StringWriter()));
            // The session has id "s1" and a 20-minute timeout. It is marked new and is not
            // read-only, so helpers can write to it. Because every call builds a new, empty item
            // collection, session values never carry from one test to the next.
            SessionStateUtility.AddHttpSessionStateToContext(context, new HttpSessionStateContainer("s1", new SessionStateItemCollection(),
                new HttpStaticObjectsCollection(), 20, true, HttpCookieMode.UseCookies, SessionStateMode.InProc, false));
            // Helpers that read the static current context and helpers that take the context as an
            // argument both see this same request.
            return HttpContext.Current = context;
        }

        /// <summary>
        /// The mode is given in upper, mixed and lower case, and an empty value must mean Windows
        /// sign-in; IsOAuth is true only for the OAuth row.
        /// </summary>
        [Theory]
        [InlineData("DEMO", SystemFlagsHelper.SystemAuthType.DemoMode, false)]
        [InlineData("", SystemFlagsHelper.SystemAuthType.WindowsAuth, false)]
        [InlineData("Forms", SystemFlagsHelper.SystemAuthType.FormsAuth, false)]
        [InlineData("oauth", SystemFlagsHelper.SystemAuthType.OAuth, true)]
        public void SignInModeFollowsOgpAuthMode(string mode, SystemFlagsHelper.SystemAuthType expected, bool entra)
        {
            Setting("OGP_AUTH_MODE", mode);
            Assert.Equal(expected, SystemFlagsHelper.GetSystemAuthSetting());
            Assert.Equal(entra, ConfigHelper.IsOAuth());
        }

        [Fact]
        public void UnknownSignInModeIsRefused()
        {
            Setting("OGP_AUTH_MODE", "KERBEROS");
            // Assert.Throws matches the exact type, so the method must throw a plain Exception
            // here, not a subclass of it.
            Assert.Throws<Exception>(() => SystemFlagsHelper.GetSystemAuthSetting());
        }

        [Theory]
        [InlineData("staff", "")]
        [InlineData("", "secret")]
        public void FormsSignInRefusesAnEmptyField(string username, string password)
        {
            Setting("OGP_CONNECTION_STRING", "Data Source={SERVER};Initial Catalog={DATABASE}");
            NewRequest();
            var result = (ViewResult)new LoginController().Index(username, password, "");
            Assert.Equal("You must enter a Username and Password", result.ViewBag.Message);
        }

        [Fact]
        public void PasswordChangeWithInvalidValuesIsNotReportedAsChanged()
        {
            Setting("OGP_AUTH_MODE", "FORMS");
            var context = NewRequest();
            SecurityHelper.SetUserLoginDetails(context, new UserDetsDTO { IsLoggedInOk = true, WebPlusLicenceKeyOk = true, IsStaff = true, UserId = 7, UserName = "staff" });
            var controller = new LoginController();
            // The action is called directly, so no model binding or validation runs; the model
            // error is added by hand to stand for a failed validation. UserAdmin must then return
            // the view again and must not put "Password Changed" in the session messages.
            controller.ModelState.AddModelError("CurrentPassword", "Please enter your Current Password");
            var result = controller.UserAdmin(new UserDetailsViewModel { UserID = 7, Username = "staff", NewPassword1 = "newpassword", NewPassword2 = "newpassword" });
            Assert.IsType<ViewResult>(result);
            Assert.DoesNotContain("Password Changed", SessionHelper.GetSessionMsgs(context));
        }

        [Fact]
        public void EntraStartupRegistersNothingUnlessOAuth()
        {
            Setting("OGP_AUTH_MODE", "FORMS");
            var app = new AppBuilder();
            new EntraStartup().Configuration(app);
            // In Forms mode, Configuration must add no middleware at all.
            Assert.Empty(app.Middleware);
        }

        [Fact]
        public void EntraStartupRefusesAMissingTenant()
        {
            Setting("OGP_AUTH_MODE", "OAUTH");
            Setting("OGP_OAUTH_TENANTID", "");
            Setting("OGP_OAUTH_APPID", "app");
            var app = new AppBuilder();
            // An empty tenant id must throw before anything is registered, which the next line
            // checks by finding no middleware.
            Assert.Throws<InvalidOperationException>(() => new EntraStartup().Configuration(app));
            Assert.Empty(app.Middleware);
        }

        /// <summary>
        /// The empty string is dropped, since a single entry remains after two adds.
        /// FormatErrorString removes the CR, LF and tab, so "bad\r\n\tthing" is stored as
        /// "badthing". Adding 150 more entries brings the total offered to 151, and the list holds
        /// 101, which is its cap.
        /// </summary>
        [Fact]
        public void ErrorListKeepsOneLineMessagesUpToItsCap()
        {
            NewRequest();
            Assert.Empty(SessionHelper.GetSessionErrors());
            SessionHelper.AddToErrorList("");
            SessionHelper.AddToErrorList(ErrorHelper.FormatErrorString(new Exception("bad\r\n\tthing")));
            Assert.Equal(" Error start: Message:badthing", Assert.Single(SessionHelper.GetSessionErrors()));
            for (int i = 0; i < 150; i++) SessionHelper.AddToErrorList("e" + i);
            Assert.Equal(101, SessionHelper.GetSessionErrors().Count);
        }

        /// <summary>
        /// The rows work as follows. A licensed staff member gets Staff. A staff member who is not
        /// an administrator is refused Admin. An unlicensed user is refused even as an
        /// administrator. An administrator who is not staff is refused Staff. INTERNAL is refused
        /// even when every flag is set.
        /// </summary>
        [Theory]
        [InlineData(true, true, false, OGWPermission.Permission.Staff, true)]
        [InlineData(true, true, false, OGWPermission.Permission.Admin, false)]
        [InlineData(true, false, true, OGWPermission.Permission.Staff, false)]
        [InlineData(false, true, true, OGWPermission.Permission.Staff, false)]
        [InlineData(true, true, true, OGWPermission.Permission.INTERNAL, false)]
        public void PermissionNeedsLicensedSignInAndTheRightUserType(bool licensed, bool staff, bool admin, OGWPermission.Permission needed, bool allowed)
        {
            var context = NewRequest();
            SecurityHelper.SetUserLoginDetails(context, new UserDetsDTO { IsLoggedInOk = true, WebPlusLicenceKeyOk = licensed, IsStaff = staff, IsAdmin = admin });
            Assert.Equal(allowed, SecurityHelper.CheckUserAndPermission(context, null, "test", needed));
        }

        [Fact]
        public void ProductIsLicensedOnlyByItsOwnFlag()
        {
            var context = NewRequest();
            // Only the VA licence flag is set, so each product must be checked against its own
            // flag, and the EM and ILP products are refused.
            SecurityHelper.SetUserLoginDetails(context, new UserDetsDTO { VALicenceKeyOk = true });
            Assert.True(SecurityHelper.CheckLicenceProductOk(context, null, "test", OGWPermission.Products.VA));
            Assert.False(SecurityHelper.CheckLicenceProductOk(context, null, "test", OGWPermission.Products.EM));
            Assert.False(SecurityHelper.CheckLicenceProductOk(context, null, "test", OGWPermission.Products.ILP));
        }

        [Fact]
        public void AjaxGridReadLeavesTheLastPageAsItWas()
        {
            var context = NewRequest();
            context.Session["KEEPCACHE_USER_LASTOPERATION_URL"] = "page";
            // There is no MVC pipeline to give the controller a UrlHelper, so one is built over
            // this request with empty route data.
            var controller = new MarkbookMaintController { Url = new UrlHelper(new RequestContext(new HttpContextWrapper(context), new RouteData())) };
            controller.MarkbookMaint_GroupElements_AjaxRead(new DataSourceRequest(), 1);
            // The Ajax grid read must leave the stored last-operation URL as "page". If the read
            // wrote its own URL, a later return to the last page would lead to the data endpoint
            // instead.
            Assert.Equal("page", SessionHelper.GetLastUserOperation(context).LastUrl);
        }

        /// <summary>
        /// The cached group list holds only group 3. Group 3 passes the membership check and then
        /// fails at the unreachable database, which gives the save error. Group 5 is outside the
        /// list and gets the permission message.
        /// </summary>
        [Theory]
        [InlineData(3, "Error: An error occured Saving EnrolmentElement data")]
        [InlineData(5, "You must be an Administrator or Allocated to the Group in order to modify details")]
        public void EnrolmentElementSaveNeedsAStaffMemberOfTheGroup(int groupID, string message)
        {
            // Nothing listens on port 1, and Connect Timeout=2 bounds each failed connection
            // attempt to about two seconds instead of the SqlClient default of 15.
            Setting("OGP_CONNECTION_STRING", "Data Source=localhost,1;Connect Timeout=2");
            var context = NewRequest();
            context.Session["KEEPCACHE_SELECTED_YEAR"] = "2324";
            // The year's group cache is keyed by the selected year "2324", so filling it here lets
            // the membership check read it from the session.
            context.Session["SESSION_ALL_GROUPS_FOR_2324"] = new List<TeachingGroupDTO> { new TeachingGroupDTO { GroupID = 3 } };
            SecurityHelper.SetUserLoginDetails(context, new UserDetsDTO { IsLoggedInOk = true, WebPlusLicenceKeyOk = true, IsStaff = true, StaffID = "7", UserId = 7 });
            var controller = new MarkbookMaintController { Url = new UrlHelper(new RequestContext(new HttpContextWrapper(context), new RouteData())) };
            var result = (JsonResult)controller.MarkbookMaint_SaveEnrolmentElement_AjaxPost(new DataSourceRequest(), groupID, 11, 12, true, "E1");
            Assert.Equal(message, result.Data);
        }

        /// <summary>
        /// A non-administrator is refused for group 0 and for group 5, which is outside the cached
        /// list, and passes for group 3. An administrator passes even for group 0.
        /// </summary>
        [Theory]
        [InlineData(false, "0", "You dont have the required permission to view this group")]
        [InlineData(false, "5", "You dont have the required permission to view this group")]
        [InlineData(false, "3", "")]
        [InlineData(true, "0", "")]
        public async Task AuditEntriesOfAGroupNeedAnAdministratorOrAMember(bool admin, string groupID, string message)
        {
            Setting("OGP_CONNECTION_STRING", "Data Source=localhost,1;Connect Timeout=2");
            var context = NewRequest();
            context.Session["KEEPCACHE_SELECTED_YEAR"] = "2324";
            context.Session["SESSION_ALL_GROUPS_FOR_2324"] = new List<TeachingGroupDTO> { new TeachingGroupDTO { GroupID = 3 } };
            SecurityHelper.SetUserLoginDetails(context, new UserDetsDTO { IsLoggedInOk = true, WebPlusLicenceKeyOk = true, IsStaff = true, IsAdmin = admin, StaffID = "7" });
            var filters = new List<MarkBookMGR.Filter> { new MarkBookMGR.Filter { Field = "GroupIDFK", Operator = "eq", Value = groupID } };
            var result = (JsonResult)await new MarkbookAuditController().GetPaginatedMarkbookAuditEntries(new MarkbookAuditController.RequestPayload { Filters1 = filters, Take = 10 });
            // RouteValueDictionary turns the public properties of the anonymous Data object into
            // entries, so the message field can be read by name.
            Assert.Equal(message, new RouteValueDictionary(result.Data)["message"]);
        }

        /// <summary>
        /// A student saving feedback under their own reference, S1, is allowed, and so is a staff
        /// member. A student saving under S2 is refused, and the refusal comes back as script text
        /// that starts with "window.location".
        /// </summary>
        [Theory]
        [InlineData(false, "S1", false)]
        [InlineData(false, "S2", true)]
        [InlineData(true, "S2", false)]
        public void StudentFeedbackSaveNeedsStaffOrTheStudentThemself(bool staff, string studentRef, bool refused)
        {
            Setting("OGP_CONNECTION_STRING", "Data Source=localhost,1;Connect Timeout=2");
            var context = NewRequest();
            context.Session["KEEPCACHE_SELECTED_YEAR"] = "2324";
            SecurityHelper.SetUserLoginDetails(context, new UserDetsDTO { IsLoggedInOk = true, WebPlusLicenceKeyOk = true, IsStaff = staff, IsStudent = !staff, UserId = 7 });
            SecurityHelper.SetStudentLoginDetails(context, staff ? null : new StudentDetsDTO { StudentRef = "S1" });
            var controller = new MarkbookStudentController { Url = new UrlHelper(new RequestContext(new HttpContextWrapper(context), new RouteData())) };
            var result = (JsonResult)controller.MarkbookStudent_SaveFeedback_AjaxPost(studentRef, 4, 5, 6, 7, "Well done");
            // The cast to string means every case must return string data; the cases differ only
            // in whether that string is the redirect script.
            Assert.Equal(refused, ((string)result.Data).StartsWith("window.location"));
        }

        [Fact]
        public void CommentTypeDeleteReportsTheManagersFailure()
        {
            Setting("OGP_CONNECTION_STRING", "Data Source=localhost,1;Connect Timeout=2");
            var context = NewRequest();
            context.Session["KEEPCACHE_SELECTED_YEAR"] = "2324";
            SecurityHelper.SetUserLoginDetails(context, new UserDetsDTO { IsLoggedInOk = true, WebPlusLicenceKeyOk = true, ILPLicenceKeyOk = true, IsStaff = true, IsAdmin = true, StaffID = "7", UserId = 7 });
            var controller = new AdminILPController { Url = new UrlHelper(new RequestContext(new HttpContextWrapper(context), new RouteData())) };
            // Comment type 5 is deleted against the unreachable database, and the manager's
            // failure must reach the returned model as IsSuccess false with "SQL error" in its
            // message.
            var model = (BaseViewModel)((JsonResult)controller.ILPMaint_CommentType_AjaxDelete(new DataSourceRequest(), 5)).Data;
            Assert.False(model.IsSuccess);
            Assert.Contains("SQL error", model.FriendlyMsg);
        }

        [Fact]
        public void FixedPageControlUpdateReportsTheManagersFailure()
        {
            Setting("OGP_CONNECTION_STRING", "Data Source=localhost,1;Connect Timeout=2");
            var context = NewRequest();
            SecurityHelper.SetUserLoginDetails(context, new UserDetsDTO { IsLoggedInOk = true, WebPlusLicenceKeyOk = true, ILPLicenceKeyOk = true, IsStaff = true, IsAdmin = true, StaffID = "7", UserId = 7 });
            var controller = new AdminILPController { Url = new UrlHelper(new RequestContext(new HttpContextWrapper(context), new RouteData())) };
            // Even when the update fails against the database, the action must still return a grid
            // result, not another type of result.
            var result = (JsonResult)controller.ILPMaint_FixedPageControls_AjaxUpdate(new DataSourceRequest(), new ILPMaintPageControlViewModel { ID = 3, Label = "Notes" }, 2);
            Assert.IsType<DataSourceResult>(result.Data);
        }

        [Theory]
        [InlineData(false, typeof(JavaScriptResult))]
        [InlineData(true, typeof(JsonResult))]
        public void CourseQuestionWritesNeedTheUpdatePermission(bool admin, Type expected)
        {
            Setting("OGP_CONNECTION_STRING", "Data Source=localhost,1;Connect Timeout=2");
            var context = NewRequest();
            SecurityHelper.SetUserLoginDetails(context, new UserDetsDTO { IsLoggedInOk = true, WebPlusLicenceKeyOk = true, IsStaff = true, IsAdmin = admin, UserName = "staff" });
            var controller = new SkillsCourseQuestionsController { Url = new UrlHelper(new RequestContext(new HttpContextWrapper(context), new RouteData())) };
            var question = new SkillsCourseQuestionsMaintViewModel();
            Assert.IsType(expected, controller.SkillsCourseQuestions_Update(new DataSourceRequest(), question));
            Assert.IsType(expected, controller.SkillsCourseQuestions_Create(new DataSourceRequest(), question));
            Assert.IsType(expected, controller.SkillsCourseQuestions_Delete(5));
            Assert.IsType(expected, controller.CopySelectedQuestions(new[] { 5 }, 2));
        }

        [Fact]
        public void DepartmentsRootGoesToAllDepartmentsOfItsController()
        {
            var result = (RedirectToRouteResult)new DeptsController().Index();
            // The departments root redirects to the AllDepartments action.
            Assert.Equal("AllDepartments", result.RouteValues["action"]);
        }

        [Fact]
        public void PastStudentRedirectCarriesTheParametersOfItsAction()
        {
            var result = (RedirectToRouteResult)new GroupsController().PastIndividualStudent("S1");
            var action = typeof(GroupsController).GetMethod((string)result.RouteValues["action"]);
            // The route values of the redirect, apart from action and controller, must equal the
            // names of the target action's first four parameters, found through reflection on the
            // action named in the redirect.
            Assert.Equal(action.GetParameters().Select(p => p.Name).Take(4), result.RouteValues.Keys.Except(new[] { "action", "controller" }));
        }

        [Fact]
        public void SkillsGridReadWithoutAModeReachesItsPermissionCheck()
        {
            var context = NewRequest();
            var controller = new SkillsController { Url = new UrlHelper(new RequestContext(new HttpContextWrapper(context), new RouteData())) };
            // With no login stored, a read with a null mode must still reach the permission check,
            // which answers with script.
            Assert.IsType<JavaScriptResult>(controller.SkillsGrid_AjaxRead(new DataSourceRequest(), "VA", null, 1, null));
        }

        [Fact]
        public void DeltaGridTakesAFractionalOverallScore()
        {
            var dto = new StudentDTO { StudentRef = "S1", DeltaOverallScore = "12.5", DeltaOverallScoreTrend = "7", LatestDataWeek = 20 };
            // The overall score is 12.5 at week 20 and the trend is 7. With 4 passed, the trend's
            // week comes out as 16, and 12.5 − 7 gives 5.5, so a fractional score must be parsed,
            // not rejected.
            var row = Assert.Single(StudentDeltaGridViewModel.CopyDatabaseToViewModelDeltaStudents(new List<StudentDTO> { dto }, 4, 2));
            Assert.EndsWith("12.5 (Week 20) - 7 (Week 16) = <b>5.5</b>", row.ScoreExplanation);
        }
    }
}
