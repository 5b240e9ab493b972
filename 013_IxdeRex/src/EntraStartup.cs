using Microsoft.Owin;
using Microsoft.Owin.Security;
using Microsoft.Owin.Security.Cookies;
using Microsoft.Owin.Security.OpenIdConnect;
using Microsoft.IdentityModel.Protocols.OpenIdConnect;
using Owin;
using System;
using System.Configuration;
using System.IO;
using System.Linq;
using System.Security.Claims;
using System.Security.Cryptography.X509Certificates;
using System.Threading.Tasks;

namespace IxdeRex
{
    /// <summary>
    /// OWIN Startup class for Microsoft Entra ID (Azure AD) OpenID Connect authentication.
    /// This class configures the application to use Entra ID for authentication when enabled.
    /// </summary>
    public class EntraStartup
    {
        /// <summary>
        /// Configures the OWIN middleware pipeline for Entra ID authentication.
        /// Only activates when OGP_AUTH_MODE is set to "OAUTH" in application configuration.
        /// </summary>
        /// <param name="app">The OWIN application builder.</param>
        public void Configuration(IAppBuilder app)
        {
            // Only configure Entra if OAuth mode is enabled
            if (!string.Equals(ConfigurationManager.AppSettings["OGP_AUTH_MODE"], "OAUTH", StringComparison.OrdinalIgnoreCase))
            {
                // Leaving early registers neither the cookie middleware nor the OpenID Connect
                // middleware, so no sign-in through this path is available.
                return;
            }

            // Read configuration from Web.config
            var tenantId = ConfigurationManager.AppSettings["OGP_OAUTH_TENANTID"];
            // A non-blank secret selects the secret-based flow below; otherwise certificate
            // settings must load.
            var appId = ConfigurationManager.AppSettings["OGP_OAUTH_APPID"];
            var secret = ConfigurationManager.AppSettings["OGP_OAUTH_SECRETCODE"];

            // Validate required settings
            if (string.IsNullOrWhiteSpace(tenantId) || string.IsNullOrWhiteSpace(appId))
            {
                throw new InvalidOperationException(
                    "OGP_OAUTH_TENANTID or OGP_OAUTH_APPID is missing or empty.");
            }

            // Check if we have a client secret or need to use certificate
            bool usingClientSecret = !string.IsNullOrWhiteSpace(secret);
            // The certificate is loaded only to check the configuration at startup, so bad
            // settings stop the application before any request is served.
            if (!usingClientSecret)
            {
                // Try to load certificate if no secret is provided
                var cert = LoadCertificateFromConfig();
                if (cert == null)
                {
                    throw new InvalidOperationException(
                        "No client secret configured and certificate could not be loaded. " +
                        "Either set OGP_OAUTH_SECRETCODE, or configure certificate settings correctly.");
                }
            }

            // Construct authority URL for Entra ID
            string authority = $"https://login.microsoftonline.com/{tenantId}/v2.0";

            // Configure default authentication type
            app.SetDefaultSignInAsAuthenticationType("Cookies");
            
            // Enable cookie-based authentication for the MVC application
            app.UseCookieAuthentication(new CookieAuthenticationOptions
            {
                AuthenticationType = "Cookies",
                CookieSecure = CookieSecureOption.Always,
                CookieSameSite = SameSiteMode.None
            });

            // Configure OpenID Connect with Microsoft Entra ID
            var oidcOptions = new OpenIdConnectAuthenticationOptions
            {
                ClientId = appId,
                Authority = authority,

                // Request basic identity information
                Scope = "openid profile email",
                
                // OpenID Connect discovery document
                MetadataAddress = $"{authority}/.well-known/openid-configuration",

                // Token validation parameters
                TokenValidationParameters = new Microsoft.IdentityModel.Tokens.TokenValidationParameters
                {
                    // Validate that the token is issued by the correct issuer
                    ValidateIssuer = true,
                    
                    // Allow some clock skew to account for time differences
                    ClockSkew = TimeSpan.FromMinutes(5)
                },

                // Configure notifications for authentication events
                Notifications = new OpenIdConnectAuthenticationNotifications
                {
                    // Set redirect URIs before redirecting to the identity provider
                    RedirectToIdentityProvider = context =>
                    {
                        // Build the redirect URI using the current request
                        var request = context.Request;
                        var redirectUri = $"{request.Scheme}://{request.Host.ToString()}{request.PathBase.ToString()}";
                        
                        // Set the redirect URI in the protocol message
                        context.ProtocolMessage.RedirectUri = redirectUri + "/signin-oidc";
                        
                        // Set post-logout redirect URI
                        context.ProtocolMessage.PostLogoutRedirectUri = redirectUri + "/";
                        
                        return Task.CompletedTask;
                    },

                    // Handle the authentication ticket after successful token validation
                    SecurityTokenValidated = context =>
                    {
                        var identity = context.AuthenticationTicket.Identity;

                        // Map claims from the identity token
                        var name = identity.FindFirst("name")?.Value
                                   ?? identity.FindFirst("http://schemas.xmlsoap.org/ws/2005/05/identity/claims/name")?.Value;
                        
                        // The fallback order is preferred_username, then UPN, then email address.
                        // The first one present becomes the NameIdentifier.
                        var nameIdentifier = identity.FindFirst("preferred_username")?.Value
                                            ?? identity.FindFirst("http://schemas.xmlsoap.org/ws/2005/05/identity/claims/upn")?.Value
                                            ?? identity.FindFirst("http://schemas.xmlsoap.org/ws/2005/05/identity/claims/emailaddress")?.Value;

                        // Create a new identity with claims that work with the existing app
                        var claims = identity.Claims.ToList();
                        
                        // A Name claim already in the token wins; one is added only when none is
                        // present and a value was found.
                        if (!string.IsNullOrEmpty(name) && !claims.Any(c => c.Type == ClaimTypes.Name))
                        {
                            claims.Add(new Claim(ClaimTypes.Name, name));
                        }
                        
                        // As with Name, an existing NameIdentifier claim is never replaced.
                        if (!string.IsNullOrEmpty(nameIdentifier) && !claims.Any(c => c.Type == ClaimTypes.NameIdentifier))
                        {
                            claims.Add(new Claim(ClaimTypes.NameIdentifier, nameIdentifier));
                        }

                        // Create new claims identity compatible with existing authentication
                        var expandedIdentity = new ClaimsIdentity(claims, "Cookies", ClaimTypes.Name, ClaimTypes.Role);
                        // The original ticket properties are carried over, so redirect and sign-in
                        // state set before the round trip is kept.
                        context.AuthenticationTicket = new AuthenticationTicket(expandedIdentity, context.AuthenticationTicket.Properties);

                        return Task.CompletedTask;
                    },

                    // Handle authentication failures
                    AuthenticationFailed = context =>
                    {
                        // HandleResponse stops the middleware from handling the failure itself, so
                        // only the redirect below reaches the browser.
                        context.HandleResponse();
                        // The message is escaped because it is placed in a query string.
                        var errorMessage = Uri.EscapeDataString(context.Exception.Message);
                        context.Response.Redirect($"/Error/index?msg={errorMessage}");
                        return Task.CompletedTask;
                    }
                }
            };

            // Configure authentication flow based on auth method
            if (usingClientSecret)
            {
                // Use hybrid flow with client secret
                oidcOptions.ClientSecret = secret;
                // Requesting a code as well as an ID token is only done when a client secret is
                // available.
                oidcOptions.ResponseType = "code id_token";
            }
            else
            {
                // Use implicit flow for certificate-based authentication
                oidcOptions.ResponseType = "id_token";
            }

            // Register the OpenID Connect middleware
            app.UseOpenIdConnectAuthentication(oidcOptions);
        }

        /// <summary>
        /// Loads an X509Certificate2 based on the OGP_OAUTH_CERTIFICATE* appSettings.
        /// </summary>
        private static X509Certificate2 LoadCertificateFromConfig()
        {
            var certType = ConfigurationManager.AppSettings["OGP_OAUTH_CERTIFICATETYPE"];
            // PFX reads the location setting, while PFX64 and CERT read the data setting.
            var certData = ConfigurationManager.AppSettings["OGP_OAUTH_CERTIFICATEDATA"];
            var certPassword = ConfigurationManager.AppSettings["OGP_OAUTH_CERTIFICATEPASSWORD"];
            var certLocation = ConfigurationManager.AppSettings["OGP_OAUTH_CERTIFICATELOCATION"];

            // A missing type returns null, so the caller reports that neither a secret nor a
            // certificate is configured.
            if (string.IsNullOrWhiteSpace(certType))
            {
                return null;
            }

            // Comparison ignores case and surrounding spaces, so " pfx64 " matches PFX64.
            string certTypeNormalized = certType.Trim().ToUpperInvariant();

            switch (certTypeNormalized)
            {
                case "PFX":
                    if (string.IsNullOrWhiteSpace(certLocation))
                    {
                        throw new InvalidOperationException(
                            "OGP_OAUTH_CERTIFICATETYPE=PfxFile but OGP_OAUTH_CERTIFICATEDATA (PFX path) is empty.");
                    }

                    var pfxPath = certLocation;
                    // A relative path is resolved against the application base directory. For
                    // example, "certs\a.pfx" becomes BaseDirectory\certs\a.pfx.
                    if (!Path.IsPathRooted(pfxPath))
                    {
                        // Resolve relative to site root
                        pfxPath = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, pfxPath);
                    }

                    // An empty password uses the constructor without a password.
                    if (!string.IsNullOrEmpty(certPassword))
                    {
                        return new X509Certificate2(pfxPath, certPassword);
                    }

                    return new X509Certificate2(pfxPath);

                case "PFX64":
                    if (string.IsNullOrWhiteSpace(certData))
                    {
                        throw new InvalidOperationException(
                            "OGP_OAUTH_CERTIFICATETYPE=PfxBase64 but OGP_OAUTH_CERTIFICATEDATA (base64) is empty.");
                    }

                    // Invalid base64 throws FormatException here, which also stops startup.
                    var pfxBytes = Convert.FromBase64String(certData);

                    if (!string.IsNullOrEmpty(certPassword))
                    {
                        return new X509Certificate2(pfxBytes, certPassword);
                    }

                    return new X509Certificate2(pfxBytes);

                case "CERT":
                    if (string.IsNullOrWhiteSpace(certData))
                    {
                        throw new InvalidOperationException(
                            "OGP_OAUTH_CERTIFICATETYPE=Store but OGP_OAUTH_CERTIFICATEDATA (thumbprint) is empty.");
                    }

                    // Spaces are removed so a thumbprint copied with separators still matches, for
                    // example "AB CD 12" becomes "ABCD12".
                    var thumbprint = certData.Replace(" ", string.Empty);
                    // The location setting is split as "Location/StoreName" and defaults to
                    // CurrentUser/My. For example, "LocalMachine/Root" gives LocalMachine and
                    // Root.
                    var locationParts = (certLocation ?? "CurrentUser/My").Split('/');
                    var storeLocationString = locationParts[0];
                    var storeNameString = locationParts.Length > 1 ? locationParts[1] : "My";

                    // Only "LocalMachine" in any case selects the machine store; any other value
                    // falls back to CurrentUser.
                    var storeLocation = storeLocationString.Equals("LocalMachine", StringComparison.OrdinalIgnoreCase)
                        ? StoreLocation.LocalMachine
                        : StoreLocation.CurrentUser;

                    // The store name is parsed ignoring case, and a name that does not parse falls
                    // back to My.
                    if (!Enum.TryParse<StoreName>(storeNameString, true, out var storeName))
                    {
                        storeName = StoreName.My;
                    }

                    using (var store = new X509Store(storeName, storeLocation))
                    {
                        store.Open(OpenFlags.ReadOnly);
                        // With validOnly false, certificates are matched without checking validity
                        // or trust.
                        var certs = store.Certificates.Find(
                            X509FindType.FindByThumbprint,
                            thumbprint,
                            validOnly: false);

                        if (certs == null || certs.Count == 0)
                        {
                            throw new InvalidOperationException(
                                $"Certificate with thumbprint '{thumbprint}' not found in {storeLocation}/{storeName}.");
                        }

                        // When several certificates match, the first one found is returned.
                        return certs[0];
                    }

                // Any type other than PFX, PFX64 or CERT stops startup.
                default:
                    throw new InvalidOperationException(
                        $"Unsupported OGP_OAUTH_CERTIFICATETYPE '{certType}'. Expected 'Pfx', 'Pfx64' or 'CERT'.");
            }
        }
    }
}
