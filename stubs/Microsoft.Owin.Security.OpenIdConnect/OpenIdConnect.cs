// Stand-in for Microsoft.Owin.Security.OpenIdConnect.dll: the options, notifications and registration of the OpenID
// Connect sign-in; there is no Entra ID here, so it sends no one to a sign-in server.
using System;
using System.Threading.Tasks;
using Microsoft.IdentityModel.Protocols.OpenIdConnect;
using Microsoft.IdentityModel.Tokens;
using Microsoft.Owin.Security.OpenIdConnect;

namespace Microsoft.Owin.Security.OpenIdConnect
{
    public static class OpenIdConnectAuthenticationDefaults
    {
        public const string AuthenticationType = "OpenIdConnect";
    }

    /// <summary>One notification type for the three events the callers handle.</summary>
    public class OpenIdConnectNotification
    {
        public OpenIdConnectNotification(IOwinContext context) { OwinContext = context; }
        public IOwinContext OwinContext { get; }
        public IOwinRequest Request => OwinContext.Request;
        public IOwinResponse Response => OwinContext.Response;
        public OpenIdConnectMessage ProtocolMessage { get; set; }
        public AuthenticationTicket AuthenticationTicket { get; set; }
        public Exception Exception { get; set; }
        public bool Handled { get; private set; }
        public void HandleResponse() { Handled = true; }
    }

    public class OpenIdConnectAuthenticationNotifications
    {
        public Func<OpenIdConnectNotification, Task> RedirectToIdentityProvider { get; set; }
        public Func<OpenIdConnectNotification, Task> SecurityTokenValidated { get; set; }
        public Func<OpenIdConnectNotification, Task> AuthenticationFailed { get; set; }
    }

    public class OpenIdConnectAuthenticationOptions
    {
        public string AuthenticationType { get; set; } = OpenIdConnectAuthenticationDefaults.AuthenticationType;
        public string ClientId { get; set; }
        public string ClientSecret { get; set; }
        public string Authority { get; set; }
        public string Scope { get; set; }
        public string ResponseType { get; set; }
        public string MetadataAddress { get; set; }
        public TokenValidationParameters TokenValidationParameters { get; set; }
        /// <summary>
        /// Null unless the caller sets it, whereas Katana's options start with an empty
        /// notifications object.
        /// </summary>
        public OpenIdConnectAuthenticationNotifications Notifications { get; set; }
    }
}

namespace Owin
{
    public static class OpenIdConnectAuthenticationExtensions
    {
        public static IAppBuilder UseOpenIdConnectAuthentication(this IAppBuilder app, OpenIdConnectAuthenticationOptions options)
        {
            // Only records the options, so no handler in Notifications is ever called and no
            // challenge or sign-in happens, unlike Katana, which adds the OpenID Connect
            // middleware.
            return app.Use(options);
        }
    }
}
