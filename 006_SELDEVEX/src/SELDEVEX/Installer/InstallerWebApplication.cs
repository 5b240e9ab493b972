using System.Collections.Generic;
using System.ComponentModel;
using System.IO;
using System.Linq;
using Microsoft.Web.Administration;

namespace SELDEVEX.Installer
{
    /// <summary>
    /// Installs or upgrades the web application once per environment. The files packaged in the
    /// installer's Website folder go to WebAppFilePath\&lt;environment&gt;, which becomes the IIS
    /// application /&lt;environment&gt; of WebsiteName in an application pool of the same name, and
    /// its Web.config points at the environment's database.
    /// </summary>
    public class InstallerWebApplication
    {
        public List<string> InstallEnvironments { get; set; }
        public string WebAppFilePath { get; set; }
        public string WebsiteName { get; set; }
        public bool UseWindowsAuthentication { get; set; }
        public string ServerName { get; set; }
        public bool SQLUseWindowsAuthentication { get; set; }
        public string SQLServerUserName { get; set; }
        public string SQLServerPassword { get; set; }
        public BackgroundWorker BackgroundWorkerInstall { get; set; }

        /// <summary>
        /// Must equal the number of progress reports in Install and Upgrade for one environment.
        /// </summary>
        public static int InstallStepsCount
        {
            get { return 4; }
        }
        public static int UpgradeStepsCount
        {
            get { return 1; }
        }

        /// <summary>
        /// The names of the IIS websites, as the data source of the website combo box.
        /// </summary>
        public static List<string> WebsiteComboList()
        {
            using (ServerManager serverManager = new ServerManager())
            {
                return serverManager.Sites.Select(site => site.Name).ToList();
            }
        }

        public void Install()
        {
            foreach (string environment in InstallEnvironments)
            {
                CopyFiles(environment);
                ModifyConfigSetting(environment);
                CreateApplication(environment);
                SetAuthentication(environment);
            }
        }

        public void Upgrade()
        {
            foreach (string environment in InstallEnvironments)
            {
                UpdateFiles(environment);
            }
        }

        private string EnvironmentPath(string environment)
        {
            return Path.Combine(this.WebAppFilePath, environment);
        }

        public void CopyFiles(string environment)
        {
            this.BackgroundWorkerInstall.ReportProgress(1, "Website - Copying Files (" + environment + ")");
            FileHelper.CopyAllFilesAndFolders(FileHelper.ApplicationPath("Website"), EnvironmentPath(environment));
        }

        private void ModifyConfigSetting(string environment)
        {
            this.BackgroundWorkerInstall.ReportProgress(1, "Website - Modify Config Settings (" + environment + ")");
            Dictionary<string, string> AppSettings = new Dictionary<string, string>();
            AppSettings.Add("Server", this.ServerName);
            // Each environment has a database of its own name.
            AppSettings.Add("Database", environment);
            AppSettings.Add("UserName", this.SQLServerUserName);
            AppSettings.Add("Password", this.SQLServerPassword);
            AppSettings.Add("UseWindowsAuthentication", this.SQLUseWindowsAuthentication.ToString().ToLower());

            Installer.ModifyConfigSetting(AppSettings, environment, Path.Combine(EnvironmentPath(environment), "Web.config"));
        }

        public void CreateApplication(string environment)
        {
            this.BackgroundWorkerInstall.ReportProgress(1, "Website - Create Application (" + environment + ")");
            using (ServerManager serverManager = new ServerManager())
            {
                // A pool of this name left in IIS (by an earlier install) is reused.
                ApplicationPool pool = serverManager.ApplicationPools.FirstOrDefault(p => p.Name.ToUpper() == environment.ToUpper()) ?? serverManager.ApplicationPools.Add(environment);
                pool.ManagedRuntimeVersion = "v4.0";
                pool.ManagedPipelineMode = ManagedPipelineMode.Integrated;

                serverManager.Sites[this.WebsiteName].Applications.Add("/" + environment, EnvironmentPath(environment)).ApplicationPoolName = environment;
                serverManager.CommitChanges();
            }
        }

        /// <summary>
        /// With Windows authentication the application accepts Windows sign-in only (IIS and
        /// Web.config); otherwise it keeps the Forms sign-in its Web.config ships with.
        /// </summary>
        public void SetAuthentication(string environment)
        {
            this.BackgroundWorkerInstall.ReportProgress(1, "Website - Set Authentication (" + environment + ")");
            if (!this.UseWindowsAuthentication)
            {
                return;
            }

            string location = this.WebsiteName + "/" + environment;
            using (ServerManager serverManager = new ServerManager())
            {
                Configuration config = serverManager.GetApplicationHostConfiguration();
                config.GetSection("system.webServer/security/authentication/windowsAuthentication", location)["enabled"] = true;
                config.GetSection("system.webServer/security/authentication/anonymousAuthentication", location)["enabled"] = false;
                serverManager.GetWebConfiguration(location).GetSection("system.web/authentication")["mode"] = "Windows";
                serverManager.CommitChanges();
            }
        }

        /// <summary>
        /// The Web.config written at install time is kept on delete and the packaged one is
        /// skipped on copy, so the connection settings survive an upgrade.
        /// </summary>
        public void UpdateFiles(string environment)
        {
            this.BackgroundWorkerInstall.ReportProgress(1, "Website - Upgrade Files (" + environment + ")");
            string sourcePath = FileHelper.ApplicationPath("Website");
            string destinationPath = EnvironmentPath(environment);
            FileHelper.DeleteAllFilesFromFolder(destinationPath, new string[] { Path.Combine(destinationPath, "Web.config") });
            FileHelper.CopyAllFilesAndFolders(sourcePath, destinationPath, new string[] { Path.Combine(sourcePath, "Web.config") });
        }
    }
}
