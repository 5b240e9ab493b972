/*
 * Holds process-wide mutable settings for an import service, a website with its authentication
 * options, a database connection and a final result message, all as static fields any caller can
 * read or overwrite. Its helpers build the service name and install folder from an optional
 * suffix, strip that suffix from a name, and give the service executable path. Because the helpers
 * read ImportServiceSuffix and ImportServicePath at call time, those fields should be set before
 * any path or name is derived. It also works out a log folder and appends lines to a per-day text
 * file there.
 */
using System;
using System.IO;

namespace EvreMex
{
    static class Global
    {
        public static int OptionSelected = 0;

        /// <summary>
        /// Being private, this default folder is used only by ImportServicePathWithSuffix, which
        /// appends the suffix to it.
        /// </summary>
        private static string ImportServicePathDefault = @"C:\ZalreRex\OneGrade\OneGradeImportService";
        public static string ImportServiceNamePrefix = "OneGradeImportService";
        /// <summary>
        /// When left empty, ImportServiceEXE falls back to the default folder plus any suffix.
        /// </summary>
        public static string ImportServicePath = "";
        /// <summary>
        /// An empty suffix leaves the derived names and paths unchanged, with no trailing
        /// underscore.
        /// </summary>
        public static string ImportServiceSuffix = "";

        public static string LogFileLocation = "";

        //Website Details
        public static string SiteName = "";
        public static string WebsiteAppPoolName = "";
        public static string WebsiteName = "";
        public static string WebsitePhysicalPath = "";
        public static string CurrentAuthMode = "";
        public static bool WindowsAuth = false;
        public static bool FormsAuth = false;
        public static bool OAuth = false;
        public static string OAuthTenantId = "";
        public static string OAuthAppId = "";
        public static string OAuthCertificateType = "";
        public static string OAuthCertificateData = "";
        public static string OAuthCertificatePassword = "";
        public static string OAuthCertificateLocation = "";
        public static string OAuthSecretCode = "";
        public static bool OAuthEncrypt = true;
        public static string WebConfigCopyFull = ""; // This is to support the installer copying the values from one web config to another location.
        public static string WebConfigCopyFile = "";
        public static string ServiceConfigCopyFull = ""; // This is to support the installer copying the values from the service app config to another location.
        public static string ServiceConfigCopyFile = "";
        public static bool DoesAppPoolExist = false;
        public static bool DoesWebsiteExist = false;
        public static string WebsitePort = "";

        //Database Details
        public static string DatabaseServer = "";
        public static string DatabaseDatabase = "";
        public static string DatabaseUser = "";
        public static string DatabasePassword = "";
        public static bool DatabaseEncrypt = true;
        public static string DatabaseDefaultTimeout = "";

        //Finish Options
        public static bool FinishSuccess = false;
        public static string FinishMessage1 = "";
        public static string FinishMessage2 = "";
        public static string AdditionalMessage = "";

        public static string ImportServicePathWithSuffix()
        {
            if (string.IsNullOrEmpty(ImportServiceSuffix))
                return ImportServicePathDefault;
            else
                return ImportServicePathDefault + "_" + ImportServiceSuffix;
        }

        public static string ImportServiceNameWithSuffix()
        {
            if (string.IsNullOrEmpty(ImportServiceSuffix))
                return ImportServiceNamePrefix;
            else
                return ImportServiceNamePrefix + "_" + ImportServiceSuffix;
        }

        /// <summary>
        /// With suffix "B", "Svc_B" becomes "Svc", while "Svc_C" comes back untouched because it
        /// does not end with "_B".
        /// </summary>
        public static string ImportServiceNameRemoveSuffix(string nameWithSuffix)
        {
            string findTheSuffix = "_" + ImportServiceSuffix;
            if (string.IsNullOrEmpty(ImportServiceSuffix))
                return nameWithSuffix;
            else
            {
                if (nameWithSuffix.EndsWith(findTheSuffix))
                {
                    // The EndsWith check ensures the last occurrence is the trailing one, so only
                    // the end of the name is cut.
                    return ReplaceLastOccurrence(nameWithSuffix, findTheSuffix, "");
                }
                else
                    return nameWithSuffix;
            }
        }

        /// <summary>
        /// Tracing source "a_x_x" with find "_x" and replace "": LastIndexOf gives 3, Remove(3, 2)
        /// leaves "a_x", and inserting "" keeps it.
        /// </summary>
        public static string ReplaceLastOccurrence(string source, string find, string replace)
        {
            int place = source.LastIndexOf(find);

            if (place == -1)
                return source;

            return source.Remove(place, find.Length).Insert(place, replace);
        }

        /// <summary>
        /// The folder may carry the suffix, but the file name is always the bare prefix plus
        /// ".EXE".
        /// </summary>
        public static string ImportServiceEXE()
        {
            string exePath = "";
            if (string.IsNullOrEmpty(ImportServicePath))
            {
                exePath = ImportServicePathWithSuffix() + @"\" + ImportServiceNamePrefix + ".EXE";
            }
            else
            {
                exePath = ImportServicePath + @"\" + ImportServiceNamePrefix + ".EXE";
            }
            return exePath;
        }

        public static string LogFilesPath()
        {
            string theLogDirectory = Directory.GetCurrentDirectory() + @"\LogFiles";

            // Under a debugger the whole path is upper-cased first, so only an upper-case
            // "BIN\DEBUG" segment can match, and the rest of the result stays upper case.
            if (System.Diagnostics.Debugger.IsAttached)
                theLogDirectory = theLogDirectory.ToUpper().Replace(@"BIN\DEBUG", "Executables");

            return theLogDirectory;
        }

        public static string WriteTextToFile(string traceMessage)
        {
            try
            {
                string logDirectory = LogFilesPath();

                // Year, month and day are joined without zero padding, and the file is opened in
                // append mode so each call adds one line.
                string datetime = string.Format("{0}{1}{2}", DateTime.Now.Year, DateTime.Now.Month, DateTime.Now.Day);

                using (StreamWriter outWrite = new StreamWriter(logDirectory + @"\OneGrade-ImportService-" + datetime + ".txt", true))
                {
                    outWrite.WriteLine(traceMessage);
                }
            }
            catch (Exception ex1)
            {
                string msg = ex1.Message;
            }
            return null;
        }
    }
}
