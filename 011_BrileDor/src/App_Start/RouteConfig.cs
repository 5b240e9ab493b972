/*
 * Skips .axd handler requests and maps controller/action/id URLs; an empty path goes to Login
 * Index.
 */
using System.Web.Mvc;
using System.Web.Routing;

namespace BrileDor
{
    public class RouteConfig
    {
        public static void RegisterRoutes(RouteCollection routes)
        {
            routes.IgnoreRoute("{resource}.axd/{*pathInfo}");
            routes.MapRoute("Default", "{controller}/{action}/{id}", new { controller = "Login", action = "Index", id = UrlParameter.Optional });
        }
    }
}
