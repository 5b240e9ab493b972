using System;
using System.Web;
using System.Web.Caching;
using System.IO;
using static TC.DALHelpers.MGRHelper;
using TC.DAL.DataMGT.DTO;
using TC.DAL.DataMGT;
using TC.DAL.Utils;

namespace BrileDor.Helpers
{
    public class TraceHelper
    {
        /// <summary>
        /// Used for normal(non-error) stuff
        /// </summary>
        /// <param name="context"></param>
        /// <param name="message"></param>
        /// <param name="codeLocation">CLASS.METHOD</param>
        public static void TraceNonError(HttpContext context, string message, string codeLocation)
        {

            try
            {
                var globalTraceOn = ConfigHelper.GetTraceAll();
                var traceFolder = ConfigHelper.GetTraceLocationPhysical();

                // Check to see if user has enabled trace via the tab
                bool userLoggingHasBeenSet = false;
                var userLoggingFlag = context.Session["USER_LOGGING_FLAG"];

                if (userLoggingFlag != null)
                {
                    if (userLoggingFlag.ToString() == "ON")
                    {
                        userLoggingHasBeenSet = true;
                    }
                }

                // Runs before the on/off check, so old files are cleaned up even when tracing is
                // off.
                DeleteOldFiles(); // try to delete files older than the config setting - if there are any - limited to 1 attempt per IIS app start


                if (!globalTraceOn && !userLoggingHasBeenSet) 
                {
                    return;
                }

                // Note this trace class wont write the file if location is empty - it just fails silently

                if (!string.IsNullOrEmpty(traceFolder))
                {
                    string sessionID = SessionHelper.GetSessionId(context);

                    var userInfo = GetUserLoginInfo(context);
                    var userLogin = GetUserLoginID(context);

                    if (globalTraceOn)
                    {
                        string fileName = Trace.ConstructLogFilename(sessionID);
                        // The 50 and the false flag are passed to Trace. Error logging passes true
                        // instead.
                        var trace = new Trace(traceFolder, fileName, 50, false);

                        trace.LogTrace(sessionID, userInfo, message, codeLocation, "", null);
                    }

                    if (userLoggingHasBeenSet)
                    {
                        string fileName = Trace.ConstructUserLogFilename(userLogin);
                        var trace = new Trace(traceFolder, fileName, 50, false);

                        trace.LogTrace(sessionID, userInfo, message, codeLocation, "", null);
                    }
                }
            }
            catch (Exception ex2)
            {
                var strErrWarning2 = ex2.Message; // dont want an error here to blow up the app
                TraceHelper.WriteDebugMsg("TraceNonError", strErrWarning2);
            }

        }


        /// <summary>
        /// Logs to the database and then to a per-user error file. Each step has its own try, so a
        /// failure in one does not stop the other.
        /// </summary>
        public static void TraceError(HttpContext context, string codeLocation, string message, Exception appError = null)
        {
            string sessionID = SessionHelper.GetSessionId(context);

            var userInfo = GetUserLoginInfo(context);
            var userLogin = GetUserLoginID(context);

            // Blank user values become "UnknownUser", so the database row and the file name always
            // have a user.
            if (string.IsNullOrEmpty(userInfo))
            {
                userInfo = "UnknownUser";
            }

            if (string.IsNullOrEmpty(userLogin))
            {
                userLogin = "UnknownUser";
            }

            // Write Web Error to the Database Table also!
            try
            {
                string onegradeweb = ConfigHelper.GetConnectionString();

                if (appError == null)
                {
                    Trace.LogErrorToDB(sessionID, onegradeweb, userLogin, "", codeLocation, message, "");
                }
                else
                {
                    Trace.LogErrorToDB(sessionID, onegradeweb, userLogin, "", codeLocation, appError.Message, appError.StackTrace);
                }


            }
            catch (Exception ex2)
            {
                var strErrWarning2 = ex2.Message; // dont want an error here to blow up the app
                TraceHelper.WriteDebugMsg("TraceNonError", strErrWarning2);
            }

            // Write Error to the file system also

            try
            {
                string traceFolder = ConfigHelper.GetTraceLocationPhysical();

                if (!string.IsNullOrEmpty(traceFolder))
                {
                    string errMsg = "";

                    if (appError == null)
                    {
                        errMsg = "ERROR: " + message;
                    }
                    else
                    {
                        errMsg = "ERROR: " + appError.Message;
                    }

                    string fileName = Trace.ConstructUserErrorFilename(userLogin);
                    var trace = new Trace(traceFolder, fileName, 50, true);

                    trace.LogSeparator();
                    trace.LogTrace(sessionID, userInfo, codeLocation, "", errMsg, appError);
                }
            }
            catch (Exception ex2)
            {
                var strErrWarning2 = ex2.Message; // dont want an error here to blow up the app
                TraceHelper.WriteDebugMsg("TraceNonError", strErrWarning2);

            }
        }


        #region DEBUGGING

        /// <summary>
        /// The body is empty, so messages passed here are discarded.
        /// </summary>
        public static void WriteDebugMsg(string location, string errmsg)
        {
        }

        #endregion


        #region USER INFO

        /// <summary>
        /// Gets current user cached info (held in SecurityHelper) and outputs presumably sufficient info to debug any user issues
        /// </summary>
        /// <returns>string</returns>
        private static string GetUserLoginInfo(HttpContext context)
        {

            string retval = "";

            // Before objects are created, or session is cleared down etc. have a look at defaults:
            string defaultAuth = "Unknown";
            string defaultLoggedIn = "N/A";
            string defaultNoLogin = "Not Logged In";

            UserDetsDTO userDets = SecurityHelper.GetUserLoginDetails(context);

            if (userDets == null)
            {

                retval = defaultNoLogin;

            }
            else if (!userDets.IsAssigned)
            {
                retval = defaultNoLogin;
            }
            else if (!userDets.Success)
            {

                if (string.IsNullOrEmpty(userDets.ErrMsg) && string.IsNullOrEmpty(userDets.FriendlyMsg))
                {
                    retval = defaultNoLogin;
                }
                else
                {
                    retval = userDets.FriendlyMsg;

                    if (string.IsNullOrEmpty(retval))
                    {
                        retval = userDets.ErrMsg;
                    }

                }

            }
            else if (!userDets.IsLoggedInOk)
            {

                if (string.IsNullOrEmpty(userDets.ErrMsg) && string.IsNullOrEmpty(userDets.FriendlyMsg))
                {
                    retval = defaultNoLogin;
                }
                else
                {
                    retval = userDets.FriendlyMsg;

                    if (string.IsNullOrEmpty(retval))
                    {
                        retval = userDets.ErrMsg;
                    }
                }

            }
            else
            {
                if (userDets.IntegratedAuthentication)  // Need this here for special case where static resources reload the page using the wrong routes thus breaking auth mode and trashing user extraction
                {
                    defaultAuth = "WindowsAuth/OAuth";
                }
                else 
                {
                    defaultAuth = "FormsAuth";
                }

                if(userDets.IsStaff)
                {
                    defaultLoggedIn = userDets.StaffID ?? "";
                }

                retval = string.Format("{0}({1},{2}){3}", userDets.UserName, userDets.UserId, defaultLoggedIn, defaultAuth);

            }

            return retval ?? "";
        }

        /// <summary>
        /// Empty unless the user is assigned, successful and logged in. TraceError then substitutes
        /// "UnknownUser".
        /// </summary>
        private static string GetUserLoginID(HttpContext context)
        {
            string retval = "";

            UserDetsDTO userDets = SecurityHelper.GetUserLoginDetails(context);

            if (userDets == null)
            {
                retval = "";
            }
            else if (!userDets.IsAssigned)
            {
                retval = "";
            }
            else if (!userDets.Success)
            {
                retval = "";
            }
            else if (!userDets.IsLoggedInOk)
            {
                retval = "";
            }
            else
            {
                retval = userDets.UserName;
            }

            return retval;
        }
        #endregion       

        #region Model Methods

        /// <summary>
        /// Returns null when the folder is not set or cannot be read, so callers must check for
        /// null.
        /// </summary>
        public static string[] GetLogFiles()
        {
            string[] logFiles;
            string[] retval = null;

            try
            {
                string folderPath = ConfigHelper.GetTraceLocationPhysical();

                if (!string.IsNullOrEmpty(folderPath))
                {
                    logFiles = Directory.GetFiles(folderPath, "OneGradeWeb*.txt");
                    retval = logFiles;
                }
            }
            catch (Exception ex)
            {
            }

            return retval;
        }

        /// <summary>
        /// Returns a string array of Debug log file contents
        /// </summary>
        /// <returns>string</returns>
        public static string[] GetLogFileContents(string filename)
        {
            string[] fileContent = null;

            string folderPath = ConfigHelper.GetTraceLocationPhysical();

            if (!string.IsNullOrEmpty(folderPath))
            {
                string[] logFiles = Directory.GetFiles(folderPath, "OneGradeWeb*.txt");

                // Actual code which lets us see LOG contents
                foreach (string f in logFiles)
                {
                    try
                    {
                        System.IO.FileInfo finfo = new System.IO.FileInfo(f);

                        if (finfo.Name.ToUpper() == filename.ToUpper())
                        {
                            fileContent = File.ReadAllLines(finfo.FullName);
                            break;
                        }

                    }
                    catch (Exception ex)
                    {
#if DEBUG
                        System.Diagnostics.Debugger.Break(); // dump us into the debugger (only when app is compiled in debug also)
#endif
                    }

                }
            }

            return fileContent;
        }

        /// <summary>
        /// Delete files older than 'X' days
        /// </summary>
        private static void DeleteOldFiles()
        {
            // Only do this once per system
            if (System.Web.HttpContext.Current.Application["TRACE_FILES_DELETED"] == null)
            {
                System.Web.HttpContext.Current.Application["TRACE_FILES_DELETED"] = "DONE";

                int retentionDays = 30; // safety default if not set in config
                string keepFilesSetting = ConfigHelper.GetTraceKeepFor();

                if (!string.IsNullOrEmpty(keepFilesSetting))
                {
                    // A non-numeric setting throws here, and the flag is already set, so no
                    // deletion is tried again until the next start.
                    retentionDays = Convert.ToInt32(keepFilesSetting);
                }

                var filePathArray = TraceHelper.GetLogFiles();

                if (filePathArray != null)
                {
                    foreach (string path in filePathArray)
                    {
                        try
                        {
                            System.IO.FileInfo finfo = new System.IO.FileInfo(path);

                            // With 30 days, a file last written more than 30 days before now is
                            // deleted.
                            if (finfo.LastWriteTime < DateTime.Now.AddDays(-retentionDays))
                            {
                                finfo.Delete();
                            }
                        }
                        catch (Exception ex)
                        {
#if DEBUG
                            System.Diagnostics.Debugger.Break(); // dump us into the debugger (only when app is compiled in debug also)
#endif
                        }
                    }
                }
            }
        }

        #endregion
    }
}
