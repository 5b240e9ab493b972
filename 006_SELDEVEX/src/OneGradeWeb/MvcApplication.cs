using System.Web;
using System.Web.Mvc;
using System.Web.Routing;
using SELDEVEX;

namespace OneGradeWeb
{
    /// <summary>
    /// The web application (Global.asax): routes, the application start-up (connection string,
    /// database check, licences, theme) and the per-session start-up checks.
    /// </summary>
    public class MvcApplication : HttpApplication
    {
        protected void Application_Start()
        {
            RouteTable.Routes.IgnoreRoute("{resource}.axd/{*pathInfo}");
            RouteTable.Routes.MapRoute("Default", "{controller}/{action}/{id}", new { controller = "Home", action = "Index", id = UrlParameter.Optional });
            ApplicationHelper.ApplicationStartup();
        }

        protected void Session_Start()
        {
            SessionHelper.SessionStartup();
        }
    }
}
