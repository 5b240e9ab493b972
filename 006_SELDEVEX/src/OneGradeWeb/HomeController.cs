/*
 * Serves the signed-in home, about and contact pages, a side-panel toggle, the Admin Tools page
 * with its tabs and popups, a no-access page, and three help PDF downloads. Each action does
 * little itself: it gets data from HomeViewModel, AdminToolsViewModel, Office365, SessionHelper or
 * CodeLibrary and hands it to a full view, a named partial view, or nothing. The class-level
 * Authorize requires a signed-in user for every action except NoAccess, which opts out with
 * AllowAnonymous. Each Admin Tools action carries its own Permission attribute naming that page
 * with the Open type.
 */
namespace OneGradeWeb
{
    using SELDEVEX;
    using System;
    using System.Web.Configuration;
    using System.Web.Hosting;
    using System.Web.Mvc;

    [Authorize]
    public class HomeController : baseController
    {
        public ActionResult About()
        {
            base.ViewBag.Message = "Your application description page.";

            return base.View();
        }

        public ActionResult Contact()
        {
            base.ViewBag.Message = "Your contact page.";

            return base.View();
        }

        public ActionResult Index()
        {
            HomeViewModel ViewModel = new HomeViewModel();
            // Initialise runs before View(ViewModel), so what it loads is in place when the view
            // renders; AdminTools follows the same new-then-Initialise order.
            ViewModel.Initialise();

            return View(ViewModel);
        }

        /// <summary>
        /// A void action produces an empty response; its only effect is handing IsOpen to
        /// SessionHelper.
        /// </summary>
        public void SetSidePanelVisibility(bool IsOpen)
        {
            SessionHelper.SetSidePanelVisibility(IsOpen);
        }

        [Permission(Permission.PermissionCategory.Page, Permission.PermissionType.Edit, "In Year Progress")]
        public PartialViewResult RefreshHomePagePanel(string CoreEngMat)
        {
            // Enum.Parse returns the parsed value boxed as OneGradeEnum.CoreEngMat, so the "as"
            // unboxing to the nullable form always succeeds for a parsed value. A null string
            // throws ArgumentNullException and an unknown name throws ArgumentException. Matching
            // is case-sensitive, and a numeric string such as "7" parses even when no member has
            // that value.
            return PartialView("PagePanel", HomeViewModel.LoadPagePanel(Enum.Parse(typeof(OneGradeEnum.CoreEngMat), CoreEngMat) as Nullable<OneGradeEnum.CoreEngMat>));
        }

        [Permission(Permission.PermissionCategory.Page, Permission.PermissionType.Open, "Admin Tools")]
        public ActionResult AdminTools()
        {
            AdminToolsViewModel ViewModel = new AdminToolsViewModel();
            ViewModel.Initialise();

            return View(ViewModel);
        }

        [Permission(Permission.PermissionCategory.Page, Permission.PermissionType.Open, "Admin Tools")]
        public PartialViewResult ErrorLogTab()
        {
            // The model is not initialised; only its GridErrorLog is filled, and that grid alone,
            // not the model, is passed to the tab's partial view.
            AdminToolsViewModel ViewModel = new AdminToolsViewModel();

            ViewModel.GridErrorLog = AdminToolsViewModel.GenerateGridErrorLog();

            return PartialView("AdminToolsErrorLogTab", ViewModel.GridErrorLog);
        }


        [Permission(Permission.PermissionCategory.Page, Permission.PermissionType.Open, "Admin Tools")]
        public PartialViewResult GridErrorLogRefresh(bool chkShowAllRecords)
        {
            // Builds the same error-log grid as ErrorLogTab but renders it through the shared
            // "Grid" partial view instead of the tab view.
            return PartialView("Grid", AdminToolsViewModel.GenerateGridErrorLog());
        }

        [Permission(Permission.PermissionCategory.Page, Permission.PermissionType.Open, "Admin Tools")]
        public Grid GridErrorLog()
        {
            return AdminToolsViewModel.GenerateGridErrorLog();
        }

        [Permission(Permission.PermissionCategory.Page, Permission.PermissionType.Open, "Admin Tools")]
        public PartialViewResult SystemInfoTab()
        {
            return PartialView("AdminToolsSystemInfoTab", AdminToolsViewModel.GenerateSystemInfoTab());
        }

        [Permission(Permission.PermissionCategory.Page, Permission.PermissionType.Open, "Admin Tools")]
        public PartialViewResult Office365Tab()
        {
            return PartialView("AdminToolsOffice365Tab");
        }

        [Permission(Permission.PermissionCategory.Page, Permission.PermissionType.Open, "Admin Tools")]
        public PartialViewResult CheckConnectionToMicrosoftGraphWebsite()
        {
            // The check runs before the status partial is returned, and no model is passed, so the
            // view gets nothing from this call directly.
            Office365.CheckConnectionToMicrosoftGraphWebsite();
            
            return PartialView("AdminToolsOffice365ConnectionStatus");
        }


        [Permission(Permission.PermissionCategory.Page, Permission.PermissionType.Open, "Admin Tools")]
        public PartialViewResult AdminTools_UpdateLicencePopup()
        {
            // The popup actions only render their markup; the work is done by
            // AdminTools_UpdateLicence and AdminTools_ClearCache, whose results appear through
            // MessageViewer.
            return PartialView("AdminToolsUpdateLicence");
        }

        [Permission(Permission.PermissionCategory.Page, Permission.PermissionType.Open, "Admin Tools")]
        public PartialViewResult AdminTools_ClearCachePopup()
        {
            return PartialView("AdminToolsClearCache");
        }

        [Permission(Permission.PermissionCategory.Page, Permission.PermissionType.Open, "Admin Tools")]
        public PartialViewResult AdminTools_UpdateLicence()
        {
            return PartialView("MessageViewer", AdminToolsViewModel.UpdateLicence());
        }

        [Permission(Permission.PermissionCategory.Page, Permission.PermissionType.Open, "Admin Tools")]
        public PartialViewResult AdminTools_ClearCache()
        {
            return PartialView("MessageViewer", AdminToolsViewModel.ClearCache());
        }

        [Permission(Permission.PermissionCategory.Page, Permission.PermissionType.Open, "Admin Tools")]
        public void AdminTools_DownloadUserFile()
        {
            // Like the guide downloads below, this returns void, so MVC renders no view and any
            // file content must come from the called helper.
            Office365.DownloadUserFile();
        }

        [Permission(Permission.PermissionCategory.Page, Permission.PermissionType.Open, "Admin Tools")]
        public void AdminTools_DownloadCalendarFile()
        {
            Office365.DownloadCalendarFile();
        }


        [AllowAnonymous]
        public ActionResult NoAccess(string MessageHeader, string MessageText)
        {
            NoAccess ViewModel = new NoAccess();
            ViewModel.MessageHeader = MessageHeader;
            ViewModel.MessageText = MessageText;

            return View(ViewModel);
        }

        public void OneGradeWebTeacherGuide()
        {
            // All three guides are fetched by file name from the same "/Help/Text/" folder, so
            // renaming a PDF there means changing the matching string here.
            string fileName = "OneGradeWeb Teacher Guide.pdf";
            CodeLibrary.DownloadFile("/Help/Text/", fileName);
        }

        public void OneGradeWebEMTeacherGuide()
        {
            string fileName = "OneGradeWeb English & Maths Teacher Guide.pdf";
            CodeLibrary.DownloadFile("/Help/Text/", fileName);
        }

        public void OneGradeWebExtensionGuide()
        {
            string fileName = "OneGradeWeb Extension Guide.pdf";
            CodeLibrary.DownloadFile("/Help/Text/", fileName);
        }
    }
}
