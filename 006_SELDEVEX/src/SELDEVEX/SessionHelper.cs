/*
 * Keeps per-user state in the ASP.NET session as strings keyed by enum name, and runs the start-up
 * checks, login, impersonation and timeout set-up that fill it. SessionStartup runs the database,
 * version, licence and Windows login checks in order, stopping at the first failure.
 * SetValuesOnLogin loads the user's row and staff ID into session and reloads permissions, and
 * impersonation works by re-running that login step for another user. SessionTimeout derives
 * warning and end times from the timeout stored at start-up.
 */
using System;
using System.Web;
using System.Web.Security;
using System.Data;
using System.Web.Configuration;

namespace SELDEVEX
{
    public class SessionHelper
    {
        public enum SessionVariable
        {
            StaffID,
            UserID,
            UserName,
            UserForenames,
            UserSurname,
            UserFullName,
            UserEmailAddress,
            PermissionGroupType,
            IsUserValid,
            SessionTimeoutInMilliseconds,
            PreImpersonateUserName,
            Office365AccessToken,
            Office365RefreshToken,
            Office365AccessTokenExpiryDate,
            Office365State,
            SidePanelOpen
        }

        public static void SetSessionValue(SessionVariable SessionVariable, string SessionValue)
        {
            // Keys are the enum member names, so SessionVariable.UserID is stored under "UserID",
            // which the cache base class checks directly.
            HttpContext.Current.Session[SessionVariable.ToString()] = SessionValue;
        }

        public static string GetSessionValue(SessionVariable SessionVariable)
        {
            if (HttpContext.Current.Session[SessionVariable.ToString()] != null)
            {
                return HttpContext.Current.Session[SessionVariable.ToString()].ToString();
            }
            else
            {
                // Missing values come back as an empty string, never null, so callers test them
                // with IsNullOrEmpty.
                return string.Empty;
            }
        }

        public static bool HasSessionValue(SessionVariable SessionVariable)
        {
            if (HttpContext.Current.Session[SessionVariable.ToString()] != null)
                return true;
            else
                return false;
        }

        public static bool SessionStartup()
        {
            bool StartApplication = true;
            // Each check runs only if the ones before it passed, so at most one of them issues a
            // failure redirect.
            StartApplication = SessionHelper.CheckDatabaseConnection();

            if (StartApplication)
                StartApplication = SessionHelper.CheckDatabaseVersion();

            // The licence check is skipped entirely when GlobalSetting.RequiresLicence is false.
            if (StartApplication && GlobalSetting.RequiresLicence == true)
                StartApplication = SessionHelper.CheckLicences();

            if (StartApplication)
                StartApplication = SELDEVEX.Security.CheckWindowsAuthentication();

            // These run whatever the checks returned, so the timeout and side panel values exist
            // even after a failed start.
            SetSessionTimeout();
            SetSidePanelVisibility(true);
            return StartApplication;
        }

        public static void SetValuesOnLogin(string UserName)
        {
            UserView UserDetails = new UserView();
            DataHelper DH = new DataHelper
            {
                SQLQuery = "SELECT * FROM [User] WHERE UserName = @UserName AND Enabled=1"
            };
            DH.AddParameter("UserName", UserName, SqlDbType.VarChar);
            UserDetails = DH.CreateRecord<UserView>();

            SetSessionValue(SessionVariable.UserID,             UserDetails.UserID.ToString());
            SetSessionValue(SessionVariable.UserName,           UserName);
            SetSessionValue(SessionVariable.UserForenames,      UserDetails.Forenames);
            SetSessionValue(SessionVariable.UserSurname,        UserDetails.Surname);
            SetSessionValue(SessionVariable.UserFullName,       UserDetails.Forenames + " " + UserDetails.Surname);
            SetSessionValue(SessionVariable.UserEmailAddress,   UserDetails.EmailAddress);
            SetSessionValue(SessionVariable.PermissionGroupType, UserDetails.PermissionGroupTypeID.ToString());

            // The same DataHelper, with its UserName parameter still attached, is reused for the
            // staff lookup.
            DH.SQLQuery = "SELECT StaffID FROM vStaff WHERE UserName = @UserName AND Enabled = 1";
            string StaffID = DH.ExecuteScalar();
            // Users who are not enabled staff get StaffID "0" rather than an empty value.
            if (string.IsNullOrEmpty(StaffID))
                StaffID = "0";

            SetSessionValue(SessionVariable.StaffID, StaffID);

            // Permissions are loaded last, once the new user's details are already in session.
            CacheUserPermission CUP = new CacheUserPermission();
            CUP.CacheData();
        }

        public static bool CheckLicences()
        {
            // Compares the stored licence state with the text of
            // LicenceKey.LicenceValidity.Invalid; any other stored value lets start-up continue.
            if (ApplicationHelper.GetApplicationValue("LicenceWM") == LicenceKey.LicenceValidity.Invalid.ToString())
            {
                NoAccess NA = new NoAccess();
                NA.MessageHeader = "Unable To Start Website";
                NA.MessageText = "There is no valid OneGrade Web Licence. Please check the licence keys are valid in the OneGrade Windows Client.";
                NA.RedirectToNoAccessPage();

                return false;
            }
            else
            {
                return true;
            }
        }

        public static bool CheckDatabaseConnection()
        { 
            // Only the exact text "False" fails; any other stored value lets start-up continue.
            if (ApplicationHelper.GetApplicationValue(ApplicationHelper.ApplicationVariable.DatabaseConnectionValid) == "False")
            {
                NoAccess NA = new NoAccess();
                NA.MessageHeader = "Unable To Start Website";
                NA.MessageText = "The Connection to the SQL Server was unsuccessful. " + ApplicationHelper.GetApplicationValue(ApplicationHelper.ApplicationVariable.DatabaseConnectionInvalidReason) + "Please check the database settings within the Web.config file which can be found within the root of the website.";
                NA.RedirectToNoAccessPage();

                return false;
            }
            else
            {
                return true;
            }
        }

        public static bool CheckDatabaseVersion()
        {
            string DatabaseVersion = ApplicationHelper.GetApplicationValue(ApplicationHelper.ApplicationVariable.DatabaseVersion);
            string ApplicationVersion = ApplicationHelper.GetApplicationValue(ApplicationHelper.ApplicationVariable.ApplicationVersion);

            // A plain string comparison, so the two versions must match character for character.
            if (DatabaseVersion != ApplicationVersion)
            {
                NoAccess NA = new NoAccess();
                NA.MessageHeader = "Unable To Start Website";
                NA.MessageText = "The Database version (" + DatabaseVersion + ") does not match the Website version (" + ApplicationVersion + "). Please upgrade the Database and/or the Website to be the same version.";
                NA.RedirectToNoAccessPage();
                return false;
            }
            else
            {
                return true;
            }
        }

        public static void EndSession()
        {
            HttpContext.Current.Session.Abandon();
        }

        public static void RecordUserLogin()
        {
            SELDEVEX.DataHelper DH = new DataHelper();
            DH.SQLQuery = "SELECT * FROM UserLogin";
            UserLoginView ULV = new UserLoginView();
            // Requires a logged-in session; an empty UserID makes int.Parse throw.
            ULV.UserID = int.Parse(GetSessionValue(SessionVariable.UserID));
            ULV.LoginTime = DateTime.Now;
            DH.UpdateTable(ULV, "UserLoginID");
        }

        public static void SetSessionTimeout()
        {
            int SessionLength;
            // Session.Timeout is in minutes, so 20 gives 20 × 60 × 1000 = 1,200,000 ms.
            SessionLength = HttpContext.Current.Session.Timeout * 60 * 1000;

            if (SELDEVEX.Security.AuthenticationMode() == System.Web.Configuration.AuthenticationMode.Forms)
            {
                double FormSessionLength = System.Web.Security.FormsAuthentication.Timeout.TotalMilliseconds;

                // Under forms authentication the shorter of the two timeouts is stored; for
                // example, 1,200,000 against a forms timeout of 1,800,000 keeps 1,200,000.
                if (SessionLength <= FormSessionLength)
                    SetSessionValue(SessionVariable.SessionTimeoutInMilliseconds, SessionLength.ToString());
                else
                    SetSessionValue(SessionVariable.SessionTimeoutInMilliseconds, FormSessionLength.ToString());

            }
            else
            {
                SetSessionValue(SessionVariable.SessionTimeoutInMilliseconds, SessionLength.ToString());
            }
        }

        public static void ImpersonateUser(string UserName)
        {
            // The original name is saved only on the first impersonation, so chained
            // impersonations still return to the real user.
            if (string.IsNullOrEmpty(GetSessionValue(SessionVariable.PreImpersonateUserName)))
            {
                string CurrentUserName = GetSessionValue(SessionVariable.UserName);
                SetSessionValue(SessionVariable.PreImpersonateUserName, CurrentUserName);
            }

            SetValuesOnLogin(UserName);

            SELDEVEX.CacheUserPermission TempCUP = new SELDEVEX.CacheUserPermission();
            // Marks the permission cache expired after the new user's values have been loaded.
            TempCUP.SetCacheExpired();
        }

        public static void RemoveImpersonation()
        {
            // Order matters: the saved name must still be set while ImpersonateUser runs, or it
            // would save the impersonated user as the original; clearing it afterwards ends
            // impersonation.
            ImpersonateUser(GetSessionValue(SessionVariable.PreImpersonateUserName));
            SetSessionValue(SessionVariable.PreImpersonateUserName, string.Empty);
        }

        public static Permission.PermissionGroupType GetPermissionGroupType()
        {
            // Throws on an empty value, that is, when no user has logged in.
            return Permission.GetPermissionGroupType(int.Parse(SessionHelper.GetSessionValue(SELDEVEX.SessionHelper.SessionVariable.PermissionGroupType)));
        }

        public static string GetUserID()
        {
            return GetSessionValue(SessionVariable.UserID);
        }

        public static bool IsLoggedIn()
        {
            // A user counts as logged in exactly when UserID is present and non-empty in session.
            return !string.IsNullOrEmpty(GetUserID());
        }

        public static void SetSidePanelVisibility(bool IsOpen)
        {
            SetSessionValue(SessionVariable.SidePanelOpen, IsOpen.ToString());
        }
    }

    /// <summary>
    /// Timings for the session-expiry pop-ups, derived from the millisecond timeout stored by
    /// SetSessionTimeout; the minute offsets are static, so they apply to every session.
    /// </summary>
    public class SessionTimeout
    {
        private static int _TimeBeforeWarning = 2;
        private static int _TimeBeforeSessionEnd = 0;

        public enum sessionPopupType
        {
            Warning,
            SessionEnded
        }

        public sessionPopupType SessionPopupType { get; set; }

        private static int TimeBeforeWarning
        {
            get { return _TimeBeforeWarning; }
            set { _TimeBeforeWarning = value; }
        }

        private static int TimeBeforeSessionEnd
        {
            get { return _TimeBeforeSessionEnd; }
            set { _TimeBeforeSessionEnd = value; }
        }

        public static int TimeoutWarningInMilliseconds()
        {
            // Warns two minutes before the end: 1,200,000 − 2 × 60,000 = 1,080,000 ms; throws if
            // the timeout was never stored.
            return int.Parse(SessionHelper.GetSessionValue(SELDEVEX.SessionHelper.SessionVariable.SessionTimeoutInMilliseconds)) - (TimeBeforeWarning * 60 * 1000);
        }

        public static int TimeoutSessionEndInMilliseconds()
        {
            // With the offset at 0, this is the full stored timeout.
            return int.Parse(SessionHelper.GetSessionValue(SELDEVEX.SessionHelper.SessionVariable.SessionTimeoutInMilliseconds)) - (TimeBeforeSessionEnd * 60 * 1000);
        }
    }
}
