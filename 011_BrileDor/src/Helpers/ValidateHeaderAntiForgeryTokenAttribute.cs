using System.Web.Helpers;
using System.Web.Mvc;

namespace BrileDor.Helpers
{
    /// <summary>
    /// Anti-forgery check for ajax posts that send the form token in the __RequestVerificationToken header
    /// instead of the form body; the cookie token comes as usual.
    /// </summary>
    public class ValidateHeaderAntiForgeryTokenAttribute : FilterAttribute, IAuthorizationFilter
    {
        public void OnAuthorization(AuthorizationContext filterContext)
        {
            var request = filterContext.HttpContext.Request;
            AntiForgery.Validate(request.Cookies[AntiForgeryConfig.CookieName]?.Value, request.Headers["__RequestVerificationToken"]);
        }
    }
}
