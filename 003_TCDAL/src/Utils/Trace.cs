/*
 * Writes trace lines to text files and errors to the database. Each instance is tied to one file
 * in a folder; the constructor creates the empty file, and LogTrace builds a line that WriteToLog
 * timestamps and appends. Static helpers read the OGP_TRACE_* app settings and build date-stamped
 * file names. TraceLogFromDAL and TraceErrorDAL create a short-lived instance for each message.
 * TraceErrorDAL also saves to the database through SystemMGR and writes a daily DAL error file
 * whenever a trace folder is configured, while the general log is written only when tracing
 * everything is switched on. The static entry points catch and discard exceptions.
 */
namespace TC.DAL.Utils
{
    using System;
    using System.Configuration;
    using System.IO;
    using System.Linq;
    using System.Text;

    using System.Web;
    using System.Web.Services;

    using System.Security.AccessControl;
    using System.Security.Principal;

    using TC.DAL.DataMGT;
    using TC.DAL.Extensions;
    using TC.DALHelpers;

    /// <summary>
    /// Utilities to output messages to trace files
    /// </summary>
    public class Trace
    {

        #region properties

        private string TraceFileName
        {
            get;
            set;
        }

        private string FullTraceFilePath
        {
            get;
            set;
        }

        private bool FolderExists
        {
            get;
            set;
        }

        // Write more data to log file
        private bool OutputData
        {
            get;
            set;
        }

        #endregion

        #region constructors
        /// <summary>
        /// Constructor Initialises the trace log for use
        /// It takes the folder path, the file name and the maximum file size (in megabytes).
        /// The trace file is created if it does not exist yet.
        /// </summary>
        public Trace(string directoryLocation, string fileName, int maxFileSizeMB, bool outputData = false)
        {
            // Later writes check only that the file exists; none of them look at the size limit or
            // the folder flag.
            this.TraceFileName = fileName;
            this.OutputData = outputData;

            // ensure path ends in backslash, then conjoin with logfile
            if (directoryLocation.EndsWith("\\") == false)
            {
                // Builds a Windows-style path; for example, a folder "C:\logs" plus a name becomes
                // "C:\logs\" followed by the name.
                directoryLocation = directoryLocation + @"\";
            }
            this.FullTraceFilePath = directoryLocation + this.TraceFileName;

            // ensure folder exists in filesystem
            if (Directory.Exists(directoryLocation))
            {
                this.FolderExists = true;
                // The file must exist up front, because WriteTextToFile drops a message when it is
                // missing; the using block closes the new stream at once.
                if (!File.Exists(this.FullTraceFilePath))
                {
                    using (FileStream fs = File.Create(this.FullTraceFilePath))
                    {
                    }
                }
            }
            else
            {
                this.FolderExists = false;
                return;
            }
        }

        public static string ConstructUserLogFilename(string userID)
        {
            // All four names embed the local date as yyyyMMdd, so each user or session gets a new
            // file every day.
            return "BrileDor_UserLog_" + userID + "_" + DateTime.Now.ToString("yyyyMMdd") + ".txt";
        }

        public static string ConstructLogFilename(string sessionId)
        {
            return "BrileDor_Log_" + sessionId + "_" + DateTime.Now.ToString("yyyyMMdd") + ".txt";
        }

        public static string ConstructUserErrorFilename(string userID)
        {
            return "BrileDor_UserError_" + userID + "_" + DateTime.Now.ToString("yyyyMMdd") + ".txt";
        }

        public static string ConstructDALErrorFilename(string sessionId)
        {
            // The name carries only the date, so DAL errors from all sessions share one file per
            // day.
            return "BrileDor_DALError_" + DateTime.Now.ToString("yyyyMMdd") + ".txt";
            
        }
        #endregion

        #region methods-public

        /// <summary>
        /// Writes nothing when the file is missing.
        /// </summary>
        public void LogSeparator()
        {
            if (File.Exists(this.FullTraceFilePath))
            {
                WriteTextToFile("==========================================================================================");
            }
            else
            {
                return;
            }
        }

        /// <summary>
        /// With an error, the data is added only when OutputData is true and the data is non-empty,
        /// joined to the formatted exception by a comma. Without an error, the data is appended
        /// with no separator whenever OutputData is true, so trace "Load" and data "id=5" give
        /// "Loadid=5".
        /// </summary>
        public void LogTrace(string sessionID, string userInfo, string journeyLocation, string trace, string data = "", Exception appError = null)
        {
            if (appError != null)
            {
                if (this.OutputData == true && (data != null && data != ""))
                {
                    trace = trace + data + "," + ErrorFormatter.FormatErrorString(appError);

                }
                else
                {
                    trace = trace + ErrorFormatter.FormatErrorString(appError);
                }
            }
            else
            {
                if (this.OutputData == true)
                {
                    trace = trace + data;
                }
            }

            if (File.Exists(this.FullTraceFilePath))
            {
                this.WriteToLog(sessionID, userInfo, journeyLocation, trace);
            }
            else
            {
                // Recreates the file if it was removed after the constructor ran; File.Create
                // throws if the folder is also gone.
                using (FileStream fs = File.Create(this.FullTraceFilePath))
                {
                    WriteToLog(sessionID, userInfo, journeyLocation, trace);
                }
            }
        }
        #endregion

        #region methods-static

        /// <summary>
        /// Produces "date time.ms SessionId: s [UserLogin: u] location (trace)" and leaves out any
        /// empty part. The millisecond value is not padded, so 5 ms prints as ".5".
        /// </summary>
        private void WriteToLog(string sessionID, string userInfo, string logDetails, string trace)
        {
            StringBuilder sbuilder = new StringBuilder();
            
            string datePart = DateTime.Now.ToOnegradeDateString();
            string timePart = DateTime.Now.ToLongTimeString();
            // include thousandths detail also
            int millisecondsPart = DateTime.Now.Millisecond;

            sbuilder.Append(String.Format("{0} {1}.{2}", datePart, timePart, millisecondsPart));

            if (String.IsNullOrEmpty(sessionID) == false)
            {
                sbuilder.Append(" SessionId: " + sessionID);
            }

            if (String.IsNullOrEmpty(userInfo) == false)
            {
                sbuilder.Append(" [UserLogin: " + userInfo + "]");
            }

            if (String.IsNullOrEmpty(logDetails) == false)
            {
                sbuilder.Append(" " + logDetails);
            }

            if (String.IsNullOrEmpty(trace) == false)
            {
                sbuilder.Append(" (" + trace + ")");
            }

            this.WriteTextToFile(sbuilder.ToString()); 
        }

        /// <summary>
        /// Opens, appends one line and closes for each call; I/O errors such as a locked file are
        /// swallowed, so that line is lost. The return value is always null.
        /// </summary>
        private string WriteTextToFile(string traceMessage)
        {
            if (File.Exists(this.FullTraceFilePath))
            {
                try
                {
                    using (StreamWriter sw = new StreamWriter(this.FullTraceFilePath, true))
                    {
                        sw.WriteLine(traceMessage);
                    }
                }

                catch (Exception)
                {
                    // Issues with systemIO.File
                }
            }
            else
            {
                return null;
            }
            return null;
        }

        /// <summary>
        /// Empties the file but keeps it in place.
        /// </summary>
        private void FlushTraceFile()
        {
            if (File.Exists(this.FullTraceFilePath))
            {
                File.WriteAllText(this.FullTraceFilePath, "");
            }
        }

        /// <summary>
        /// Only the exact, case-sensitive values "1" and "YES" turn full tracing on; "yes" or
        /// "true" leave it off.
        /// </summary>
        public static bool GetTraceAll()
        {
            string traceAllSetting = System.Configuration.ConfigurationManager.AppSettings["OGP_TRACE_ALL"];
            if (String.IsNullOrEmpty(traceAllSetting))
            {
                return false;
            }

            return (traceAllSetting == "1" || traceAllSetting == "YES");
        }

        public static string GetTraceLocation()
        {
            string relativePath = System.Configuration.ConfigurationManager.AppSettings["OGP_TRACE_LOCATION"];
            return relativePath;
        }

        /// <summary>
        /// A missing setting gives an empty string, which callers treat as "no file tracing";
        /// otherwise the app-relative path is mapped to a physical folder.
        /// </summary>
        public static string GetTraceLocationPhysical()
        {
            string relativePath = System.Configuration.ConfigurationManager.AppSettings["OGP_TRACE_LOCATION"];
            if (String.IsNullOrEmpty(relativePath))
            {
                return "";
            }
            string physicalPath = System.Web.Hosting.HostingEnvironment.MapPath(relativePath);

            return physicalPath;
        }

        /// <summary>
        /// Returns the raw setting without interpreting it, or an empty string when it is not set.
        /// </summary>
        public static string GetTraceKeepfor()
        {
            string keepFor = System.Configuration.ConfigurationManager.AppSettings["OGP_TRACE_KEEPFOR"];
            if (String.IsNullOrEmpty(keepFor))
            {
                return "";
            }
            return keepFor;
        }

        // output time taken to service request. sqlToUse is for sqlquerystore which database was used, internal calls are by default
        public static void TraceTimeDifference(string sessionId, string classprocName, BaseDTO dto, long startTime, long endTime, string additionalInfo = "",  string sqlToUse = "")
        {
            // For example, start and end values 25,000,000 ticks apart give "Seconds=2.5".
            double timeDifference = DateTimeUtils.DifferenceInSeconds(startTime, endTime);
            string timeDifferenceStr = String.Format("Seconds={0}", timeDifference);

            if (String.IsNullOrEmpty(sqlToUse) == false)
            {
                // this will cause classprocName to be a different value for contentmgt's users's log and any direct db settings in the standard uses's account, 
                // e.g. from the load menu, which are stored in to the same file
                // this is okay.
                classprocName = classprocName + " " + "(" + sqlToUse + ")";
            }

            // A null DTO logs only the time. Otherwise the DTO's Success flag picks between a
            // success line with its row count and an error line.
            if (dto != null)
            {
                if (dto.Success == true)
                {
                    Trace.TraceLogFromDAL(sessionId, classprocName, string.Format("Success: Time={0} Rowcount={1} {2}", timeDifferenceStr, dto.ResultCount, additionalInfo));
                }
                else
                {
                    Trace.TraceLogFromDAL(sessionId, classprocName, "Error: Time=" + timeDifferenceStr + " " + additionalInfo);
                }
            }
            else
            {
                Trace.TraceLogFromDAL(sessionId, classprocName, "Time=" + timeDifferenceStr + " " + additionalInfo);
            }
        }

        /// <summary>
        /// A call with exactly six arguments binds to this overload rather than the one with
        /// optional parameters, and it passes an empty database name.
        /// </summary>
        public static void TraceTimeDifference(string sessionId, string classprocName, BaseDTO dto, long startTime, long endTime, string additionalInfo)
        {
            TraceTimeDifference(sessionId, classprocName, dto, startTime, endTime, additionalInfo, "");
        }


        /// <summary>
        /// log message to external log by the dal
        /// </summary>
        public static void TraceLogFromDAL(string sessionId, string source, string message)
        {
            // Writes only when full tracing is on and a folder is configured, using the session's
            // daily log file and the user label "<DAL>".
            try
            {
                bool onoff = GetTraceAll();
                string locationPhysical = GetTraceLocationPhysical();
                if (onoff == false)
                {
                    return;
                }
                if (String.IsNullOrEmpty(locationPhysical) == false)
                {
                    string userName = "<DAL>";
                    string fileName = ConstructLogFilename(sessionId);
                    Trace txlog = new Trace(locationPhysical, fileName, 50, false);
                    txlog.LogTrace(sessionId, userName, source, message);
                }
            }

            catch (Exception ex)
            {
                string tmp = ex.Message;
            }

        }

        /// <summary>
        /// With no connection string, LogErrorToDB does nothing here, so only the trace files
        /// receive the message.
        /// </summary>
        [Obsolete("Use TraceErrorDAL instead")]
        public static void TraceErrorFromDAL_deprecated(string sessionId, string source, string message)
        {
            Trace.TraceErrorDAL(sessionId, source, message, "", null);
        }

        /// <summary>
        /// log message to external log by the dal
        /// </summary>
        public static void TraceErrorDAL(string sessionId, string source, string message, string connectionString, Exception appError)
        {
            Trace.TraceErrorDAL(sessionId, source, message, connectionString, appError, "");
        }
        /// <summary>
        /// The database write and the file writes are in separate try blocks, so a database failure
        /// still lets the files be written. With an exception, the database row gets its message
        /// and stack trace, while the files get only the message argument.
        /// </summary>
        public static void TraceErrorDAL(string sessionId, string source, string message, string connectionString, Exception appError, string userName)
        {
            try             
            {
                if (appError == null)
                {
                    Trace.LogErrorToDB(sessionId, connectionString, userName, "", source, message, "");

                }
                else
                {
                    Trace.LogErrorToDB(sessionId, connectionString, userName, "", source, appError.Message, appError.StackTrace);
                }
            }
            catch (Exception ex)
            {
                string tmp = ex.Message;
            }
            
            try
            {
                string locationPhysical = GetTraceLocationPhysical(); // directory folder to place trace messages in
                bool onoff = GetTraceAll(); // whether to log everything, or just errors

                if (String.IsNullOrEmpty(locationPhysical) == false)
                {
                    if (String.IsNullOrEmpty(userName)) 
                    {
                        userName = "<DAL>";
                    }
                    // The session's general log is written only when full tracing is on, but the
                    // shared daily DAL error file below is written whenever a folder is
                    // configured.
                    if (onoff == true) {
                        string fileName = ConstructLogFilename(sessionId);
                                  
                        Trace txlog = new Trace(locationPhysical, fileName, 50, false);
                        txlog.LogTrace(sessionId, userName, source, message);
                    }
                    //trace error anyway
                    {
                        string fileName = ConstructDALErrorFilename(sessionId);
                                 
                        Trace txlog = new Trace(locationPhysical, fileName, 50, false);
                        txlog.LogTrace(sessionId, userName, source, message);
                    }
                    
                }
            }

            catch (Exception ex)
            {
                string tmp = ex.Message;
            }

        }



        #endregion

        /// <summary>
        /// Does nothing when the connection string is empty. Otherwise it opens a 30-second session
        /// under the given user and saves one error-log row; any failure, including a database
        /// error, is swallowed so that error logging never raises.
        /// </summary>
        public static void LogErrorToDB(string sessionId, string connectionString, string username, string callingURL, string callingRoutine, string errorDetails, string callstack)
        {
            try
            {
                //Log error to errorlog
                if (!string.IsNullOrEmpty(connectionString))
                {
                    var sessionParams = new TC.DALHelpers.MGRHelper.SessionParams()
                    {
                        LoggedInUserName = username,
                        ConnectionString = connectionString,
                        SessionID = sessionId,
                        TimeoutSeconds = 30
                    };

                    SystemMGR systemMGR = new SystemMGR(sessionParams);
                    systemMGR.SaveToDBErrorlog(username, callingURL,
                        callingRoutine, errorDetails, callstack);
                }
            }
            catch (Exception ex)
            {
                var temp = ex.Message;
            }
        }
    }

}
