global using DataCache = BrileDor.Cache.DataCache;
using System.Web;
using System.Web.Mvc;
using System.Web.Routing;

[assembly: Microsoft.Owin.OwinStartup(typeof(IxdeRex.EntraStartup))]

namespace BrileDor
{
    /// <summary>The web application: registers the global filters and the routes at start.</summary>
    public class MvcApplication : HttpApplication
    {
        protected void Application_Start()
        {
            FilterConfig.RegisterGlobalFilters(GlobalFilters.Filters);
            RouteConfig.RegisterRoutes(RouteTable.Routes);
        }
    }
}
