/*
 * Runs sign-in, sign-out, restart and password change for the web application. The GET Index
 * action first checks that the database version matches the website and that the authentication
 * setup is acceptable. It then takes one of three routes: an OpenID Connect challenge, an
 * automatic Windows or demo sign-in, or the forms login page. The POST Index action checks typed
 * credentials and writes a forms authentication cookie. Every credential check goes through
 * ValidateUserPasswordLicence, which validates the user, checks licence keys and stores the
 * resulting UserDetsDTO in session through SecurityHelper; later actions read login state back
 * from there. Logout and restart work together through a SESSION_LOGGED_OUT cookie.
 */
using System;
using System.Collections.Generic;
using System.Configuration;
using System.Diagnostics;
using System.Linq;
using System.Net.Http;
using System.Web;
using System.Web.Mvc;
using System.Web.Security;
using BrileDor.BL.Extensions;
using BrileDor.Cache;
using BrileDor.Cache.DataCache;
using BrileDor.Helpers;
using Microsoft.Owin.Security;
using Microsoft.Owin.Security.Cookies;
using Microsoft.Owin.Security.OpenIdConnect;
using System.Security.Claims;
using TC.DALHelpers;
using TC.DAL.DataMGT;
using TC.DAL.DataMGT.DTO;
using TC.DAL;
using TC.DAL.Exceptions;
using TC.DAL.Extensions;
using TC.DAL.Utils;
using BrileDor.Models;

namespace BrileDor.Controllers
{
    /// <summary>
    /// Each action starts by calling SessionHelper.PerformInitFunctions and works on the
    /// HttpContext it returns. Messages reach the view through ViewBag, and the login button state
    /// reaches it through loginPageDetails.
    /// </summary>
    public class LoginController : Controller
    {
        /// <summary>
        /// Set once for the type. The parameterless StackFrame is the frame of the static field
        /// initializer, so its DeclaringType is this controller. The shortened name is combined by
        /// PathGet or PathPost into the procName used in every trace call.
        /// </summary>
        private static string _ClassName = new StackFrame().GetMethod().DeclaringType.FullName.ShortenFullNamespace();
        
        //for HTML - WebPageAuthentication
        public LoginPageDetails loginPageDetails = new LoginPageDetails
        { buttonColour = "black", EnableSubmitButton = false };

        /// <summary>
        /// Decides whether a visitor must see the login form or can be sent straight on. The order
        /// of checks matters: database validity, then the authentication configuration, then OAuth,
        /// then the logout marker, then the attempt limit, then an existing licensed login, and
        /// only then the authentication mode.
        /// </summary>
        [AllowAnonymous]
        [HttpGet]
        public ActionResult Index()
        {
            // procName tags each trace entry written during this request.
            String procName = this.PathGet(_ClassName);
            //deal with Session and Cookie variables
            var context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, procName, false, "", "");

            String cs = ConfigHelper.GetConnectionString();

            // The database is checked before any user or licence lookup, because both of those
            // read the same connection string.
            var isDbValid = ValidateDatabase(cs);
            var isValidDatabase = isDbValid.isValidDatabase;
            var dbErrMsg = isDbValid.dbErrMsg;
            if(!isValidDatabase)
            {
                // On a version mismatch the session is dropped, so no earlier login state survives
                // into the error page.
                Session.Abandon();
                ViewBag.Message = dbErrMsg;
                return View(loginPageDetails);
            }

            // A non-empty result stops the request and shows that text. The button stays disabled
            // because it keeps its initial state.
            var message = ConfigHelper.CheckAuthenticationType(context);
            if (!string.IsNullOrEmpty(message))
            {
                ViewBag.Message = message;
                return View(loginPageDetails);
            }

            //Entra or SSO
            if (ConfigHelper.IsOAuth())
            {
                // issue is true only when the request is authenticated and the session holds a
                // licensed login. It is false with an empty msg when a challenge has just been
                // issued, and false with text when validation failed.
                var challenge = EntraChallenge(procName);
                // With no message, the action returns null, which MVC treats as an empty result.
                // That leaves in place the response the OWIN challenge set up for the OpenID
                // Connect middleware.
                if (!challenge.issue)
                {
                    //user has to log in but it failed reject
                    if(!string.IsNullOrWhiteSpace(challenge.msg))
                    {
                        ViewBag.Message = challenge.msg;
                        return View(loginPageDetails);
                    }
                    else
                    {
                        //user has been redirected to Index automatically
                        return null;
                    }
                }
                //a OneGrade login has been performed
                return RedirectToAppropriatePage(System.Web.HttpContext.Current);
            }
            //SSO or EntraOAuth

            if (context.Session["SESSION_STUDENT_IMPERSONATE"] == null)
            {
                // Sets a default of false so later reads, such as the one in restart, find a
                // boolean.
                context.Session["SESSION_STUDENT_IMPERSONATE"] = false;
            }
            // logout writes this cookie in Windows and demo modes. While it exists, every visit to
            // the login page is sent back to the logout view instead of signing in again
            // automatically. restart removes it.
            if (context.Request.Cookies["SESSION_LOGGED_OUT"] != null)
            {
                return RedirectToAction("logout", "Login");
            }

            // The details come from session. On a first visit they carry whatever defaults
            // SecurityHelper provides.
            UserDetsDTO logonDetails = SecurityHelper.GetUserLoginDetails(context);

            // Three or more failed attempts recorded in the session's details block the page. For
            // example, a count of 3 shows "Too many Login Attempts" with the button disabled, and
            // a count of 2 continues.
            if(logonDetails.ErrorAttemptCount >= 3)
            {
                ViewBag.Message = "Too many Login Attempts";
                loginPageDetails.EnableSubmitButton = false;
                return View(loginPageDetails);
            }

            ViewBag.Message = "";
            ViewBag.ButtonColour = "#0000ff"; 
            ViewBag.FontColour = "#5d6d7d";
            ViewBag.ReturnUrl = "";

            // The button is enabled here, so every later return of the view offers the form unless
            // a branch below disables it again.
            loginPageDetails.EnableSubmitButton = true;
            // A session that is already logged in and holds an unexpired main licence skips
            // authentication entirely.
            if (IsLoggedInLicensed(logonDetails))
            {
                TraceHelper.TraceNonError(System.Web.HttpContext.Current, procName, "AlreadyLoggedIn");
                return RedirectToAppropriatePage(context);
            }

            //not already logged in (or logged in licensed)
            TraceHelper.TraceNonError(System.Web.HttpContext.Current, procName, "NotLoggedIn");
            // Only DemoMode and WindowsAuth take the automatic sign-in block below. Every other
            // setting falls through to the forms page.
            SystemFlagsHelper.SystemAuthType authSetting = SystemFlagsHelper.GetSystemAuthSetting();
            if (authSetting == SystemFlagsHelper.SystemAuthType.DemoMode || authSetting == SystemFlagsHelper.SystemAuthType.WindowsAuth)
            {
                string windowsUsername = "";
                bool doAutoLogin = false;
                if (authSetting == SystemFlagsHelper.SystemAuthType.DemoMode)
                {
                    TraceHelper.TraceNonError(System.Web.HttpContext.Current, procName, "DemoModeAuth");
                    // Demo mode always signs in as the fixed DEMO user, without checking whether
                    // the request is authenticated.
                    windowsUsername = "DEMO";
                    doAutoLogin = true;

                }
                else if(authSetting == SystemFlagsHelper.SystemAuthType.OAuth)
                {
                    doAutoLogin = System.Web.HttpContext.Current.Request.IsAuthenticated;
                }
                else
                {
                    TraceHelper.TraceNonError(System.Web.HttpContext.Current, procName, "WindowsAuth");
                    // The four candidates come from the request user, the IIS logon identity, the
                    // process environment user and the current Windows identity. All four are read
                    // every time, and the configuration picks one.
                    var name1 = LoginHelper.ExtractUsername(context.User.Identity.Name);
                    var name2 = LoginHelper.ExtractUsername(context.Request.LogonUserIdentity.Name);
                    var name3 = LoginHelper.ExtractUsername(Environment.UserName);
                    var name4 = LoginHelper.ExtractUsername(System.Security.Principal.WindowsIdentity.GetCurrent().Name);

                    // Any value other than "1" to "4" leaves windowsUsername empty. An
                    // authenticated request then reaches the "Missing UserID" exception below.
                    var windowsSetting = ConfigHelper.GetIWAusername(); //1, 2, 3, 4
                    if (windowsSetting == "1")
                    {
                        windowsUsername = name1;
                    }
                    else if (windowsSetting == "2")
                    {
                        windowsUsername = name2;
                    }
                    else if (windowsSetting == "3")
                    {
                        windowsUsername = name3;
                    }
                    else if (windowsSetting == "4")
                    {
                        windowsUsername = name4;
                    }
                    // Windows sign-in happens automatically only when the request already arrived
                    // authenticated. Otherwise the exception in the else branch is thrown.
                    doAutoLogin = (System.Web.HttpContext.Current.Request.IsAuthenticated);
                }

                if (doAutoLogin)
                {
                    if (!string.IsNullOrEmpty(windowsUsername))
                    {
                        // The password is empty because the identity has already been established
                        // by Windows or by demo mode.
                        var dto = ValidateUserPasswordLicence(context, authSetting, windowsUsername, "");

                        if (dto.IsLoggedInOk)
                        {
                            TraceHelper.TraceNonError(System.Web.HttpContext.Current, procName, "User is LoggedInOk");
                            ViewBag.Message = "";
                            ViewBag.Message2 = "";
                            // A valid main licence sends the user home. The session key
                            // DISPLAYGROUPCODE_QUERYSTRINGS, when set, selects the
                            // DisplayGroupCode page instead of Index.
                            if (dto.WebPlusLicenceKeyOk)
                            {
                                if (context.Session["DISPLAYGROUPCODE_QUERYSTRINGS"] == null)
                                {
                                    return RedirectToAction("Index", "Home");
                                }
                                else
                                {
                                    return RedirectToAction("DisplayGroupCode", "Home");
                                }
                            }
                            else
                            {
                                var msg = "Invalid OneGrade Plus Licence";
                                // An expired licence gets its own message with the expiry date.
                                // Any other licence failure keeps the generic text.
                                if (dto.WebPlusLicenceIsDateExpired)
                                    msg = $"OneGrade Plus Licence Expired on {dto.WebPlusLicenceDateOfExpiry.ToOnegradeDateString()}";

                                ViewBag.Message = msg;
                                TraceHelper.TraceNonError(System.Web.HttpContext.Current, procName, msg);
                                loginPageDetails.EnableSubmitButton = false;
                                return View(loginPageDetails);
                            }
                        }
                        else
                        {
                            TraceHelper.TraceNonError(System.Web.HttpContext.Current, procName, $"User Not LoggedInOk ({dto.FriendlyMsg})");
                            ViewBag.Message = dto.FriendlyMsg;
                            // Message2 is appended to rather than replaced, and the form is
                            // disabled whatever the count.
                            if (dto.ErrorAttemptCount >= 3)
                            {
                                ViewBag.Message2 += "(Max login attempts reached)";
                            }
                            loginPageDetails.EnableSubmitButton = false;
                            return View(loginPageDetails);
                        }
                    }
                    else
                    {
                        throw new SecurityException("Missing UserID for WindowsAuthentication");
                    }
                }
                else
                {
                    throw new SecurityException("User is not Authenticed for WindowsAuthentication");
                }
            }
            else
            {
                // Forms mode clears the identity fields and the logged-in flag but leaves other
                // fields as they are, such as ErrorAttemptCount, so the attempt limit still
                // applies on the next GET.
                TraceHelper.TraceNonError(System.Web.HttpContext.Current, procName, "FormsAuth");
                logonDetails.UserName = "";
                logonDetails.UserForename = "";
                logonDetails.UserSurname = "";
                logonDetails.IsLoggedInOk = false;
                logonDetails.WhenLoggedIn = DateTime.MinValue;
                logonDetails.IntegratedAuthentication = false;

                // Writing the details back makes the cleared state the session's state before the
                // form is shown.
                SecurityHelper.SetUserLoginDetails(context, logonDetails);
                return View(loginPageDetails);
            }
        }

        /// <summary>
        /// Besides returning a tuple, this also sets ViewBag.Message and disables the button on
        /// failure. The caller sets the same message again.
        /// </summary>
        private (bool isValidDatabase, string dbErrMsg) ValidateDatabase(string cs)
        {
            // Both version readings are taken up front. The display string reports a failure as
            // text, and the structured version is compared below.
            string versionWeb = SystemMGR.GetDatabaseVersionWebDisplay(cs);
            var dbv = SystemMGR.GetDatabaseVersionWeb(cs);
            var wsv = ScriptCache.GetWebsiteVersion();

            bool isValidDatabase = false;
            // The prefix test ignores case. Substring(6) removes the six characters "ERROR:", so
            // "Error: timeout" becomes "timeout" after Trim.
            if (versionWeb.ToUpper().StartsWith("ERROR:"))
            {
                ViewBag.Message = versionWeb.Substring(6).Trim();
                loginPageDetails.EnableSubmitButton = false;
                return (false, versionWeb.Substring(6).Trim());
            }
            else
            {
                // Only major and minor numbers must match. For example, database 4.2 against
                // website 4.2 is valid whatever the other parts are, while 4.2 against 4.3 is
                // rejected.
                if (dbv.MajorVersion == wsv.MajorVersion && dbv.MinorVersion == wsv.MinorVersion)
                {
                    isValidDatabase = true;
                }
            }
            if (!isValidDatabase)
            {
                ViewBag.Message = "Database Version does not match Website version";
                loginPageDetails.EnableSubmitButton = false;
                return (false, "Database Version does not match Website version");
            }

            // A null message accompanies success. Callers read dbErrMsg only when the flag is
            // false.
            return (true, null);
        }

        /// <summary>
        /// All three must hold: logged in, main licence key accepted, and not expired. A valid key
        /// that has expired still returns false.
        /// </summary>
        private static bool IsLoggedInLicensed(UserDetsDTO logonDetails)
        {
            if (logonDetails.IsLoggedInOk && logonDetails.WebPlusLicenceKeyOk && !logonDetails.WebPlusLicenceIsDateExpired)
            {
                return true;
            }
            return false;
        }

        /// <summary>
        /// Produces an absolute URL, because passing the request scheme makes Url.Action include
        /// the host. The challenge uses it as the address to return to after the provider signs the
        /// user in.
        /// </summary>
        private string GetRedirectURL()
        {
            string redirectURL;

            if (HttpContext.Session["DISPLAYGROUPCODE_QUERYSTRINGS"] == null)
            {
                redirectURL = Url.Action("Index", "Home", null, Request.Url.Scheme);
            }
            else
            {
                redirectURL = Url.Action("DisplayGroupCode", "Home", null, Request.Url.Scheme);
            }

            return redirectURL;
        }

        /// <summary>
        /// Handles the OAuth path. An unauthenticated request is challenged. An authenticated one
        /// is accepted if the session already has a licensed login, and otherwise validated from
        /// its claims.
        /// </summary>
        private (bool issue, string msg) EntraChallenge(string procName)
        {
            TraceHelper.TraceNonError(System.Web.HttpContext.Current, procName, "OAuthModeAuth");

            if (!Request.IsAuthenticated)
            {
                // Existing login details are reset before leaving for the provider, so an earlier
                // session's state is not reused when the user returns.
                SecurityHelper.ResetUserLoginDetails(System.Web.HttpContext.Current, false);
                var redirectURL = GetRedirectURL();
                // The challenge names the OpenID Connect authentication type, so that middleware
                // handles the redirect and returns the user to redirectURL.
                HttpContext.GetOwinContext().Authentication.Challenge(new AuthenticationProperties { RedirectUri = redirectURL }, OpenIdConnectAuthenticationDefaults.AuthenticationType);
                return (false, "");
            }
            else
            {
                //authenticated lets see if we have a onegrade login?
                var isLoggedInLicensed = IsLoggedInLicensed(SecurityHelper.GetUserLoginDetails(System.Web.HttpContext.Current));
                if (Request.IsAuthenticated & isLoggedInLicensed)
                {
                    return (true, "");
                }
                else
                {
                    var claimsIdentity = (ClaimsIdentity)User.Identity;
                    // The user name is the first claim found, in this order: preferred_username,
                    // then upn, then emailaddress. If none is present it is null and goes to
                    // validation as is.
                    var entraOAuthUserEmail = claimsIdentity.FindFirst("preferred_username")?.Value ??
                                            claimsIdentity.FindFirst("http://schemas.xmlsoap.org/ws/2005/05/identity/claims/upn")?.Value ??
                                            claimsIdentity.FindFirst("http://schemas.xmlsoap.org/ws/2005/05/identity/claims/emailaddress")?.Value;
                    // The password is empty; the OAuth flag tells validation that the identity
                    // provider has already authenticated the user.
                    var dto = ValidateUserPasswordLicence(System.Web.HttpContext.Current, SystemFlagsHelper.SystemAuthType.OAuth, entraOAuthUserEmail, "");

                    if (Request.IsAuthenticated && IsLoggedInLicensed(dto))
                    {
                        return (true, "");
                    }
                    else if (! dto.IsLoggedInOk && !string.IsNullOrWhiteSpace(dto.FriendlyMsg))
                    {
                        return (false, dto.FriendlyMsg);
                    }
                    else
                    {
                        return (false, "Unknown Error");
                    }
                }
            }
        }

        /// <summary>
        /// Uses the same rule as GetRedirectURL but returns a route result for direct use as an
        /// action result.
        /// </summary>
        private RedirectToRouteResult RedirectToAppropriatePage(HttpContext context)
        {
            if (context.Session["DISPLAYGROUPCODE_QUERYSTRINGS"] == null)
            {
                return RedirectToAction("Index", "Home");
            }
            else
            {
                return RedirectToAction("DisplayGroupCode", "Home");
            }
        }



        /// <summary>
        /// Handles the submitted login form. It rejects empty input, validates under the configured
        /// authentication mode, and on success writes a forms authentication cookie.
        /// </summary>
        [AllowAnonymous]
        [HttpPost]
        [ValidateAntiForgeryToken]
        public ActionResult Index(string username, string password, string returnUrl)
        {
            String procName = this.PathGet(_ClassName);

            //deal with Session and Cookie variables
            var context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, procName, false, "", "");

            string cs = ConfigHelper.GetConnectionString();
            // Empty fields are rejected before the connection string or database is used.
            if (string.IsNullOrEmpty(username) || string.IsNullOrEmpty(password))
            {
                ViewBag.Message = "You must enter a Username and Password";
                return View(loginPageDetails);
            }
            else
            {
                if (string.IsNullOrEmpty(cs))
                    throw new MissingDataException("Missing Connection String (Logon Page)");

                var authSetting = SystemFlagsHelper.GetSystemAuthSetting();
                // Validation uses the configured mode even when credentials were typed, so in
                // Windows or demo mode the typed values go through that mode's branch.
                var dto = ValidateUserPasswordLicence(context, authSetting, username, password);

                //Wrong username or password
                if (!dto.Success)
                {
                    ViewBag.Message = dto.FriendlyMsg;
                    TraceHelper.TraceNonError(System.Web.HttpContext.Current, procName, $"Error: {dto.ErrMsg}");
                    return View(loginPageDetails);
                }
                //END  Wrong username or password

                UserDetsDTO logonDetails = dto;

                if (logonDetails.IsLoggedInOk)
                {
                    //Basic Username and password OK
                    ViewBag.Message = "";
                    ViewBag.Message2 = "";

                    if (logonDetails.WebPlusLicenceKeyOk)
                    {
                        //License OK
                        var message = "Valid OneGrade Web Licence";
                        TraceHelper.TraceNonError(System.Web.HttpContext.Current, procName, message);

                        DateTime expires;
                        // AccountsAccess is false, so the ticket is not persistent and the cookie
                        // below gets no Expires value, which makes it a browser-session cookie.
                        bool AccountsAccess = false;
                        List<string> roles = new List<string>();
                        // Roles are joined with commas into the ticket's user data. For example, a
                        // staff user gets "User,Staff" and any other user gets "User".
                        roles.Add("User");
                        if (logonDetails.IsStaff)
                        {
                            roles.Add("Staff");
                        }
                        var rolesString = string.Join(",", roles.ToArray());
                        // The ticket lasts as long as the configured forms timeout. With a
                        // 30-minute timeout, a ticket issued at 10:00 expires at 10:30.
                        var ticket = new FormsAuthenticationTicket(1, username, DateTime.Now, DateTime.Now.AddMinutes(FormsAuthentication.Timeout.TotalMinutes), AccountsAccess, rolesString, FormsAuthentication.FormsCookiePath);
                        var encTicket = FormsAuthentication.Encrypt(ticket);

                        //create principal
                        context.User = new System.Security.Principal.GenericPrincipal(context.User.Identity, roles.ToArray());

                        //create cookie
                        var authCookie = new HttpCookie(FormsAuthentication.FormsCookieName, encTicket);
                        if (AccountsAccess)
                        {
                            authCookie.Expires = DateTime.Now.AddMinutes(FormsAuthentication.Timeout.TotalMinutes);
                        }

                        //write cookie
                        context.Response.Cookies.Add(authCookie);

                        // This path always goes to Home Index and does not check
                        // DISPLAYGROUPCODE_QUERYSTRINGS as the GET path does.
                        return RedirectToAction("Index", "Home");
                    }
                    else
                    {
                        var msg = "Invalid OneGrade Plus Licence";
                        if (logonDetails.WebPlusLicenceIsDateExpired)
                            msg = $"OneGrade Plus Licence Expired on {logonDetails.WebPlusLicenceDateOfExpiry.ToOnegradeDateString()}";

                        TraceHelper.TraceNonError(System.Web.HttpContext.Current, procName, msg);
                        ViewBag.Message = msg;
                        return View(loginPageDetails);
                    }
                    //END  License OK
                }
                else
                {
                    // A rejected login shows ErrMsg here, whereas the earlier failure path shows
                    // FriendlyMsg.
                    ViewBag.Message = dto.ErrMsg;
                    // Three or more recorded failures disable the button. Fewer failures re-enable
                    // it, so a count of 2 still allows another try.
                    if(dto.ErrorAttemptCount >= 3)
                    {
                        ViewBag.Message2 += "(Max login attempts reached)";
                        //disable button
                        loginPageDetails.EnableSubmitButton = false;
                    }
                    else
                    {
                        //enable button
                        loginPageDetails.EnableSubmitButton = true;
                    }
                    return View(loginPageDetails);
                }
            }
        }

        /// <summary>
        /// Logout differs by mode. OAuth signs out of both the cookie and the OpenID Connect
        /// schemes. The other modes clear local state and then either show the logout view or go
        /// back to the login page.
        /// </summary>
        [AllowAnonymous]
        [HttpGet]
        public ActionResult logout()
        {
            if (ConfigHelper.IsOAuth())
            {
                // Abandoning the session drops the stored login details before the OWIN sign-out.
                Session.Abandon();
                HttpContext.GetOwinContext().Authentication.SignOut(CookieAuthenticationDefaults.AuthenticationType, OpenIdConnectAuthenticationDefaults.AuthenticationType);
                return Content("Signed out.");
            }
            else
            {
                String procName = this.PathGet(_ClassName);
                //deal with Session and Cookie variables
                var context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, procName, false, "", "");

                // Local state is cleared before the messages are built, and the session is
                // abandoned there.
                ActuallyPerformLogout(context);

                // Resource strings can be overridden. An empty resource falls back to the built-in
                // text.
                var logoutMsg = Properties.Resources.MSG_LOGOUT_MSG;
                if (string.IsNullOrEmpty(logoutMsg))
                    logoutMsg = "You are Logged out of OneGrade Plus";

                var logoutInfo = Properties.Resources.MSG_LOGOUT_INFO;
                if (string.IsNullOrEmpty(logoutInfo))
                    logoutInfo = "Please close your browser before you restart the application";

                ViewBag.LogoutMsg = logoutMsg;
                ViewBag.LogoutInfo = logoutInfo;


                var authSetting = SystemFlagsHelper.GetSystemAuthSetting();
                bool intAuth = (authSetting == SystemFlagsHelper.SystemAuthType.WindowsAuth);
                bool isDemoMode = (authSetting == SystemFlagsHelper.SystemAuthType.DemoMode);

                if (intAuth || isDemoMode)
                {
                    // Windows and demo modes would sign the user back in automatically. The marker
                    // keeps them on the logout page until restart clears it. It is a cookie, as the
                    // session was abandoned above and loses what is written to it now.
                    context.Response.Cookies.Add(new HttpCookie("SESSION_LOGGED_OUT", DateTime.Now.Ticks.ToString()));
                    return View();
                }
                else
                {
                    // Forms mode has no automatic sign-in, so the user can go straight back to the
                    // login form.
                    return RedirectToAction("Index", "Login");
                }
            }
        }

        /// <summary>
        /// Removes the logout marker so the login page can sign in automatically again. An
        /// impersonating session is also logged out first. The action then always redirects to the
        /// StaffGroups page with sortColumn ALL.
        /// </summary>
        [AllowAnonymous]
        [HttpGet]
        public ActionResult restart()
        {
            String procName = this.PathGet(_ClassName);

            //deal with Session and Cookie variables
            var context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, procName, false, "", "");
            // A cookie dated one day in the past tells the browser to delete SESSION_LOGGED_OUT.
            context.Response.Cookies.Add(new HttpCookie("SESSION_LOGGED_OUT") { Expires = DateTime.Now.AddDays(-1) });

            bool isSudentImpersonating = false;
            var sessionObject = context.Session["SESSION_STUDENT_IMPERSONATE"];
            if (sessionObject != null)
            {
                // The flag is stored as a bool by Index and by this method, so the conversion
                // reads it back. A missing entry counts as false.
                isSudentImpersonating = Convert.ToBoolean(sessionObject);
            }
            if (isSudentImpersonating)
            {
                context.Session["SESSION_STUDENT_IMPERSONATE"] = false;
                // The flag is cleared before logout abandons the session.
                ActuallyPerformLogout(context);
            }

            return RedirectToAction("StaffGroups", "groups", new { sortColumn = "ALL" });
        }

        /// <summary>
        /// Shows the signed-in user's own details for a password change. The permission check runs
        /// before anything is read from session.
        /// </summary>
        [HttpGet]
        public ActionResult UserAdmin()
        {
            String procName = this.PathGet(_ClassName);
            //deal with Session and Cookie variables
            var context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, procName, false, "", "");

            //check user is logged in
            SecurityHelper.CheckUserAndPermission(context, this, procName, OGWPermission.Permission.View);

            // Every field shown comes from the session's login details, not from a fresh database
            // read.
            UserDetsDTO dto = SecurityHelper.GetUserLoginDetails(context);

            UserDetailsViewModel vm = new UserDetailsViewModel();

            vm.UserID = dto.UserId;
            vm.UserType = dto.PermissionGroupTypeName;
            vm.GroupType = dto.PermissionGroupName;
            vm.Title = dto.UserTitle;
            vm.StaffCode = dto.StaffCode;
            vm.Username = dto.UserName;
            vm.Forename = dto.UserForename;
            vm.Surname = dto.UserSurname;
            vm.MobileTelephone = dto.UserMobile;
            vm.Email = dto.UserEmail;
            // Password fields always start blank, so no stored value is sent to the page.
            vm.CurrentPassword = "";
            vm.NewPassword1 = "";
            vm.NewPassword2 = "";

            // The view receives whether the session was signed in through integrated
            // authentication.
            ViewBag.IntAuth = dto.IntegratedAuthentication;

            return View(vm);
        }

        /// <summary>
        /// Changes the user's password. Checks run in a fixed order and the first failure wins:
        /// authentication mode, required fields, then comparisons, and only then the save.
        /// </summary>
        [HttpPost]
        [ValidateAntiForgeryToken]
        public ActionResult UserAdmin(UserDetailsViewModel vm)
        {
            String procName = this.PathPost(_ClassName);
            //deal with Session and Cookie variables
            var context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, procName, false, "", "");

            //check user is logged in
            SecurityHelper.CheckUserAndPermission(context, this, procName, OGWPermission.Permission.View);

            // The minimum length comes from configuration and is checked only after the two new
            // passwords match and differ from the current one.
            var minpasswordlength = ConfigHelper.GetMinPasswordlength();
            var authSetting = SystemFlagsHelper.GetSystemAuthSetting();
            bool intAuth = (authSetting == SystemFlagsHelper.SystemAuthType.WindowsAuth);
            bool isDemoMode = (authSetting == SystemFlagsHelper.SystemAuthType.DemoMode);
            bool validationOk = true;

            string errMsg = "";
            string friendlyMsg = "";
            if (ModelState.IsValid)
            {
                // Windows and demo modes refuse changes before any field is looked at.
                if (intAuth)
                {
                    validationOk = false;
                    friendlyMsg = "You cannot edit details when using Windows Authentication";
                }
                else if (isDemoMode)
                {
                    validationOk = false;
                    friendlyMsg = "You cannot edit details when using Demo Authentication";
                }
                else if (string.IsNullOrEmpty(vm.NewPassword1))
                {
                    validationOk = false;
                    friendlyMsg = "Please enter a value for New Password";
                }
                else if (string.IsNullOrEmpty(vm.NewPassword2))
                {
                    validationOk = false;
                    friendlyMsg = "Please enter a value for Confirm Password";
                }
                else if (string.IsNullOrEmpty(vm.CurrentPassword))
                {
                    validationOk = false;
                    friendlyMsg = "Please enter a value for Current Password";
                }
                else if (vm.UserID <= 0)
                {
                    validationOk = false;
                    friendlyMsg = "userID cannot be 0";
                }
                else if (string.IsNullOrEmpty(vm.Username))
                {
                    validationOk = false;
                    friendlyMsg = "Username cannot be EMpty";
                }

                //main validation OK?
                if (validationOk)
                {
                    // For example, "Secret99" and "Secret98" fail here even if both are long
                    // enough.
                    if (vm.NewPassword1 != vm.NewPassword2)
                    {
                        validationOk = false;
                        friendlyMsg = "Your New passwords cannot be different!";
                    }
                    else if (vm.NewPassword1 == vm.CurrentPassword)
                    {
                        validationOk = false;
                        friendlyMsg = "New Password must be different than Current Password";
                    }
                    else if (vm.NewPassword1.Length < minpasswordlength)
                    {
                        validationOk = false;
                        friendlyMsg = $"New Password must be at least {minpasswordlength} characters";
                    }
                }

                //main validation OK?
                if (validationOk)
                {

                    // intAuth is always false at this point, because the Windows case stopped
                    // validation earlier.
                    BaseDTO vdto = SaveData.SaveUserPassword(context, intAuth, vm.UserID, vm.Username, vm.CurrentPassword, vm.NewPassword1, vm.NewPassword2);
                    if (vdto.Success)
                    {
                        validationOk = true;
                    }
                    else
                    {
                        validationOk = false;
                        friendlyMsg = vdto.FriendlyMsg;
                        errMsg = vdto.ErrMsg;
                    }
                }
            }
            else
            {
                // Model binding errors skip all the checks above and use a generic message.
                validationOk = false;
                friendlyMsg = $"Values are incorrect";
            }


            // Success stores a confirmation in session and goes home. Failure stays on the form
            // with the model's values.
            if (validationOk)
            {
                TraceHelper.TraceNonError(System.Web.HttpContext.Current, procName, "Success: Password changed");

                SessionHelper.AddMsgToSession(context, "Password Changed");
                return RedirectToAction("Index", "Home");
            }
            else
            {
                // The trace prefers the detailed ErrMsg from the save and falls back to the
                // friendly text when there is none.
                if (string.IsNullOrEmpty(errMsg))
                    errMsg = friendlyMsg;
                TraceHelper.TraceNonError(System.Web.HttpContext.Current, procName, $"Error: {errMsg}");

                SessionHelper.AddMsgToSession(context, friendlyMsg);

                // The failure text goes both to the session messages and to the model state shown
                // on this form.
                ModelState.AddModelError("", friendlyMsg);
                return View(vm);
            }
        }

        /// <summary>
        /// Central check used by every sign-in path. It validates the user under the given mode,
        /// applies extra student checks, sets the main and module licence flags and builds licence
        /// messages. The session copy is rewritten before and after these steps. IsLoggedInOk can
        /// stay true while WebPlusLicenceKeyOk is false; callers handle that case as a licence
        /// failure.
        /// </summary>
        private UserDetsDTO ValidateUserPasswordLicence(HttpContext context, SystemFlagsHelper.SystemAuthType authSetting, string username, string password)
        {
            string cs = ConfigHelper.GetConnectionString();

            // The manager is bound to this session's id and the configured connection string.
            UserMGR umgr = new UserMGR(SessionHelper.GetSessionId(context), cs);

            // Validation starts from the session's stored details, so fields the manager does not
            // overwrite, such as the attempt count, carry forward.
            UserDetsDTO dto = SecurityHelper.GetUserLoginDetails(context);

            if (authSetting == SystemFlagsHelper.SystemAuthType.DemoMode)
            {
                // Demo mode ignores the username and password passed in. It tries a normal lookup
                // of DEMO first and falls back to ValidateDemoUser only if that fails.
                dto = umgr.ValidateUserIDpassword(dto, true, "DEMO", "", false /* EntraOAuth*/);
                if (!dto.IsLoggedInOk)
                {
                    dto = umgr.ValidateDemoUser(dto, "DEMO");
                }
            }
            else if (authSetting == SystemFlagsHelper.SystemAuthType.WindowsAuth)
            {
                // Windows, OAuth and forms modes call the same method with different flags. A
                // setting outside these four leaves dto as the session copy.
                dto = umgr.ValidateUserIDpassword(dto, true, username, password, false /* EntraOAuth*/);
            }
            else if (authSetting == SystemFlagsHelper.SystemAuthType.OAuth)
            {
                dto = umgr.ValidateUserIDpassword(dto, true, username, password, true /* EntraOAuth*/);
            }
            else if (authSetting == SystemFlagsHelper.SystemAuthType.FormsAuth)
            {
                dto = umgr.ValidateUserIDpassword(dto, false, username, password, false /* EntraOAuth*/);
            }

            // The result of the lookup is written to session at once, before the student and
            // licence steps add to it.
            SecurityHelper.SetUserLoginDetails(context, dto);

            // A failed lookup forces the logged-out flag. The message the manager returned is kept
            // for the caller.
            if (!dto.Success)
            {
                //UserDetsDTO get friendlyMsg
                dto.IsLoggedInOk = false;
            }
            else
            {
                //UserDetsDTO
                if (dto.IsStudent)
                {
                    // Students need a further check. Failing it logs them out and passes its
                    // messages on. Passing it stores student details in session.
                    StudentDetsDTO sdto = SecurityHelper.CheckStudentUser(context, cs, dto);
                    if (sdto.Success)
                    {
                        SecurityHelper.SetStudentLoginDetails(context, sdto);
                    }
                    else
                    {
                        dto.IsLoggedInOk = false;
                        dto.FriendlyMsg = sdto.FriendlyMsg;
                        dto.ErrMsg = sdto.ErrMsg;
                    }
                }

                if (dto.IsLoggedInOk)
                {
                    //LICENSING Start
                    dto.WebPlusLicenceKeyOk = false;
                    dto.DLLicenceKeyOk = false;
                    dto.EMLicenceKeyOk = false;
                    dto.VALicenceKeyOk = false;
                    dto.MBLicenceKeyOk = false;
                    dto.ILPLicenceKeyOk = false;

                    var webproductkey = ConfigHelper.GetWebProductKey();
                    var licHelper = new LicenceHelper();
                    //OneGradePlus (WebPlus key)
                    if (licHelper.VerifyLicenceKey(cs, webproductkey, useIndividual: true))
                    {
                        // An expired main key keeps WebPlusLicenceKeyOk false but records the
                        // expiry, so callers can name the date.
                        if (licHelper.IsDateExpired)
                        {
                            dto.WebPlusLicenceKeyOk = false;
                            dto.WebPlusLicenceIsDateExpired = licHelper.IsDateExpired;
                            dto.WebPlusLicenceDateOfExpiry = licHelper.ExpiryDate;
                        }
                        else
                        {
                            var dto2 = new BaseDTO();
                            // Demo mode skips recording the login. Other modes must record it
                            // successfully to continue.
                            if (authSetting == SystemFlagsHelper.SystemAuthType.DemoMode)
                            {
                                dto2.Success = true;
                            }
                            else
                            {
                                dto2 = umgr.LogUserLogin(dto.UserId, DateTime.Now);
                            }

                            // The same licHelper is reused for each key, so IsDateExpired and
                            // ExpiryDate are read straight after the call they belong to.
                            if (dto2.Success)
                            {
                                dto.WebPlusLicenceKeyOk = true;
                                dto.WebPlusLicenceIsDateExpired = licHelper.IsDateExpired;
                                dto.WebPlusLicenceDateOfExpiry = licHelper.ExpiryDate;

                                //DELTA
                                if (licHelper.VerifyLicenceKey(cs, "DL", false))
                                {
                                    if (licHelper.DL_LicenceOk)
                                    {
                                        dto.DLLicenceKeyOk = true;
                                        dto.DLLicenceIsDateExpired = licHelper.IsDateExpired;
                                        dto.DLLicenceDateOfExpiry = licHelper.ExpiryDate;
                                    }
                                }

                                //Markbook
                                if (licHelper.VerifyLicenceKey(cs, "MB", false))
                                {
                                    if (licHelper.MB_LicenceOk)
                                    {
                                        dto.MBLicenceKeyOk = true;
                                        dto.MBLicenceIsDateExpired = licHelper.IsDateExpired;
                                        dto.MBLicenceDateOfExpiry = licHelper.ExpiryDate;
                                    }
                                }

                                //ILP
                                if (licHelper.VerifyLicenceKey(cs, "LP", false))
                                {
                                    if (licHelper.IL_LicenceOk)
                                    {
                                        dto.ILPLicenceKeyOk = true;
                                        dto.ILPLicenceIsDateExpired = licHelper.IsDateExpired;
                                        dto.ILPLicenceDateOfExpiry = licHelper.ExpiryDate;
                                    }
                                }

                                //Employability
                                if (licHelper.VerifyLicenceKey(cs, "EM", false))
                                {
                                    if (licHelper.EM_LicenceOK)
                                    {
                                        dto.EMLicenceKeyOk = true;
                                        dto.EMLicenceIsDateExpired = licHelper.IsDateExpired;
                                        dto.EMLicenceDateOfExpiry = licHelper.ExpiryDate;
                                    }
                                }
                                //Value-Added

                                if (licHelper.VerifyLicenceKey(cs, "VA", false))
                                {
                                    if (licHelper.VA_LicenceOK)
                                    {
                                        dto.VALicenceKeyOk = true;
                                        dto.VALicenceIsDateExpired = licHelper.IsDateExpired;
                                        dto.VALicenceDateOfExpiry = licHelper.ExpiryDate;
                                    }
                                }
                            }
                            else
                            {
                                // A failure to record the login counts as a failed sign-in and
                                // carries its messages to the caller.
                                dto.IsLoggedInOk = false;
                                dto.ErrMsg = dto2.ErrMsg;
                                dto.FriendlyMsg = dto2.FriendlyMsg;
                            }
                        }
                    }
                    //END  OneGradePlus (WebPlus key)
                }

                //LicenSing Messages
                if (dto.WebPlusLicenceKeyOk)
                {
                    if (dto.WebPlusLicenceIsDateExpired)
                    {
                        dto.WebPlusLicenceMsg = $"OneGrade Plus Licence Expired: {dto.WebPlusLicenceDateOfExpiry.ToOnegradeDateString()}";
                    }
                    else
                    {
                        dto.WebPlusLicenceMsg = $"OneGrade Plus Licence Valid: {dto.WebPlusLicenceDateOfExpiry.ToOnegradeDateString()}";
                    }
                }
                else
                {
                    dto.WebPlusLicenceMsg = "OneGrade Plus Licence is Invalid";
                }

                if (dto.DLLicenceKeyOk)
                {
                    if (dto.DLLicenceIsDateExpired)
                    {
                        dto.DeltaLicenceMsg = $"Delta Licence Expired: {dto.DLLicenceDateOfExpiry.ToOnegradeDateString()}";
                    }
                    else
                    {
                        dto.DeltaLicenceMsg = $"Delta Licence Valid: {dto.DLLicenceDateOfExpiry.ToOnegradeDateString()}";
                    }
                }
                else
                {
                    dto.DeltaLicenceMsg = "Delta not Licenced";
                }

                if (dto.MBLicenceKeyOk)
                {
                    if (dto.MBLicenceIsDateExpired)
                    {
                        dto.MarkbookLicenceMsg = $"Markbook Licence Expired: {dto.MBLicenceDateOfExpiry.ToOnegradeDateString()}";
                    }
                    else
                    {
                        dto.MarkbookLicenceMsg = $"Markbook Licence Valid: {dto.MBLicenceDateOfExpiry.ToOnegradeDateString()}";
                    }
                }
                else
                {
                    // An unlicensed module's message depends on the WebPlusMarkbookDisplay system
                    // setting, which adds a note when the setting is SHOW.
                    if (SystemSettingsHelper.IsSettingValue(SystemSettingsHelper.SystemSettingName.WebPlusMarkbookDisplay.ToString(), "SHOW"))
                        dto.MarkbookLicenceMsg = "Markbook not Licenced (Setting WebPlusMarkbookDisplay=SHOW)";
                    else
                        dto.MarkbookLicenceMsg = "Markbook not Licenced";
                }

                if (dto.ILPLicenceKeyOk)
                {
                    if (dto.ILPLicenceIsDateExpired)
                    {
                        dto.ILPLicenceMsg = $"ILP Licence Expired: {dto.ILPLicenceDateOfExpiry.ToOnegradeDateString()}";
                    }
                    else
                    {
                        dto.ILPLicenceMsg = $"ILP Licence Valid: {dto.ILPLicenceDateOfExpiry.ToOnegradeDateString()}";
                    }
                }
                else
                {
                    dto.ILPLicenceMsg = "ILP not Licenced";
                }
                //END LicenSing Messages
            }

            //rewrite real dto back to session
            SecurityHelper.SetUserLoginDetails(context, dto);

            return dto;
        }

        /// <summary>
        /// Shared by logout and restart. Cached groups and login details are cleared through the
        /// context before Session.Abandon ends the session they are stored in.
        /// </summary>
        private void ActuallyPerformLogout(HttpContext context)
        {
            DataCache.Groups.ClearAllgroups(context);
            SecurityHelper.ResetUserLoginDetails(context, false); //dont clear out the username - but reset the user's password
            Session.Abandon();
        }
    }
}
