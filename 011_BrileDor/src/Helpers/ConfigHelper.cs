/*
 * Reads appSettings values and turns them into typed settings with defaults. It covers trace
 * options via Trace, database timeouts, window and logout settings, the product key, the
 * authentication mode and a connection string built from a template. Every lookup goes through
 * GetConfigurationManagerAppSettings, which turns a missing key into an empty string, so each
 * getter can test for empty and fall back to its default. Grid page sizes and minimum password
 * length are fixed constants rather than settings. CheckAuthenticationType builds session
 * parameters from several getters and asks SystemMGR about the configured mode.
 */
using System;
using System.Configuration;
using System.Data.SqlClient;
using System.Linq;
using System.Web;
using System.Web.Configuration;
using TC.DAL.DataMGT;
using TC.DAL.Exceptions;
using TC.DAL.Utils;
using TC.DALHelpers;
using static TC.DALHelpers.MGRHelper;

namespace BrileDor.Helpers
{
    public class ConfigHelper
    {
        public static bool GetTraceAll()
        {
            return Trace.GetTraceAll();
        }

        public static string GetTraceLocation()
        {
            return Trace.GetTraceLocation();
        }

        public static string GetTraceLocationPhysical()
        {
            return Trace.GetTraceLocationPhysical();
        }

        public static bool DoesTraceLocationExist()
        {
            // An empty path returns false without touching the file system.
            string tracePath = Trace.GetTraceLocationPhysical();
            if (string.IsNullOrEmpty(tracePath))
            {
                return false;
            }
            return FileHelper.DoesFolderExists(tracePath);
        }

        public static string GetTraceKeepFor()
        {
            return Trace.GetTraceKeepfor();
        }

        public static string GetConfigurationManagerAppSettings(string key)
        {
            // AppSettings yields null for a missing key; normalizing it to an empty string means
            // callers never see null.
            string val = ConfigurationManager.AppSettings[key];
            if (string.IsNullOrEmpty(val))
            {
                val = "";
            }
            return val;
        }

        public static string GetConnectionStringTemplate()
        {
            // A missing or blank template raises MissingConnectionString instead of returning an
            // empty string.
            string template = GetConfigurationManagerAppSettings("OGP_CONNECTION_STRING");
            if (string.IsNullOrEmpty(template))
            {
                throw new MissingConnectionString(); ;
            }
            return template;
        }

        public static string GetConnectionString()
        {
            string template = GetConnectionStringTemplate();
            if (string.IsNullOrEmpty(template))
            {
                throw new MissingConnectionString(); ;
            }

            string server = GetConfigurationManagerAppSettings("OGP_CONNECTION_SERVER");
            string database = GetConfigurationManagerAppSettings("OGP_CONNECTION_DATABASE");
            string user = GetConfigurationManagerAppSettings("OGP_CONNECTION_USER");
            string password = GetConfigurationManagerAppSettings("OGP_CONNECTION_PASSWORD");

            // Each placeholder is replaced with its setting, and a missing setting becomes an
            // empty value. For example, template "Server={SERVER};Password={PASSWORD}" with server
            // "db1" and password "ENCRYPTED:xyz" gives "Server=db1;Password=ENCRYPTED:xyz".
            string cs = template.Replace("{SERVER}", server).Replace("{DATABASE}", database).Replace("{USER}", user).Replace("{PASSWORD}", password);
            string csNew = "";
            // The string is rebuilt only when an ENCRYPTED: marker appears anywhere in it,
            // ignoring case; otherwise it is returned as replaced. Rebuilding trims each part,
            // drops empty parts and ends every part with a semicolon.
            if (cs.ToUpper().Contains("ENCRYPTED:"))
            {
                string[] csParts = cs.Split(';');
                foreach (string part in csParts)
                {
                    string partNew = part.Trim();
                    if (!string.IsNullOrEmpty(partNew))
                    {
                        if (partNew.ToUpper().StartsWith("PASSWORD=ENCRYPTED:"))
                        {
                            // Substring(9) drops the 9-character "Password=" key, so Decrypt
                            // receives the value still starting with "ENCRYPTED:". The key is
                            // rewritten as "Password=" whatever its original casing.
                            string decryptedPassword = LegacyEncryptDecrypt.Decrypt(partNew.Substring(9));
                            csNew += "Password=" + decryptedPassword + ";";
                        }
                        else
                        {
                            csNew += partNew + ";";
                        }
                    }
                }
                cs = csNew;
            }
            return cs;
        }

        public static int GetSearchTimeoutSeconds()
        {
            // An unset value means 30 seconds, and a non-numeric value makes Convert.ToInt32 throw
            // FormatException. The data-load and data-save getters below follow the same rule,
            // with defaults of 30 and 60.
            string s = GetConfigurationManagerAppSettings("OGP_SEARCH_TIMEOUT_SECONDS");
            if (string.IsNullOrEmpty(s))
            {
                return 30;
            }
            return Convert.ToInt32(s);
        }

        public static int GetDataLoadTimeoutSeconds()
        {
            string s = GetConfigurationManagerAppSettings("OGP_DATALOAD_TIMEOUT_SECONDS");
            if (string.IsNullOrEmpty(s))
            {
                return 30;
            }
            return Convert.ToInt32(s);
        }

        public static int GetDataSaveTimeoutSeconds()
        {
            string s = GetConfigurationManagerAppSettings("OGP_DATASAVE_TIMEOUT_SECONDS");
            if (string.IsNullOrEmpty(s))
            {
                return 60;
            }
            return Convert.ToInt32(s);
        }

        /// <summary>
        /// Help link has been removed from OGP.
        /// </summary>
        public static string GetHelpServerURL()
        {
            // GetConfigurationManagerAppSettings never returns null, so both branches return an
            // empty string.
            string val = GetConfigurationManagerAppSettings("OGP_HELP_SERVER_URL");
            if (string.IsNullOrEmpty(val))
            {
                return val;
            }
            return "";
        }

        public static double GetWindowHeightMultiplier()
        {
            double defaultVal = 0.616;
            string s = GetConfigurationManagerAppSettings("OGP_WINDOW_HEIGHT_MULTIPLIER");
            if (!string.IsNullOrEmpty(s))
            {
                defaultVal = Convert.ToDouble(s);
            }
            return defaultVal;
        }

        public static int GetTimoutLogoutSeconds()
        {
            // The default is 600 seconds (10 minutes) when the setting is unset.
            int defaultVal = 600;
            string s = GetConfigurationManagerAppSettings("OGP_TIMOUT_LOGOUT_SECONDS");
            if (!string.IsNullOrEmpty(s))
            {
                defaultVal = Convert.ToInt32(s);
            }
            return defaultVal;
        }

        public static bool GetAllowDebuggerBreaks()
        {
            return false;
        }

        public static int GetMinPasswordlength()
        {
            return 9;
        }

        public static int GetGeneralGridItemsPerPage()
        {
            return 10;
        }

        public static int GetGroupGridItemsPerPage()
        {
            return 100;
        }

        public static int GetStudentGridItemsPerPage()
        {
            return 1000;
        }

        public static string GetWebProductKey()
        {
            string val = GetConfigurationManagerAppSettings("OGP_LICENCE_PRIMARYKEY");
            if (string.IsNullOrEmpty(val))
            {
                return "OP";
            }
            return val;
        }

        //OGP Windows integration authentication in different modes
        public static bool IsOAuth()
        {
            // Returns true only when OGP_AUTH_MODE equals OAUTH, ignoring case; an unset or blank
            // value counts as not OAuth.
            string val = GetConfigurationManagerAppSettings("OGP_AUTH_MODE");
            if (string.IsNullOrWhiteSpace(val))
            {
                return false;
            }
            if (String.Equals(val, "OAUTH", StringComparison.OrdinalIgnoreCase))
            {
                return true;
            }
            return false;
        }

        public static string GetIWAusername()
        {
            // An unset value returns the string "1"; any other value is passed through unchanged.
            string val = GetConfigurationManagerAppSettings("OGP_IWA_USERNAME_TO_USE");
            if (string.IsNullOrEmpty(val))
            {
                return "1";
            }
            return val;
        }

        public static string GetAuthMode()
        {
            // A whitespace-only or unset mode defaults to WINDOWS; a set value is returned with
            // its original casing.
            string val = GetConfigurationManagerAppSettings("OGP_AUTH_MODE");
            if (string.IsNullOrWhiteSpace(val))
            {
                val = "WINDOWS";
            }
            return val;
        }

        /// <summary>
        /// Returns whatever SystemMGR.CheckAuthenticationType reports for the configured mode, or a
        /// text starting "Error Checking AuthenticationType: " if that call throws. The session
        /// parameters, including GetConnectionString, are built before the try, so a
        /// MissingConnectionString or any other failure there propagates to the caller.
        /// </summary>
        public static string CheckAuthenticationType(HttpContext context)
        {
            string retval = "";
            string appType = GetAuthMode();

            //create a mgr to call Sysyem BLO method
            SessionParams sessionParams = new SessionParams
            {
                TimeoutSeconds = GetDataLoadTimeoutSeconds(),
                LoggedInUserName = SecurityHelper.GetUserName(context),
                ConnectionString = GetConnectionString(),
                SessionID = SessionHelper.GetSessionId(context)
            };
            SystemMGR mgr = new SystemMGR(sessionParams);
            try
            {
                retval = mgr.CheckAuthenticationType(appType);
            }
            catch (Exception ex)
            {
                retval = "Error Checking AuthenticationType: " + ex.Message;
            }
            return retval;
        }
    }
}
