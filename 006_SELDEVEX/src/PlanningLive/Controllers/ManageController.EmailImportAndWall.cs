/*
 * Serves part of the Manage pages: the theme record selector, the email queue and history, email
 * creators, import data sources and import history, wall post categories and the resource
 * explorer. It also holds a cache refresh that the Process Agent calls. Page actions build a view
 * model, call Initialise and render it, and grid actions call the static builder on the matching
 * view model. The email creator post returns its save result in the MessageViewer partial. Most
 * actions need Edit on System Settings, with Themes and Wall as the exceptions, and the cache
 * refresh is AllowAnonymous.
 */
using System;
using System.Web.Mvc;
using SELDEVEX;
using static SELDEVEX.Permission;

namespace PlanningLive.Controllers
{
    /// <summary>
    /// The Manage pages and grid loads that the view models name: emails and email creators,
    /// imports, wall post categories, the resource explorer and the agent's manager-cache refresh.
    /// </summary>
    public partial class ManageController
    {
        /// <summary>
        /// Only the theme record selector lives here, and it needs Edit on the Themes page rather
        /// than System Settings.
        /// </summary>
        [Permission(PermissionCategory.Page, PermissionType.Edit, "Themes")]
        public Grid ThemeDetailRecordSelector() { return ThemeDetailViewModel.ThemeDetailRecordSelector(); }

        #region Email
        [Permission(PermissionCategory.Page, PermissionType.Edit, "System Settings")]
        public ActionResult Email()
        {
            EmailViewModel model = new EmailViewModel();
            model.Initialise();
            return View(model);
        }

        /// <summary>
        /// The three email grids share CreateGridEmail and differ only by EmailGridType. Only the
        /// creator history also takes a number.
        /// </summary>
        [Permission(PermissionCategory.Page, PermissionType.Edit, "System Settings")]
        public Grid GridEmailPending() { return EmailViewModel.CreateGridEmail(EmailViewModel.EmailGridType.Pending); }

        [Permission(PermissionCategory.Page, PermissionType.Edit, "System Settings")]
        public Grid GridEmailHistory() { return EmailViewModel.CreateGridEmail(EmailViewModel.EmailGridType.EmailHistory); }

        /// <summary>
        /// The number comes from GridEmailHiddenVariables. int.Parse throws if it is missing or not
        /// a whole number, so the grid request fails instead of using a default.
        /// </summary>
        [Permission(PermissionCategory.Page, PermissionType.Edit, "System Settings")]
        public Grid GridEmailCreatorEmailHistory() { return EmailViewModel.CreateGridEmail(EmailViewModel.EmailGridType.EmailCreatorHistory, int.Parse(URLHelper.GetRequestValue("GridEmailHiddenVariables"))); }

        [Permission(PermissionCategory.Page, PermissionType.Edit, "System Settings")]
        public Grid GridEmailCreator() { return EmailViewModel.CreateGridEmailCreator(); }

        [Permission(PermissionCategory.Page, PermissionType.Edit, "System Settings")]
        public ActionResult EmailCreatorDetail()
        {
            EmailCreatorDetailViewModel model = new EmailCreatorDetailViewModel();
            model.Initialise();
            return View(model);
        }

        /// <summary>
        /// The parameter name EmailCreator is the prefix the model binder looks for when it fills
        /// the MessageCreatorView from the posted form.
        /// </summary>
        [HttpPost, Permission(PermissionCategory.Page, PermissionType.Edit, "System Settings")]
        public PartialViewResult EmailCreatorDetail(MessageCreatorView EmailCreator) { return PartialView("MessageViewer", EmailCreatorDetailViewModel.SaveEmailCreatorDetail(EmailCreator)); }

        [Permission(PermissionCategory.Page, PermissionType.Edit, "System Settings")]
        public Grid GridEmailCreatorQueue() { return EmailCreatorDetailViewModel.CreateGridQueue(); }

        [Permission(PermissionCategory.Page, PermissionType.Edit, "System Settings")]
        public Grid GridEmailCreatorHistory() { return EmailCreatorDetailViewModel.CreateGridHistory(); }
        #endregion

        #region Import
        [Permission(PermissionCategory.Page, PermissionType.Edit, "System Settings")]
        public ActionResult ImportDatasourceDetail()
        {
            ImportDatasourceDetailViewModel model = new ImportDatasourceDetailViewModel();
            model.Initialise();
            return View(model);
        }

        [Permission(PermissionCategory.Page, PermissionType.Edit, "System Settings")]
        public Grid ImportDatasourceDetailRecordSelector() { return ImportDatasourceDetailViewModel.DetailRecordSelector(); }

        [Permission(PermissionCategory.Page, PermissionType.Edit, "System Settings")]
        public ActionResult ImportHistoryDetail()
        {
            ImportHistoryDetailViewModel model = new ImportHistoryDetailViewModel();
            model.Initialise();
            return View(model);
        }

        [Permission(PermissionCategory.Page, PermissionType.Edit, "System Settings")]
        public Grid ImportHistoryDetailRecordSelector() { return ImportHistoryDetailViewModel.DetailRecordSelector(); }

        [Permission(PermissionCategory.Page, PermissionType.Edit, "System Settings")]
        public Grid GridImportHistoryError() { return ImportHistoryDetailViewModel.CreateGridImportHistoryError(); }

        /// <summary>
        /// Called by the Process Agent after an organisation structure import, with its time token.
        /// </summary>
        [AllowAnonymous]
        public void ImportOrgStructureRefreshManagerCache(string sid)
        {
            // AllowAnonymous lets the agent call this without signing in, so the sid time check
            // stands in for a sign-in. A sid that fails the check does nothing. Because the action
            // returns void, both outcomes give the same empty response, so the caller cannot tell
            // a refresh from a rejection.
            if (Encryption.DecryptCurrentTimeIsValid(sid))
                new CacheOrganisationStructureDefinition().SetCacheExpired();
        }
        #endregion

        #region Wall post categories and resources
        /// <summary>
        /// Wall post categories need Edit on the Wall page, unlike the System Settings pages around
        /// them.
        /// </summary>
        [Permission(PermissionCategory.Page, PermissionType.Edit, "Wall")]
        public ActionResult WallPostCategory()
        {
            WallPostCategoryViewModel model = new WallPostCategoryViewModel();
            model.Initialise();
            return View(model);
        }

        [Permission(PermissionCategory.Page, PermissionType.Edit, "Wall")]
        public Grid GridWallPostCategory() { return WallPostCategoryViewModel.CreateGridWallPostCategory(); }

        [Permission(PermissionCategory.Page, PermissionType.Edit, "System Settings")]
        public ActionResult ResourceExplorer()
        {
            // The view model for the resource explorer comes from the CollegeLive namespace rather
            // than from this project.
            CollegeLive.ResourceExplorerViewModel model = new CollegeLive.ResourceExplorerViewModel();
            model.Initialise();
            return View(model);
        }

        [Permission(PermissionCategory.Page, PermissionType.Edit, "System Settings")]
        public Grid GridResourceExplorer() { return CollegeLive.ResourceExplorerViewModel.CreateGridResourceExplorer(); }
        #endregion
    }
}
