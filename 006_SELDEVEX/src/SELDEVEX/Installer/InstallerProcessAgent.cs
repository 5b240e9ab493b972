/*
 * Installs or upgrades a Windows service from files shipped beside the installer, and reports each
 * step through a shared BackgroundWorker. Install copies files into
 * ProcessAgentFilePath\ProductCode, writes connection settings into the copied
 * ProcessAgent.exe.config, registers the service with InstallUtil and then restarts it. Upgrade
 * stops the service, replaces the files while keeping the existing config, and starts the service
 * again. The caller must set BackgroundWorkerInstall and ProcessAgentFilePath before calling
 * either method, because every step reports through the worker and builds its paths from that
 * folder.
 */
using System.Collections.Generic;
using System.ComponentModel;
using System.Configuration;
using System.Diagnostics;
using System.ServiceProcess;
using System.Threading;

namespace SELDEVEX.Installer
{
    public class InstallerProcessAgent
    {
        public string ProcessAgentFilePath { get; set; }
        public string ServerName { get; set; }
        public bool SQLUseWindowsAuthentication { get; set; }
        public string SQLServerUserName { get; set; }
        public string SQLServerPassword { get; set; }
        public string CollegeLiveUserPassword { get; set; }
        public string ServiceName = "College Live Process Agent";
        /// <summary>
        /// Read once when the object is built; it names both the install subfolder and the database
        /// written to the config.
        /// </summary>
        private string ProductCode = System.Configuration.ConfigurationManager.AppSettings["Product Code"];
        public BackgroundWorker BackgroundWorkerInstall { get; set; }
        /// <summary>
        /// Matches the four progress reports Install makes, one per step.
        /// </summary>
        public static int InstallStepsCount
        {
            get { return 4; }
        }
        public static int UpgradeStepsCount
        {
            get { return 4; }
        }

        public void Install()
        {
            CopyFiles();
            ModifyConfigSetting();
            RunProcessAgentInstaller();
            RestartService();
        }
        public void Upgrade()
        {
            StopService();
            UpdateFiles();
            StartService();
        }

        public void CopyFiles()
        {
            // The value 1 is passed as the percent argument and the message as user state; the
            // worker must have WorkerReportsProgress enabled or this call throws.
            this.BackgroundWorkerInstall.ReportProgress(1, "Process Agent - Copying Files");
            string sourcePath = FileHelper.ApplicationPath("ProcessAgent");
            // For example, a folder C:\Apps with product code P gives C:\Apps\P, the same path the
            // other steps build.
            string destinationPath = this.ProcessAgentFilePath + "\\" + this.ProductCode;
            FileHelper.CopyAllFilesAndFolders(sourcePath, destinationPath);
        }

        private void ModifyConfigSetting()
        {
            this.BackgroundWorkerInstall.ReportProgress(1, "Process Agent - Modify Config Settings");
            Dictionary<string, string> AppSettings = new Dictionary<string, string>();
            AppSettings.Add("Server", this.ServerName);
            AppSettings.Add("Database", this.ProductCode);
            // The user name and the WindowsAuthentication value are fixed strings; only server,
            // database and password come from this object.
            AppSettings.Add("UserName", "CollegeLiveUser");
            AppSettings.Add("Password", this.CollegeLiveUserPassword);
            AppSettings.Add("WindowsAuthentication", "false");
            string filePath = this.ProcessAgentFilePath + "\\" + this.ProductCode + "\\ProcessAgent.exe.config";

            Installer.ModifyConfigSetting(AppSettings, this.ProductCode, filePath);
        }

        public void RunProcessAgentInstaller()
        {
            this.BackgroundWorkerInstall.ReportProgress(1, "Process Agent - Install");
            // The {0} placeholder sits inside quotes, so a folder path with spaces reaches
            // InstallUtil as one argument.
            string Command = @"c:\windows\Microsoft.NET\Framework\v4.0.30319\Installutil.exe ""{0}\ProcessAgent.exe""";
            Command = string.Format(Command, this.ProcessAgentFilePath + "\\" + this.ProductCode);
            ExecuteCommand(Command);
        }

        public void RestartService()
        {
            this.BackgroundWorkerInstall.ReportProgress(1, "Process Agent - Restart Service");
            ServiceController service = new ServiceController(this.ServiceName);

            // After Stop() the status is awaited until Stopped, so the second check sees the
            // refreshed status and Start() is reached.
            if (service.Status == ServiceControllerStatus.Running)
            {
                service.Stop();
                service.WaitForStatus(ServiceControllerStatus.Stopped);
            }
            if (service.Status == ServiceControllerStatus.Stopped)
            {
                service.Start();
            }
        }

        public void StopService()
        {
            this.BackgroundWorkerInstall.ReportProgress(1, "Process Agent - Stop Service");
            ServiceController service = new ServiceController(this.ServiceName);

            if (service.Status == ServiceControllerStatus.Running)
            {
                // Only asks the service to stop and returns without waiting for the Stopped
                // status.
                service.Stop();
            }
        }

        public void StartService()
        {
            this.BackgroundWorkerInstall.ReportProgress(1, "Process Agent - Start Service");
            ServiceController service = new ServiceController(this.ServiceName);

            // A service that is still stopping, or in any state other than Stopped, is left as it
            // is.
            if (service.Status == ServiceControllerStatus.Stopped)
            {
                service.Start();
            }
        }

        public void UpdateFiles()
        {
            // Waits one minute before touching files, giving the service that StopService asked to
            // stop time to release them.
            System.Threading.Thread.Sleep(60 * 1000);

            this.BackgroundWorkerInstall.ReportProgress(1, "Process Agent - Upgrade Files");
            string sourcePath = FileHelper.ApplicationPath("ProcessAgent");
            string destinationPath = this.ProcessAgentFilePath + "\\" + this.ProductCode;
            // The existing config is excluded from deletion and the shipped config from copying,
            // so settings written at install survive an upgrade.
            FileHelper.DeleteAllFilesFromFolder(destinationPath, new string[] { destinationPath + "\\ProcessAgent.exe.config" });
            FileHelper.CopyAllFilesAndFolders(sourcePath, destinationPath, new string[] { sourcePath + "\\ProcessAgent.exe.config" });
        }

        public void RunProcessAgentUninstaller()
        {
            this.BackgroundWorkerInstall.ReportProgress(1, "Process Agent - Uninstall Service");
            // The /u switch makes InstallUtil remove the service registration for the same exe
            // path used at install.
            string Command = @"c:\windows\Microsoft.NET\Framework\v4.0.30319\Installutil.exe /u ""{0}\ProcessAgent.exe""";
            Command = string.Format(Command, this.ProcessAgentFilePath + "\\" + this.ProductCode);
            ExecuteCommand(Command);
        }

        public void ExecuteCommand(string Command)
        {
            // The /C switch closes cmd.exe once the command finishes.
            var psi = new ProcessStartInfo("cmd.exe", "/C " + Command) { CreateNoWindow = true, UseShellExecute = true };
            var process = Process.Start(psi);

            // Waits for cmd to exit, so InstallUtil has finished before the next step begins.
            process.WaitForExit();
            process.CloseMainWindow();
        }

    }
}
