/*
 * Offers a sign-in, claim listing and sign-out for testing OpenID Connect, each usable only while
 * a debugger is attached and the configuration reports OAuth mode. Login checks both conditions
 * and sends an already signed-in user to WhoAmI. Otherwise it asks the OWIN OpenIdConnect
 * middleware for a challenge that returns to the absolute WhoAmI URL. WhoAmI prints the signed-in
 * principal's name, authentication type and claims as plain text. Logout signs out of both the
 * cookie and OpenIdConnect schemes.
 */
using Microsoft.Owin.Security;
using Microsoft.Owin.Security.OpenIdConnect;
using BrileDor.Helpers;
using System;
using System.Linq;
using System.Security.Claims;
using System.Text;
using System.Web;
using System.Web.Mvc;

namespace BrileDor.Controllers
{
    public class EntraTestController : Controller
    {
        [AllowAnonymous]
        public void Login()
        {
            // Throwing, rather than returning, ends the request with an error whenever no debugger
            // is attached, so these actions do nothing on a normal run.
            if (!System.Diagnostics.Debugger.IsAttached)
            {
                throw new Exception("Restricted");
            }
            if (!ConfigHelper.IsOAuth())
            {
                throw new Exception("This app is not set to OAuth");
            }
            // If already logged in, go straight to WhoAmI
            if (Request.IsAuthenticated)
            {
                // The return below keeps the challenge from also being issued after this redirect.
                Response.Redirect(Url.Action("WhoAmI"));
                return;
            }

            // Where should OIDC send us AFTER sign-in?
            string redirectAfterLogin = Url.Action("WhoAmI", "EntraTest", null, Request.Url.Scheme);

            // Kick off the OIDC sign-in
            EntraChallenge(redirectAfterLogin);
        }

        /// <summary>
        /// Challenge records the OpenIdConnect scheme and the return address on the OWIN context.
        /// The middleware turns that into the sign-in redirect, and after sign-in the user is sent
        /// back to redirectURI.
        /// </summary>
        private void EntraChallenge(string redirectURI)
        {
            var ctx = HttpContext.GetOwinContext();

            // For cookie→OIDC pipeline, use the explicit scheme names Microsoft uses.
            // This centers on "OpenIdConnect" and "Cookies" (ASP.NET_SessionId is separate).
            ctx.Authentication.Challenge(
                new AuthenticationProperties { RedirectUri = redirectURI },
                new[] { OpenIdConnectAuthenticationDefaults.AuthenticationType } // "OpenIdConnect"
            );
        }

        // Requires sign-in (OIDC)
        [Authorize]
        public ActionResult WhoAmI()
        {
            if (!System.Diagnostics.Debugger.IsAttached)
            {
                throw new Exception("Restricted");
            }
            if (!ConfigHelper.IsOAuth())
            {
                throw new Exception("This app is not set to OAuth");
            }
            // The cast yields null when User is not a ClaimsPrincipal, and the next check turns
            // that case into a plain message.
            var user = User as ClaimsPrincipal;
            if (user == null || !user.Identity.IsAuthenticated)
                return Content("Not authenticated.");

            var sb = new StringBuilder();
            sb.AppendLine("Identity name: " + user.Identity.Name);
            sb.AppendLine("Authentication type: " + user.Identity.AuthenticationType);
            sb.AppendLine();
            sb.AppendLine("Claims:");
            // Claims are sorted by type so the listing comes out in a predictable order.
            foreach (var c in user.Claims.OrderBy(c => c.Type))
            {
                sb.AppendLine(c.Type + " = " + c.Value);
            }

            return Content(sb.ToString(), "text/plain");
        }

        [AllowAnonymous]
        public ActionResult Logout()
        {
            if (!System.Diagnostics.Debugger.IsAttached)
            {
                throw new Exception("Restricted");
            }
            if (!ConfigHelper.IsOAuth())
            {
                throw new Exception("This app is not set to OAuth");
            }
            var ctx = HttpContext.GetOwinContext();
            // Both schemes are named, so the local cookie sign-in is cleared and a sign-out is
            // also recorded for OpenIdConnect.
            ctx.Authentication.SignOut("Cookies", OpenIdConnectAuthenticationDefaults.AuthenticationType);
            return Content("Signed out.");
        }
    }
}
