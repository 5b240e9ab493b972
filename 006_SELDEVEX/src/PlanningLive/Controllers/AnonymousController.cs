/*
 * Serves the index view, clears the admin cache when given a valid sid, and returns the stored
 * theme CSS as text/css.
 */
using System;
using System.Web.Mvc;
using SELDEVEX;

namespace PlanningLive.Controllers
{
    public partial class AnonymousController : Controller
    {
        public ActionResult Index()
        {
            return View();
        }

        #region Styles and Scripts

        [AllowAnonymous]
        public void ClearCache(string sid)
        {
            // If the sid fails the check, nothing happens and nothing is returned.
            if (EncryptionQuavaRo.DecryptCurrentTimeIsValid(sid))
                AdminToolsViewModel.ClearCache();
        }

        public ContentResult GetTheme()
        {
            return Content(SELDEVEX.ApplicationHelper.GetApplicationValue(ApplicationHelper.ApplicationVariable.ThemeCSS), "text/css");
        }
        #endregion
    }
}
