/*
 * Static helpers that an installer front end calls step by step to set up or upgrade a web
 * application and its import service: IIS application pools, applications and authentication
 * through ServerManager, values under a fixed HKLM subkey, SQL Server connection checks and
 * settings rows, and text edits of the website web.config and the service's .exe.config. Most
 * methods report success as an empty string and failure as a message, often the exception text or
 * one starting with "ERROR:", so callers test the returned string instead of catching exceptions.
 * Folder paths come from the shared Global fields WebsitePhysicalPath and ImportServicePath. The
 * backup methods write the copy's name and full path back into Global, so MakeCopyWebConfig or
 * MakeCopyServiceConfig must run before the matching Reinstate method or DoesWebConfigCopyExist.
 * Config files are edited by plain string searches for key names and quoted values, not by an XML
 * parser, through the private helpers at the end of the class.
 */
using Microsoft.Win32;
using Microsoft.Web.Administration;
using System;
using System.Configuration;
using System.Data;
using System.Data.SqlClient;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Text.RegularExpressions;
using TC.DALHelpers;
using Configuration = Microsoft.Web.Administration.Configuration;
using ConfigurationSection = Microsoft.Web.Administration.ConfigurationSection;

namespace EvreMex
{
    /// <summary>
    /// Has only static methods and no fields of its own; the state that links one call to the next
    /// lives in Global, which supplies the target folders and receives the backup file names.
    /// </summary>
    class InstallActions
    {
        /// <summary>
        /// Looks a key up in this installer's own appSettings. A missing key makes
        /// ConfigurationManager return null rather than an empty string, so callers should test
        /// with IsNullOrEmpty. If reading the configuration throws, the exception is dropped and
        /// the empty string is returned.
        /// </summary>
        public static string GetConfigSetting(string configSetting)
        {
            //example: GetConfigSetting("OneGradePlusWindowsAuthentication");
            string returnString = "";
            try
            {
                returnString = ConfigurationManager.AppSettings[configSetting];
            }
            catch (Exception ex)
            {
                ex.Message.ToString();
            }
            return returnString;
        }
       
        /// <summary>
        /// Keeps the first two dot-separated parts of GetApplicationVersion, so a version shaped
        /// Major.Minor.Build.Revision becomes "Major.Minor". The string needs at least two parts,
        /// or v[1] throws, and this method has no catch.
        /// </summary>
        public static string GetMajorMinorVersion()
        {
            //GOTCHA: AssemblyInfo.cs
            //  .NET Ignores the ClickOnce dialog's version! 
            //  .NET Only uses AssemblyInfo.cs
            //  Which means we have to keep the installer version updated in AssemblyInfo.cs
            string returnNumber = "";
            // Convert.ToChar(".") yields the single '.' separator used by Version.ToString().
            string[] v = GetApplicationVersion().Split(new char[] { Convert.ToChar(".") });
            returnNumber = v[0] + "." + v[1];

            return returnNumber;
        }

        /// <summary>
        /// Reads the AssemblyVersion of the executing assembly, which is this installer, not the
        /// deployed website or service, and returns it in its dotted string form.
        /// </summary>
        public static string GetApplicationVersion()
        {
            //GOTCHA: AssemblyInfo.cs
            //  .NET Ignores the ClickOnce dialog's version! 
            //  .NET Only uses AssemblyInfo.cs
            //  Which means we have to keep the installer version updated in AssemblyInfo.cs
            return Assembly.GetExecutingAssembly().GetName().Version.ToString();
        }        

        /// <summary>
        /// Reads one value from the fixed subkey under HKLM\SOFTWARE. Returns "" when the subkey or
        /// the value is missing, and the value's ToString otherwise. On an exception, such as
        /// missing registry rights, the exception message is returned in the value's place, so the
        /// caller gets a string in every case.
        /// </summary>
        public static string ReadRegistryKey(string keyName)
        {
            string returnString = "";
            try
            {
                // OpenSubKey opens the key read-only and returns null instead of throwing when the
                // subkey is absent; the null check below handles that case.
                RegistryKey key = Registry.LocalMachine.OpenSubKey(@"SOFTWARE\ZalreRex-OneGradePlus");

                if (key != null)
                {
                    object newValue = key.GetValue(keyName);
                    if (newValue != null)
                    {
                        returnString = newValue.ToString();
                    }
                    key.Close();
                }
            }
            catch (Exception ex)
            {
                returnString = ex.Message;
            }
            return returnString;
        }

        /// <summary>
        /// Writes keyName as a string value under the same HKLM subkey that ReadRegistryKey reads,
        /// so a value written here is what ReadRegistryKey returns later. Returns "" on success and
        /// the exception message on failure; writing under HKLM normally needs an elevated process.
        /// </summary>
        public static string UpdateRegistryKey(string keyName, string newvalue)
        {
            string returnString = "";
            try
            {
                // CreateSubKey opens the subkey for writing and creates it first if it is missing,
                // so the first install works without a key already in place.
                RegistryKey key = Registry.LocalMachine.CreateSubKey(@"SOFTWARE\ZalreRex-OneGradePlus");
                if (key != null)
                {
                    key.SetValue(keyName, newvalue);
                    key.Close();
                }
            }
            catch (Exception ex)
            {
                returnString = ex.Message;
            }
            return returnString;
        }

        /// <summary>
        /// Scans every IIS application pool and compares names ignoring case; there is no early
        /// exit, but the result is the same. A null or empty name returns false without opening IIS
        /// configuration. There is no catch, so ServerManager errors reach the caller.
        /// </summary>
        public static bool DoesAppPoolExist(string appPoolName)
        {
            bool returnValue = false;

            if (!string.IsNullOrEmpty(appPoolName))
            {
                // ServerManager loads the IIS configuration; the using block disposes it after the
                // scan, since nothing here is committed.
                using (ServerManager serverManager = new ServerManager())
                {
                    foreach (ApplicationPool ap in serverManager.ApplicationPools)
                    {
                        if (ap.Name.ToUpper() == appPoolName.ToUpper())
                        {
                            returnValue = true;
                        }
                    }
                }
            }

            return returnValue;
        }

        /// <summary>
        /// Tells whether site siteName already has an application whose path equals websiteName,
        /// ignoring case and one leading slash on each side. Example: an application "/Grades" and
        /// websiteName "grades" both compare as "grades", giving true. A websiteName of "/" becomes
        /// "" and matches the site's root application, whose path "/" also becomes "". There is no
        /// catch, so IIS errors reach the caller.
        /// </summary>
        public static bool DoesWebsiteExist(string siteName, string websiteName)
        {
            bool returnValue = false;

            if (!string.IsNullOrEmpty(siteName) && !string.IsNullOrEmpty(websiteName))
            {
                using (ServerManager serverManager = new ServerManager())
                {
                    foreach (Application app in serverManager.Sites[siteName].Applications)
                    {
                        string existingWebsiteName = "";
                        if (app.Path.StartsWith("/"))
                        {
                            existingWebsiteName = app.Path.Substring(1);
                        }
                        else
                        {
                            existingWebsiteName = app.Path;
                        }
                        // Only the first pass can change websiteName; after that it has no leading
                        // slash, so later passes leave it as it is.
                        if (websiteName.StartsWith("/")) { websiteName = websiteName.Substring(1); }

                        if (existingWebsiteName.ToUpper() == websiteName.ToUpper())
                        {
                            returnValue = true;
                        }
                    }
                }
            }

            return returnValue;
        }

        /// <summary>
        /// Returns the port of the named site's bindings as a string, "" when any binding uses port
        /// 80, or a message starting with "ERROR:". pos is raised at each step so that, when
        /// something throws, the catch puts the last step reached into the message and shows where
        /// the lookup stopped.
        /// </summary>
        public static string GetWebsitePortNumber(string siteName)
        {
            string returnValue = "";
            int pos = 0;
            try
            {
                pos = 1;
                bool was80 = false;
                // An empty site name skips IIS entirely and produces the "SiteName is empty"
                // error.
                if (!string.IsNullOrEmpty(siteName))
                {
                    pos = 2;
                    using (ServerManager serverManager = new ServerManager())
                    {
                        pos = 3;
                        SiteCollection siteCollection = serverManager.Sites;
                        if (siteCollection != null)
                        {
                            pos = 4;
                            bool found = false;
                            // Linear search on site names, ignoring case; the break statements
                            // below end it at the first match, and found records that a match
                            // happened.
                            foreach (Site site in siteCollection)
                            {
                                pos = 5;
                                if (site.Name.ToUpper() == siteName.ToUpper())
                                {
                                    pos = 6;
                                    found = true;
                                    BindingCollection bindings = site.Bindings;
                                    if (!(bindings == null))
                                    {
                                        // Every binding is visited. Each non-80 port overwrites
                                        // returnValue, so the last one wins; a null endpoint
                                        // writes an error that a later binding can overwrite.
                                        // Example: bindings 8443 then 8080 give "8080".
                                        pos = 7;
                                        // Loop through each binding to extract the port number
                                        foreach (Binding binding in bindings)
                                        {
                                            pos = 8;
                                            System.Net.IPEndPoint endPoint = binding.EndPoint;

                                            if (!(endPoint == null))
                                            {
                                                pos = 9;
                                                int port = endPoint.Port;
                                                if (port == 80)
                                                {
                                                    was80 = true;
                                                }
                                                else
                                                {
                                                    returnValue = port.ToString();
                                                }
                                            }
                                            else
                                            {
                                                returnValue = "ERROR: WebsitePort Error: endPoint is empty";
                                            }
                                        }
                                        // Leaves the site loop once the bindings are read; found
                                        // is already true, so the not-found message below is
                                        // skipped.
                                        break;
                                    }
                                    else
                                    {
                                        returnValue = "ERROR: WebsitePort Error: site.Bindings is empty";
                                    }
                                    break;
                                }
                            }
                            if (!found)
                            {
                                returnValue = "ERROR: WebsitePort Error: Website " + siteName + " not found";
                            }
                        }
                        else
                        {
                            returnValue = "ERROR: WebsitePort Error: serverManager.Sites is empty";
                        }
                    }
                }
                else
                {
                    returnValue = "ERROR: WebsitePort Error: SiteName is empty";
                }

                // Port 80 overrides all other results: with bindings 80 and 8080, returnValue was
                // "8080" but is cleared to "", meaning the default HTTP port. This also clears an
                // endpoint error set by another binding of the same site.
                if (was80) { returnValue = ""; }
            }
            catch (Exception ex)
            {
                // The format puts pos first, e.g. "(pos=5)" when the exception came while
                // comparing site names.
                returnValue = string.Format("ERROR: WebsitePort Error (pos={0}): {1}", pos, ex.Message);
            }

            return returnValue;
        }
        /// <summary>
        /// Checks the inputs for a new application in the order pool name, website name, physical
        /// path, and returns the first problem as a message for the user; "" means the install may
        /// go on. A websiteName of "/" (the site root) skips the IIS checks entirely. Otherwise an
        /// existing application of that name blocks the install, while an existing pool of the
        /// given name only produces an advisory message.
        /// </summary>
        public static string CheckNewWebSiteValues(string appPoolName, string siteName, string websiteName, string physicalPath)
        {
            string returnValue = "";
            try
            {
                if (string.IsNullOrEmpty(appPoolName))
                {
                    returnValue = "Please enter the App Pool Name";
                }
                else if (string.IsNullOrEmpty(websiteName))
                {
                    returnValue = "Please enter a Website Name";
                }
                else if (string.IsNullOrEmpty(physicalPath))
                {
                    returnValue = "Please enter a Physical Path";
                }
                else if (websiteName == "/")
                {
                }
                else
                {
                    // siteName is not checked above; the Sites lookup and the loop run inside the
                    // try, so a failure there comes back as the exception message.
                    using (ServerManager sm = new ServerManager())
                    {
                        ApplicationCollection appCol = sm.Sites[siteName].Applications;
                        bool foundApp = false;
                        foreach (Application app in appCol)
                        {
                            string existingWebsiteName = "";
                            if (app.Path.StartsWith("/"))
                            {
                                existingWebsiteName = app.Path.Substring(1);
                            }
                            else
                            {
                                existingWebsiteName = app.Path;
                            }
                            // Only the application path loses its leading slash here; websiteName
                            // is compared as given, so a websiteName of "/grades" is compared with
                            // "grades" and does not match.
                            if (existingWebsiteName.ToUpper() == websiteName.ToUpper())
                            {
                                foundApp = true;
                            }
                        }
                        if (foundApp)
                        {
                            returnValue = "Website (" + websiteName + ") already Exists";
                        }
                        else
                        {
                            bool foundAppPool = false;
                            // Reached only when no application matched; a pool of the same name
                            // (ignoring case) turns into the advisory text below.
                            foreach (ApplicationPool ap in sm.ApplicationPools)
                            {
                                if (ap.Name.ToUpper() == appPoolName.ToUpper())
                                {
                                    foundAppPool = true;
                                }
                            }
                            if (foundAppPool)
                            {
                                // The text carries "\n\n" so that a dialog shows the note on its
                                // own paragraph.
                                returnValue = "App Pool (" + appPoolName + ") Already Exists.\n\nNote: It is recommended that each new website has a separate App Pool.";
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                returnValue = ex.Message;
            }
            return returnValue;
        }

        /// <summary>
        /// Makes sure the physicalPath folder exists, then adds a new pool for .NET CLR v4.0 in
        /// integrated pipeline mode running as a 64-bit process, and commits it to
        /// applicationHost.config. Any exception, including one from creating the folder, is
        /// returned as its message.
        /// </summary>
        public static string CreateAppPool(string appPoolName, string siteName, string websiteName, string physicalPath)
        {
            string returnValue = "";
            try
            {
                // CreateDirectory also builds any missing parent folders, so a nested path works
                // in one call.
                if (!Directory.Exists(physicalPath))
                {
                    Directory.CreateDirectory(physicalPath);
                }

                // "v4.0" is the CLR version string that IIS uses for every .NET Framework 4.x
                // application.
                string runtimeVersion = "v4.0";
                ManagedPipelineMode mode = ManagedPipelineMode.Integrated;

                ServerManager sm = new ServerManager();
                // Add only stages the new pool in memory; nothing reaches applicationHost.config
                // until CommitChanges below.
                ApplicationPool pool = sm.ApplicationPools.Add(appPoolName);
                pool.ManagedRuntimeVersion = runtimeVersion;
                // false makes the pool run as a 64-bit worker process on 64-bit Windows, so the
                // deployed binaries must be loadable in 64-bit.
                pool.Enable32BitAppOnWin64 = false;
                pool.ManagedPipelineMode = mode;
                sm.CommitChanges();
                returnValue = "";
            }
            catch (Exception ex)
            {
                returnValue = ex.Message;
            }
            return returnValue;
        }

        /// <summary>
        /// For the named pool (ignoring case), turns 32-bit mode off when it is on. It commits only
        /// when something changed and stops at the first match. An unknown or empty name returns ""
        /// and changes nothing.
        /// </summary>
        public static string UpdateAppPool(string appPoolName)
        {
            string returnValue = "";
            try
            {
                if (!string.IsNullOrEmpty(appPoolName))
                {
                    using (ServerManager serverManager = new ServerManager())
                    {
                        foreach (ApplicationPool ap in serverManager.ApplicationPools)
                        {
                            if (ap.Name.ToUpper() == appPoolName.ToUpper())
                            {
                                // Testing first avoids a CommitChanges, and so a rewrite of
                                // applicationHost.config, when the pool is already 64-bit.
                                if (ap.Enable32BitAppOnWin64)
                                {
                                    ap.Enable32BitAppOnWin64 = false;
                                    serverManager.CommitChanges();
                                }
                                returnValue = "";
                                break;
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                returnValue = ex.Message;
            }
            return returnValue;
        }

        /// <summary>
        /// Enables Windows authentication and disables anonymous authentication for the site, or
        /// for the site's application, and saves both with one commit. An empty websiteName targets
        /// the whole site, and an empty siteName uses websiteName alone as the location.
        /// </summary>
        public static string SetIISWindowsAuth(string siteName, string websiteName)
        {
            //SEE: https://docs.microsoft.com/en-us/iis/manage/powershell/powershell-snap-in-web-administration

            string returnValue = "";

            string siteAndAppName = "";
            if (string.IsNullOrEmpty(websiteName))
            {
                siteAndAppName = siteName;
            }
            else if (string.IsNullOrEmpty(siteName))
            {
                siteAndAppName = websiteName;
            }
            else
            {
                siteAndAppName = siteName + "/" + websiteName;
            }

            // Collapses the doubled slash that appears when websiteName begins with "/": "MySite"
            // + "/" + "/grades" gives "MySite//grades", which becomes "MySite/grades".
            siteAndAppName = siteAndAppName.Replace("//", "/");

            try
            {
                using (ServerManager serverManager = new ServerManager())
                {
                    Configuration config = serverManager.GetApplicationHostConfiguration();
                    // Passing the location path makes ServerManager write the setting into a
                    // location element for that path in applicationHost.config, not into the
                    // application's web.config; in a default IIS setup both authentication
                    // sections are locked against web.config overrides.
                    ConfigurationSection windowsAuthenticationSection = config.GetSection("system.webServer/security/authentication/windowsAuthentication", siteAndAppName);
                    windowsAuthenticationSection["enabled"] = true;

                    ConfigurationSection anonymousAuthenticationSection = config.GetSection("system.webServer/security/authentication/anonymousAuthentication", siteAndAppName);
                    anonymousAuthenticationSection["enabled"] = false;
                    serverManager.CommitChanges();
                }
            }
            catch (Exception ex)
            {
                returnValue = ex.Message;
            }

            return returnValue;
        }

        /// <summary>
        /// Sets up forms sign-in in two places: anonymous access is enabled in
        /// applicationHost.config for the location, and the system.web/authentication mode is set
        /// to Forms in the application's own web.config. Both are saved by a single CommitChanges.
        /// The Windows authentication section is not touched, so it keeps its current setting.
        /// </summary>
        public static string SetIISFormsAuth(string siteName, string websiteName)
        {
            string returnValue = "";

            string siteAndAppName = "";
            if (string.IsNullOrEmpty(websiteName))
            {
                siteAndAppName = siteName;
            }
            else if (string.IsNullOrEmpty(siteName))
            {
                siteAndAppName = websiteName;
            }
            else
            {
                siteAndAppName = siteName + "/" + websiteName;
            }

            siteAndAppName = siteAndAppName.Replace("//", "/");

            try
            {
                using (ServerManager serverManager = new ServerManager())
                {
                    // -- applicationHost.config
                    Configuration applicationHostConfiguration = serverManager.GetApplicationHostConfiguration();
                    ConfigurationSection anonymousAuthenticationSection = applicationHostConfiguration.GetSection("system.webServer/security/authentication/anonymousAuthentication", siteAndAppName);
                    anonymousAuthenticationSection["enabled"] = true;

                    // -------------------
                    // -- web.config
                    Configuration webConfiguration = serverManager.GetWebConfiguration(siteAndAppName);
                    // system.web/authentication is an ASP.NET section, so GetWebConfiguration
                    // writes it to the web.config in the application's physical folder;
                    // UpdateAuthenticationModeInConfig edits the same attribute by plain text.
                    ConfigurationSection formAuthSection = webConfiguration.GetSection("system.web/authentication");
                    formAuthSection["mode"] = "Forms";


                    // One commit saves both configuration files, and nothing is written if either
                    // GetSection above throws.
                    serverManager.CommitChanges();
                }
            }
            catch (Exception ex)
            {
                returnValue = ex.Message;
            }

            return returnValue;
        }

        /// <summary>
        /// Disables Windows authentication and enables anonymous access at the same location path
        /// as SetIISWindowsAuth, leaving sign-in to the application; the application-side settings
        /// are written by UpdateOAuthSettingsInConfig.
        /// </summary>
        public static string SetIISOAuth(string siteName, string websiteName)
        {
            string returnValue = "";

            string siteAndAppName = "";
            if (string.IsNullOrEmpty(websiteName))
            {
                siteAndAppName = siteName;
            }
            else if (string.IsNullOrEmpty(siteName))
            {
                siteAndAppName = websiteName;
            }
            else
            {
                siteAndAppName = siteName + "/" + websiteName;
            }

            siteAndAppName = siteAndAppName.Replace("//", "/");

            try
            {
                using (ServerManager serverManager = new ServerManager())
                {
                    Configuration config = serverManager.GetApplicationHostConfiguration();
                    
                    ConfigurationSection windowsAuthenticationSection = config.GetSection("system.webServer/security/authentication/windowsAuthentication", siteAndAppName);
                    windowsAuthenticationSection["enabled"] = false;
                    
                    ConfigurationSection anonymousAuthenticationSection = config.GetSection("system.webServer/security/authentication/anonymousAuthentication", siteAndAppName);
                    anonymousAuthenticationSection["enabled"] = true;
                    
                    serverManager.CommitChanges();
                }
            }
            catch (Exception ex)
            {
                returnValue = ex.Message;
            }

            return returnValue;
        }

        /// <summary>
        /// Creates physicalPath if needed, adds the application "/" + websiteName to an existing
        /// site, assigns it to the pool by name, and commits. The pool is set by name only;
        /// CreateAppPool creates it. A site that is not found returns "Can't find site=" plus the
        /// name.
        /// </summary>
        public static string CreateWebsite(string appPoolName, string siteName, string websiteName, string physicalPath)
        {
            string returnValue = "";
            try
            {
                if (!Directory.Exists(physicalPath))
                {
                    Directory.CreateDirectory(physicalPath);
                }

                using (ServerManager serverManager = new ServerManager())
                {
                    // The Sites indexer returns null for an unknown name, and that null is handled
                    // below.
                    Site site = serverManager.Sites[siteName];
                    if (site != null)
                    {
                        string tcVirtualPath = "/" + websiteName;
                        // Add returns the new Application, and the pool name is set on it before
                        // the commit, so both are saved together.
                        site.Applications.Add(tcVirtualPath, physicalPath).ApplicationPoolName = appPoolName;
                        serverManager.CommitChanges();

                        returnValue = "";
                    }
                    else
                    {
                        returnValue = "Can't find site=" + siteName;
                    }
                }
            }
            catch (Exception ex)
            {
                returnValue = ex.Message;
            }

            return returnValue;
        }

        /// <summary>
        /// Puts server, database, user and password into the {SERVER}, {DATABASE}, {USER} and
        /// {PASSWORD} placeholders of the template, opens the connection and reads row 1 of
        /// SystemSettingFlag. Returns "" on success, or the exception message for a bad login, an
        /// unknown server or a missing table. Placeholders that are not in the template are left
        /// alone, so a template without {USER} still works.
        /// </summary>
        public static string TestConnection(string connectionTemplate, string server, string database, string user, string pw)
        {
            string returnValue = "";

            string SQL_CONNECTION_STRING = connectionTemplate;
            SQL_CONNECTION_STRING = SQL_CONNECTION_STRING.Replace("{SERVER}", server);
            SQL_CONNECTION_STRING = SQL_CONNECTION_STRING.Replace("{DATABASE}", database);
            SQL_CONNECTION_STRING = SQL_CONNECTION_STRING.Replace("{USER}", user);
            SQL_CONNECTION_STRING = SQL_CONNECTION_STRING.Replace("{PASSWORD}", pw);

            // Reading a table of the application, not just opening the connection, also checks
            // that the database has the expected schema.
            string SQL = "SELECT Value FROM SystemSettingFlag where ID = 1 ";
            try
            {
                using (SqlConnection conn = new SqlConnection(SQL_CONNECTION_STRING))
                {
                    conn.Open();
                    using (SqlCommand cmd = new SqlCommand(SQL, conn))
                    {
                        // CommandTimeout limits only the query, to 10 seconds; the time to open
                        // the connection comes from the connection string.
                        cmd.CommandTimeout = 10;
                        cmd.CommandType = CommandType.Text;
                        SqlDataAdapter da = new SqlDataAdapter(cmd);
                        DataSet ds = new DataSet();
                        // Success needs only Fill to finish; a result with zero rows still returns
                        // "".
                        da.Fill(ds);
                        int count = ds.Tables[0].Rows.Count;
                        returnValue = "";
                    }
                }
            }
            catch (Exception ex)
            {
                returnValue = ex.Message;
            }

            return returnValue;
        }

        /// <summary>
        /// Asks SQL Server for CURRENT_TIMEZONE() after the same placeholder substitution. It
        /// returns "" when the zone name contains "LONDON" in any case, and the name itself
        /// otherwise, so the caller can show it. Exceptions are dropped and TimeZone stays "", so a
        /// failed connection also returns "", the same as a match.
        /// </summary>
        public static string TestDatabaseTimezone(string connectionTemplate, string server, string database, string user, string pw)
        {
            string SQL_CONNECTION_STRING = connectionTemplate;
            SQL_CONNECTION_STRING = SQL_CONNECTION_STRING.Replace("{SERVER}", server);
            SQL_CONNECTION_STRING = SQL_CONNECTION_STRING.Replace("{DATABASE}", database);
            SQL_CONNECTION_STRING = SQL_CONNECTION_STRING.Replace("{USER}", user);
            SQL_CONNECTION_STRING = SQL_CONNECTION_STRING.Replace("{PASSWORD}", pw);

            string SQL = "select CURRENT_TIMEZONE() AS TimeZone";
            string TimeZone = "";
            try
            {
                using (SqlConnection conn = new SqlConnection(SQL_CONNECTION_STRING))
                {
                    conn.Open();
                    using (SqlCommand cmd = new SqlCommand(SQL, conn))
                    {
                        cmd.CommandTimeout = 10;
                        cmd.CommandType = CommandType.Text;
                        SqlDataAdapter da = new SqlDataAdapter(cmd);
                        DataSet ds = new DataSet();
                        da.Fill(ds);
                        // With several rows, the last non-null value would win; the query returns
                        // a single row.
                        foreach (DataRow row in ds.Tables[0].Rows)
                        {
                            if (!Convert.IsDBNull(row["TimeZone"]))
                            {
                                TimeZone = Convert.ToString(row["TimeZone"]);
                            }

                        }
                    }
                }
            }
            catch (Exception ex)
            {
                var temp = ex.Message;
            }
            // Example: a name containing "London" gives ""; a name for any other zone, such as one
            // at UTC+01:00, is returned as it stands.
            if (TimeZone.ToUpper().Contains("LONDON"))
            {
                return "";
            }
            else
            {
                return TimeZone;
            }
        }



        /// <summary>
        /// Empties Global.WebsitePhysicalPath but keeps the folder itself. It deletes every
        /// top-level file except one whose name equals excludeFilename ignoring case, then every
        /// subdirectory with all its contents. A missing folder gives a "does not exist" message.
        /// An exception stops the work partway and returns its message, so some files may already
        /// be gone.
        /// </summary>
        public static string DeleteWebsiteFiles(string excludeFilename)
        {
            string returnString = "";

            DateTime currentDateTime = DateTime.Now;
            string websitePhysicalPath = Global.WebsitePhysicalPath;
            try
            {
                // The guard catches a drive root written as three characters: for "D:\",
                // Substring(1) is ":\". "D:" and "D:\x" pass. An empty path throws inside
                // Substring and comes back as the exception message.
                if (websitePhysicalPath.Length <= 3 && (websitePhysicalPath.Substring(1)) == @":\")
                {
                    returnString = "Cannot Delete root folder";
                }

                if (string.IsNullOrEmpty(returnString))
                {
                    if (Directory.Exists(websitePhysicalPath))
                    {
                        var directory = new DirectoryInfo(websitePhysicalPath);
                        // excludeFilename is matched only against files directly in the folder; a
                        // file of that name inside a subdirectory is removed with the
                        // subdirectory.
                        foreach (FileInfo file in directory.GetFiles())
                        {
                            if (string.IsNullOrEmpty(excludeFilename))
                            {
                                file.Delete();
                            }
                            else
                            {
                                if (excludeFilename.ToUpper() != file.Name.ToUpper())
                                {
                                    file.Delete();
                                }
                            }
                        }
                        // Delete(true) removes each subdirectory recursively, together with all
                        // files in it.
                        foreach (DirectoryInfo subDirectory in directory.GetDirectories())
                        {
                            subDirectory.Delete(true);
                        }

                        returnString = "";
                    }
                    else
                    {
                        returnString = websitePhysicalPath + " does not exist";
                    }
                }
            }
            catch (Exception ex)
            {

                returnString = ex.Message;
            }




            return returnString;
        }

        /// <summary>
        /// Same clean-up as DeleteWebsiteFiles, applied to Global.ImportServicePath: the same root
        /// guard, the same case-insensitive exclusion of one top-level file, and subdirectories
        /// deleted recursively.
        /// </summary>
        public static string DeleteServiceFiles(string excludeFilename)
        {
            string returnString = "";

            DateTime currentDateTime = DateTime.Now;
            string serviceSourcePath = Global.ImportServicePath;
            try
            {
                // Same drive-root test as above: a path of three characters or fewer ending in
                // ":\" is refused.
                if (serviceSourcePath.Length <= 3 && (serviceSourcePath.Substring(1)) == @":\")
                {
                    returnString = "Cannot Delete root folder";
                }

                if (string.IsNullOrEmpty(returnString))
                {
                    if (Directory.Exists(serviceSourcePath))
                    {
                        var directory = new DirectoryInfo(serviceSourcePath);
                        foreach (FileInfo file in directory.GetFiles())
                        {
                            if (string.IsNullOrEmpty(excludeFilename))
                            {
                                file.Delete();
                            }
                            else
                            {
                                if (excludeFilename.ToUpper() != file.Name.ToUpper())
                                {
                                    file.Delete();
                                }
                            }
                        }
                        foreach (DirectoryInfo subDirectory in directory.GetDirectories())
                        {
                            subDirectory.Delete(true);
                        }

                        returnString = "";
                    }
                    else
                    {
                        returnString = serviceSourcePath + " does not exist";
                    }
                }
            }
            catch (Exception ex)
            {

                returnString = ex.Message;
            }


            return returnString;
        }

        /// <summary>
        /// Backs up web.config by copying its text to "_" + timestamp + "_web.config" in the same
        /// folder, then stores that name and full path in Global.WebConfigCopyFile and
        /// Global.WebConfigCopyFull for ReinstateWebConfig and DoesWebConfigCopyExist. It has to
        /// run before new files overwrite web.config. The Global fields are set only when the copy
        /// succeeds.
        /// </summary>
        public static string MakeCopyWebConfig()
        {
            string returnString = "";
            DateTime currentDateTime = DateTime.Now;
            // The fields are not zero-padded: hour 9, minute 7 and second 4 add "974", not
            // "090704", so names vary in length, and two backups in the same second get the same
            // name.
            string suffix = string.Format("{0}{1}{2}{3}{4}{5}", currentDateTime.Year, currentDateTime.Month, currentDateTime.Day, currentDateTime.Hour, currentDateTime.Minute, currentDateTime.Second);

            // web.config -> _20190814_web.config
            var websitePhysicalPath = Global.WebsitePhysicalPath;
            var webConfigPath = websitePhysicalPath + @"\web.config";
            string webConfigCopyFile = "_" + suffix + "_web.config";
            // The backup stays next to web.config; DeleteWebsiteFiles removes it too unless its
            // name is passed as excludeFilename.
            string webConfigCopyPath = websitePhysicalPath + "\\" + webConfigCopyFile;
            try
            {
                if (File.Exists(webConfigPath))
                {
                    string text = File.ReadAllText(webConfigPath);
                    // WriteAllText creates the file, or replaces one with the same name.
                    File.WriteAllText(webConfigCopyPath, text);
                    Global.WebConfigCopyFile = webConfigCopyFile;
                    Global.WebConfigCopyFull = webConfigCopyPath;
                    returnString = "";
                }
                else
                {
                    returnString = webConfigPath + " does not exist";
                }
            }
            catch (Exception ex)
            {
                returnString = ex.Message;
            }
            return returnString;
        }

        /// <summary>
        /// Same backup as MakeCopyWebConfig for the service's .exe.config in
        /// Global.ImportServicePath; the copy ends in ".copy", and its name and full path go to
        /// Global.ServiceConfigCopyFile and Global.ServiceConfigCopyFull for
        /// ReinstateServiceConfig.
        /// </summary>
        public static string MakeCopyServiceConfig()
        {
            string returnString = "";
            DateTime currentDateTime = DateTime.Now;
            string suffix = string.Format("{0}{1}{2}{3}{4}{5}", currentDateTime.Year, currentDateTime.Month, currentDateTime.Day, currentDateTime.Hour, currentDateTime.Minute, currentDateTime.Second);

            // OneGradeImportService.exe.config -> _20190814_OneGradeImportService.exe.config.copy
            var serviceSourcePath = Global.ImportServicePath;
            var serviceConfigPath = serviceSourcePath + @"\OneGradeImportService.exe.config";
            string serviceConfigCopyFile = "_" + suffix + "_OneGradeImportService.exe.config.copy";
            string serviceConfigCopyPath = serviceSourcePath + "\\" + serviceConfigCopyFile;
            try
            {
                if (File.Exists(serviceConfigPath))
                {
                    string text = File.ReadAllText(serviceConfigPath);
                    File.WriteAllText(serviceConfigCopyPath, text);
                    Global.ServiceConfigCopyFile = serviceConfigCopyFile;
                    Global.ServiceConfigCopyFull = serviceConfigCopyPath;
                    returnString = "";
                }
                else
                {
                    returnString = serviceConfigPath + " does not exist";
                }
            }
            catch (Exception ex)
            {
                returnString = ex.Message;
            }
            return returnString;
        }

        /// <summary>
        /// True only when web.config exists in Global.WebsitePhysicalPath; File.Exists returns
        /// false rather than throwing for a path it cannot check.
        /// </summary>
        public static bool DoesWebConfigExist()
        {
            bool returnValue = false;

            try
            {
                string websiteWebConfigFullName = Global.WebsitePhysicalPath + "\\web.config";
                if (File.Exists(websiteWebConfigFullName))
                {
                    returnValue = true;
                }
            }
            catch (Exception ex)
            {
                ex.Message.ToString();
                returnValue = false;
            }

            return returnValue;
        }

        /// <summary>
        /// True only after MakeCopyWebConfig has set Global.WebConfigCopyFull and that file is
        /// still on disk; an unset or empty path gives false.
        /// </summary>
        public static bool DoesWebConfigCopyExist()
        {
            bool returnValue = false;

            try
            {
                string fileName = Global.WebConfigCopyFull;
                if (string.IsNullOrEmpty(fileName))
                {
                    returnValue = false;
                }
                else if (File.Exists(fileName))
                {
                    returnValue = true;
                }
            }
            catch (Exception ex)
            {
                ex.Message.ToString();
                returnValue = false;
            }

            return returnValue;
        }

        /// <summary>
        /// Puts existingAppSettings in place of the first "&lt;appSettings&gt;" …
        /// "&lt;/appSettings&gt;" block of web.config (case-sensitive), keeping everything before
        /// and after exactly as it was. The argument must include both tags, as the block returned
        /// by CopyAppSettingsSection does, or the file loses them.
        /// </summary>
        public static string ReinstateAppSettingsInWebConfig(string existingAppSettings)
        {
            //<appSettings>.....</appSettings>
            string returnString = "";
            var websitePath = Global.WebsitePhysicalPath;
            var webConfigPath = websitePath + @"\web.config";

            try
            {
                if (File.Exists(webConfigPath))
                {
                    string txt = File.ReadAllText(webConfigPath);

                    // Both tags are looked up in exact case; "<AppSettings>" would not be found.
                    int appSettingsPosition = txt.IndexOf("<appSettings>");
                    int appSettingsCloseTagPosition = txt.IndexOf("</appSettings>");
                    string firstBit = txt.Substring(0, appSettingsPosition);
                    // 14 is the length of "</appSettings>", so lastBit starts just after the
                    // closing tag. If either tag is missing, IndexOf gives -1 and Substring
                    // throws; the catch returns "ERROR:" plus the message, and the file is not
                    // written.
                    string lastBit = txt.Substring(appSettingsCloseTagPosition + 14);
                    txt = firstBit + existingAppSettings + lastBit;

                    File.WriteAllText(webConfigPath, txt);
                }
                else
                {
                    returnString = "ERROR: " + webConfigPath + " does not exist";
                }
            }
            catch (Exception ex)
            {
                //Can't throw catchment error: Installer breaks
                returnString = "ERROR: " + ex.Message;
            }

            return returnString;
        }
        /// <summary>
        /// Replace newly installed web.config file with archived version on upgrades
        /// </summary>
        /// <returns></returns>
        public static string ReinstateWebConfig()
        {
            // If the backup at Global.WebConfigCopyFull exists and web.config exists, the new
            // web.config is renamed to new_web.config.renamed and the backup is copied over it. If
            // web.config is missing, nothing is done and "" is returned.
            string returnString = "";
            var websitePath = Global.WebsitePhysicalPath;
            var archivedFilename = Global.WebConfigCopyFull;
            var currentFullName = websitePath + @"\web.config";
            var renamedFile = websitePath + @"\new_web.config.renamed";

            try
            {
                if (File.Exists(archivedFilename))
                {
                    if (File.Exists(currentFullName))
                    {
                        // Renaming first keeps the newly installed file beside the restored one.
                        // File.Move throws when the target name already exists, so with a
                        // new_web.config.renamed left from an earlier run the message is returned
                        // and nothing is replaced.
                        File.Move(currentFullName, renamedFile);
                        File.Copy(archivedFilename, currentFullName, true);
                        returnString = "";
                    }
                }
                else
                {
                    returnString = archivedFilename + " does not exist";
                }
            }
            catch (Exception ex)
            {

                returnString = ex.Message;
            }

            return returnString;
        }

        /// <summary>
        /// Replace newly installed import service config file with archived version on upgrades
        /// </summary>
        /// <returns></returns>
        public static string ReinstateServiceConfig()
        {
            // Same restore as ReinstateWebConfig for the service's .exe.config, using
            // Global.ServiceConfigCopyFull and renaming the new file to new_ plus its name plus
            // ".renamed".
            string returnString = "";
            var serviceSelectedPath = Global.ImportServicePath;
            var archivedFilename = Global.ServiceConfigCopyFull;
            var currentFullName = serviceSelectedPath + @"\OneGradeImportService.exe.config";
            var renamedFile = serviceSelectedPath + @"\new_OneGradeImportService.exe.config.renamed";

            try
            {
                if (File.Exists(archivedFilename))
                {

                    if (File.Exists(currentFullName))
                    {
                        // As above, a ".renamed" file left from an earlier run makes File.Move
                        // throw before the backup is copied.
                        File.Move(currentFullName, renamedFile);
                        File.Copy(archivedFilename, currentFullName, true);
                        returnString = "";
                    }
                }
                else
                {
                    returnString = archivedFilename + " does not exist";
                }
            }
            catch (Exception ex)
            {

                returnString = ex.Message;
            }

            return returnString;
        }

        /// <summary>
        /// Adds the key to the service config's appSettings only when the keyID text appears
        /// nowhere in the file (case-sensitive); an existing value is never changed. An empty file
        /// is not written, and "" is returned.
        /// </summary>
        public static string InsertIfNotExistsConfigItem(string keyToFind, string newValue)
        {
            string returnString = "";

            string filePath = Global.ImportServicePath;
            string fullName = filePath + "\\" + "OneGradeImportService.exe.config";
            try
            {
                if (File.Exists(fullName))
                {
                    string text = File.ReadAllText(fullName);

                    if (!string.IsNullOrEmpty(text))
                    {
                        // The empty branch is the "already present" case; nothing is written then.
                        if (DoesKeyExist(text, keyToFind))
                        {
                        }
                        else
                        {
                            text = InsertKeyValue(text, keyToFind, newValue);

                            File.WriteAllText(fullName, text);
                        }
                    }

                    returnString = "";
                }
                else
                {
                    returnString = "web.config not found";
                }
            }
            catch (Exception ex)
            {
                returnString = ex.Message;
            }

            return returnString;
        }

        /// <summary>
        /// Updates or adds the key in the service config: every value of the key is replaced when
        /// its text is found, otherwise a new add element is placed before the closing appSettings
        /// tag.
        /// </summary>
        public static string UpdateConfigItem(string keyToFind, string newValue)
        {
            string returnString = "";

            string filePath = Global.ImportServicePath;
            string fullName = filePath + "\\" + "OneGradeImportService.exe.config";
            try
            {
                if (File.Exists(fullName))
                {
                    string text = File.ReadAllText(fullName);

                    if (!string.IsNullOrEmpty(text))
                    {
                        if (!DoesKeyExist(text, keyToFind))
                        {
                            text = InsertKeyValue(text, keyToFind, newValue);
                        }
                        else
                        {
                            text = ReplaceKeyValue(text, keyToFind, newValue);
                        }

                        // The file is rewritten even when the value was already the same.
                        File.WriteAllText(fullName, text);
                    }

                    returnString = "";
                }
                else
                {
                    returnString = "web.config not found";
                }
            }
            catch (Exception ex)
            {
                returnString = ex.Message;
            }

            return returnString;
        }

        /// <summary>
        /// Reads a key's value from the service config. A key that is found gives its value; a key
        /// that is absent from a non-empty file gives ""; a missing file or an exception gives text
        /// starting with "ERROR:". Callers tell errors apart by that prefix.
        /// </summary>
        public static string GetServiceConfigItemValue(string keyToFind)
        {
            string returnString = "";
            string filePath = Global.ImportServicePath;
            string fullName = filePath + "\\" + "OneGradeImportService.exe.config";
            try
            {
                if (File.Exists(fullName))
                {
                    string text = File.ReadAllText(fullName);

                    if (!string.IsNullOrEmpty(text))
                    {
                        if (DoesKeyExist(text, keyToFind))
                        {
                            returnString = GetKeyValue(text, keyToFind);
                        }
                    }
                    else
                    {
                        // This text is produced only for an empty file, not for an absent key.
                        returnString = "ERROR: key not found";
                    }
                }
                else
                {
                    returnString = "ERROR: web.config not found";
                }
            }
            catch (Exception ex)
            {
                returnString = "ERROR: " + ex.Message;
            }
            return returnString;
        }

        /// <summary>
        /// Moves the website's connection details into separate keys and encrypts the password.
        /// Server, database, user and password are each read from the separate OGP_CONNECTION_* key
        /// when the connection string holds the matching placeholder, and parsed from the literal
        /// string otherwise. The password gets "ENCRYPTED:" plus cipher text unless it already has
        /// that prefix. OGP_CONNECTION_STRING is then rewritten as a placeholder template, and the
        /// four keys are replaced or inserted. A second run gives the same result: it finds the
        /// placeholders, reads the keys back, and the password already carries the prefix.
        /// </summary>
        public static string EncryptPasswordWebConfig()
        {
            string returnString = "";

            string filePath = Global.WebsitePhysicalPath;
            string fullName = filePath + "\\" + "web.config";
            try
            {
                if (File.Exists(fullName))
                {
                    string text = File.ReadAllText(fullName);

                    if (!string.IsNullOrEmpty(text))
                    {
                        // GetKeyValue returns "" when the key is missing; then every part is
                        // parsed from "" and comes out empty, and the empty password is still
                        // passed to Encrypt.
                        string connectionString = GetKeyValue(text, "OGP_CONNECTION_STRING");
                        string server = "";
                        // Each part is decided on its own, so a mixed string works:
                        // "Server=db1;Database=Grades;User ID=app;Password={PASSWORD};" takes
                        // server "db1" from the string and the password from
                        // OGP_CONNECTION_PASSWORD.
                        if (connectionString.ToUpper().Contains("{SERVER}"))
                        {
                            server = GetKeyValue(text, "OGP_CONNECTION_SERVER");
                        }
                        else
                        {
                            server = GetConnectionStringValue(connectionString, "SERVER");
                        }
                        string database = "";
                        if (connectionString.ToUpper().Contains("{DATABASE}"))
                        {
                            database = GetKeyValue(text, "OGP_CONNECTION_DATABASE");
                        }
                        else
                        {
                            database = GetConnectionStringValue(connectionString, "DATABASE");
                        }
                        string user = "";
                        if (connectionString.ToUpper().Contains("{USER}"))
                        {
                            user = GetKeyValue(text, "OGP_CONNECTION_USER");
                        }
                        else
                        {
                            user = GetConnectionStringValue(connectionString, "USER ID");
                        }
                        string password = "";
                        if (connectionString.ToUpper().Contains("{PASSWORD}"))
                        {
                            password = GetKeyValue(text, "OGP_CONNECTION_PASSWORD");
                        }
                        else
                        {
                            password = GetConnectionStringValue(connectionString, "PASSWORD");
                        }
                        // The prefix test ignores case; the stored form "ENCRYPTED:" + cipher text
                        // is what DecryptPassword recognises.
                        if (!password.ToUpper().StartsWith("ENCRYPTED:"))
                        {
                            password = "ENCRYPTED:" + LegacyEncryptDecrypt.Encrypt(password);
                        }

                        // Trusted_Connection is carried over from the old string, template or
                        // literal; when it is absent, "False" is written.
                        var trustedSetting = GetConnectionStringValue(connectionString, "TRUSTED_CONNECTION");
                        if (string.IsNullOrEmpty(trustedSetting))
                        {
                            trustedSetting = "False";
                        }
                        // Only {trustedSetting} is filled in; the other four placeholders stay
                        // literal, so the stored string has the template form that TestConnection
                        // and UpdateAuthSettingInDatabase fill in.
                        string newConnectionString = "Server={SERVER};Database={DATABASE};User ID={USER};Password={PASSWORD};Trusted_Connection={trustedSetting};";
                        newConnectionString = newConnectionString.Replace("{trustedSetting}", trustedSetting);
                        text = ReplaceKeyValue(text, "OGP_CONNECTION_STRING", newConnectionString);

                        // DoesKeyExist tests case-sensitively for the key text anywhere in the
                        // file, then the value is either replaced everywhere the key occurs or
                        // added before the closing appSettings tag.
                        if (DoesKeyExist(text, "OGP_CONNECTION_SERVER"))
                        {
                            text = ReplaceKeyValue(text, "OGP_CONNECTION_SERVER", server);
                        }
                        else
                        {
                            text = InsertKeyValue(text, "OGP_CONNECTION_SERVER", server);
                        }

                        if (DoesKeyExist(text, "OGP_CONNECTION_DATABASE"))
                        {
                            text = ReplaceKeyValue(text, "OGP_CONNECTION_DATABASE", database);
                        }
                        else
                        {
                            text = InsertKeyValue(text, "OGP_CONNECTION_DATABASE", database);
                        }

                        if (DoesKeyExist(text, "OGP_CONNECTION_USER"))
                        {
                            text = ReplaceKeyValue(text, "OGP_CONNECTION_USER", user);
                        }
                        else
                        {
                            text = InsertKeyValue(text, "OGP_CONNECTION_USER", user);
                        }

                        if (DoesKeyExist(text, "OGP_CONNECTION_PASSWORD"))
                        {
                            text = ReplaceKeyValue(text, "OGP_CONNECTION_PASSWORD", password);
                        }
                        else
                        {
                            text = InsertKeyValue(text, "OGP_CONNECTION_PASSWORD", password);
                        }

                        // The file is written once, at the end, so an exception earlier in the
                        // method leaves it unchanged.
                        File.WriteAllText(fullName, text);
                    }

                    returnString = "";
                }
                else
                {
                    returnString = "web.config not found";
                }
            }
            catch (Exception ex)
            {
                returnString = ex.Message;
            }
            return returnString;
        }
        /// <summary>
        /// Same conversion as EncryptPasswordWebConfig for the service's .exe.config, using the
        /// OGI_CONNECTION_STRING key and the OGI_CONNECTION_SERVER, _DATABASE, _USER and _PASSWORD
        /// keys.
        /// </summary>
        public static string EncryptPasswordServiceConfig()
        {
            string returnString = "";

            string filePath = Global.ImportServicePath;
            string fullName = filePath + @"\OneGradeImportService.exe.config";
            try
            {
                if (File.Exists(fullName))
                {
                    string text = File.ReadAllText(fullName);

                    if (!string.IsNullOrEmpty(text))
                    {
                        // A missing OGI_CONNECTION_STRING key gives "", so all parts come out
                        // empty, as in the website version.
                        string connectionString = GetKeyValue(text, "OGI_CONNECTION_STRING");
                        string server = "";
                        if (connectionString.ToUpper().Contains("{SERVER}"))
                        {
                            server = GetKeyValue(text, "OGI_CONNECTION_SERVER");
                        }
                        else
                        {
                            server = GetConnectionStringValue(connectionString, "SERVER");
                        }
                        string database = "";
                        if (connectionString.ToUpper().Contains("{DATABASE}"))
                        {
                            database = GetKeyValue(text, "OGI_CONNECTION_DATABASE");
                        }
                        else
                        {
                            database = GetConnectionStringValue(connectionString, "DATABASE");
                        }
                        string user = "";
                        if (connectionString.ToUpper().Contains("{USER}"))
                        {
                            user = GetKeyValue(text, "OGI_CONNECTION_USER");
                        }
                        else
                        {
                            user = GetConnectionStringValue(connectionString, "USER ID");
                        }
                        string password = "";
                        if (connectionString.ToUpper().Contains("{PASSWORD}"))
                        {
                            password = GetKeyValue(text, "OGI_CONNECTION_PASSWORD");
                        }
                        else
                        {
                            password = GetConnectionStringValue(connectionString, "PASSWORD");
                        }
                        // The same "ENCRYPTED:" prefix rule as for the website keeps a second run
                        // from encrypting the password again.
                        if (!password.ToUpper().StartsWith("ENCRYPTED:"))
                        {
                            password = "ENCRYPTED:" + LegacyEncryptDecrypt.Encrypt(password);
                        }

                        var trustedSetting = GetConnectionStringValue(connectionString, "TRUSTED_CONNECTION");
                        if (string.IsNullOrEmpty(trustedSetting))
                        {
                            trustedSetting = "False";
                        }
                        string newConnectionString = "Server={SERVER};Database={DATABASE};User ID={USER};Password={PASSWORD};Trusted_Connection={trustedSetting};";
                        newConnectionString = newConnectionString.Replace("{trustedSetting}", trustedSetting);
                        // After this line the service's connection string holds only placeholders
                        // and the Trusted_Connection flag; the values live in the four keys below.
                        text = ReplaceKeyValue(text, "OGI_CONNECTION_STRING", newConnectionString);

                        if (DoesKeyExist(text, "OGI_CONNECTION_SERVER"))
                        {
                            text = ReplaceKeyValue(text, "OGI_CONNECTION_SERVER", server);
                        }
                        else
                        {
                            text = InsertKeyValue(text, "OGI_CONNECTION_SERVER", server);
                        }

                        if (DoesKeyExist(text, "OGI_CONNECTION_DATABASE"))
                        {
                            text = ReplaceKeyValue(text, "OGI_CONNECTION_DATABASE", database);
                        }
                        else
                        {
                            text = InsertKeyValue(text, "OGI_CONNECTION_DATABASE", database);
                        }

                        if (DoesKeyExist(text, "OGI_CONNECTION_USER"))
                        {
                            text = ReplaceKeyValue(text, "OGI_CONNECTION_USER", user);
                        }
                        else
                        {
                            text = InsertKeyValue(text, "OGI_CONNECTION_USER", user);
                        }

                        if (DoesKeyExist(text, "OGI_CONNECTION_PASSWORD"))
                        {
                            text = ReplaceKeyValue(text, "OGI_CONNECTION_PASSWORD", password);
                        }
                        else
                        {
                            text = InsertKeyValue(text, "OGI_CONNECTION_PASSWORD", password);
                        }

                        File.WriteAllText(fullName, text);
                    }

                    returnString = "";
                }
                else
                {
                    returnString = "web.config not found";
                }
            }
            catch (Exception ex)
            {
                returnString = ex.Message;
            }
            return returnString;
        }

        /// <summary>
        /// Opens a folder in Explorer by starting explorer.exe with the path as its argument,
        /// without waiting for it. An empty path does nothing and returns ""; a missing folder
        /// returns "Folder does not exist".
        /// </summary>
        public static string OpenFolder(string folderPath)
        {
            string returnString = "";

            try
            {
                if (!string.IsNullOrEmpty(folderPath))
                {
                    if (Directory.Exists(folderPath))
                    {
                        System.Diagnostics.Process.Start(new ProcessStartInfo()
                        {
                            Arguments = folderPath,
                            FileName = "explorer.exe"
                        });
                    }
                    else
                    {
                        returnString = "Folder does not exist";
                    }
                }
            }
            catch (Exception ex)
            {
                returnString = ex.Message;
            }

            return returnString;
        }


        /// <summary>
        /// Returns the whole appSettings block of the website's web.config, tags included, for a
        /// later ReinstateAppSettingsInWebConfig. It returns "" when there is no block, and text
        /// starting with "ERROR:" on failure; callers must check that prefix before passing the
        /// result on, or the message would be spliced into the file.
        /// </summary>
        public static string CopyAppSettingsSection(string webConfigCopyFile)
        {
            string returnString = "";
            var filePath = Global.WebsitePhysicalPath;
            var selectedFilename = filePath + @"\web.config";
            try
            {
                if (File.Exists(selectedFilename))
                {
                    string txt = File.ReadAllText(selectedFilename);
                    // DoesKeyExist is a plain case-sensitive text search, used here to find the
                    // opening tag; a tag at the very start of the file counts as absent.
                    if (DoesKeyExist(txt, "<appSettings>"))
                    {
                        returnString = GetAppSettingsSectionValue(txt);
                    }
                }
                else
                {
                    returnString = "ERROR: " + selectedFilename + " does not exist";
                }
            }
            catch (Exception ex)
            {
                returnString = "ERROR: " + ex.Message;
            }
            return returnString;
        }

        /// <summary>
        /// Reads one setting's value from the website's web.config; an absent key gives "", and a
        /// missing file or an exception gives text starting with "ERROR:".
        /// </summary>
        public static string GetWebsiteConfigItemValue(string settingName)
        {
            string returnString = "";
            var filePath = Global.WebsitePhysicalPath;
            var selectedFilename = filePath + @"\web.config";
            try
            {
                if (File.Exists(selectedFilename))
                {
                    string txt = File.ReadAllText(selectedFilename);
                    if (DoesKeyExist(txt, settingName))
                    {
                        returnString = GetKeyValue(txt, settingName);
                    }
                }
                else
                {
                    returnString = "ERROR: " + selectedFilename + " does not exist";
                }
            }
            catch (Exception ex)
            {
                returnString = "ERROR: " + ex.Message;
            }
            return returnString;
        }

        /// <summary>
        /// Sets the value of every OGP_AUTH_MODE occurrence in web.config. When the key is absent
        /// the file is written back unchanged and "" is still returned. UpdateAuthSettingInDatabase
        /// stores the mode on the database side.
        /// </summary>
        public static string UpdateAuthModeSettingInConfig(string authMode)
        {
            string returnString = "";

            var filePath = Global.WebsitePhysicalPath;
            var selectedFilename = filePath + @"\web.config";
            try
            {
                if (File.Exists(selectedFilename))
                {
                    string txt = File.ReadAllText(selectedFilename);
                    // The replacement text goes in verbatim between the value's quotes.
                    txt = ReplaceKeyValue(txt, "OGP_AUTH_MODE", authMode);
                    File.WriteAllText(selectedFilename, txt);
                    returnString = "";

                }
                else
                {
                    returnString = selectedFilename + " does not exist";
                }
            }
            catch (Exception ex)
            {

                returnString = ex.Message;
            }

            return returnString;
        }

        /// <summary>
        /// Writes the authentication choice as a flag: row 1 of SystemSettingFlag becomes 1 for
        /// Windows and 0 otherwise. It is the same row that TestConnection reads.
        /// </summary>
        public static string UpdateAuthSettingInDatabase_Deprecated(bool isWinAuth, string connectionTemplate, string server, string database, string user, string pw)
        {
            var returnString = "";

            string SQL_CONNECTION_STRING = connectionTemplate;
            SQL_CONNECTION_STRING = SQL_CONNECTION_STRING.Replace("{SERVER}", server);
            SQL_CONNECTION_STRING = SQL_CONNECTION_STRING.Replace("{DATABASE}", database);
            SQL_CONNECTION_STRING = SQL_CONNECTION_STRING.Replace("{USER}", user);
            SQL_CONNECTION_STRING = SQL_CONNECTION_STRING.Replace("{PASSWORD}", pw);

            string SQL = "";
            if (isWinAuth)
            {
                SQL = "UPDATE SystemSettingFlag set Value = 1 where ID = 1 ";
            }
            else
            {
                SQL = "UPDATE SystemSettingFlag set Value = 0 where ID = 1  ";
            }
            try
            {
                using (SqlConnection conn = new SqlConnection(SQL_CONNECTION_STRING))
                {
                    conn.Open();
                    using (SqlCommand cmd = new SqlCommand(SQL, conn))
                    {
                        cmd.CommandTimeout = 30;
                        cmd.CommandType = CommandType.Text;
                        // ExecuteScalar is used for an UPDATE, so its result is not read; only the
                        // side effect matters, and a missing row produces no error.
                        cmd.ExecuteScalar();
                        returnString = "";
                    }
                }
            }
            catch (Exception ex)
            {
                returnString = ex.Message;
            }

            return returnString;
        }

        /// <summary>
        /// Stores the authentication mode as text in the SystemSettingValue row named for the
        /// authentication type. authMode must not be null, because ToUpper runs before any check;
        /// it is trimmed and upper-cased, so " forms " becomes "FORMS".
        /// </summary>
        public static string UpdateAuthSettingInDatabase(string authMode, string server, string database, string user, string pw)
        {
            string returnString = "";

            // Support for new Auth Method
            authMode = authMode.ToUpper().Trim();

            // The template comes from this installer's own appSettings key OGP_CONNECTION_STRING,
            // not from the deployed web.config, and the key must exist, since Replace is called on
            // its value before the try.
            string SQL_CONNECTION_STRING = ConfigurationManager.AppSettings["OGP_CONNECTION_STRING"];
            SQL_CONNECTION_STRING = SQL_CONNECTION_STRING.Replace("{SERVER}", server);
            SQL_CONNECTION_STRING = SQL_CONNECTION_STRING.Replace("{DATABASE}", database);
            SQL_CONNECTION_STRING = SQL_CONNECTION_STRING.Replace("{USER}", user);
            SQL_CONNECTION_STRING = SQL_CONNECTION_STRING.Replace("{PASSWORD}", pw);

            string SQL = "";
            
            // Because the mode is joined into the SQL text, only one of these four fixed words can
            // reach the statement; any other value leaves SQL empty, and "" is returned without
            // contacting the database.
            if (!string.IsNullOrEmpty(authMode) && (new string[] { "WINDOWS", "DEMO", "FORMS", "OAUTH" }).Contains(authMode.ToUpper()))
            {
                SQL = "UPDATE SystemSettingValue set SystemSettingValue = '" + authMode + "' WHERE SystemSettingName = 'OneGradePlusAuthenticationType' ";
            }
            
            if (!string.IsNullOrEmpty(SQL))
            {
                try
                {
                    using (SqlConnection conn = new SqlConnection(SQL_CONNECTION_STRING))
                    {
                        conn.Open();
                        using (SqlCommand cmd = new SqlCommand(SQL, conn))
                        {
                            cmd.CommandTimeout = 30;
                            cmd.CommandType = CommandType.Text;
                            // The affected-row count is not read, so if the setting row is missing
                            // nothing is updated and "" is still returned.
                            cmd.ExecuteNonQuery();
                            returnString = "";
                        }
                    }
                }
                catch (Exception ex)
                {
                    returnString = ex.Message;
                }
            }

            return returnString;
        }

        /// <summary>
        /// certificatePassword is encrypted only when encryptPassword is set,
        /// it is non-empty, and it does not already start with "ENCRYPTED:" (ignoring case). The
        /// keys are only rewritten, so any key missing from web.config stays missing.
        /// </summary>
        public static string UpdateOAuthSettingsInConfig(string tenantId, string appId, string certificateType, string certificateData, string certificatePassword, string certificateLocation, string secretCode, bool encryptPassword)
        {
            // -- web.config
            string returnString = "";
            var filePath = Global.WebsitePhysicalPath;
            var selectedFilename = filePath + @"\web.config";
            try
            {
                if (File.Exists(selectedFilename))
                {
                    string txt = File.ReadAllText(selectedFilename);

                    // passwordToSave starts as the caller's value and stays unchanged unless the
                    // rule in the summary applies.
                    string passwordToSave = certificatePassword;
                    if (!string.IsNullOrEmpty(passwordToSave))
                    {
                        if (encryptPassword && !passwordToSave.StartsWith("ENCRYPTED:", StringComparison.OrdinalIgnoreCase))
                        {
                            passwordToSave = "ENCRYPTED:" + LegacyEncryptDecrypt.Encrypt(certificatePassword);
                        }
                    }



                    // Each ReplaceKeyValue call matches the key name ignoring case and rewrites
                    // every value that follows an occurrence of it.
                    txt = ReplaceKeyValue(txt, "OGP_OAUTH_TENANTID", tenantId);

                    txt = ReplaceKeyValue(txt, "OGP_OAUTH_APPID", appId);
                    txt = ReplaceKeyValue(txt, "OGP_OAUTH_CERTIFICATETYPE", certificateType);
                    txt = ReplaceKeyValue(txt, "OGP_OAUTH_CERTIFICATEDATA", certificateData);
                    txt = ReplaceKeyValue(txt, "OGP_OAUTH_CERTIFICATEPASSWORD", passwordToSave);
                    txt = ReplaceKeyValue(txt, "OGP_OAUTH_CERTIFICATELOCATION", certificateLocation);
                    txt = ReplaceKeyValue(txt, "OGP_OAUTH_SECRETCODE", secretCode);

                    // Sets the OWIN appSetting that lets the application's startup class be found
                    // automatically when the site starts.
                    txt = ReplaceKeyValue(txt, "owin:AutomaticAppStartup", "true");


                    File.WriteAllText(selectedFilename, txt);
                    returnString = "";
                }
                else
                {
                    returnString = selectedFilename + " does not exist";
                }
            }
            catch (Exception ex)
            {
                returnString = ex.Message;
            }

            return returnString;
        }

        /// <summary>
        /// Rewrites the mode attribute of every authentication mode="..." in the website's
        /// web.config, e.g. mode="Windows" becomes mode="Forms"; it is the text-editing counterpart
        /// of the ServerManager change in SetIISFormsAuth.
        /// </summary>
        public static string UpdateAuthenticationModeInConfig(string mode)
        {
            string returnString = "";
            var filePath = Global.WebsitePhysicalPath;
            var selectedFilename = filePath + @"\web.config";
            try
            {
                if (File.Exists(selectedFilename))
                {
                    string txt = File.ReadAllText(selectedFilename);
                    // Missing elements leave the text unchanged, and the file is still written
                    // back.
                    txt = ReplaceAuthenticationMode(txt, mode);
                    File.WriteAllText(selectedFilename, txt);
                    returnString = "";

                }
                else
                {
                    returnString = selectedFilename + " does not exist";
                }
            }
            catch (Exception ex)
            {
                returnString = ex.Message;
            }

            return returnString;
        }

        /// <summary>
        /// Replaces the four separate OGP_CONNECTION_* values in web.config with the given values;
        /// the keys must already exist, since nothing is inserted. pw is written as given, and
        /// EncryptPasswordWebConfig encrypts it later because it has no "ENCRYPTED:" prefix.
        /// </summary>
        public static string UpdateConnectionFieldsWebsite(string server, string databaseName, string user, string pw)
        {
            string returnString = "";


            var websitePath = Global.WebsitePhysicalPath + "\\web.config";
            try
            {
                if (File.Exists(websitePath))
                {
                    string txt = File.ReadAllText(websitePath);
                    txt = ReplaceKeyValue(txt, "OGP_CONNECTION_SERVER", server);
                    txt = ReplaceKeyValue(txt, "OGP_CONNECTION_DATABASE", databaseName);
                    txt = ReplaceKeyValue(txt, "OGP_CONNECTION_USER", user);
                    txt = ReplaceKeyValue(txt, "OGP_CONNECTION_PASSWORD", pw);

                    File.WriteAllText(websitePath, txt);
                    returnString = "";
                }
                else
                {
                    returnString = websitePath + " does not exist";
                }
            }
            catch (Exception ex)
            {
                returnString = ex.Message;
            }

            return returnString;
        }
        /// <summary>
        /// Writes a literal connection string into OGI_CONNECTION_STRING, together with the trace
        /// location and connection timeout keys of the service config. EncryptPasswordServiceConfig
        /// can later parse this literal string and move its parts into separate keys.
        /// </summary>
        public static string UpdateConnectionFieldsService(string server, string databaseName, string user, string pw, string logfilesLocation, string databaseDefaultTimeout)
        {
            string returnString = "";


            var importServicePath = Global.ImportServicePath + "\\OneGradeImportService.exe.config";
            try
            {
                if (File.Exists(importServicePath))
                {
                    string txt = File.ReadAllText(importServicePath);

                    // The search covers the whole file text, not just the connection string, and
                    // matches only with no spaces around '='.
                    bool isTrustedConnection = txt.ToUpper().Contains("TRUSTED_CONNECTION=TRUE");
                    string newstring = "";
                    if (isTrustedConnection)
                    {
                        newstring = "Server=" + server + ";Database=" + databaseName + ";User ID=" + user + ";Password=" + pw + ";Trusted_Connection=True;";
                    }
                    else
                    {
                        newstring = "Server=" + server + ";Database=" + databaseName + ";User ID=" + user + ";Password=" + pw + ";Trusted_Connection=False;";
                    }

                    // Each of the three keys is rewritten only where it already exists.
                    txt = ReplaceKeyValue(txt, "OGI_CONNECTION_STRING", newstring);
                    txt = ReplaceKeyValue(txt, "OGI_TRACE_LOCATION", logfilesLocation);
                    txt = ReplaceKeyValue(txt, "OGI_CONNECTION_TIMEOUT_SECONDS", databaseDefaultTimeout);

                    File.WriteAllText(importServicePath, txt);
                    returnString = "";
                }
                else
                {
                    returnString = importServicePath + " does not exist";
                }
            }
            catch (Exception ex)
            {
                returnString = ex.Message;
            }

            return returnString;
        }

        /// <summary>
        /// Builds the folder holding the website files to deploy: the working directory plus the
        /// website subfolder. Under a debugger, the debug build output part of the path is swapped
        /// for the published-artefacts folder. The result is lower-cased, which does not matter for
        /// Windows paths.
        /// </summary>
        public static string GetSourceFilesPathWebsite()
        {
            string returnString = "";
            string webSite_source;

            string majorMinorVersion = GetMajorMinorVersion();

            webSite_source = System.IO.Directory.GetCurrentDirectory() + "\\OneGradePlus-Website";

            //note that published website artifacts are in EvreMex folder.
            if (Debugger.IsAttached)
            {
                var DEBUG_KEY_TO_FIND = "\\EVREMEX\\BIN\\DEBUG";
                var RELEASE_KEY_TO_FIND = "\\_PublishedArtefacts\\EvreMex";

                // String.Replace is case-sensitive, so the path is upper-cased first to let the
                // upper-case debug key match; the mixed-case replacement is lowered again on
                // return. If the debug part is not found, only the case of the path changes.
                returnString = webSite_source.ToUpper().Replace(DEBUG_KEY_TO_FIND, RELEASE_KEY_TO_FIND);
            }
            else
            {
                returnString = webSite_source;
            }

            return returnString.ToLower();
        }

        /// <summary>
        /// Same path logic as GetSourceFilesPathWebsite, for the import service's source subfolder.
        /// </summary>
        public static string GetSourceFilesPathImportService()
        {
            string returnString = "";
            string importService_source;

            string majorMinorVersion = GetMajorMinorVersion();

            importService_source = System.IO.Directory.GetCurrentDirectory() + "\\OneGradePlus-ImportService";

            //note that published service artifacts are in EvreMex folder.
            if (Debugger.IsAttached)
            {
                var DEBUG_KEY_TO_FIND = "\\EVREMEX\\BIN\\DEBUG";
                var RELEASE_KEY_TO_FIND = "\\_PublishedArtefacts\\EvreMex";
                returnString = importService_source.ToUpper().Replace(DEBUG_KEY_TO_FIND, RELEASE_KEY_TO_FIND);
            }
            else
            {
                returnString = importService_source;
            }

            return returnString.ToLower();
        }

        /// <summary>
        /// Copies the website source files to the website physical path
        /// </summary>
        /// <returns></returns>
        public static string CopyWebsiteFiles()
        {
            // Copies the whole source tree from GetSourceFilesPathWebsite into
            // Global.WebsitePhysicalPath, overwriting files with the same name and keeping other
            // files already in the target. A missing source gives a message; an empty destination
            // returns "" without copying.
            string returnString = "";

            try
            {
                string majorVersion = GetMajorMinorVersion();
                string sourcePath = Environment.CurrentDirectory;

                //Set the source of files for copy
                string sourceDir = GetSourceFilesPathWebsite();

                //Set the copy TO destination
                string destinationDir = Global.WebsitePhysicalPath;
                


                //Check copy From folder exists
                if (!Directory.Exists(sourceDir))
                {
                    // Setting a message here keeps the copy below from running, since it runs only
                    // while returnString is empty.
                    returnString = "Source Folder does not exist (" + sourceDir + ")";
                }
                if (string.IsNullOrEmpty(returnString))
                {
                    if (!string.IsNullOrEmpty(destinationDir))
                    {
                        CopyFolder(sourceDir, destinationDir);
                        returnString = "";
                    }
                }
            }
            catch (Exception ex)
            {
                returnString = ex.Message;
            }

            return returnString;
        }
        public static string ReadImportServiceSuffix()
        {
            string returnString = "";

            return returnString;
        }
        /// <summary>
        /// Writes "SERVICESUFFIX=" plus the suffix to ImportServiceSuffix.txt in targetDir,
        /// replacing any earlier file. Unlike most methods here, a failure returns ex.ToString(),
        /// which includes the stack trace.
        /// </summary>
        public static string WriteImportServiceSuffixToFile(string targetDir, string importServiceSuffix)
        {
            string returnString = "";

            try
            {
                if (!Directory.Exists(targetDir))
                {
                    returnString = "TargetDir (" + targetDir + ") does not exist";
                }
                else
                {
                    // Path.Combine adds the separator only when targetDir does not already end
                    // with one.
                    string filePathAndName = Path.Combine(targetDir, "ImportServiceSuffix.txt");
                    if (File.Exists(filePathAndName))
                    {
                        File.Delete(filePathAndName);
                    }
                    string fileText = "SERVICESUFFIX=" + importServiceSuffix;
                    File.WriteAllText(filePathAndName, fileText);
                    returnString = "";
                }

            }
            catch (Exception ex)
            {
                returnString = ex.ToString();
            }

            return returnString;
        }
        /// <summary>
        /// Copies a tree recursively: it creates the target (nothing happens if it exists), copies
        /// each file with overwrite, then recurses into each subfolder under the same name.
        /// Example: source\bin\x.dll goes to target\bin\x.dll. An exception stops that level and
        /// returns the full exception text.
        /// </summary>
        public static string CopyFolder(string sourceDir, string targetDir)
        {
            string returnString = "";

            try
            {
                // CreateDirectory does nothing for an existing folder and builds any missing
                // parents, so the first copy into a new location works.
                Directory.CreateDirectory(targetDir);

                // Copy each file into the new directory.
                foreach (string filename in Directory.GetFiles(sourceDir))
                {
                    File.Copy(filename, Path.Combine(targetDir, Path.GetFileName(filename)), true);
                }

                // Copy each subdirectory using recursion.
                foreach (string sd in Directory.GetDirectories(sourceDir))
                {
                    // Path.GetFileName on a directory path gives its last segment, the subfolder's
                    // name.
                    CopyFolder(sd, Path.Combine(targetDir, Path.GetFileName(sd)));
                }
            }
            catch (Exception ex)
            {
                returnString = ex.ToString();
            }

            return returnString;
        }

        /// <summary>
        /// Inserts `&lt;add key="keyID" value="newValue"/&gt;` plus CRLF just before the first
        /// closing appSettings tag, whose case is ignored. Nothing changes when the keyID text
        /// already occurs anywhere (case-sensitive) or no closing tag is found after index 0.
        /// newValue goes in verbatim.
        /// </summary>
        private static string InsertKeyValue(string text, string keyID, string newValue)
        {
            var returnText = text;
            if (text.LastIndexOf(keyID) < 0)
            {
                // Upper-casing only the copy used for the search leaves the original text intact,
                // and the index is the same in both strings.
                int position = text.ToUpper().IndexOf("</APPSETTINGS>", 0);
                if (position > 0)
                {
                    string part1 = text.Substring(0, position);
                    string part2 = text.Substring(position);
                    string ending = "<add key=\"" + keyID + "\" value=\"" + newValue + "\"/>\r\n";
                    returnText = part1 + ending + part2;
                }
            }

            return returnText;
        }

        /// <summary>
        /// For each occurrence of keyID, ignoring case, replaces the text between the first pair of
        /// quotes after the next "value=". Example: `&lt;add key="OGP_AUTH_MODE"
        /// value="WINDOWS"/&gt;` with "FORMS" becomes value="FORMS". If the key is absent, the text
        /// is returned unchanged.
        /// </summary>
        private static string ReplaceKeyValue(string text, string keyID, string newValue)
        {
            //find key
            //find = >"
            //find the end double-quote
            //replace text

            int count = Regex.Matches(text.ToUpper(), keyID.ToUpper()).Count;
            // The loop runs once per match that Regex.Matches counted in the upper-cased text,
            // with keyID used as the pattern.
            int searchStart = 0;
            for (int i = 0; i < count; i++)
            {
                // Each pass resumes one character after the previous key; the replacement always
                // lies after the key, so earlier positions stay valid.
                int position = text.ToUpper().IndexOf(keyID.ToUpper(), searchStart);
                if (position > 0)
                {
                    // The "value=" search is case-sensitive and starts at the key, so it picks the
                    // value attribute following that key.
                    int findEqualsPosition = text.IndexOf("value=", position);
                    if (findEqualsPosition > 0)
                    {
                        int positionFirstQuote = text.IndexOf("\"", findEqualsPosition);
                        if (positionFirstQuote > 0)
                        {
                            int positionSecondQuote = text.IndexOf("\"", positionFirstQuote + 1);
                            if (positionSecondQuote > 0)
                            {
                                string firstBit = text.Substring(0, positionFirstQuote + 1);
                                string lastBit = text.Substring(positionSecondQuote);
                                text = firstBit + newValue + lastBit;
                            }
                        }
                    }
                    searchStart = position + 1;
                }
            }

            return text;
        }

        /// <summary>
        /// Returns the text between the first two quotes after the first "value=" that follows the
        /// last case-sensitive occurrence of keyID. A missing key or value="" gives "". Because the
        /// last occurrence is used, with duplicate entries the later one is read.
        /// </summary>
        private static string GetKeyValue(string text, string keyID)
        {
            string returnValue = "";

            //find key
            //find = >"
            //find the end double-quote
            //read text

            int position = text.LastIndexOf(keyID);
            // Only a position above 0 counts as found, so a key at the very start of the text is
            // treated as absent.
            if (position > 0)
            {
                int findEqualsPosition = text.IndexOf("value=", position);
                if (findEqualsPosition > 0)
                {
                    int positionFirstQuote = text.IndexOf("\"", findEqualsPosition);
                    if (positionFirstQuote > 0)
                    {
                        int positionSecondQuote = text.IndexOf("\"", positionFirstQuote + 1);
                        if (positionSecondQuote > 0)
                        {
                            if (positionSecondQuote == (positionFirstQuote + 1))
                            {
                                returnValue = "";
                            }
                            else
                            {
                                returnValue = text.Substring(positionFirstQuote + 1, positionSecondQuote - positionFirstQuote - 1);
                            }

                        }
                    }
                }
            }

            return returnValue;
        }

        /// <summary>
        /// A case-sensitive substring test over the whole text, so it also matches inside longer
        /// names: "OGP_CONNECTION" is found in "OGP_CONNECTION_STRING". A match at index 0 counts
        /// as absent.
        /// </summary>
        private static bool DoesKeyExist(string text, string keyID)
        {
            bool returnValue = false;

            int position = text.LastIndexOf(keyID);
            if (position > 0) { returnValue = true; }

            return returnValue;
        }
        /// <summary>
        /// Returns from "&lt;appSettings&gt;" through the end of "&lt;/appSettings&gt;", both in
        /// exact case. Example: tags at 100 and 400 give Substring(100, 314), characters 100 to
        /// 413, which ends at the last '&gt;' of the 14-character closing tag. If either tag is
        /// missing, the result is "".
        /// </summary>
        private static string GetAppSettingsSectionValue(string text)
        {
            string returnValue = "";

            int position = text.IndexOf("<appSettings>");
            int closeTagPosition = text.IndexOf("</appSettings>");
            if (position > 0 && closeTagPosition > 0)
            {
                returnValue = text.Substring(position, closeTagPosition - position + 14);
            }

            return returnValue;
        }

        /// <summary>
        /// Works like ReplaceKeyValue, but anchored on "AUTHENTICATION MODE=" with exactly one
        /// space, matched ignoring case; the first quoted string after each occurrence is replaced.
        /// </summary>
        private static string ReplaceAuthenticationMode(string text, string newValue)
        {
            string keyID = "AUTHENTICATION MODE=";
            //find key
            //find the end double-quote
            //replace text

            int count = Regex.Matches(text.ToUpper(), keyID.ToUpper()).Count;
            int searchStart = 0;
            for (int i = 0; i < count; i++)
            {
                int position = text.ToUpper().IndexOf(keyID.ToUpper(), searchStart);
                if (position > 0)
                {
                    // The anchor ends at '=', so the next quote opens the attribute's value.
                    int positionFirstQuote = text.IndexOf("\"", position);
                    if (positionFirstQuote > 0)
                    {
                        int positionSecondQuote = text.IndexOf("\"", positionFirstQuote + 1);
                        if (positionSecondQuote > 0)
                        {
                            string firstBit = text.Substring(0, positionFirstQuote + 1);
                            string lastBit = text.Substring(positionSecondQuote);
                            text = firstBit + newValue + lastBit;
                        }
                    }
                    searchStart = position + 1;
                }
            }

            return text;
        }

        /// <summary>
        /// Splits the connection string on ';' and matches the prefixes ignoring case. Only the
        /// five listed keys are recognised, the last matching pair wins, and an unknown keyID gives
        /// "". Example: "Server=db1;Database=Grades;User ID=app;Password=p;" with "USER ID" gives
        /// "app".
        /// </summary>
        private static string GetConnectionStringValue(string connectionString, string keyID)
        {
            string returnString = "";

            string[] pairs = connectionString.Split(';');
            foreach (var pair in pairs)
            {
                // Each Substring skips the prefix length with its '=': 7 for "SERVER=", 9 for
                // "DATABASE=" and "PASSWORD=", 8 for "USER ID=", 19 for "TRUSTED_CONNECTION=".
                if (keyID.ToUpper() == "SERVER" && pair.ToUpper().StartsWith("SERVER=")) { returnString = pair.Substring(7); }
                if (keyID.ToUpper() == "DATABASE" && pair.ToUpper().StartsWith("DATABASE=")) { returnString = pair.Substring(9); }
                if (keyID.ToUpper() == "USER ID" && pair.ToUpper().StartsWith("USER ID=")) { returnString = pair.Substring(8); }
                if (keyID.ToUpper() == "PASSWORD" && pair.ToUpper().StartsWith("PASSWORD=")) { returnString = pair.Substring(9); }
                if (keyID.ToUpper() == "TRUSTED_CONNECTION" && pair.ToUpper().StartsWith("TRUSTED_CONNECTION=")) { returnString = pair.Substring(19); }
            }

            return returnString;
        }
        /// <summary>
        /// Accepts legacy-encrypted and non-encrypted
        /// </summary>
        /// <param name="encryptedPassword"></param>
        /// <returns></returns>
        public static string DecryptPassword(string encryptedPassword)
        {
            // The whole string, prefix included, is passed to LegacyEncryptDecrypt.Decrypt, and
            // any other string is returned unchanged. It undoes the "ENCRYPTED:" prefixing done by
            // the two EncryptPassword methods and UpdateOAuthSettingsInConfig. A null argument
            // throws, since ToUpper is called on it.
            string returnString = "";

            // The test ignores case and does not require the colon, so any string starting with
            // "encrypted" is passed to Decrypt.
            if (encryptedPassword.ToUpper().StartsWith("ENCRYPTED"))
            {
                //legacy encrypted
                returnString = LegacyEncryptDecrypt.Decrypt(encryptedPassword);
            }
            else
            {
                //not encrypted
                returnString = encryptedPassword;
            }

            return returnString;
        }

    }
}
