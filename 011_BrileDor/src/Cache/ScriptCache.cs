/*
 * Supplies Razor views with ready-made answers about the current user and request: which menus and
 * product options to show, licence checks, display names, counts, URLs and the HTML for grid
 * column headers. Most methods read the logged-in user through SecurityHelper and combine role
 * flags with the maintenance permissions held in the static fields. Grid headers are built by
 * looking up gridName + "_" + fieldName in the field-info dictionary from FileHelper, replacing
 * placeholder tokens with configured names, and prefixing an info icon when the session key
 * SESSION_DISPLAY_GRID_INFO_ICON holds "VISIBLE". Several values are memoised in Session or
 * Application state under fixed keys, so most methods need HttpContext.Current with a live
 * session.
 */
using TC.DAL.DataMGT;
using TC.DAL.DataMGT.DTO;
using TC.DAL.DTO;
using TC.DAL.Extensions;
using static TC.DAL.Utils.OGWPermission;
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Linq;
using System.Web;
using System.IO;
using System.Web.UI.WebControls;
using static TC.DALHelpers.MGRHelper;
using System.Web.Mvc;
using BrileDor.Models;
using BrileDor.Helpers;

namespace BrileDor.Cache
{
    /// <summary>
    /// Holds no per-user state of its own beyond the three permission fields; every cached value
    /// lives in Session, Application, DataCache or UserDefinedFieldsCache, so results can differ
    /// between users and between requests.
    /// </summary>
    public static class ScriptCache
    {
        /// <summary>
        /// Checked by IsAdminOrStaff, IsAdmin and ShowUserAdminOptions; the hyperlink header
        /// template tests the same enum value directly rather than through this field.
        /// </summary>
        private static Permission _AdminPermission = Permission.Admin_Maint;
        /// <summary>
        /// Only consulted by IsAdminOrStaff, as the second test after the admin permission fails.
        /// </summary>
        private static Permission _StaffPermission = Permission.Staff_Maint;
        /// <summary>
        /// Required together with the IsStudent role flag in IsStudent, which many Show methods use
        /// to hide staff tools from students.
        /// </summary>
        private static Permission _StudentPermission = Permission.Student_Maint;

        #region Licence check
        /// <summary>
        /// Delegates to the Delta section of DataCache; ShowDeltaOptions makes the same call, so
        /// the licence check and the menu option give the same answer within a request.
        /// </summary>
        public static bool IsDeltaAllowed(HttpContext context)
        {
            return DataCache.Delta.IsDeltaAllowed(context);
        }

        /// <summary>
        /// Same delegation pattern for Markbook; ShowMarkbookOptionsIfLicensed calls the same
        /// member.
        /// </summary>
        public static bool IsMarkbookLicensed(HttpContext context)
        {
            return DataCache.Markbook.IsMarkbookLicensed(context);
        }

        /// <summary>
        /// ILP licence check, shared with ShowILPOptions.
        /// </summary>
        public static bool IsILPAllowed(HttpContext context)
        {
            return DataCache.ILP.IsILPAllowed(context);
        }

        /// <summary>
        /// Takes no request, so the answer does not depend on the user; ShowSkillsOptions makes the
        /// same call.
        /// </summary>
        public static bool IsSkillsAllowed()
        {
            return DataCache.Skills.IsSkillsAllowed();
        }

        /// <summary>
        /// Passes through DLLicenceKeyOk from the request's login details; there is no role test,
        /// so a staff user whose details carry the flag also gets true.
        /// </summary>
        public static bool IsStudentAllowedDelta(HttpContext context)
        {
            bool retVal = false;
            TC.DAL.DataMGT.DTO.UserDetsDTO userDetails = SecurityHelper.GetUserLoginDetails(context);
            if (userDetails.DLLicenceKeyOk)
            {
                retVal = true;
            }

            return retVal;
        }

        /// <summary>
        /// True only when the user has the student role and the student login details report a VA
        /// student; the logic lives in IsStudentVA.
        /// </summary>
        public static bool IsStudentAllowedVA(HttpContext context)
        {
            bool retVal = false;
            if (IsStudentVA(context))
            {
                retVal = true;
            }

            return retVal;
        }

        /// <summary>
        /// Same pattern as the VA check, through IsStudentEM and the IsEMStudent flag.
        /// </summary>
        public static bool IsStudentAllowedEM(HttpContext context)
        {
            bool retVal = false;
            if (IsStudentEM(context))
            {
                retVal = true;
            }

            return retVal;
        }


        #endregion

        #region Options config
        /// <summary>
        /// Admin or staff users holding a matching maintenance permission see the Groups menu;
        /// students, and role holders lacking both permissions, do not.
        /// </summary>
        public static bool ShowGroupsMenu(HttpContext context)
        {
            bool retVal = false;
            if (IsAdminOrStaff(context))
            {
                retVal = true;
            }

            return retVal;
        }

        /// <summary>
        /// Two conditions must both hold: the user passes IsAdminOrStaff and the general cache does
        /// not report departments as hidden. A staff user on a site with departments hidden gets
        /// false.
        /// </summary>
        public static bool ShowDepartmentsMenu(HttpContext context)
        {
            bool retVal = false;
            if (IsAdminOrStaff(context))
            {
                if (DataCache.General.IsDepthidden())
                {
                    retVal = false;
                }
                else
                {
                    retVal = true;
                }
            }

            return retVal;
        }

        /// <summary>
        /// Same admin-or-staff rule as the Groups menu.
        /// </summary>
        public static bool ShowReportsMenu(HttpContext context)
        {
            bool retVal = false;
            if (IsAdminOrStaff(context))
            {
                retVal = true;
            }

            return retVal;
        }

        /// <summary>
        /// Same admin-or-staff rule; help is not offered to students.
        /// </summary>
        public static bool ShowHelpMenu(HttpContext context)
        {
            bool retVal = false;
            if (IsAdminOrStaff(context))
            {
                retVal = true;
            }

            return retVal;
        }

        /// <summary>
        /// Shows the switch-logging-on option only when a trace location is configured, the user is
        /// admin or staff, and the session flag USER_LOGGING_FLAG is not "ON". Paired with
        /// ShowSwitchLoggingOff, exactly one of the two is true for an eligible user: with the flag
        /// "ON", On is false and Off is true; with the flag missing or any other value, On is true
        /// and Off is false.
        /// </summary>
        public static bool ShowSwitchLoggingOn(HttpContext context)
        {
            bool retVal = true;
            if (string.IsNullOrEmpty(ConfigHelper.GetTraceLocation()))
            {
                retVal = false;
            }
            else if (IsAdminOrStaff(context))
            {
                // The flag is compared as text after ToString, so only the exact uppercase "ON"
                // counts as logging on; a value such as "on" is treated as off.
                object userLoggingFlag = context.Session["USER_LOGGING_FLAG"];
                if (userLoggingFlag != null && userLoggingFlag.ToString() == "ON")
                {
                    retVal = false;
                }
            }
            else
            {
                retVal = false;
            }
            return retVal;
        }

        /// <summary>
        /// Mirror of ShowSwitchLoggingOn, starting from false and turning true only when the
        /// session flag reads "ON"; without a trace location, or for other users, neither option is
        /// shown.
        /// </summary>
        public static bool ShowSwitchLoggingOff(HttpContext context)
        {
            bool retVal = false;
            if (string.IsNullOrEmpty(ConfigHelper.GetTraceLocation()))
            {
                retVal = false;
            }
            else if (IsAdminOrStaff(context))
            {
                object userLoggingFlag = context.Session["USER_LOGGING_FLAG"];
                if (userLoggingFlag != null && userLoggingFlag.ToString() == "ON")
                {
                    retVal = true;
                }
            }
            else
            {
                retVal = false;
            }

            return retVal;
        }


        /// <summary>
        /// Students never see the impersonation menu. For anyone else it appears only when the
        /// system setting WebPlusImpersonateStudentRef exists with a non-empty SettingValue; a
        /// missing setting leaves the initial false, and unlike the colour and URL getters the
        /// DefaultValue is not consulted.
        /// </summary>
        public static bool ShowImpersonateStudentMenu(HttpContext context)
        {
            bool retVal = false;
            if (IsStudent(context))
            {
                retVal = false;
            }
            else
            {
                SystemFlagDTO systemflagDTO = SystemSettingsHelper.GetSystemValueByName("WebPlusImpersonateStudentRef");
                if (systemflagDTO != null)
                {
                    if (!string.IsNullOrEmpty(systemflagDTO.SettingValue))
                    {
                        retVal = true;
                    }
                    else
                    {
                        retVal = false;
                    }
                }
            }
            return retVal;
        }

        /// <summary>
        /// Shown to every user for whom IsStudent is false; since IsStudent needs both the role
        /// flag and Student_Maint, a student-flagged user without that permission also sees it.
        /// </summary>
        public static bool ShowSystemInfoMenu(HttpContext context)
        {
            bool retVal = false;
            if (IsStudent(context))
            {
                retVal = false;
            }
            else
            {
                retVal = true;
            }

            return retVal;
        }

        /// <summary>
        /// Same rule as ShowSystemInfoMenu: hidden only for users passing IsStudent.
        /// </summary>
        public static bool ShowClearCache(HttpContext context)
        {            
            bool retVal = false;
            if(IsStudent(context))
            {
                retVal = false;
            }
            else
            {
                retVal = true;
            }

            return retVal;
        }

        /// <summary>
        /// The reverse of the two methods above: only users passing IsStudent get the screen-size
        /// option.
        /// </summary>
        public static bool ShowScreenSize(HttpContext context)
        {
            bool retVal = false;
            if (IsStudent(context))
            {
                retVal = true;
            }
            else
            {
                retVal = false;
            }

            return retVal;
        }


        /// <summary>
        /// Log files follow the admin-or-staff rule; the else branch only restates the initial
        /// false.
        /// </summary>
        public static bool ShowLogFilesMenu(HttpContext context)
        {
            bool retVal = false;
            if (IsAdminOrStaff(context))
            {
                retVal = true;
            }
            else
            {
                retVal = false;
            }

            return retVal;
        }

        /// <summary>
        /// Column info menu follows the admin-or-staff rule.
        /// </summary>
        public static bool ShowColumnInfoMenu(HttpContext context)
        {
            bool retVal = false;
            if (IsAdminOrStaff(context))
            {
                retVal = true;
            }
            else
            {
                retVal = false;
            }

            return retVal;
        }

        /// <summary>
        /// Search menu follows the admin-or-staff rule.
        /// </summary>
        public static bool ShowSearchMenu(HttpContext context)
        {
            bool retVal = false;
            if (IsAdminOrStaff(context))
            {
                retVal = true;
            }
            else
            {
                retVal = false;
            }

            return retVal;
        }

        /// <summary>
        /// Wraps IsMobileDevice so views can use the Show naming; the MobileDevice cookie override
        /// applies here too.
        /// </summary>
        public static bool ShowMobileOnly(HttpContext context)
        {
            bool retVal = false;
            if (IsMobileDevice(context))
            {
                retVal = true;
            }
            else
            {
                retVal = false;
            }

            return retVal;
        }

        /// <summary>
        /// Tests only the Admin_Maint permission, without the IsAdmin role flag that IsAdmin also
        /// demands, so holding the permission is enough.
        /// </summary>
        public static bool ShowUserAdminOptions(HttpContext context)
        {
            bool retVal = false;
            if (SecurityHelper.IsPermissionAllowed(context, _AdminPermission))
            {
                retVal = true;
            }

            return retVal;
        }

        public static bool ShowPastoralOptions()
        {
            bool retVal = false;

            string pastoralReportsFlag = "";
            if (!string.IsNullOrEmpty(pastoralReportsFlag))
            {
                if (pastoralReportsFlag.ToUpper() == "YES" || pastoralReportsFlag.ToUpper() == "TRUE")
                {
                    retVal = true;
                }
            }

            return retVal;
        }

        /// <summary>
        /// Driven solely by VALicenceKeyOk on the login details; there is no role or student test.
        /// </summary>
        public static bool ShowVAOptions(HttpContext context)
        {
            bool retVal = false;
            TC.DAL.DataMGT.DTO.UserDetsDTO userDetails = SecurityHelper.GetUserLoginDetails(context);
            if (userDetails.VALicenceKeyOk)
            {
                retVal = true;
            }
            return retVal;
        }

        /// <summary>
        /// English options depend on EMLicenceKeyOk.
        /// </summary>
        public static bool ShowEnglishOptions(HttpContext context)
        {
            bool retVal = false;
            TC.DAL.DataMGT.DTO.UserDetsDTO userDetails = SecurityHelper.GetUserLoginDetails(context);
            if (userDetails.EMLicenceKeyOk)
            {
                retVal = true;
            }
            return retVal;
        }

        /// <summary>
        /// Reads the same EMLicenceKeyOk flag as ShowEnglishOptions, so the English and Maths
        /// options always agree.
        /// </summary>
        public static bool ShowMathsOptions(HttpContext context)
        {
            bool retVal = false;
            TC.DAL.DataMGT.DTO.UserDetsDTO userDetails = SecurityHelper.GetUserLoginDetails(context);
            if (userDetails.EMLicenceKeyOk)
            {
                retVal = true;
            }
            return retVal;
        }

        /// <summary>
        /// Same call as IsDeltaAllowed, so menu visibility and the licence check cannot drift
        /// apart.
        /// </summary>
        public static bool ShowDeltaOptions(HttpContext context)
        {
            return DataCache.Delta.IsDeltaAllowed(context);
        }

        /// <summary>
        /// The context parameter is not passed on; the skills check works without a request.
        /// </summary>
        public static bool ShowSkillsOptions(HttpContext context)
        {
            return DataCache.Skills.IsSkillsAllowed();
        }

        /// <summary>
        /// Same call as IsMarkbookLicensed.
        /// </summary>
        public static bool ShowMarkbookOptionsIfLicensed(HttpContext context)
        {
            return DataCache.Markbook.IsMarkbookLicensed(context);
        }

        /// <summary>
        /// Same call as IsILPAllowed.
        /// </summary>
        public static bool ShowILPOptions(HttpContext context)
        {
            return DataCache.ILP.IsILPAllowed(context);
        }

        #endregion

        #region Misc info

        /// <summary>
        /// Starts from the browser capabilities' IsMobileDevice. A MobileDevice cookie takes
        /// precedence: its value "IgnoreMobile" forces false, and any other value keeps the browser
        /// answer and skips user-agent sniffing. Without the cookie, a browser-negative result
        /// becomes true when the lower-cased user agent contains one of the listed fragments.
        /// Example: no cookie, browser says false, agent containing "Android" becomes "android" and
        /// matches, so the result is true.
        /// </summary>
        public static bool IsMobileDevice(HttpContext context)
        {
            // Null-conditional so a request without a User-Agent header leaves strUserAgent null,
            // which skips the fragment checks entirely.
            string strUserAgent = context.Request.UserAgent?.ToLower();
            bool retVal = context.Request.Browser.IsMobileDevice;

            // The cookie is looked up twice by name; only its presence and exact value matter, and
            // "ignoremobile" in other case does not match.
            if (context.Request.Cookies["MobileDevice"] != null)
            {
                if (context.Request.Cookies["MobileDevice"].Value == "IgnoreMobile")
                {
                    retVal = false;
                }
            }
            else if (strUserAgent != null)
            {
                // Empty branch: when the browser already reports mobile there is nothing to add;
                // sniffing can only turn false into true, never the reverse.
                if (retVal)
                {
                    // nothing to do
                }
                else if (strUserAgent.Contains("iphone") ||
                         strUserAgent.Contains("blackberry") ||
                         strUserAgent.Contains("mobile") ||
                         strUserAgent.Contains("android") ||
                         strUserAgent.Contains("windows ce") ||
                         strUserAgent.Contains("opera mini") ||
                         strUserAgent.Contains("palm"))
                {
                    retVal = true;
                }
            }

            return retVal;
        }

        public static double GetWindowHeightMultiplier()
        {
            return ConfigHelper.GetWindowHeightMultiplier();
        }

        public static int GetTimoutLogoutPeriodSeconds()
        {
            return ConfigHelper.GetTimoutLogoutSeconds();
        }

        public static bool GetAllowDebuggerBreaks()
        {
            return ConfigHelper.GetAllowDebuggerBreaks();
        }

        public static int GetGeneralGridItemsPerPage()
        {
            return ConfigHelper.GetGeneralGridItemsPerPage();
        }

        /// <summary>
        /// On mobile the page size is set to 100000, so any group grid with fewer rows fits on one
        /// page; otherwise the configured group page size applies. Uses HttpContext.Current rather
        /// than taking a context.
        /// </summary>
        public static int GetGroupGridItemsPerPage()
        {
            int retVal = 0;
            if (IsMobileDevice(System.Web.HttpContext.Current))
            {
                retVal = 100000;
            }
            else
            {
                retVal = ConfigHelper.GetGroupGridItemsPerPage();
            }

            return retVal;
        }

        /// <summary>
        /// Same rule for the student grid, falling back to its own configured size.
        /// </summary>
        public static int GetStudentGridItemsPerPage()
        {
            int retVal = 0;
            if (IsMobileDevice(System.Web.HttpContext.Current))
            {
                retVal = 100000;
            }
            else
            {
                retVal = ConfigHelper.GetStudentGridItemsPerPage();
            }

            return retVal;
        }

        public static VersionDTO GetWebsiteVersion()
        {
            VersionDTO retVal = new VersionDTO();
            Version ver = typeof(MvcApplication).Assembly.GetName().Version;
            retVal.MajorVersion = ver.Major;
            retVal.MinorVersion = ver.Minor;
            retVal.BuildVersion = ver.Build;
            retVal.RevisionVersion = ver.Revision;
            return retVal;
        }

        /// <summary>
        /// Memoised per session under SYSTEM_VERSION_WEB: the first call in a session queries the
        /// database, later calls return the stored text, so a database upgrade is only seen by
        /// sessions started afterwards.
        /// </summary>
        public static string GetDatabaseVersionWeb()
        {
            string strVer = "";
            object obj = System.Web.HttpContext.Current.Session["SYSTEM_VERSION_WEB"];
            if (obj == null)
            {
                strVer = SystemMGR.GetDatabaseVersionWebDisplay(ConfigHelper.GetConnectionString());
                System.Web.HttpContext.Current.Session["SYSTEM_VERSION_WEB"] = strVer;
            }
            else
            {
                strVer = obj.ToString();
            }

            return strVer;
        }

        /// <summary>
        /// Extracts the database name from the configured connection string and asks SystemMGR for
        /// query store information; returns "" without querying when no database segment is found.
        /// </summary>
        public static string GetDatabaseQueryStore()
        {
            string retVal = "";
            string strconnectString = ConfigHelper.GetConnectionString();
            string dbName = "";
            // Segments are split on ';' and not trimmed, so only a segment beginning exactly with
            // "database" in any letter case matches, and if several match the last one wins.
            // Example: "Server=S;Database=Grades" gives dbName "Grades" through GetToken.
            foreach (string rec in strconnectString.Split(';'))
            {
                if (rec.ToUpper().StartsWith("DATABASE"))
                {
                    dbName = GetToken(rec, '=');
                }
            }

            if (!string.IsNullOrEmpty(dbName))
            {
                retVal = SystemMGR.GetDatabaseQueryStoreInfo(strconnectString, dbName);
            }

            return retVal;
        }

        /// <summary>
        /// Same connection-string parsing as GetDatabaseQueryStore, feeding the compatibility-level
        /// lookup instead; "" when no database name is found.
        /// </summary>
        public static string GetDatabaseCompatibilityLevel()
        {
            string retVal = "";
            string strconnectString = ConfigHelper.GetConnectionString();
            string dbName = "";
            foreach (string rec in strconnectString.Split(';'))
            {
                if (rec.ToUpper().StartsWith("DATABASE"))
                {
                    dbName = GetToken(rec, '=');
                }
            }

            if (!string.IsNullOrEmpty(dbName))
            {
                retVal = SystemMGR.GetDatabaseCompatibilityLevelInfo(strconnectString, dbName);
            }

            return retVal;
        }

        /// <summary>
        /// Concatenates the assembly's full display name, which already includes its version, with
        /// ": " and the version again.
        /// </summary>
        public static string GetWebsiteVersionDisplay()
        {
            Version ver = typeof(MvcApplication).Assembly.GetName().Version;
            return typeof(MvcApplication).Assembly.GetName()?.ToString() + ": " + ver.ToString();
        }

        public static string GetWebsiteVersionSimple()
        {
            Version ver = typeof(MvcApplication).Assembly.GetName().Version;
            return ver.ToString();
        }

        public static string GetWebsiteVersionUnique()
        {
            Version ver = typeof(MvcApplication).Assembly.GetName().Version;
            int millisec = DateTime.Now.Millisecond;
            return string.Format("{0}.{1}", ver, millisec);
        }

        /// <summary>
        /// Three-level fallback: the WebPlusTopPanelColour SettingValue, then its DefaultValue,
        /// then the built-in "#EDEDED" when the setting is missing or both are empty. The value is
        /// returned as stored, without checking its format.
        /// </summary>
        public static string GetWebsiteTopPanelColour()
        {
            string retVal = "#EDEDED";

            SystemFlagDTO systemflagDTO = SystemSettingsHelper.GetSystemValueByName("WebPlusTopPanelColour");
            if (systemflagDTO != null)
            {
                if (!string.IsNullOrEmpty(systemflagDTO.SettingValue))
                {
                    retVal = systemflagDTO.SettingValue;
                }
                else if (!string.IsNullOrEmpty(systemflagDTO.DefaultValue))
                {
                    retVal = systemflagDTO.DefaultValue;
                }
            }

            return retVal;
        }

        /// <summary>
        /// Same fallback chain for the root URL setting, but ending at "" instead of a built-in
        /// default.
        /// </summary>
        public static string GetWebsiteRootURL()
        {
            string retVal = "";

            SystemFlagDTO systemflagDTO = SystemSettingsHelper.GetSystemValueByName("OneGradePlus Root URL");
            if (systemflagDTO != null)
            {
                if (!string.IsNullOrEmpty(systemflagDTO.SettingValue))
                {
                    retVal = systemflagDTO.SettingValue;
                }
                else if (!string.IsNullOrEmpty(systemflagDTO.DefaultValue))
                {
                    retVal = systemflagDTO.DefaultValue;
                }
            }

            return retVal;
        }

        /// <summary>
        /// Joins the WebPlus, Delta, Markbook and ILP licence messages with ", " in that order; a
        /// null message adds nothing, so missing middle messages leave runs like ", , ". Returns ""
        /// when there are no login details.
        /// </summary>
        public static string GetLicenceMsg(HttpContext context)
        {
            string strMsg = "";
            TC.DAL.DataMGT.DTO.UserDetsDTO userDetails = SecurityHelper.GetUserLoginDetails(context);
            if (userDetails != null)
            {
                strMsg = userDetails.WebPlusLicenceMsg + ", " + userDetails.DeltaLicenceMsg + ", " + userDetails.MarkbookLicenceMsg +
                         ", " + userDetails.ILPLicenceMsg;
            }

            return strMsg;
        }

        /// <summary>
        /// UserId goes through "{0}" formatting so any type becomes its text; no login details
        /// gives "".
        /// </summary>
        public static string GetLoggedInUserID(HttpContext context)
        {
            string retVal = "";
            TC.DAL.DataMGT.DTO.UserDetsDTO userDetails = SecurityHelper.GetUserLoginDetails(context);
            if (userDetails != null)
            {
                retVal = string.Format("{0}", userDetails.UserId);
            }
            return retVal;
        }

        /// <summary>
        /// A null UserName is turned into "" so views can output the result directly.
        /// </summary>
        public static string GetLoggedInUserName(HttpContext context)
        {
            string retVal = "";
            TC.DAL.DataMGT.DTO.UserDetsDTO userDetails = SecurityHelper.GetUserLoginDetails(context);
            if (userDetails != null)
            {
                retVal = userDetails.UserName ?? "";
            }

            return retVal;
        }

        /// <summary>
        /// Format is "name (id)", for example "user1 (42)"; a null name leaves just " (42)".
        /// </summary>
        public static string GetLoggedInUserNameId(HttpContext context)
        {
            string retVal = "";
            TC.DAL.DataMGT.DTO.UserDetsDTO userDetails = SecurityHelper.GetUserLoginDetails(context);
            if (userDetails != null)
            {
                retVal = string.Format("{0} ({1})", userDetails.UserName, userDetails.UserId);
            }

            return retVal;
        }

        /// <summary>
        /// A null email becomes "", and no login details also gives "".
        /// </summary>
        public static string GetLoggedInUserEmail(HttpContext context)
        {
            string retVal = "";
            TC.DAL.DataMGT.DTO.UserDetsDTO userDetails = SecurityHelper.GetUserLoginDetails(context);
            if (userDetails != null)
            {
                retVal = userDetails.UserEmail ?? "";
            }
            return retVal;
        }

        /// <summary>
        /// Builds the display name with a fallback chain: forename + " " + surname; if that is
        /// blank, the staff code for staff users; if still blank, the login user name. Admins get "
        /// (Admin)" appended. Example: empty forename and surname on a staff admin with code "ABC"
        /// gives "ABC (Admin)".
        /// </summary>
        public static string GetLoggedInUserDisplayname(HttpContext context)
        {
            string retVal = "";
            TC.DAL.DataMGT.DTO.UserDetsDTO userDetails = SecurityHelper.GetUserLoginDetails(context);
            if (userDetails != null)
            {
                string uName = userDetails.UserForename + " " + userDetails.UserSurname;
                // The trimmed test is needed because the joining space alone would otherwise count
                // as a name when both parts are empty.
                if (string.IsNullOrEmpty(uName.Trim()))
                {
                    if (userDetails.IsStaff)
                    {
                        uName = userDetails.StaffCode;
                    }
                    if (string.IsNullOrEmpty(uName.Trim()))
                    {
                        uName = userDetails.UserName;
                    }
                }
                if (userDetails.IsAdmin)
                {
                    retVal = uName + " (Admin)";
                }
                else
                {
                    retVal = uName;
                }
            }

            return retVal;
        }

        // Show gridInfo icon
        public static int GetgridInfoIconWidth()
        {
            // Reads the grid info session flag, treating a missing flag as "HIDDEN". Only the
            // value HIDDEN, in any case, gives width 0; every other value gives 30, whereas the
            // header builders show the icon only for exactly "VISIBLE".
            int retVal = 0;
            string displayIcon = "";
            object obj = System.Web.HttpContext.Current.Session["SESSION_DISPLAY_GRID_INFO_ICON"];
            if (obj == null)
            {
                displayIcon = "HIDDEN";
            }
            else
            {
                displayIcon = obj.ToString();
            }

            if (displayIcon.ToUpper() == "HIDDEN")
            {
                retVal = 0;
            }
            else
            {
                retVal = 30;
            }

            return retVal;
        }

        /// <summary>
        /// Label for the toggle menu item: "Hide" only when the flag is exactly "VISIBLE" in
        /// uppercase, otherwise "Show", including before the flag has ever been set.
        /// </summary>
        public static string GetShowColumnInfoText(HttpContext context)
        {
            string displayIcon = "";
            object obj = context.Session["SESSION_DISPLAY_GRID_INFO_ICON"];
            if (obj == null)
            {
                displayIcon = "HIDDEN";
            }
            else
            {
                displayIcon = obj.ToString();
            }

            string retVal;
            if (displayIcon == "VISIBLE")
            {
                retVal = "Hide Grid Column Info";
            }
            else
            {
                retVal = "Show Grid Column Info";
            }
            return retVal;
        }

        /// <summary>
        /// Finds the UDF by table and system name. When found, renders the standard header for
        /// gridName and colName, then fills the [COL_HDG], [TABLE_NAME], [FIELD_NAME] and
        /// [COL_TITLE] placeholders, which must therefore appear in that column's configured texts.
        /// When not found it returns the plain "Field X MISSING" text with no HTML. Example:
        /// fieldNameUDF "TEXT10" gives the title "UDF: TEXT10".
        /// </summary>
        public static string GetGridHeaderTemplateUDF(string gridName, string colName, string tableName, string fieldNameUDF)
        {
            string retVal = "Field " + fieldNameUDF + " MISSING";

            TC.DAL.DataMGT.DTO.UserDefinedFieldDTO udfFieldDTO = GetUDFFieldDTO(tableName, fieldNameUDF);
            if (udfFieldDTO != null)
            {
                retVal = ScriptCache.GetGridHeaderTemplate(gridName, colName);
                // These replacements run on the finished HTML, so they reach the heading, its
                // tooltip and the info-icon tooltip alike.
                retVal = retVal.Replace("[COL_HDG]", udfFieldDTO.UserDefinedName);
                retVal = retVal.Replace("[TABLE_NAME]", udfFieldDTO.TableName);
                retVal = retVal.Replace("[FIELD_NAME]", udfFieldDTO.SystemName);
                string strTitle = "UDF: " + fieldNameUDF;
                retVal = retVal.Replace("[COL_TITLE]", strTitle);
            }

            return retVal;
        }

        // Usage: @(ScriptCache.GetGridHeaderTemplateUDF(_colGrid_Student,  "[|UDF_TEXT10|]", 29))
        public static string GetGridHeaderTemplateUDF(string gridName, string fieldName, int UDFFieldSeq)
        {
            // Sequence-number variant: the UDF is found by SeqNo. The title joins field name and
            // number with nothing between, so fieldName "[|UDF_TEXT10|]" with sequence 29 gives
            // "UDF: [|UDF_TEXT10|]29"; a missing field gives "Field #29 MISSING".
            string retVal = string.Format("Field #{0} MISSING", UDFFieldSeq);

            TC.DAL.DataMGT.DTO.UserDefinedFieldDTO udfFieldDTO = GetUDFFieldDTO(UDFFieldSeq);
            if (udfFieldDTO != null)
            {
                retVal = ScriptCache.GetGridHeaderTemplate(gridName, fieldName);
                retVal = retVal.Replace("[COL_HDG]", udfFieldDTO.UserDefinedName);
                retVal = retVal.Replace("[TABLE_NAME]", udfFieldDTO.TableName);
                retVal = retVal.Replace("[FIELD_NAME]", udfFieldDTO.SystemName);
                string strTitle = string.Format("UDF: {0}{1}", fieldName, UDFFieldSeq);
                retVal = retVal.Replace("[COL_TITLE]", strTitle);
            }

            return retVal;
        }

        // Usage: @Html.HiddenFor(p => p.set5_udftext6, new { htmlAttributes = new { @class = "onegrade-forms-hidden", @Value = "", @childComboDataItem = ScriptCache.GetGridHeaderTextUDF(_colGrid_Student, "[|UDF_TEXT6|]", "STUDENT", "TEXT6") })))
        public static string GetGridHeaderTextUDF(string gridName, string fieldName, string tableName, string fieldNameUDF, bool includePrefix = true, bool useBlankIfMissing = false)
        {
            // Returns plain text, not HTML. Found with includePrefix gives "UDF: " + name; found
            // without it gives the name, or "" when that is null; not found gives "Field #" +
            // table + field + " MISSING", for example "Field #STUDENTTEXT6 MISSING", or "" when
            // useBlankIfMissing is set.
            string retVal = "Field #" + tableName + fieldNameUDF + " MISSING";
            TC.DAL.DataMGT.DTO.UserDefinedFieldDTO udfFieldDTO = GetUDFFieldDTO(tableName, fieldNameUDF);
            if (udfFieldDTO == null)
            {
                if (useBlankIfMissing)
                {
                    retVal = "";
                }
            }
            else
            {
                if(includePrefix)
                {
                    retVal = "UDF: " + udfFieldDTO.UserDefinedName;
                }
                else
                {
                    retVal = udfFieldDTO.UserDefinedName ?? "";
                }
            }
            
            return retVal;
        }

        public static string GetGridHeaderTextUDF(string gridName, string fieldName, int UDFFieldSeq)
        {
            // Found gives "UDF: " + the user-defined name; otherwise "Field #N MISSING" with the
            // sequence number.
            string retVal = string.Format("Field #{0} MISSING", UDFFieldSeq);

            TC.DAL.DataMGT.DTO.UserDefinedFieldDTO udfFieldDTO = GetUDFFieldDTO(UDFFieldSeq);
            if (udfFieldDTO != null)
            {
                retVal = "UDF: " + udfFieldDTO.UserDefinedName;
            }

            return retVal;
        }

        /// <summary>
        /// Builds a header like GetGridHeaderTemplate but replaces the [DEPT] token in heading and
        /// both tooltips with the department name; if that name is empty the token stays visible.
        /// There is no target-grade or Markbook substitution, and an empty ColTitle1 is not filled
        /// from the heading. With no matching key the heading reads "MISSING-" + fieldName with
        /// empty tooltips.
        /// </summary>
        public static string GetGridHeaderTemplateDepartment(string gridName, string fieldName)
        {
            string retVal = "";
            string displayIcon;
            string colHdg = "MISSING-" + fieldName;
            string colTitle1 = "";
            string colTitle2 = "";
            object obj = System.Web.HttpContext.Current.Session["SESSION_DISPLAY_GRID_INFO_ICON"];
            if (obj == null)
            {
                displayIcon = "HIDDEN";
            }
            else
            {
                displayIcon = obj.ToString();
            }

            Dictionary<string, ColTitles> fieldTitles = FileHelper.GetAllFieldInfoValues(System.Web.HttpContext.Current);
            if (fieldTitles != null)
            {
                string key = gridName + "_" + fieldName;

                if (fieldTitles.ContainsKey(key))
                {
                    ColTitles fieldInfo = fieldTitles[key];
                    // A key mapped to a null entry is treated like a missing key and keeps the
                    // MISSING heading.
                    if (fieldInfo != null)
                    {
                        colHdg = fieldInfo.ColHdg;
                        colTitle1 = fieldInfo.ColTitle1;
                        colTitle2 = fieldInfo.ColTitle2;
                        // Do the [DEPT] substitution
                        string deptSubsString = "[DEPT]";
                        // The token test is case-sensitive, so only uppercase "[DEPT]" is found
                        // and replaced; the department name is only fetched when some text
                        // contains it.
                        if (colHdg.Contains(deptSubsString) || colTitle1.Contains(deptSubsString) ||
                            colTitle2.Contains(deptSubsString))
                        {
                            string deptName = ScriptCache.GetDepartmentName();
                            if (!string.IsNullOrEmpty(deptName))
                            {
                                colHdg = colHdg.Replace(deptSubsString, deptName);
                                colTitle1 = colTitle1.Replace(deptSubsString, deptName);
                                colTitle2 = colTitle2.Replace(deptSubsString, deptName);
                            }
                        }
                    }
                }
            }

            // The heading span carries ColTitle1 as its hover tooltip; in info mode a Kendo UI
            // info-circle icon, whose tooltip is ColTitle2, is placed in front of it.
            string strHeading = "<span title='" + colTitle1 + "'>" + colHdg + "</span>";
            if (displayIcon == "VISIBLE")
            {
                retVal = "<span title='" + colTitle2 +
                "'class='k-icon k-i-info-circle' style='width: 22px; text-align: left; font-size: 14px; margin-top: -5px; color: black; '></span>" +
                strHeading;
            }
            else
            {
                retVal = strHeading;
            }
            return retVal;
        }


        /// <summary>
        /// Heading and its tooltip are both the department name. In info mode the icon tooltip
        /// names the source field from GetDepartmentFieldName instead of a configured ColTitle2; no
        /// field-info lookup is made.
        /// </summary>
        public static string GetGenericHeaderTemplateDepartment()
        {
            string retVal = "";
            string strDepartment;
            string colHdg = strDepartment = GetDepartmentName();
            string colTitle2 = "";
            string strHeading = "<span title='" + strDepartment + "'>" + colHdg + "</span>";

            string displayIcon;
            object obj = System.Web.HttpContext.Current.Session["SESSION_DISPLAY_GRID_INFO_ICON"];
            if (obj == null)
            {
                displayIcon = "HIDDEN";
            }
            else
            {
                displayIcon = obj.ToString();
            }

            if (displayIcon == "VISIBLE")
            {
                string deptOneGradeFieldName = GetDepartmentFieldName();
                string tooltip = "Dynamically retrieved from " + deptOneGradeFieldName;
                retVal = "<span title='" + tooltip +
                "'class='k-icon k-i-info-circle' style='width: 22px; text-align: left; font-size: 14px; margin-top: -5px; color: black; '></span>" +
                strHeading;
            }
            else
            {
                retVal = strHeading;
            }

            return retVal;
        }

        /// <summary>
        /// Plain-text heading. A configured heading containing [NTG+], [NTG] or [PTG] in any case
        /// is replaced in full by the matching target-grade name, falling back to the bare
        /// abbreviation, so "Target [NTG]" becomes just the NTG name. Markbook tokens are then
        /// substituted in place. With no matching key the text is "MISSING-" + fieldName.
        /// </summary>
        public static string GetGridHeaderText(string gridName, string fieldName)
        {
            string retVal = "MISSING-" + fieldName;
            Dictionary<string, ColTitles> fieldTitles = FileHelper.GetAllFieldInfoValues(System.Web.HttpContext.Current);
            if (fieldTitles != null)
            {
                string key = gridName + "_" + fieldName;

                if (fieldTitles.ContainsKey(key))
                {
                    ColTitles fieldInfo = fieldTitles[key];
                    if (fieldInfo != null)
                    {
                        retVal = fieldInfo.ColHdg;
                        // "[NTG+]" does not contain "[NTG]", so the two tests cannot both match
                        // and the branch order only decides which token wins when a heading holds
                        // several.
                        if (retVal.ToUpper().Contains("[NTG+]"))
                        {
                            retVal = GetNTGPlusName();
                            if (string.IsNullOrEmpty(retVal))
                            {
                                retVal = "NTG+";
                            }
                        }
                        else if (retVal.ToUpper().Contains("[NTG]"))
                        {
                            retVal = GetNTGName();
                            if (string.IsNullOrEmpty(retVal))
                            {
                                retVal = "NTG";
                            }
                        }
                        else if (retVal.ToUpper().Contains("[PTG]"))
                        {
                            retVal = GetPTGName();
                            if (string.IsNullOrEmpty(retVal))
                            {
                                retVal = "PTG";
                            }
                        }
                    }
                }
            }

            // Markbook special
            string strUnitSubsString = "[UNIT]";
            string strAssessmentSubsString = "[ASSESSMENT]";
            string strCriteriaSubsString = "[CRITERIA]";
            // Each Markbook structure lookup happens only when its token is present, and the match
            // is case-sensitive. If the structure cannot be retrieved the token is replaced by an
            // empty string rather than the default word.
            if (retVal.Contains(strUnitSubsString))
            {
                string strUnit = GetMarkbookTypeDisplayName("UNIT", "Unit");
                retVal = retVal.Replace(strUnitSubsString, strUnit);
            }
            if (retVal.Contains(strAssessmentSubsString))
            {
                string strAssessment = GetMarkbookTypeDisplayName("ASSESSMENT", "Assessment");
                retVal = retVal.Replace(strAssessmentSubsString, strAssessment);
            }

            if (retVal.Contains(strCriteriaSubsString))
            {
                string strCriteria = GetMarkbookTypeDisplayName("CRITERIA", "Criteria");
                retVal = retVal.Replace(strCriteriaSubsString, strCriteria);
            }

            return retVal;
        }

        /// <summary>
        /// Heading-only counterpart of the department template: replaces [DEPT] with the department
        /// name when that name is non-empty, otherwise returns the configured heading unchanged; no
        /// target-grade or Markbook handling.
        /// </summary>
        public static string GetGridHeaderTextDepartment(string gridName, string fieldName)
        {
            string retVal = "MISSING-" + fieldName;
            Dictionary<string, ColTitles> fieldTitles = FileHelper.GetAllFieldInfoValues(System.Web.HttpContext.Current);
            if (fieldTitles != null)
            {
                string key = gridName + "_" + fieldName;

                if (fieldTitles.ContainsKey(key))
                {
                    ColTitles fieldInfo = fieldTitles[key];
                    if (fieldInfo != null)
                    {
                        retVal = fieldInfo.ColHdg;
                        // Do the [DEPT] substitution
                        string deptSubsString = "[DEPT]";
                        // The presence test uppercases the heading, but Replace only matches the
                        // exact text "[DEPT]".
                        if (retVal.ToUpper().Contains(deptSubsString))
                        {
                            string deptName = ScriptCache.GetDepartmentName();
                            if (!string.IsNullOrEmpty(deptName))
                            {
                                retVal = retVal.Replace(deptSubsString, deptName);
                            }
                        }
                    }
                }
            }

            return retVal;
        }


        /// <summary>
        /// In-year wrapper: passes isCumulative false, so the text gets the "≫" prefix and
        /// "_InYear" suffix.
        /// </summary>
        public static string GetGridHeaderSPText(string gridName, string fieldName)
        {
            return GetGridHeaderSPcText(gridName, fieldName, false);
        }

        // Usage: @(ScriptCache.GetGridHeaderSPcText(_colGrid_Progress_StaffImpact, "NoStaffCrAchieved_Cumulative"))
        public static string GetGridHeaderSPcText(string gridName, string fieldName, bool isCumulative = true)
        {
            // Builds the heading text like GetGridHeaderText, then marks the mode: "Σ" and
            // "_Cumulative" when cumulative, "≫" and "_InYear" otherwise. A heading already ending
            // with the suffix in any case is left as is, so it is not marked twice. Example:
            // "Achieved", cumulative, gives "Σ Achieved_Cumulative"; "Achieved_cumulative" stays
            // unchanged.
            string retVal = "MISSING-" + fieldName;
            Dictionary<string, ColTitles> fieldTitles = FileHelper.GetAllFieldInfoValues(System.Web.HttpContext.Current);
            if (fieldTitles != null)
            {
                string key = gridName + "_" + fieldName;

                if (fieldTitles.ContainsKey(key))
                {
                    ColTitles fieldInfo = fieldTitles[key];
                    if (fieldInfo != null)
                    {
                        retVal = fieldInfo.ColHdg;
                        if (retVal.ToUpper().Contains("[NTG+]"))
                        {
                            retVal = GetNTGPlusName();
                            if (string.IsNullOrEmpty(retVal))
                            {
                                retVal = "NTG+";
                            }
                        }
                        else if (retVal.ToUpper().Contains("[NTG]"))
                        {
                            retVal = GetNTGName();
                            if (string.IsNullOrEmpty(retVal))
                            {
                                retVal = "NTG";
                            }
                        }
                        else if (retVal.ToUpper().Contains("[PTG]"))
                        {
                            retVal = GetPTGName();
                            if (string.IsNullOrEmpty(retVal))
                            {
                                retVal = "PTG";
                            }
                        }
                        
                    }
                }
            }

            // Markbook special
            string strUnitSubsString = "[UNIT]";
            string strAssessmentSubsString = "[ASSESSMENT]";
            string strCriteriaSubsString = "[CRITERIA]";
            if (retVal.Contains(strUnitSubsString))
            {
                string strUnit = GetMarkbookTypeDisplayName("UNIT", "Unit");
                retVal = retVal.Replace(strUnitSubsString, strUnit);
            }
            if (retVal.Contains(strAssessmentSubsString))
            {
                string strAssessment = GetMarkbookTypeDisplayName("ASSESSMENT", "Assessment");
                retVal = retVal.Replace(strAssessmentSubsString, strAssessment);
            }

            if (retVal.Contains(strCriteriaSubsString))
            {
                string strCriteria = GetMarkbookTypeDisplayName("CRITERIA", "Criteria");
                retVal = retVal.Replace(strCriteriaSubsString, strCriteria);
            }


            // An empty heading stays empty rather than becoming a lone prefix and suffix.
            if (!string.IsNullOrEmpty(retVal))
            {
                string suffix = isCumulative ? "Cumulative" : "InYear";
                string modePrefix = isCumulative ? "Σ" : "≫";
                if (!retVal.EndsWith(suffix, StringComparison.OrdinalIgnoreCase))
                {
                    retVal = $"{modePrefix} {retVal}_{suffix}";
                }
            }

            return retVal;
        }

        /// <summary>
        /// In-year wrapper for the HTML template, passing isCumulative false.
        /// </summary>
        public static string GetGridHeaderSPTemplate(string gridName, string fieldName)
        {
            return GetGridHeaderSPcTemplate(gridName, fieldName, false);
        }

        // Usage: @(ScriptCache.GetGridHeaderSPcTemplate(_colGrid_Progress_StaffImpact, "NoStaffCrAchieved_Cumulative"))
        public static string GetGridHeaderSPcTemplate(string gridName, string fieldName, bool isCumulative = true)
        {
            // HTML variant of the mode marking: the heading goes through the same steps as
            // GetGridHeaderTemplate, then becomes prefix + heading + " (Cumulative)" or "
            // (InYear)". Example: "Achieved", cumulative, gives "Σ Achieved (Cumulative)". The
            // text variant uses an underscore suffix, this one a parenthesised one, so their
            // outputs differ for the same column.
            string retVal = "MISSING-" + fieldName;
            string colTitle1 = "";
            string colHdg = "";
            string colTitle2 = "";

            string displayIcon;
            object obj = System.Web.HttpContext.Current.Session["SESSION_DISPLAY_GRID_INFO_ICON"];
            if (obj == null)
            {
                displayIcon = "HIDDEN";
            }
            else
            {
                displayIcon = obj.ToString();
            }

            Dictionary<string, ColTitles> fieldTitles = FileHelper.GetAllFieldInfoValues(System.Web.HttpContext.Current);
            if (fieldTitles != null)
            {
                string key = gridName + "_" + fieldName;

                if (fieldTitles.ContainsKey(key))
                {
                    ColTitles fieldInfo = fieldTitles[key];
                    if (fieldInfo != null)
                    {
                        colHdg = fieldInfo.ColHdg;
                        colTitle1 = fieldInfo.ColTitle1;

                        // Only one placeholder branch runs. A [GROUPING_HDG] heading is left
                        // untouched and its empty tooltip becomes the literal [GROUPING_TITLE];
                        // target-grade tokens replace the whole heading.
                        if (string.IsNullOrEmpty(colHdg))
                        {
                            colHdg = "";
                        }
                        else if (colHdg.ToUpper().Contains("[GROUPING_HDG]"))
                        {
                            if (string.IsNullOrEmpty(colTitle1))
                            {
                                colTitle1 = "[GROUPING_TITLE]";
                            }
                        }
                        else if (colHdg.ToUpper().Contains("[NTG+]"))
                        {
                            colHdg = GetNTGPlusName();
                            if (string.IsNullOrEmpty(colHdg))
                            {
                                colHdg = "NTG+";
                            }
                        }
                        else if (colHdg.ToUpper().Contains("[NTG]"))
                        {
                            colHdg = GetNTGName();
                            if (string.IsNullOrEmpty(colHdg))
                            {
                                colHdg = "NTG";
                            }
                        }
                        else if (colHdg.ToUpper().Contains("[PTG]"))
                        {
                            colHdg = GetPTGName();
                            if (string.IsNullOrEmpty(colHdg))
                            {
                                colHdg = "PTG";
                            }
                        }
                        // The tooltip fallback runs after target-grade substitution, so it shows
                        // the resolved name instead of "[NTG]".
                        if (string.IsNullOrEmpty(colTitle1))
                        {
                            colTitle1 = colHdg;
                        }
                        colTitle2 = fieldInfo.ColTitle2;
                    }
                }
            }

            // Markbook special
            string strUnitSubsString = "[UNIT]";
            string strAssessmentSubsString = "[ASSESSMENT]";
            string strCriteriaSubsString = "[CRITERIA]";
            // Testing the three strings joined means each Markbook level name is fetched at most
            // once per call, and only when some part needs it.
            if ((colTitle1 + colHdg + colTitle2).Contains(strUnitSubsString))
            {
                string strUnit = GetMarkbookTypeDisplayName("UNIT", "Unit");
                if (colTitle1.Contains(strUnitSubsString))
                {
                    colTitle1 = colTitle1.Replace(strUnitSubsString, strUnit);
                }
                if (colHdg.Contains(strUnitSubsString))
                {
                    colHdg = colHdg.Replace(strUnitSubsString, strUnit);
                }
                if (colTitle2.Contains(strUnitSubsString))
                {
                    colTitle2 = colTitle2.Replace(strUnitSubsString, strUnit);
                }
            }
            if ((colTitle1 + colHdg + colTitle2).Contains(strAssessmentSubsString))
            {
                string strAssessment = GetMarkbookTypeDisplayName("ASSESSMENT", "Assessment");
                if (colTitle1.Contains(strAssessmentSubsString))
                {
                    colTitle1 = colTitle1.Replace(strAssessmentSubsString, strAssessment);
                }
                if (colHdg.Contains(strAssessmentSubsString))
                {
                    colHdg = colHdg.Replace(strAssessmentSubsString, strAssessment);
                }
                if (colTitle2.Contains(strAssessmentSubsString))
                {
                    colTitle2 = colTitle2.Replace(strAssessmentSubsString, strAssessment);
                }
            }
            if ((colTitle1 + colHdg + colTitle2).Contains(strCriteriaSubsString))
            {
                string strCriteria = GetMarkbookTypeDisplayName("CRITERIA", "Criteria");
                if (colTitle1.Contains(strCriteriaSubsString))
                {
                    colTitle1 = colTitle1.Replace(strCriteriaSubsString, strCriteria);
                }
                if (colHdg.Contains(strCriteriaSubsString))
                {
                    colHdg = colHdg.Replace(strCriteriaSubsString, strCriteria);
                }
                if (colTitle2.Contains(strCriteriaSubsString))
                {
                    colTitle2 = colTitle2.Replace(strCriteriaSubsString, strCriteria);
                }
            }

            // Sup tags are stripped from the tooltip only, since a title attribute shows tags as
            // literal characters; the heading keeps them so they render as superscript.
            if (colTitle1.Contains("<sup>"))
            {
                colTitle1 = colTitle1.Replace("<sup>", "");
            }
            if (colTitle1.Contains("</sup>"))
            {
                colTitle1 = colTitle1.Replace("</sup>", "");
            }

            // The mode marking is applied after all substitutions, so the suffix test sees the
            // final heading text.
            if (!string.IsNullOrEmpty(colHdg))
            {
                string modePrefix = isCumulative ? "Σ" : "≫";
                string Suffix = isCumulative ? " (Cumulative)" : " (InYear)";
                if (!colHdg.EndsWith(Suffix, StringComparison.OrdinalIgnoreCase))
                {
                    colHdg = $"{modePrefix} {colHdg}{Suffix}";
                }
            }

            string strHeading = "<span title='" + colTitle1 + "'>" + colHdg + "</span>";
            if (displayIcon == "VISIBLE")
            {
                retVal = "<span title='" + colTitle2 +
                "'class='k-icon k-i-info-circle' style='width: 22px; text-align: left; font-size: 14px; margin-top: -5px; color: black; '></span>" +
                strHeading;
            }
            else
            {
                retVal = strHeading;
            }
            return retVal;
        }

        /// <summary>
        /// Same heading and tooltip rules as GetGridHeaderTemplate, without Markbook tokens, plus
        /// product-specific replacement in ColTitle2. A groupTypeProduct of "VA" in any case fills
        /// {VAorEM} with "VA" and the enrolment token with "EstactVA"; any other value, including
        /// "English" or "Maths", gets the EM replacements.
        /// </summary>
        public static string GetGridHeaderTemplateVAEM(string gridName, string fieldName, string groupTypeProduct)
        {
            string retVal = "MISSING-" + fieldName;
            string colTitle1 = "";
            string colHdg = "";
            string colTitle2 = "";

            string displayIcon;
            object obj = System.Web.HttpContext.Current.Session["SESSION_DISPLAY_GRID_INFO_ICON"];
            if (obj == null)
            {
                displayIcon = "HIDDEN";
            }
            else
            {
                displayIcon = obj.ToString();
            }

            Dictionary<string, ColTitles> fieldTitles = FileHelper.GetAllFieldInfoValues(System.Web.HttpContext.Current);
            if (fieldTitles != null)
            {
                string key = gridName + "_" + fieldName;

                if (fieldTitles.ContainsKey(key))
                {
                    ColTitles fieldInfo = fieldTitles[key];
                    if (fieldInfo != null)
                    {
                        colHdg = fieldInfo.ColHdg;
                        colTitle1 = fieldInfo.ColTitle1;

                        if (string.IsNullOrEmpty(colHdg))
                        {
                            colHdg = "";
                        }
                        else if (colHdg.ToUpper().Contains("[GROUPING_HDG]"))
                        {
                            if (string.IsNullOrEmpty(colTitle1))
                            {
                                colTitle1 = "[GROUPING_TITLE]";
                            }
                        }
                        else if (colHdg.ToUpper().Contains("[NTG+]"))
                        {
                            colHdg = GetNTGPlusName();
                            if (string.IsNullOrEmpty(colHdg))
                            {
                                colHdg = "NTG+";
                            }
                        }
                        else if (colHdg.ToUpper().Contains("[NTG]"))
                        {
                            colHdg = GetNTGName();
                            if (string.IsNullOrEmpty(colHdg))
                            {
                                colHdg = "NTG";
                            }
                        }
                        else if (colHdg.ToUpper().Contains("[PTG]"))
                        {
                            colHdg = GetPTGName();
                            if (string.IsNullOrEmpty(colHdg))
                            {
                                colHdg = "PTG";
                            }
                        }
                        if (string.IsNullOrEmpty(colTitle1))
                        {
                            colTitle1 = colHdg;
                        }
                        colTitle2 = fieldInfo.ColTitle2;
                    }
                }
            }

            // Only the info-icon tooltip carries these product tokens; heading and hover tooltip
            // are not scanned for them.
            if (!string.IsNullOrEmpty(colTitle2))
            {
                if (groupTypeProduct.ToUpper() == "VA")
                {
                    colTitle2 = colTitle2.Replace("{VAorEM}", "VA");
                    colTitle2 = colTitle2.Replace("{EstactVAorEngMat_Enrolment_InYear}", "EstactVA");
                }
                else
                {
                    colTitle2 = colTitle2.Replace("{VAorEM}", "EM");
                    colTitle2 = colTitle2.Replace("{EstactVAorEngMat_Enrolment_InYear}", "EngMat_Enrolment_InYear");
                }
            }

            retVal = "";
            string strHeading = "<span title='" + colTitle1 + "'>" + colHdg + "</span>";
            if (displayIcon == "VISIBLE")
            {
                retVal = "<span title='" + colTitle2 +
                "'class='k-icon k-i-info-circle' style='width: 22px; text-align: left; font-size: 14px; margin-top: -5px; color: black; '></span>" +
                strHeading;
            }
            else
            {
                retVal = strHeading;
            }

            return retVal;
        }

        // @(ScriptCache.GetGridHeaderTemplate(_colGrid_Group, "GroupCode"))
        public static string GetGridHeaderTemplate(string gridName, string fieldName)
        {
            // Main header builder, used directly by views and by the UDF, hyperlink and popup
            // variants. Steps: read the info-icon flag, look up gridName_fieldName, resolve
            // placeholder headings, default the tooltip to the heading, substitute Markbook tokens
            // in all three texts, strip sup tags from the tooltip, then wrap in spans. Example:
            // heading "Code", empty ColTitle1 and ColTitle2 "Group code" render as a span titled
            // "Code" showing "Code", preceded in info mode by the icon titled "Group code".
            string retVal = "MISSING-" + fieldName;
            string colTitle1 = "";
            string colHdg = "";
            string colTitle2 = "";

            string displayIcon;
            object obj = System.Web.HttpContext.Current.Session["SESSION_DISPLAY_GRID_INFO_ICON"];
            if (obj == null)
            {
                displayIcon = "HIDDEN";
            }
            else
            {
                displayIcon = obj.ToString();
            }

            Dictionary<string, ColTitles> fieldTitles = FileHelper.GetAllFieldInfoValues(System.Web.HttpContext.Current);
            if (fieldTitles != null)
            {
                string key = gridName + "_" + fieldName;

                if (fieldTitles.ContainsKey(key))
                {
                    ColTitles fieldInfo = fieldTitles[key];
                    if (fieldInfo != null)
                    {
                        colHdg = fieldInfo.ColHdg;
                        colTitle1 = fieldInfo.ColTitle1;

                        if (string.IsNullOrEmpty(colHdg))
                        {
                            colHdg = "";
                        }
                        else if (colHdg.ToUpper().Contains("[GROUPING_HDG]"))
                        {
                            if (string.IsNullOrEmpty(colTitle1))
                            {
                                colTitle1 = "[GROUPING_TITLE]";
                            }
                        }
                        else if (colHdg.ToUpper().Contains("[NTG+]"))
                        {
                            colHdg = GetNTGPlusName();
                            if (string.IsNullOrEmpty(colHdg))
                            {
                                colHdg = "NTG+";
                            }
                        }
                        else if (colHdg.ToUpper().Contains("[NTG]"))
                        {
                            colHdg = GetNTGName();
                            if (string.IsNullOrEmpty(colHdg))
                            {
                                colHdg = "NTG";
                            }
                        }
                        else if (colHdg.ToUpper().Contains("[PTG]"))
                        {
                            colHdg = GetPTGName();
                            if (string.IsNullOrEmpty(colHdg))
                            {
                                colHdg = "PTG";
                            }
                        }
                        // ColTitle2 is read only after this fallback, so the info tooltip is never
                        // filled from the heading.
                        if (string.IsNullOrEmpty(colTitle1))
                        {
                            colTitle1 = colHdg;
                        }
                        colTitle2 = fieldInfo.ColTitle2;
                    }
                }
            }

            // Markbook special
            string strUnitSubsString = "[UNIT]";
            string strAssessmentSubsString = "[ASSESSMENT]";
            string strCriteriaSubsString = "[CRITERIA]";
            // Markbook substitution covers heading and both tooltips, unlike the text variants
            // which only have a heading.
            if ((colTitle1 + colHdg + colTitle2).Contains(strUnitSubsString))
            {
                string strUnit = GetMarkbookTypeDisplayName("UNIT", "Unit");
                if (colTitle1.Contains(strUnitSubsString))
                {
                    colTitle1 = colTitle1.Replace(strUnitSubsString, strUnit);
                }
                if (colHdg.Contains(strUnitSubsString))
                {
                    colHdg = colHdg.Replace(strUnitSubsString, strUnit);
                }
                if (colTitle2.Contains(strUnitSubsString))
                {
                    colTitle2 = colTitle2.Replace(strUnitSubsString, strUnit);
                }
            }
            if ((colTitle1 + colHdg + colTitle2).Contains(strAssessmentSubsString))
            {
                string strAssessment = GetMarkbookTypeDisplayName("ASSESSMENT", "Assessment");
                if (colTitle1.Contains(strAssessmentSubsString))
                {
                    colTitle1 = colTitle1.Replace(strAssessmentSubsString, strAssessment);
                }
                if (colHdg.Contains(strAssessmentSubsString))
                {
                    colHdg = colHdg.Replace(strAssessmentSubsString, strAssessment);
                }
                if (colTitle2.Contains(strAssessmentSubsString))
                {
                    colTitle2 = colTitle2.Replace(strAssessmentSubsString, strAssessment);
                }
            }
            if ((colTitle1 + colHdg + colTitle2).Contains(strCriteriaSubsString))
            {
                string strCriteria = GetMarkbookTypeDisplayName("CRITERIA", "Criteria");
                if (colTitle1.Contains(strCriteriaSubsString))
                {
                    colTitle1 = colTitle1.Replace(strCriteriaSubsString, strCriteria);
                }
                if (colHdg.Contains(strCriteriaSubsString))
                {
                    colHdg = colHdg.Replace(strCriteriaSubsString, strCriteria);
                }
                if (colTitle2.Contains(strCriteriaSubsString))
                {
                    colTitle2 = colTitle2.Replace(strCriteriaSubsString, strCriteria);
                }
            }

            if (colTitle1.Contains("<sup>"))
            {
                colTitle1 = colTitle1.Replace("<sup>", "");
            }
            if (colTitle1.Contains("</sup>"))
            {
                colTitle1 = colTitle1.Replace("</sup>", "");
            }

            string strHeading = "<span title='" + colTitle1 + "'>" + colHdg + "</span>";
            if (displayIcon == "VISIBLE")
            {
                retVal = "<span title='" + colTitle2 +
                "'class='k-icon k-i-info-circle' style='width: 22px; text-align: left; font-size: 14px; margin-top: -5px; color: black; '></span>" +
                strHeading;
            }
            else
            {
                retVal = strHeading;
            }
            return retVal;
        }

        /// <summary>
        /// The caller supplies the heading; the dictionary contributes only tooltips. Placeholder
        /// resolution runs on columnHeading, and ColTitle1 falls back to it only in the last
        /// branch, so a heading resolved from [NTG] keeps whatever ColTitle1 was configured,
        /// possibly empty. Without a matching key the heading renders as given with empty tooltips.
        /// </summary>
        public static string GetGridHeaderTemplate(string gridName, string fieldName, string columnHeading)
        {
            string retVal = "";
            string colTitle1 = "";
            string colTitle2 = "";

            string displayIcon;
            object obj = System.Web.HttpContext.Current.Session["SESSION_DISPLAY_GRID_INFO_ICON"];
            if (obj == null)
            {
                displayIcon = "HIDDEN";
            }
            else
            {
                displayIcon = obj.ToString();
            }

            Dictionary<string, ColTitles> fieldTitles = FileHelper.GetAllFieldInfoValues(System.Web.HttpContext.Current);
            if (fieldTitles != null)
            {
                string key = gridName + "_" + fieldName;

                if (fieldTitles.ContainsKey(key))
                {
                    ColTitles fieldInfo = fieldTitles[key];
                    if (fieldInfo != null)
                    {
                        colTitle1 = fieldInfo.ColTitle1;
                        // This grouping test is case-sensitive, while the target-grade tests below
                        // uppercase the heading first.
                        if (columnHeading.Contains("[GROUPING_HDG]"))
                        {
                            if (string.IsNullOrEmpty(colTitle1))
                            {
                                colTitle1 = "[GROUPING_TITLE]";
                            }
                        }
                        else if (columnHeading.ToUpper().Contains("[NTG+]"))
                        {
                            columnHeading = GetNTGPlusName();
                            if (string.IsNullOrEmpty(columnHeading))
                            {
                                columnHeading = "NTG+";
                            }
                        }
                        else if (columnHeading.ToUpper().Contains("[NTG]"))
                        {
                            columnHeading = GetNTGName();
                            if (string.IsNullOrEmpty(columnHeading))
                            {
                                columnHeading = "NTG";
                            }
                        }
                        else if (columnHeading.ToUpper().Contains("[PTG]"))
                        {
                            columnHeading = GetPTGName();
                            if (string.IsNullOrEmpty(columnHeading))
                            {
                                columnHeading = "PTG";
                            }
                        }
                        else if (string.IsNullOrEmpty(colTitle1))
                        {
                            colTitle1 = columnHeading;
                        }

                        colTitle2 = fieldInfo.ColTitle2;
                    }
                }
            }

            retVal = "";
            string strHeading = "<span title='" + colTitle1 + "'>" + columnHeading + "</span>";
            if (displayIcon == "VISIBLE")
            {
                retVal = "<span title='" + colTitle2 +
                "'class='k-icon k-i-info-circle' style='width: 22px; text-align: left; font-size: 14px; margin-top: -5px; color: black; '></span>" +
                strHeading;
            }
            else
            {
                retVal = strHeading;
            }

            return retVal;
        }

        /// <summary>
        /// Heading and hover tooltip come from the caller verbatim; only ColTitle2, the info-icon
        /// tooltip, comes from field info, and no placeholders are substituted.
        /// </summary>
        public static string GetGridHeaderTemplate(string gridName, string fieldName, string columnHeading, string columnTitle)
        {
            string retVal = "";
            string colTitle2 = "";

            string displayIcon;
            object obj = System.Web.HttpContext.Current.Session["SESSION_DISPLAY_GRID_INFO_ICON"];
            if (obj == null)
            {
                displayIcon = "HIDDEN";
            }
            else
            {
                displayIcon = obj.ToString();
            }

            Dictionary<string, ColTitles> fieldTitles = FileHelper.GetAllFieldInfoValues(System.Web.HttpContext.Current);
            if (fieldTitles != null)
            {
                string key = gridName + "_" + fieldName;

                if (fieldTitles.ContainsKey(key))
                {
                    ColTitles fieldInfo = fieldTitles[key];
                    if (fieldInfo != null)
                    {
                        colTitle2 = fieldInfo.ColTitle2;
                    }
                }
            }

            retVal = "";
            string strHeading = "<span title='" + columnTitle + "'>" + columnHeading + "</span>";
            if (displayIcon == "VISIBLE")
            {
                retVal = "<span title='" + colTitle2 +
                "'class='k-icon k-i-info-circle' style='width: 22px; text-align: left; font-size: 14px; margin-top: -5px; color: black; '></span>" +
                strHeading;
            }
            else
            {
                retVal = strHeading;
            }

            return retVal;
        }
        
        /// <summary>
        /// Uses the caller's dictionary keyed by the bare fieldName, with no grid prefix. The
        /// heading defaults to "MISSING"; only [GROUPING_HDG] handling and the tooltip fallback
        /// apply, with no target-grade or Markbook substitution.
        /// </summary>
        public static string GetGridHeaderTemplate(string fieldName, Dictionary<string, ColTitles> fieldTitles)
        {
            string retVal = "";
            string colTitle1 = "";
            string colTitle2 = "";
            string colHdg = "MISSING";
            string displayIcon;
            object obj = System.Web.HttpContext.Current.Session["SESSION_DISPLAY_GRID_INFO_ICON"];
            if (obj == null)
            {
                displayIcon = "HIDDEN";
            }
            else
            {
                displayIcon = obj.ToString();
            }

            if (fieldTitles != null && fieldTitles.ContainsKey(fieldName))
            {
                ColTitles fieldInfo = fieldTitles[fieldName];
                if (fieldInfo != null)
                {
                    colHdg = fieldInfo.ColHdg;
                    colTitle1 = fieldInfo.ColTitle1;

                    if (colHdg.Contains("[GROUPING_HDG]"))
                    {
                        if (string.IsNullOrEmpty(colTitle1))
                        {
                            colTitle1 = "[GROUPING_TITLE]";
                        }
                    }
                    else if (string.IsNullOrEmpty(colTitle1))
                    {
                        colTitle1 = colHdg;
                    }
                    colTitle2 = fieldInfo.ColTitle2;
                }
            }

            retVal = "";
            string strHeading = "<span title='" + colTitle1 + "'>" + colHdg + "</span>";
            if (displayIcon == "VISIBLE")
            {
                retVal = "<span title='" + colTitle2 +
                "'class='k-icon k-i-info-circle' style='width: 22px; text-align: left; font-size: 14px; margin-top: -5px; color: black; '></span>" +
                strHeading;
            }
            else
            {
                retVal = strHeading;
            }

            return retVal;
        }

        /// <summary>
        /// Built like the four-argument overload, then every "[SEQ]" in the finished HTML, in
        /// heading and both tooltips, becomes seq; heading "Delta [SEQ]" with seq 3 gives "Delta
        /// 3".
        /// </summary>
        public static string GetGridHeaderTemplateDelta(string gridName, string fieldName, int seq, string columnHeading, string columnTitle)
        {
            string retVal = "";
            string colTitle2 = "";

            string displayIcon;
            object obj = System.Web.HttpContext.Current.Session["SESSION_DISPLAY_GRID_INFO_ICON"];
            if (obj == null)
            {
                displayIcon = "HIDDEN";
            }
            else
            {
                displayIcon = obj.ToString();
            }

            Dictionary<string, ColTitles> fieldTitles = FileHelper.GetAllFieldInfoValues(System.Web.HttpContext.Current);
            if (fieldTitles != null)
            {
                string key = gridName + "_" + fieldName;

                if (fieldTitles.ContainsKey(key))
                {
                    ColTitles fieldInfo = fieldTitles[key];
                    if (fieldInfo != null)
                    {
                        colTitle2 = fieldInfo.ColTitle2;
                    }
                }
            }

            retVal = "";
            string strHeading = "<span title='" + columnTitle + "'>" + columnHeading + "</span>";
            if (displayIcon == "VISIBLE")
            {
                retVal = "<span title='" + colTitle2 +
                "'class='k-icon k-i-info-circle' style='width: 22px; text-align: left; font-size: 14px; margin-top: -5px; color: black; '></span>" +
                strHeading;
            }
            else
            {
                retVal = strHeading;
            }

            // Replacing on the whole HTML means a [SEQ] token in the configured ColTitle2 is
            // numbered too.
            retVal = retVal.Replace("[SEQ]", seq.ToString());
            return retVal;
        }

        /// <summary>
        /// Puts a wrench icon before the standard header that calls the page's
        /// SpannerInColumnSelected function with url on click. The wrench appears only when the
        /// info flag is not "VISIBLE", so column-info mode shows the info icon instead. With
        /// onlyAdminAllowed true the wrench also needs the Admin_Maint permission.
        /// </summary>
        public static string GetGridHeaderTemplateHyperlinkURL(string gridName, string fieldName, string url, bool onlyAdminAllowed)
        {
            string retVal;
            HttpContext context = HttpContext.Current;
            object obj = HttpContext.Current.Session["SESSION_DISPLAY_GRID_INFO_ICON"];
            string displayIcon;
            if (obj == null)
            {
                displayIcon = "HIDDEN";
            }
            else
            {
                displayIcon = obj.ToString();
            }

            string strColumn = GetGridHeaderTemplate(gridName, fieldName);
            if (displayIcon != "VISIBLE")
            {
                if (onlyAdminAllowed == false || (SecurityHelper.IsPermissionAllowed(context, TC.DAL.Utils.OGWPermission.Permission.Admin_Maint)))
                {
                    // url is embedded in a double-quoted script string inside a single-quoted
                    // attribute, so it must contain neither quote character.
                    strColumn = "<span title='Click to open Maintenance page' onclick='SpannerInColumnSelected(\"" + url +
                    "\");'  class='k-icon k-i-wrench' style='width: 22px; text-align: left; font-size: 14px; margin-top: -5px; color: grey; '></span>" + strColumn;
                }
            }

            retVal = strColumn;
            return retVal;
        }

        /// <summary>
        /// Same as the hyperlink variant but the click calls HandlePopupURL, and there is no
        /// permission check, so every user sees the wrench outside info mode.
        /// </summary>
        public static string GetGridHeaderTemplatePopupURL(string gridName, string fieldName, string url)
        {
            string retVal;
            object obj = HttpContext.Current.Session["SESSION_DISPLAY_GRID_INFO_ICON"];
            string displayIcon;
            if (obj == null)
            {
                displayIcon = "HIDDEN";
            }
            else
            {
                displayIcon = obj.ToString();
            }

            string strColumn = GetGridHeaderTemplate(gridName, fieldName);
            if (displayIcon != "VISIBLE")
            {
                strColumn = "<span title='Click to load Maintenance page'" +
                            "onclick='javascript: HandlePopupURL(\"" + url +
                            "\");'  class='k-icon k-i-wrench' style='width: 22px; text-align: left; font-size: 14px; margin-top: -5px; color: grey; '></span>" + strColumn;
            }

            retVal = strColumn;
            return retVal;
        }

        /// <summary>
        /// Emits the Markbook logo only if the image exists on disk under the site's Content/images
        /// folder, resolved through Server.MapPath; otherwise "". The img src is relative, going
        /// one folder up from the page's path.
        /// </summary>
        public static string GetMarkbookIconHeaderTemplate()
        {
            string strColumn = "";

            // Confirm is it really exists before adding it
            if (File.Exists(HttpContext.Current.Server.MapPath(@"~/Content/images") + @"\MKbkLogo78x78.png"))
            {
                strColumn += "<span>";
                strColumn +=
                "<img alt='Markbook Image' class='onegrade-grid-tabstrip-deltaicon' src='../Content/images/MKbkLogo78x78.png'/>";
                strColumn += "</span>";
            }

            return strColumn;
        }

        public static string GetOnegradeDateFormat()
        {
            return TC.DAL.Extensions.DateExtensions.GetOnegradeDateFormat();
        }

        /// <summary>
        /// Reads the system setting with ID 2, using SettingValue, then DefaultValue, then "", and
        /// removes every '|' and '.', so "|A.B|" becomes "AB".
        /// </summary>
        public static string GetDepartmentFieldName()
        {
            string retVal = "";

            SystemFlagDTO systemflagDTO = SystemSettingsHelper.GetSystemValueByID(2);
            if (systemflagDTO != null)
            {
                if (!string.IsNullOrEmpty(systemflagDTO.SettingValue))
                {
                    retVal = systemflagDTO.SettingValue;
                }
                else if (!string.IsNullOrEmpty(systemflagDTO.DefaultValue))
                {
                    retVal = systemflagDTO.DefaultValue;
                }
            }

            retVal = retVal.Replace("|", "");
            retVal = retVal.Replace(".", "");
            return retVal;
        }

        /// <summary>
        /// Cached in Application state under ONEGRADE_DEPT_NAME, which all sessions share: the
        /// first request loads the name through DepartmentMGR and later requests reuse it. A null
        /// result is not kept, because the null check triggers another load on the next call.
        /// </summary>
        public static string GetDepartmentName()
        {
            string retVal = "";
            HttpContext context = System.Web.HttpContext.Current;
            object obj = context.Application["ONEGRADE_DEPT_NAME"];
            if (obj == null)
            {
                retVal = (new DepartmentMGR(SessionHelper.GetSessionParams(context, TimeoutTypes.SQLHelper_Normal))).SelectDepartmentName();

                context.Application["ONEGRADE_DEPT_NAME"] = retVal;
            }
            else
            {
                retVal = obj.ToString();
            }

            return retVal;
        }

        // Usage: @(ScriptCache.GetDepartmentTitle())
        public static string GetDepartmentTitle()
        {
            // Alias for GetDepartmentName, sharing its application-wide cache.
            return GetDepartmentName();
        }

        // Usage: @(ScriptCache.GetDepartmentNamePlural())
        public static string GetDepartmentNamePlural()
        {
            // Adds "s" unless the name already ends in "s" or "S": "Department" gives
            // "Departments", "Subjects" stays unchanged.
            string retVal = GetDepartmentName();
            if (!retVal.ToUpper().EndsWith("S"))
            {
                retVal = retVal + "s";
            }

            return retVal;
        }

        /// <summary>
        /// Display name of the UDF whose system name is NationalTargetGrade, trimmed. The null
        /// check matters because GetUDFDisplayFieldname can hand back a null UserDefinedName and
        /// Trim on null throws; an empty result makes header callers fall back to "NTG".
        /// </summary>
        public static string GetNTGName()
        {
            string retVal = ScriptCache.GetUDFDisplayFieldname("NationalTargetGrade");
            if (string.IsNullOrEmpty(retVal))
            {
                retVal = "";
            }

            return retVal.Trim();
        }

        /// <summary>
        /// Same lookup for InflatedTargetGrade, used for the [NTG+] token with fallback "NTG+".
        /// </summary>
        public static string GetNTGPlusName()
        {
            string retVal = ScriptCache.GetUDFDisplayFieldname("InflatedTargetGrade");
            if (string.IsNullOrEmpty(retVal))
            {
                retVal = "";
            }

            return retVal.Trim();
        }

        /// <summary>
        /// Same lookup for PersonalTargetGrade, used for the [PTG] token with fallback "PTG".
        /// </summary>
        public static string GetPTGName()
        {
            string retVal = ScriptCache.GetUDFDisplayFieldname("PersonalTargetGrade");
            if (string.IsNullOrEmpty(retVal))
            {
                retVal = "";
            }

            return retVal.Trim();
        }
        
        // 'UNIT', 'ASSESSMENT', 'CRITERIA'
        public static string GetMarkbookTypeDisplayName(string typeName, string defaultValue)
        {
        
            // Looks up the display name of a Markbook level through DataHelper. When retrieval
            // succeeds but yields no name, defaultValue is used; when retrieval fails the result
            // is "", even though a default was given.
            string retVal = "";
            var structure = DataHelper.RetrieveMarkbookStructureLevels(HttpContext.Current);
            if (structure.Success)
            {
                retVal = structure.GetTypeDisplayName(typeName);
                if(string.IsNullOrEmpty(retVal))
                {
                    retVal = defaultValue;
                }
            }

            return retVal.Trim();
        }

        /// <summary>
        /// Builds the warning line for VA or EM grids from the student list kept in session. Up to
        /// two messages: a restriction notice when the list size reaches the maximum, and a
        /// summarising notice when any student reports IsStudentInSync false. Example with maximum
        /// 500, 500 students and one out of sync: "The Data has been restricted to 500 records .
        /// Data requires summarising, please contact your System Administrator". With no list in
        /// session the count is 0 and nothing is flagged.
        /// </summary>
        public static string GetDisplayWarningMsgs(string groupTypeProduct)
        {
            string retVal = "";

            HttpContext context = HttpContext.Current;

            string studentSessionVAName = "STUDENTS_BEING_EDITED_VA";
            string studentSessionEMName = "STUDENTS_BEING_EDITED_EM";

            int recCount = 0;
            // Set to true at the first student whose IsStudentInSync is false, and the loop stops
            // there.
            bool IsStudentInSync = false;
            object obj;
            // Only "VA" in any case selects the VA list; every other product reads the EM list.
            if (groupTypeProduct.ToUpper() == "VA")
            {
                obj = context.Session[studentSessionVAName];
            }
            else
            {
                obj = context.Session[studentSessionEMName];
            }
            if (obj != null)
            {
                // The cast expects a StudentListDTO under that key; any other stored type throws
                // InvalidCastException.
                StudentListDTO listDTO = (StudentListDTO)obj;
                recCount = listDTO.DTOlist.Count;
                foreach (StudentDTO student in listDTO.DTOlist)
                {
                    if(!student.IsStudentInSync)
                    {
                        IsStudentInSync = true;
                        break;
                    }
                }
            }

            int maxAllowed = SystemSettingsHelper.GetMaxStudentsAllowed();
            // The test is >=, so a list exactly at the maximum already counts as restricted.
            if (recCount >= maxAllowed)
            {
                retVal += string.Format("The Data has been restricted to {0} records ", recCount);
            }

            if (IsStudentInSync)
            {
                if (!string.IsNullOrEmpty(retVal))
                {
                    retVal += ". ";
                }
                retVal += "Data requires summarising, please contact your System Administrator";
            }

            return retVal;
        }

        /// <summary>
        /// Same session list and threshold as the warning message, returned as a flag; false when
        /// no list is stored.
        /// </summary>
        public static bool GetIsGridMaxAllowed(string groupTypeProduct)
        {
            bool retVal = false;

            HttpContext context = HttpContext.Current;

            string studentSessionVAName = "STUDENTS_BEING_EDITED_VA";
            string studentSessionEMName = "STUDENTS_BEING_EDITED_EM";

            object obj;
            if (groupTypeProduct.ToUpper() == "VA")
            {
                obj = context.Session[studentSessionVAName];
            }
            else
            {
                obj = context.Session[studentSessionEMName];
            }
            if (obj != null)
            {
                StudentListDTO listDTO = (StudentListDTO)obj;
                int recCount = listDTO.DTOlist.Count;
                int maxAllowed = SystemSettingsHelper.GetMaxStudentsAllowed();
                if (recCount >= maxAllowed)
                {
                    retVal = true;
                }
            }

            return retVal;
        }

        // @(ScriptCache.GetButtonText("PROGRESSvsTARGET"))
        public static string GetButtonText(string buttonName)
        {
            // Maps a button key to its label, with a shorter label on mobile devices; DELTA and
            // SKILLS get "" on mobile. Keys are compared case-sensitively and an unknown key gives
            // "". Mobile detection uses IsMobileDevice on the current request, so the cookie
            // override applies.
            string retVal = "";
            bool IsMobile = IsMobileDevice(HttpContext.Current);
            if (buttonName.Equals("PROGRESSvsTARGET"))
            {
                retVal = "Progress vs Target";
                if (IsMobile)
                {
                    retVal = "Prog-Tgt";
                }
            }
            else if (buttonName.Equals("PROGRESSvsFINAL"))
            {
                retVal = "Progress vs Final";
                if (IsMobile)
                {
                    retVal = "Prog-Final";
                }
            }
            else if (buttonName.Equals("GROUPREPORTING"))
            {
                retVal = "Grouped Reporting";
                if (IsMobile)
                {
                    retVal = "Grp-Rpt";
                }
            }
            else if (buttonName.Equals("INYEARPROGRESS"))
            {
                retVal = "In Year Progress";
                if (IsMobile)
                {
                    retVal = "IY-Prog";
                }
            }
            else if (buttonName.Equals("DELTA"))
            {
                retVal = "Delta";
                if (IsMobile)
                {
                    retVal = "";
                }
            }
            else if (buttonName.Equals("SKILLS"))
            {
                retVal = "Skills";
                if (IsMobile)
                {
                    retVal = "";
                }
            }
            else if (buttonName.Equals("REPORTINGBYSTUDENT"))
            {
                retVal = "Reporting by Student";
                if (IsMobile)
                {
                    retVal = "Rpt-Stude";
                }
            }
            else if (buttonName.Equals("PROGRESSvsSTART"))
            {
                retVal = "Progress vs Start Points";
                if (IsMobile)
                {
                    retVal = "Prog-Start";
                }
            }
            else if (buttonName.Equals("PROGRESSvsFINAL"))
            {
                retVal = "Progress vs Final Grade";
                if (IsMobile)
                {
                    retVal = "Prog-Final";
                }
            }

            return retVal;
        }

        // @(ScriptCache.GetUDFHeaderTemplate(12))
        public static string GetUDFHeaderTemplate(int fieldNo)
        {
            // Returns the plain user-defined name of the UDF with that SeqNo, or for example
            // "Field #12 MISSING" when none matches.
            string retVal = string.Format("Field #{0} MISSING", fieldNo);

            List<UserDefinedFieldDTO> listUDFDTO = UserDefinedFieldsCache.GetUserDefinedFields();
            foreach (UserDefinedFieldDTO udfDTO in listUDFDTO)
            {
                if (udfDTO.SeqNo == fieldNo)
                {
                    retVal = udfDTO.UserDefinedName;
                    break;
                }
            }

            return retVal;
        }

        // @(ScriptCache.GetUDFFieldDTO(12))
        public static UserDefinedFieldDTO GetUDFFieldDTO(int fieldNo)
        {
            // Linear scan of the cached UDF list; the first SeqNo match wins and null means none.
            UserDefinedFieldDTO retVal = null;

            List<UserDefinedFieldDTO> listUDFDTO = UserDefinedFieldsCache.GetUserDefinedFields();
            foreach (UserDefinedFieldDTO udfDTO in listUDFDTO)
            {
                if (udfDTO.SeqNo == fieldNo)
                {
                    retVal = udfDTO;
                    break;
                }
            }

            return retVal;
        }

        /// <summary>
        /// Table and system names are compared case-insensitively through ToUpper; the first match
        /// is returned, null if none. The UDF header methods rely on this lookup.
        /// </summary>
        public static UserDefinedFieldDTO GetUDFFieldDTO(string tableName, string fieldName)
        {
            UserDefinedFieldDTO retVal = null;

            List<UserDefinedFieldDTO> listUDFDTO = UserDefinedFieldsCache.GetUserDefinedFields();
            foreach (UserDefinedFieldDTO udfDTO in listUDFDTO)
            {
                if (udfDTO.TableName.ToUpper() == tableName.ToUpper() && udfDTO.SystemName.ToUpper() == fieldName.ToUpper())
                {
                    retVal = udfDTO;
                    break;
                }
            }

            return retVal;
        }

        // @(ScriptCache.GetUDFDisplayField(35)))
        public static string GetUDFDisplayField(int fieldNo)
        {
            // Returns the strings "YES" or "NO" for views. YES only when a UDF with that sequence
            // exists and belongs to COURSE, STUDENT or ENROLMENT; a UDF on another table, or no
            // match, gives "NO".
            string retVal = "NO";
            List<UserDefinedFieldDTO> listUDFDTO = UserDefinedFieldsCache.GetUserDefinedFields();
            foreach (UserDefinedFieldDTO udfDTO in listUDFDTO)
            {
                if (udfDTO.SeqNo == fieldNo)
                {
                    string tableName = udfDTO.TableName.ToUpper();
                    // The scan stops at the first sequence match even when its table is not one of
                    // the three.
                    if (tableName == "COURSE" || tableName == "STUDENT" || tableName == "ENROLMENT")
                    {
                        retVal = "YES";
                    }
                    break;
                }
            }

            return retVal;
        }

        /// <summary>
        /// YES whenever a UDF matches table and system name, on any table.
        /// </summary>
        public static string GetUDFDisplayField(string tableName, string fieldName)
        {
            string retVal = "NO";
            
            List<UserDefinedFieldDTO> listUDFDTO = UserDefinedFieldsCache.GetUserDefinedFields();
            foreach (UserDefinedFieldDTO udfDTO in listUDFDTO)
            {
                if (udfDTO.TableName.ToUpper() == tableName.ToUpper() && udfDTO.SystemName.ToUpper() == fieldName.ToUpper())
                {
                    retVal = "YES";
                    break;
                }
            }

            return retVal;
        }

        /// <summary>
        /// Matches on system name only, ignoring the table, so when two tables define the same
        /// system name the first in the cached list wins. Gives "" with no match, and can give null
        /// when the matching field has no user-defined name.
        /// </summary>
        public static string GetUDFDisplayFieldname(string fieldName)
        {
            string retVal = "";

            List<UserDefinedFieldDTO> listUDFDTO = UserDefinedFieldsCache.GetUserDefinedFields();
            foreach (UserDefinedFieldDTO udfDTO in listUDFDTO)
            {
                if (udfDTO.SystemName.ToUpper() == fieldName.ToUpper())
                {
                    retVal = udfDTO.UserDefinedName;
                    break;
                }
            }

            return retVal;
        }

        public static string GetUDFDeptFieldname()
        {
            // The returned value comes from GetDepartmentFieldName.
            string retVal = GetDepartmentFieldName();
            string udfDepartmentTitle = ScriptCache.GetDepartmentName();
            if (!string.IsNullOrEmpty(udfDepartmentTitle))
            {
                List<UserDefinedFieldDTO> listUDFDTO = UserDefinedFieldsCache.GetUserDefinedFields();
            }

            return retVal;
        }

        #endregion

        #region Counts

        /// <summary>
        /// Counts every group DataCache returns for the user and returns the number as text for
        /// direct output.
        /// </summary>
        public static string GetAllMyGroupsCount(HttpContext context)
        {
            return DataCache.Groups.GetAllMyGroups(context).Count.ToString();
        }

        /// <summary>
        /// Filters on GroupTypeProduct, uppercasing both sides so "va" also counts.
        /// </summary>
        public static string GetVAGroupsCount(HttpContext context)
        {
            string groupTypeProduct = "VA";
            return DataCache.Groups.GetAllMyGroups(context).Count(w => w.GroupTypeProduct.ToUpper() == groupTypeProduct.ToUpper()).ToString();
        }

        /// <summary>
        /// Same filter with the Pastoral product.
        /// </summary>
        public static string GetPastoralGroupsCount(HttpContext context)
        {
            string groupTypeProduct = "Pastoral";
            return DataCache.Groups.GetAllMyGroups(context).Count(w => w.GroupTypeProduct.ToUpper() == groupTypeProduct.ToUpper()).ToString();
        }

        /// <summary>
        /// Same filter with the English product.
        /// </summary>
        public static string GetEnglishGroupsCount(HttpContext context)
        {
            string groupTypeProduct = "English";
            return DataCache.Groups.GetAllMyGroups(context).Count(w => w.GroupTypeProduct.ToUpper() == groupTypeProduct.ToUpper()).ToString();
        }

        /// <summary>
        /// Same filter with the Maths product.
        /// </summary>
        public static string GetMathsGroupsCount(HttpContext context)
        {
            string groupTypeProduct = "Maths";
            return DataCache.Groups.GetAllMyGroups(context).Count(w => w.GroupTypeProduct.ToUpper() == groupTypeProduct.ToUpper()).ToString();
        }

        /// <summary>
        /// Reads the per-year session counter of departments assigned to the user. When it is
        /// missing, GetAllDeptsCount is called for its side effect of storing both counters, and
        /// the session is read again. If that load fails, or the all-departments counter already
        /// existed, this key stays empty and "0" is returned. Keys embed the selected year text, so
        /// year Y uses SESSION_COUNTER_MY_DEPTS_FOR_Y and switching years uses separate counters.
        /// </summary>
        public static string GetMyDeptsCount(HttpContext context)
        {
            string retVal;
            
            string staffYear = SystemCache.GetSelectedYear();
            // Store a count of # of Depts assigned for the selected year and another by year
            string sessionName = "SESSION_COUNTER_MY_DEPTS_FOR_{YEAR}";
            if (sessionName.Contains("{YEAR}"))
            {
                sessionName = sessionName.Replace("{YEAR}", staffYear);
            }

            object obj = context.Session[sessionName];
            if (obj == null)
            {
                GetAllDeptsCount(context);
            }

            obj = context.Session[sessionName];
            if (obj != null)
            {
                retVal = obj.ToString();
            }
            else
            {
                retVal = "0";
            }
            
            return retVal;
        }

        /// <summary>
        /// Loads departments for the selected year and the user's staff ID once per session and
        /// year. On success it stores the total ResultCount as text under the all-departments key
        /// and the count flagged IsAssignedToStaff under the my-departments key. On failure it
        /// returns FriendlyMsg and stores nothing, so the next call retries. Example: 8 departments
        /// with 3 assigned returns "8" and stores 3.
        /// </summary>
        public static string GetAllDeptsCount(HttpContext context)
        {
            string retVal;

            string staffYear = SystemCache.GetSelectedYear();
            string sessionName = "SESSION_COUNTER_ALL_DEPTS_FOR_{YEAR}";
            // Store a count of # of Depts assigned for the selected year and another by year
            if (sessionName.Contains("{YEAR}"))
            {
                sessionName = sessionName.Replace("{YEAR}", staffYear);
            }
            string sessionNameMyDept = "SESSION_COUNTER_MY_DEPTS_FOR_{YEAR}";
            if (sessionNameMyDept.Contains("{YEAR}"))
            {
                sessionNameMyDept = sessionNameMyDept.Replace("{YEAR}", staffYear);
            }
            object obj = context.Session[sessionName];
            if (obj == null)
            {
                UserDetsDTO userDets = SecurityHelper.GetUserLoginDetails(context);
                DepartmentListDTO deptListDTO = (new DepartmentMGR(SessionHelper.GetSessionParams(context, TimeoutTypes.SQLHelper_Normal))).LoadAllDepartments(staffYear, userDets.StaffIDInt);
                if (deptListDTO.Success)
                {
                    retVal = deptListDTO.ResultCount.ToString();
                    context.Session[sessionName] = retVal;

                    // Save the assigned to Staff Depts
                    int deptCount = 0;
                    foreach(DepartmentDTO deptDTO in deptListDTO.DTOlist)
                    {
                        if(deptDTO.IsAssignedToStaff)
                        {
                            deptCount++;
                        }
                    }
                    // Stored as an int while the total is stored as text; readers call ToString,
                    // so both come out as text.
                    context.Session[sessionNameMyDept] = deptCount;
                }
                else
                {
                    retVal = deptListDTO.FriendlyMsg;
                }
            }
            else
            {
                retVal = obj.ToString();
            }

            return retVal;
        }

        /// <summary>
        /// Nulls both counters for the currently selected year only; counters under other years
        /// remain. The next GetMyDeptsCount or GetAllDeptsCount call reloads them.
        /// </summary>
        public static void ClearDeptsGroupsCount(HttpContext context)
        {
            string staffYear = SystemCache.GetSelectedYear();
            // Store a count of # of Depts assigned for the selected year and another by year
            string sessionName = "SESSION_COUNTER_MY_DEPTS_FOR_{YEAR}";
            if (sessionName.Contains("{YEAR}"))
            {
                sessionName = sessionName.Replace("{YEAR}", staffYear);
            }
            string sessionName2 = "SESSION_COUNTER_ALL_DEPTS_FOR_{YEAR}";
            // Store a count of # of Depts assigned for the selected year and another by year
            if (sessionName2.Contains("{YEAR}"))
            {
                sessionName2 = sessionName2.Replace("{YEAR}", staffYear);
            }
            context.Session[sessionName] = null;
            context.Session[sessionName2] = null;
        }       

        #endregion

        #region URLS

        /// <summary>
        /// Resolves the Login controller's UserAdmin action through MVC routing to a relative path,
        /// then combines it with the current request URL to get an absolute URL with the same
        /// scheme, host and port.
        /// </summary>
        public static string GetUserAdminURL()
        {
            string relativeUrl = new System.Web.Mvc.UrlHelper(System.Web.HttpContext.Current.Request.RequestContext).Action("UserAdmin", "Login");
            Uri absoluteUri = new Uri(System.Web.HttpContext.Current.Request.Url, relativeUrl);
            return absoluteUri.ToString();
        }

        public static string GetHelpPageServerURL()
        {
            return ConfigHelper.GetHelpServerURL();
        }

        /// <summary>
        /// Reads the ILP preview URL setting, lower-cases all of it, then replaces {isdraft} with
        /// "false" for live or "true" for draft. Because of the lower-casing the token matches in
        /// any case, but every other part of the URL is lower-cased as well.
        /// </summary>
        public static string GetILPPreviewPageURL(bool live)
        {
            string retVal = DataCache.ILP.GetILPPreviewURLSetting();
            
            retVal = retVal.ToLower();
            if (live)
            {
                retVal = retVal.Replace("{isdraft}", "false");
            }
            else
            {
                retVal = retVal.Replace("{isdraft}", "true");
            }

            return retVal;
        }
        
        /// <summary>
        /// Keeps scheme, host, port and path of the current request, dropping the query string and
        /// fragment.
        /// </summary>
        public static string GetLeftPart(HttpContext context)
        {
            Uri url = new Uri(context.Request.Url.ToString());
            return url.GetLeftPart(UriPartial.Path);
        }

        /// <summary>
        /// Keeps the request URL up to and including the last "/" + action route value. With action
        /// "StaffHome", a URL ending in "/Staff/StaffHome/5?x=1" is cut after "/Staff/StaffHome".
        /// Returns "" when the action name does not appear in the URL, as with a route that leaves
        /// out its default action.
        /// </summary>
        public static string GetBaseURL(HttpContext context)
        {
            string baseUrl = "";
            string fullUrl = context.Request.Url.ToString();
            // Get all data after "Staff/StaffHome", "Groups/ShowGroupList"
            string searchstr = "/" + context.Request.RequestContext.RouteData.Values["action"].ToString();
            int end = fullUrl.LastIndexOf(searchstr);
            if (end > 0)
            {
                baseUrl = fullUrl.Substring(0, end + searchstr.Length);
            }

            return baseUrl;
        }

        /// <summary>
        /// Fixed menu label; the same text for every user.
        /// </summary>
        public static string MyDetailsText(HttpContext context)
        {
            return "My Details...";
        }
        #endregion

        #region Permission
        /// <summary>
        /// Needs the admin or staff role flag and then either maintenance permission; role and
        /// permission are not paired, so a staff-flagged user holding only Admin_Maint also passes.
        /// </summary>
        public static bool IsAdminOrStaff(HttpContext context)
        {
            bool retVal = false;
            TC.DAL.DataMGT.DTO.UserDetsDTO userDetails = SecurityHelper.GetUserLoginDetails(context);
            if ((userDetails.IsAdmin || userDetails.IsStaff))
            {
                if (SecurityHelper.IsPermissionAllowed(context, _AdminPermission))
                {
                    retVal = true;
                }
                else if (SecurityHelper.IsPermissionAllowed(context, _StaffPermission))
                {
                    retVal = true;
                }
            }
            return retVal;
        }

        /// <summary>
        /// Both the IsAdmin role flag and Admin_Maint are required; either alone gives false.
        /// </summary>
        public static bool IsAdmin(HttpContext context)
        {
            bool retVal = false;
            TC.DAL.DataMGT.DTO.UserDetsDTO userDetails = SecurityHelper.GetUserLoginDetails(context);
            if ((userDetails.IsAdmin ) && SecurityHelper.IsPermissionAllowed(context, _AdminPermission))
            {
                retVal = true;
            }
            return retVal;
        }

        /// <summary>
        /// The student role flag and Student_Maint must both hold.
        /// </summary>
        public static bool IsStudent(HttpContext context)
        {
            bool retVal = false;
            TC.DAL.DataMGT.DTO.UserDetsDTO userDetails = SecurityHelper.GetUserLoginDetails(context);
            if ((userDetails.IsStudent) && SecurityHelper.IsPermissionAllowed(context, _StudentPermission))
            {
                retVal = true;
            }
            return retVal;
        }

        // @(ScriptCache.IsCurrentAcademicYear())
        public static bool IsCurrentAcademicYear()
        {
            // Asks SystemCache whether the year currently selected in SystemCache is the current
            // academic year.
            return SystemCache.IsCurrentYear(SystemCache.GetSelectedYear());           
        }

        /// <summary>
        /// Checks the student role first, then the separate student login details; null student
        /// details give false.
        /// </summary>
        private static bool IsStudentVA(HttpContext context)
        {
            bool retVal = false;
            TC.DAL.DataMGT.DTO.UserDetsDTO userDetails = SecurityHelper.GetUserLoginDetails(context);
            if ((userDetails.IsStudent))
            {
                TC.DAL.DataMGT.DTO.StudentDetsDTO studentDetails = SecurityHelper.GetStudentLoginDetails(context);
                if (studentDetails != null)
                {
                    if (studentDetails.IsVAStudent)
                    {
                        retVal = true;
                    }
                }
            }
            return retVal;
        }

        /// <summary>
        /// Same two-step check as IsStudentVA, reading IsEMStudent.
        /// </summary>
        private static bool IsStudentEM(HttpContext context)
        {
            bool retVal = false;
            TC.DAL.DataMGT.DTO.UserDetsDTO userDetails = SecurityHelper.GetUserLoginDetails(context);
            if ((userDetails.IsStudent))
            {
                TC.DAL.DataMGT.DTO.StudentDetsDTO studentDetails = SecurityHelper.GetStudentLoginDetails(context);
                if (studentDetails != null)
                {
                    if (studentDetails.IsEMStudent)
                    {
                        retVal = true;
                    }
                }
            }
            return retVal;
        }
        #endregion

        #region misc
        /// <summary>
        /// Returns the text between the first and second occurrence of token, or "" when token is
        /// absent: "Database=Grades" gives "Grades", and "A=B=C" gives "B".
        /// </summary>
        private static string GetToken(string tokenvalue, char token)
        {
            string RetToken = "";
            if (tokenvalue.Contains(token))
            {
                RetToken = tokenvalue.Split(token)[1];
            }
            return RetToken;
        }
        #endregion

    }
}
