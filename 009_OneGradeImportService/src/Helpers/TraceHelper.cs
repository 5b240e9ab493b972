/*
 * Writes trace messages to a dated text file in the configured trace folder and deletes old log
 * files there. TraceMsg builds one file name per day from a fixed prefix, the optional service
 * suffix and the date, then appends the message. DeleteOldFiles lists every file in the folder
 * matching the prefix and removes those not written within the configured number of days. Missing
 * configuration or file errors are swallowed, so tracing and listing never throw to callers.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Linq;

namespace OneGradeImportService.Helpers
{
    public class TraceHelper
    {
        private const string _LogFilePrefix = "OneGradeImportService_";

        public static string GetServiceSuffix()
        {
            return ConfigHelper.GetServiceSuffixFromFile(AppDomain.CurrentDomain.BaseDirectory);
        }

        /// <summary>
        /// Does nothing when no trace location is configured, and every exception is swallowed, so
        /// a broken log folder never disturbs the caller. With suffix "02" the file is
        /// "OneGradeImportService_02_Log_" plus the yyyyMMdd date plus ".txt"; without a suffix it
        /// is "OneGradeImportService_Log_" plus the date. Both names start with the prefix
        /// GetLogFiles matches.
        /// </summary>
        public static void TraceMsg(string message)
        {
            try
            {
                string ServiceSuffix = GetServiceSuffix();
                string TraceLocation = ConfigHelper.TraceLocation();
                if (!string.IsNullOrEmpty(TraceLocation))
                {
                    // Makes sure the file name is appended after a path separator.
                    if (!TraceLocation.EndsWith("\\"))
                    {
                        TraceLocation = TraceLocation.Trim() + "\\";
                    }
                    string FullTraceFilename = "";
                    if (string.IsNullOrEmpty(ServiceSuffix))
                    {
                        FullTraceFilename = "OneGradeImportService_Log_" + DateTime.Now.ToString("yyyyMMdd") + ".txt";
                    }
                    else
                    {
                        FullTraceFilename = _LogFilePrefix + ServiceSuffix + "_Log_" + DateTime.Now.ToString("yyyyMMdd") + ".txt";
                    }
                    WriteTextToFile((TraceLocation.Trim() + FullTraceFilename), message);
                }
            }
            catch (Exception)
            {
            }
        }

        #region Job Deletion
        /// <summary>
        /// The retention period defaults to 30 days. A configured value is parsed with
        /// Convert.ToInt32 outside any try block, so a non-numeric value throws to the caller.
        /// Failures on individual files are traced and skipped, and the debugger breaks only when
        /// one is attached.
        /// </summary>
        public static void DeleteOldFiles()
        {
            int deleteFilesAfterDays = 30;                //Set a default proiod if missing from .config file
            string s = ConfigHelper.GetKeepFilesFor();
            if (!string.IsNullOrEmpty(s))
            {
                deleteFilesAfterDays = Convert.ToInt32(s);
            }
            string[] files = GetLogFiles();
            if (files != null)
            {
                int FilesDeleted = 0;
                foreach (string file in files)
                {
                    try
                    {
                        FileInfo info = new FileInfo(file);
                        // With 30 days, a file last written 31 days ago is deleted and one written
                        // 29 days ago is kept.
                        if (info.LastWriteTime < DateTime.Now.AddDays(-deleteFilesAfterDays))
                        {
                            info.Delete();
                            FilesDeleted++;
                        }
                    }
                    catch (Exception ex)
                    {
                        TraceMsg("DeleteOldFiles error=" + ex.Message);
                        if (Debugger.IsAttached)
                        {
                            Debugger.Break();
                        }
                    }
                }
                if (FilesDeleted > 0)
                {
                    // A summary is traced only when at least one file was deleted.
                    TraceMsg(string.Concat(new object[] { UtilsHelper.GetLongTimeString(), " Deleted ", FilesDeleted, " Log Files (older than ", deleteFilesAfterDays, " days)" }));
                }
            }
        }
        #endregion

        #region textfile helpers
        /// <summary>
        /// Appends one line, creating the file if it does not exist. Write errors are ignored, and
        /// the method always returns null.
        /// </summary>
        private static string WriteTextToFile(string FullTraceFilePath, string traceMessage)
        {
            try
            {
                using (StreamWriter w = new StreamWriter(FullTraceFilePath, true))
                {
                    w.WriteLine(traceMessage);
                }
            }
            catch (Exception)
            {
                //do nothing
            }
            return null;
        }

        /// <summary>
        /// Returns null when no trace location is set or the listing fails, and DeleteOldFiles then
        /// does nothing. The pattern matches the suffixed and unsuffixed log files of every
        /// instance sharing the folder.
        /// </summary>
        private static string[] GetLogFiles()
        {
            string[] files = null;
            try
            {
                string traceLocation = ConfigHelper.TraceLocation();
                if (!string.IsNullOrEmpty(traceLocation))
                {
                    string fileSpec = _LogFilePrefix + "*.txt";
                    files = Directory.GetFiles(traceLocation, fileSpec);
                }
            }
            catch (Exception)
            {
                //do nothing
            }
            return files;
        }
        #endregion

    }
}
