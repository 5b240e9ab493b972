/*
 * Handles forms log-in and log-off, the Office 365 return step, and the pages and grid or
 * drop-down loads for users and permission groups. The class-level Authorize makes every action
 * need a signed-in user, except the two Login actions, which are AllowAnonymous. Each user action
 * carries the Edit permission for the Manage Users page, and each group action carries the Edit
 * permission for the Permission Group page. Page actions build a view model, call Initialise and
 * render it. Grid and list actions hand straight to a view model, and posts return the save result
 * through the MessageViewer partial.
 */
using System.Web.Mvc;
using System.Web.Security;
using SELDEVEX;
using static SELDEVEX.Permission;

namespace PlanningLive.Controllers
{
    /// <summary>
    /// Log-in (the forms authentication page that [Authorize] sends users to), users and
    /// permission groups.
    /// </summary>
    [Authorize]
    public class AccountController : baseController
    {
        #region Log in
        [AllowAnonymous]
        public ActionResult Login(string ReturnUrl)
        {
            // Kept so that the form can post the return address back along with the credentials.
            ViewBag.ReturnUrl = ReturnUrl;
            return View();
        }

        [AllowAnonymous, HttpPost]
        public ActionResult Login(string UserName, string Password, string ReturnUrl)
        {
            // A wrong name and a wrong password give the same message. The form is shown again
            // with the return address kept, so a retry still lands on the page that was first
            // asked for.
            if (!Security.IsUserValid(UserName, Password))
            {
                ViewBag.ReturnUrl = ReturnUrl;
                ViewBag.Message = "The user name or password is incorrect.";
                return View();
            }
            // Passing false makes the authentication cookie last only for the browser session. The
            // session values for the user are set before the login is recorded.
            FormsAuthentication.SetAuthCookie(UserName, false);
            SessionHelper.SetValuesOnLogin(UserName);
            SessionHelper.RecordUserLogin();
            // Url.IsLocalUrl is false for a null, empty or absolute address on another host, so
            // only a path within this site is followed. Anything else, such as a missing
            // ReturnUrl, goes to the site root.
            return Redirect(Url.IsLocalUrl(ReturnUrl) ? ReturnUrl : "~/");
        }

        /// <summary>
        /// This action has no AllowAnonymous, so only a signed-in user can reach it, and it answers
        /// a plain GET.
        /// </summary>
        public ActionResult LogOff()
        {
            // The authentication cookie is removed before the session is ended, and the user is
            // then sent to the log-in page.
            FormsAuthentication.SignOut();
            SessionHelper.EndSession();
            return RedirectToAction("Login");
        }

        /// <summary>
        /// Office 365 sends the user back here (Office365.RedirectURL) with the code that is
        /// exchanged for the access and refresh tokens, and the state of the session's log-in link.
        /// </summary>
        public ActionResult Office365LoginConfirmed(string code, string state)
        {
            // The state must match the one stored in the session when its log-in link was made. A
            // missing state, or one from another session, gets 400 Bad Request, and the code is
            // never exchanged for tokens. With no AllowAnonymous, the user must already be signed
            // in to reach this.
            if (string.IsNullOrEmpty(state) || state != SessionHelper.GetSessionValue(SessionHelper.SessionVariable.Office365State))
                return new HttpStatusCodeResult(System.Net.HttpStatusCode.BadRequest);
            Office365.GenerateAccessToken(code);
            return Redirect("~/");
        }
        #endregion

        #region Users
        /// <summary>
        /// Every Permission attribute in this region names the Manage Users page with Edit, so one
        /// permission covers all user management.
        /// </summary>
        [Permission(PermissionCategory.Page, PermissionType.Edit, "Manage Users")]
        public ActionResult ManageUser()
        {
            UserViewModel model = new UserViewModel();
            model.Initialise();
            return View(model);
        }

        [Permission(PermissionCategory.Page, PermissionType.Edit, "Manage Users")]
        public Grid GridUser()
        {
            // The grid's hidden variable carries a number, which GetPermissionGroupType turns into
            // the group type passed to the grid builder. int.Parse throws if the value is not a
            // whole number, so the request fails instead of falling back to a default.
            return UserViewModel.CreateGridUser(GetPermissionGroupType(int.Parse(URLHelper.GetRequestValue("GridUserHiddenVariables"))));
        }

        [Permission(PermissionCategory.Page, PermissionType.Edit, "Manage Users")]
        public ActionResult ManageUserDetail()
        {
            UserDetailViewModel model = new UserDetailViewModel();
            model.Initialise();
            return View(model);
        }

        /// <summary>
        /// Unlike its neighbours, this selector is built on a fresh instance rather than by a
        /// static method.
        /// </summary>
        [Permission(PermissionCategory.Page, PermissionType.Edit, "Manage Users")]
        public Grid UserDetailRecordSelector() { return new UserDetailViewModel().CreateUserDetailRecordSelector(); }

        [Permission(PermissionCategory.Page, PermissionType.Edit, "Manage Users")]
        public Grid GridPermissionGroupUser() { return UserDetailViewModel.CreateGridPermissionGroupUser(); }

        [Permission(PermissionCategory.Page, PermissionType.Edit, "Manage Users")]
        public Grid GridManageUserDetailStudent() { return UserDetailViewModel.CreateGridStudent(); }

        [Permission(PermissionCategory.Page, PermissionType.Edit, "Manage Users")]
        public Grid GridManageUserDetailEngMatStudent() { return UserDetailViewModel.CreateGridEngMatStudent(); }

        [Permission(PermissionCategory.Page, PermissionType.Edit, "Manage Users")]
        public DropDownList LoadDDLManageUserDetailStudent() { return UserDetailViewModel.LoadDDLManageUserDetailStudent(); }

        [Permission(PermissionCategory.Page, PermissionType.Edit, "Manage Users")]
        public DropDownList LoadDDLManageUserDetailEngMatStudent() { return UserDetailViewModel.LoadDDLManageUserDetailEngMatStudent(); }

        [Permission(PermissionCategory.Page, PermissionType.Edit, "Manage Users")]
        public DropDownList LoadDDLPermissionGroupID() { return UserDetailViewModel.LoadDDLPermissionGroupID(); }

        [Permission(PermissionCategory.Page, PermissionType.Edit, "Manage Users")]
        public DropDownList LoadDDLManageUserGridPermissionGroupID() { return UserDetailViewModel.LoadDDLManageUserGridPermissionGroupID(); }

        /// <summary>
        /// The GET shows the set-password form, and the POST of the same name saves it.
        /// </summary>
        [Permission(PermissionCategory.Page, PermissionType.Edit, "Manage Users")]
        public ActionResult UserSetPassword()
        {
            UserSetPasswordViewModel model = new UserSetPasswordViewModel();
            model.Initialise();
            return View(model);
        }

        /// <summary>
        /// The bound model does the save itself, and its result is shown through the MessageViewer
        /// partial rather than a full page.
        /// </summary>
        [HttpPost, Permission(PermissionCategory.Page, PermissionType.Edit, "Manage Users")]
        public PartialViewResult UserSetPassword(UserSetPasswordViewModel model) { return PartialView("MessageViewer", model.SavePassword()); }

        [Permission(PermissionCategory.Page, PermissionType.Edit, "Manage Users")]
        public ActionResult UserEmailPassword()
        {
            UserEmailPasswordViewModel model = new UserEmailPasswordViewModel();
            model.Initialise();
            return View(model);
        }

        /// <summary>
        /// This follows the same pattern as the password save: the result of EmailPassword goes to
        /// the MessageViewer partial.
        /// </summary>
        [HttpPost, Permission(PermissionCategory.Page, PermissionType.Edit, "Manage Users")]
        public PartialViewResult UserEmailPassword(UserEmailPasswordViewModel model) { return PartialView("MessageViewer", model.EmailPassword()); }
        #endregion

        #region Permission Groups
        /// <summary>
        /// Every action in this region names the Permission Group page with Edit, which is separate
        /// from Manage Users.
        /// </summary>
        [Permission(PermissionCategory.Page, PermissionType.Edit, "Permission Group")]
        public ActionResult PermissionGroup()
        {
            PermissionGroupViewModel model = new PermissionGroupViewModel();
            model.Initialise();
            return View(model);
        }

        [Permission(PermissionCategory.Page, PermissionType.Edit, "Permission Group")]
        public Grid GridPermissionGroup()
        {
            // Works like GridUser, but reads GridPermissionGroupHiddenVariables, and a non-numeric
            // value throws in the same way.
            return PermissionGroupViewModel.CreatePermissionGroupGrid(GetPermissionGroupType(int.Parse(URLHelper.GetRequestValue("GridPermissionGroupHiddenVariables"))));
        }

        [Permission(PermissionCategory.Page, PermissionType.Edit, "Permission Group")]
        public ActionResult PermissionGroupDetail()
        {
            PermissionGroupDetailViewModel model = new PermissionGroupDetailViewModel();
            model.Initialise();
            return View(model);
        }

        /// <summary>
        /// Unlike the user saves, the bound model is passed to a static SavePermissionDetail
        /// instead of saving itself.
        /// </summary>
        [HttpPost, Permission(PermissionCategory.Page, PermissionType.Edit, "Permission Group")]
        public PartialViewResult PermissionGroupDetail(PermissionGroupDetailViewModel model) { return PartialView("MessageViewer", PermissionGroupDetailViewModel.SavePermissionDetail(model)); }

        [Permission(PermissionCategory.Page, PermissionType.Edit, "Permission Group")]
        public Grid PermissionGroupDetailRecordSelector() { return new PermissionGroupDetailViewModel().PermissionGroupDetailRecordSelector(); }

        /// <summary>
        /// Permissions, dashboard permissions and users each have a grid and an Add grid, all built
        /// by static methods on PermissionGroupDetailViewModel.
        /// </summary>
        [Permission(PermissionCategory.Page, PermissionType.Edit, "Permission Group")]
        public Grid GridPermissionGroupPermission() { return PermissionGroupDetailViewModel.CreateGridPermissionGroupPermission(); }

        [Permission(PermissionCategory.Page, PermissionType.Edit, "Permission Group")]
        public Grid GridAddPermissionGroupPermission() { return PermissionGroupDetailViewModel.CreateGridAddPermissionGroupPermission(); }

        [Permission(PermissionCategory.Page, PermissionType.Edit, "Permission Group")]
        public Grid GridPermissionGroupPermissionDashboard() { return PermissionGroupDetailViewModel.CreateGridPermissionGroupPermissionDashboard(); }

        [Permission(PermissionCategory.Page, PermissionType.Edit, "Permission Group")]
        public Grid GridAddPermissionGroupPermissionDashboard() { return PermissionGroupDetailViewModel.CreateGridAddPermissionGroupPermissionDashboard(); }

        [Permission(PermissionCategory.Page, PermissionType.Edit, "Permission Group")]
        public Grid GridUserPermissionGroup() { return PermissionGroupDetailViewModel.CreateGridUserPermissionGroup(); }

        [Permission(PermissionCategory.Page, PermissionType.Edit, "Permission Group")]
        public Grid GridAddUserPermissionGroup() { return PermissionGroupDetailViewModel.CreateGridAddUserPermissionGroup(); }
        #endregion
    }
}
