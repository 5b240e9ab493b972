using System;
using System.Web.Mvc;
using SELDEVEX;

namespace PlanningLive.Controllers
{
    /// <summary>
    /// The Manage pages and grid loads that the view models name: emails and email creators,
    /// imports, wall post categories, the resource explorer and the agent's manager-cache refresh.
    /// </summary>
    public partial class ManageController
    {
        public Grid ThemeDetailRecordSelector() { return ThemeDetailViewModel.ThemeDetailRecordSelector(); }

        #region Email
        public ActionResult Email()
        {
            EmailViewModel model = new EmailViewModel();
            model.Initialise();
            return View(model);
        }

        public Grid GridEmailPending() { return EmailViewModel.CreateGridEmail(EmailViewModel.EmailGridType.Pending); }

        public Grid GridEmailHistory() { return EmailViewModel.CreateGridEmail(EmailViewModel.EmailGridType.EmailHistory); }

        public Grid GridEmailCreatorEmailHistory() { return EmailViewModel.CreateGridEmail(EmailViewModel.EmailGridType.EmailCreatorHistory, int.Parse(URLHelper.GetRequestValue("GridEmailHiddenVariables"))); }

        public Grid GridEmailCreator() { return EmailViewModel.CreateGridEmailCreator(); }

        public ActionResult EmailCreatorDetail()
        {
            EmailCreatorDetailViewModel model = new EmailCreatorDetailViewModel();
            model.Initialise();
            return View(model);
        }

        [HttpPost]
        public PartialViewResult EmailCreatorDetail(MessageCreatorView EmailCreator) { return PartialView("MessageViewer", EmailCreatorDetailViewModel.SaveEmailCreatorDetail(EmailCreator)); }

        public Grid GridEmailCreatorQueue() { return EmailCreatorDetailViewModel.CreateGridQueue(); }

        public Grid GridEmailCreatorHistory() { return EmailCreatorDetailViewModel.CreateGridHistory(); }
        #endregion

        #region Import
        public ActionResult ImportDatasourceDetail()
        {
            ImportDatasourceDetailViewModel model = new ImportDatasourceDetailViewModel();
            model.Initialise();
            return View(model);
        }

        public Grid ImportDatasourceDetailRecordSelector() { return ImportDatasourceDetailViewModel.DetailRecordSelector(); }

        public ActionResult ImportHistoryDetail()
        {
            ImportHistoryDetailViewModel model = new ImportHistoryDetailViewModel();
            model.Initialise();
            return View(model);
        }

        public Grid ImportHistoryDetailRecordSelector() { return ImportHistoryDetailViewModel.DetailRecordSelector(); }

        public Grid GridImportHistoryError() { return ImportHistoryDetailViewModel.CreateGridImportHistoryError(); }

        /// <summary>
        /// Called by the Process Agent after an organisation structure import, with its time token.
        /// </summary>
        [AllowAnonymous]
        public void ImportOrgStructureRefreshManagerCache(string sid)
        {
            if (Encryption.DecryptCurrentTimeIsValid(sid))
                new CacheOrganisationStructureDefinition().SetCacheExpired();
        }
        #endregion

        #region Wall post categories and resources
        public ActionResult WallPostCategory()
        {
            WallPostCategoryViewModel model = new WallPostCategoryViewModel();
            model.Initialise();
            return View(model);
        }

        public Grid GridWallPostCategory() { return WallPostCategoryViewModel.CreateGridWallPostCategory(); }

        public ActionResult ResourceExplorer()
        {
            CollegeLive.ResourceExplorerViewModel model = new CollegeLive.ResourceExplorerViewModel();
            model.Initialise();
            return View(model);
        }

        public Grid GridResourceExplorer() { return CollegeLive.ResourceExplorerViewModel.CreateGridResourceExplorer(); }
        #endregion
    }
}
