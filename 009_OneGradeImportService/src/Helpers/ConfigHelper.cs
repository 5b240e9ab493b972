using System;
using System.Configuration;
using System.IO;
using ValnoRa;

namespace OneGradeImportService.Helpers
{
    /// <summary>
    /// Reads the OGI_ app settings that the installer writes into OneGradeImportService.exe.config,
    /// and the service suffix file it writes beside the exe.
    /// </summary>
    public class ConfigHelper
    {
        /// <summary>
        /// Turns a missing or empty setting into an empty string, so callers never see null.
        /// </summary>
        public static string GetConfigurationManagerAppSettings(string key)
        {
            string val = ConfigurationManager.AppSettings[key];
            if (string.IsNullOrEmpty(val))
            {
                val = "";
            }
            return val;
        }

        public static string TraceLocation()
        {
            return GetConfigurationManagerAppSettings("OGI_TRACE_LOCATION");
        }

        public static string GetKeepFilesFor()
        {
            return GetConfigurationManagerAppSettings("OGI_TRACE_KEEPFOR");
        }

        /// <summary>
        /// Defaults to 30 seconds when the setting is empty.
        /// </summary>
        public static int GetConnectionTimeoutSeconds()
        {
            string s = GetConfigurationManagerAppSettings("OGI_CONNECTION_TIMEOUT_SECONDS");
            if (string.IsNullOrEmpty(s))
            {
                return 30;
            }
            return Convert.ToInt32(s);
        }

        /// <summary>
        /// Fills the {SERVER}, {DATABASE}, {USER} and {PASSWORD} placeholders of OGI_CONNECTION_STRING
        /// from their own settings; a "Password=ENCRYPTED:..." part is decrypted.
        /// </summary>
        public static string GetConnectionString()
        {
            string template = GetConfigurationManagerAppSettings("OGI_CONNECTION_STRING");
            string server = GetConfigurationManagerAppSettings("OGI_CONNECTION_SERVER");
            string database = GetConfigurationManagerAppSettings("OGI_CONNECTION_DATABASE");
            string user = GetConfigurationManagerAppSettings("OGI_CONNECTION_USER");
            string password = GetConfigurationManagerAppSettings("OGI_CONNECTION_PASSWORD");

            string cs = template.Replace("{SERVER}", server).Replace("{DATABASE}", database).Replace("{USER}", user).Replace("{PASSWORD}", password);
            if (cs.ToUpper().Contains("ENCRYPTED:"))
            {
                string csNew = "";
                foreach (string part in cs.Split(';'))
                {
                    string partNew = part.Trim();
                    if (partNew.ToUpper().StartsWith("PASSWORD=ENCRYPTED:"))
                    {
                        csNew += "Password=" + EncryptDecrypt.Decrypt(partNew.Substring(9), Utils.GetPassPhrase("PASSPHRASE_PLACEHOLDER")) + ";";
                    }
                    else if (!string.IsNullOrEmpty(partNew))
                    {
                        csNew += partNew + ";";
                    }
                }
                cs = csNew;
            }
            return cs;
        }

        /// <summary>
        /// Reads "SERVICESUFFIX=x" from ImportServiceSuffix.txt in the given folder; a missing file
        /// or line gives an empty suffix.
        /// </summary>
        public static string GetServiceSuffixFromFile(string folder)
        {
            string filePathAndName = Path.Combine(folder, "ImportServiceSuffix.txt");
            if (!File.Exists(filePathAndName))
            {
                return "";
            }
            foreach (string line in File.ReadAllLines(filePathAndName))
            {
                if (line.Trim().ToUpper().StartsWith("SERVICESUFFIX="))
                {
                    return line.Trim().Substring("SERVICESUFFIX=".Length).Trim();
                }
            }
            return "";
        }
    }
}
