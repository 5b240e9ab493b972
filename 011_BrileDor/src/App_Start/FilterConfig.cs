using System.Web.Mvc;

namespace BrileDor
{
    public class FilterConfig
    {
        /// <summary>Every action needs a signed-in user unless it is marked [AllowAnonymous] (sign-in and error pages).</summary>
        public static void RegisterGlobalFilters(GlobalFilterCollection filters)
        {
            filters.Add(new HandleErrorAttribute());
            filters.Add(new AuthorizeAttribute());
        }
    }
}
