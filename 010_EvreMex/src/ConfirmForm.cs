/*
 * Shows a summary of the choices the earlier wizard forms stored in Global, and then carries out
 * the install or upgrade they describe. The constructor branches on Global.OptionSelected (1 new
 * website, 2 website upgrade, 3 new import service, 4 import service upgrade) to fill the labels.
 * For an upgrade it also checks the target, and if a check fails it disables Finish. Previous and
 * Finish each hide this form and open the next one, and this form closes only when that one does.
 * Finish runs a chain of InstallActions calls in which an empty message means success and the
 * first non-empty message skips the remaining steps; the outcome is handed to FinishedForm through
 * Global.FinishSuccess and FinishMessage1/2.
 */
using Microsoft.Win32;
using System;
using System.Configuration;
using System.Drawing;
using System.Windows.Forms;


namespace EvreMex
{
    public partial class ConfirmForm : Form
    {

        /// <summary>
        /// Reads Global as it stands when the form is built, so the earlier forms must already have
        /// stored OptionSelected and the site, database, authentication and service fields before
        /// this form is created.
        /// </summary>
        public ConfirmForm()
        {
            InitializeComponent();

            // The 10-point font restores the normal heading; the 16-point font is applied only
            // when a check below has failed.
            Font HeadingFont = new Font("Microsoft Sans Serif", 10);
            Font WarningFont = new Font("Microsoft Sans Serif", 16);

            // Only the website-upgrade checks below ever set this to false.
            bool FinishEnabled = true;

            // The heading is reset here because a failed check later replaces both its text and
            // its style.
            lblHeading.Text = "Please check the details below, then click 'Finish' to complete the Install:";
            lblHeading.Font = HeadingFont;
            lblHeading.ForeColor = Color.Black;

            lblInfo6.Text = "";
            lblInfo7.Text = "";
            lblInfo8.Text = "";
            lblInfo9.Text = "";
            lblInfo10.Text = "";

            // New Website
            if (Global.OptionSelected == 1) 
            {
                // A new website lists the site, app pool and physical path, then the
                // authentication mode and database details; lblInfo10 stays empty.
                lblInfo1.Text = "Install New Website:";
                lblInfo2.Text = "Site Name: " + Global.SiteName;
                lblInfo3.Text = "Website Name: " + Global.WebsiteName;
                lblInfo4.Text = "Website AppPool Name: " + Global.WebsiteAppPoolName;
                lblInfo5.Text = "Website Physical Path: " + Global.WebsitePhysicalPath;
                
                // The flags are tested in the order Windows, Forms, OAuth, and the first one that
                // is true wins; if none is set, the bare "Authentication: " text remains.
                lblInfo6.Text = "Authentication: ";
                if (Global.WindowsAuth)
                {
                    lblInfo6.Text = "Authentication: Windows";
                }
                else if (Global.FormsAuth)
                {
                    lblInfo6.Text = "Authentication: Forms";
                }
                else if (Global.OAuth)
                {
                    lblInfo6.Text = "Authentication: OAuth";
                }

                // Only server, database name and user are shown; the password held in
                // Global.DatabasePassword is not displayed.
                lblInfo7.Text = "Database Server: " + Global.DatabaseServer;
                lblInfo8.Text = "Database Name: " + Global.DatabaseDatabase;
                lblInfo9.Text = "Database User: " + Global.DatabaseUser;

                // The open-folder button is shown only for a website upgrade, where it sits next
                // to the backup note.
                btnOpenFolder.Hide();
            }

            // Upgrade Website
            if (Global.OptionSelected == 2) 
            {
                InstallActions.GetSourceFilesPathWebsite();

                lblInfo1.Text = "Upgrade Existing Website:";
                lblInfo2.Text = "Site Name: " + Global.SiteName;
                lblInfo3.Text = "Website Name: " + Global.WebsiteName;
                lblInfo4.Text = "Website AppPool Name: " + Global.WebsiteAppPoolName;
                lblInfo5.Text = "Website Physical Path: " + Global.WebsitePhysicalPath;
                
                lblInfo6.Text = "Authentication: ";
                if (Global.WindowsAuth)
                {
                    lblInfo6.Text = "Authentication: Windows";
                }
                else if (Global.FormsAuth)
                {
                    lblInfo6.Text = "Authentication: Forms";
                }
                else if (Global.OAuth)
                {
                    lblInfo6.Text = "Authentication: OAuth";
                }

                lblInfo7.Text = "Notes: ";
                lblInfo8.Text = "  - It is recommended you make a backup of the existing Website Folder";
                lblInfo9.Text = "  - The current 'Web.config' will be preserved";
                // The button opens Global.WebsitePhysicalPath, so the user can reach the folder
                // the backup note refers to.
                btnOpenFolder.Show();


                // check website exists
                if (!InstallActions.DoesWebsiteExist(Global.SiteName, Global.WebsiteName))
                {
                    lblHeading.Text = "Website does not exist";
                    FinishEnabled = false;
                }

                // check Web.config exists
                else if (!InstallActions.DoesWebConfigExist())
                {
                    lblHeading.Text = "Web.config does not exist";
                    FinishEnabled = false;
                }
            }

            // Install New Import Service
            if (Global.OptionSelected == 3)
            {
                // Only the title line is set for this option.
                lblInfo1.Text = "Install New Import Service:";

                btnOpenFolder.Hide();
            }


            // Upgrade Import Service
            if (Global.OptionSelected == 4)
            {
                lblInfo1.Text = "Upgrade Existing Import Service:";
                lblInfo2.Text = "Service Name: " + Global.ImportServiceNameWithSuffix();
                lblInfo3.Text = "";
                lblInfo4.Text = "";
                lblInfo5.Text = "";
                lblInfo6.Text = "";
                lblInfo7.Text = "";
                lblInfo8.Text = "";

                btnOpenFolder.Hide();
            }

            // Only the website-upgrade checks can reach this branch; with Finish disabled, the
            // user can only go back with Previous.
            if (FinishEnabled == false)
            {
                btnConfirmFinish.Enabled = false;
                lblHeading.Font = WarningFont;
                lblHeading.ForeColor = Color.Red;
            }
        }


        // Closed Routines ------------------------------------------------------------------------


        private void btnConfirmPrev_Click(object sender, EventArgs e)
        {
            // Website Install or Upgrade
            if (Global.OptionSelected == 1)
            {
                // The database form is opened again with the values already stored in Global, so
                // earlier entries are kept when the user steps back.
                this.Hide();

                DatabaseForm dlg = new DatabaseForm("NEW_WEBSITE", Global.DatabaseServer, Global.DatabaseDatabase,
                                                Global.DatabaseUser, Global.DatabasePassword, Global.DatabaseDefaultTimeout);

                // This form stays hidden until the next form closes and then closes itself, so
                // closing any later form closes the whole chain of forms.
                dlg.Closed += (s, args) => this.Close();
                dlg.Show();
            }

            if (Global.OptionSelected == 2)
            {
                // For an upgrade, Previous returns to the upgrade form.
                this.Hide();

                UpgradeWebsiteForm dlg = new UpgradeWebsiteForm(true);

                dlg.Closed += (s, args) => this.Close();
                dlg.Show();
            }


            // Import Service Upgrade
            if (Global.OptionSelected == 4)
            {
                // For an import-service upgrade, Previous returns to the service upgrade form.
                this.Hide();

                UpgradeImportService dlg = new UpgradeImportService(true);

                dlg.Closed += (s, args) => this.Close();
                dlg.Show();
            }
        }


        /// <summary>
        /// Runs the chosen action and always ends by opening FinishedForm, whether the action
        /// succeeded or failed. Every step runs only while Msg is empty, so the first failure skips
        /// all later steps and its text becomes the finish page's error.
        /// </summary>
        private void btnConfirmFinish_Click(object sender, EventArgs e)
        {
            // Msg holds the text of the first failing step. IISMsg is kept apart so that an IIS
            // failure changes only the finish wording.
            string Msg = "";
            string IISMsg = "";

            string appWebConfig = System.Configuration.ConfigurationManager.AppSettings["OGP_CONNECTION_STRING"];

            // The version is read once and written to the ProductVersion registry key after a
            // successful website install or upgrade.
            string Version = InstallActions.GetApplicationVersion();


            // determine requested auth mode
            string AuthMode = "";
            // AuthMode is the upper-case token derived from the same flag order as the summary:
            // Windows, then Forms, then OAuth. It stays empty if no flag is set. It is written to
            // the config and the database, and the upgrade compares it with
            // Global.CurrentAuthMode.
            if (Global.WindowsAuth)
            {
                AuthMode = "WINDOWS";
            }
            else if (Global.FormsAuth)
            {
                AuthMode = "FORMS";
            }
            else if (Global.OAuth)
            {
                AuthMode = "OAUTH";
            }
            


            //-----------------
            // New Website

            if (Global.OptionSelected == 1)
            {
                // The entered names and path are validated first; if this returns a message,
                // nothing in IIS or on disk is touched.
                Msg = InstallActions.CheckNewWebSiteValues(Global.WebsiteAppPoolName, Global.SiteName, Global.WebsiteName, Global.WebsitePhysicalPath);

                if (string.IsNullOrEmpty(Msg))
                {
                    // The wait cursor covers the IIS, file and config steps and is reset after
                    // them, whichever step ends the chain.
                    Cursor.Current = Cursors.WaitCursor;

                    // The app pool and the website are created only when Global records that they
                    // do not already exist; existing ones are reused as they are.
                    if (Global.DoesAppPoolExist == false)
                    {
                        Msg = InstallActions.CreateAppPool(Global.WebsiteAppPoolName, Global.SiteName, Global.WebsiteName, Global.WebsitePhysicalPath);
                    }

                    if (string.IsNullOrEmpty(Msg))
                    {
                        if (Global.DoesWebsiteExist == false)
                        {
                            Msg = InstallActions.CreateWebsite(Global.WebsiteAppPoolName, Global.SiteName, Global.WebsiteName, Global.WebsitePhysicalPath);
                        }

                        if (string.IsNullOrEmpty(Msg))
                        {
                            // Files are copied only once the pool and the site are in place, and
                            // every config and database step below runs only after the copy
                            // succeeds.
                            Msg = InstallActions.CopyWebsiteFiles();
                            if (string.IsNullOrEmpty(Msg))
                            {
                                // Authentication
                                if (Global.WindowsAuth)
                                {
                                    Msg = InstallActions.UpdateAuthenticationModeInConfig("Windows");
                                    // IISMsg holds the result of the IIS change and never stops the
                                    // install. It only decides whether the finish page confirms
                                    // the mode or asks the user to set it by hand. Msg holds the
                                    // result of the config change and does stop the install.
                                    IISMsg = InstallActions.SetIISWindowsAuth(Global.SiteName, Global.WebsiteName);
                                }
                                else if (Global.FormsAuth)
                                {
                                    Msg = InstallActions.UpdateAuthenticationModeInConfig("Forms");
                                    IISMsg = InstallActions.SetIISFormsAuth(Global.SiteName, Global.WebsiteName);
                                }
                                else if (Global.OAuth)
                                {
                                    // For OAuth, the config's authentication mode is written as
                                    // "None", while IIS is set through SetIISOAuth.
                                    Msg = InstallActions.UpdateAuthenticationModeInConfig("None");
                                    IISMsg = InstallActions.SetIISOAuth(Global.SiteName, Global.WebsiteName);
                                }


                                if (string.IsNullOrEmpty(Msg))
                                {
                                    // The connection fields are written from the values entered on
                                    // the database form.
                                    Msg = InstallActions.UpdateConnectionFieldsWebsite(Global.DatabaseServer, Global.DatabaseDatabase,
                                        Global.DatabaseUser, Global.DatabasePassword);
                                }

                                if (string.IsNullOrEmpty(Msg))
                                {
                                    Msg = InstallActions.UpdateAuthModeSettingInConfig(AuthMode);
                                }

                                // The OAuth tenant, app, certificate and secret values are written
                                // only when OAuth was chosen.
                                if (string.IsNullOrEmpty(Msg) && Global.OAuth == true)
                                {
                                    Msg = InstallActions.UpdateOAuthSettingsInConfig(Global.OAuthTenantId, Global.OAuthAppId, Global.OAuthCertificateType,
                                        Global.OAuthCertificateData, Global.OAuthCertificatePassword, Global.OAuthCertificateLocation, Global.OAuthSecretCode, Global.OAuthEncrypt);
                                }

                                if (string.IsNullOrEmpty(Msg))
                                {
                                    // Stores the chosen mode in the database, using the same
                                    // connection details that were just written to the config.
                                    InstallActions.UpdateAuthSettingInDatabase(AuthMode, Global.DatabaseServer,
                                        Global.DatabaseDatabase, Global.DatabaseUser, Global.DatabasePassword);
                                }


                                if (string.IsNullOrEmpty(Msg))
                                {
                                    // Encryption comes after the connection update in the chain.
                                    Msg = InstallActions.EncryptPasswordWebConfig();
                                }

                                if (string.IsNullOrEmpty(Msg))
                                {
                                    // Site, name, path and version are written to the registry
                                    // only when every earlier step left Msg empty.
                                    InstallActions.UpdateRegistryKey("WebsiteSite", Global.SiteName);
                                    InstallActions.UpdateRegistryKey("WebsiteName", Global.WebsiteName);
                                    InstallActions.UpdateRegistryKey("WebsitePath", Global.WebsitePhysicalPath);
                                    InstallActions.UpdateRegistryKey("ProductVersion", Version);
                                }
                            }
                        }
                    }
                    Cursor.Current = Cursors.Default;
                }


                // Msg decides success or failure. On success, IISMsg decides whether the finish page
                // confirms the IIS authentication or gives instructions for setting it by hand.
                if (string.IsNullOrEmpty(Msg))
                {
                    // Both messages are cleared first, so values left in Global from an earlier
                    // run cannot show on the finish page.
                    Global.FinishSuccess = true;
                    Global.FinishMessage1 = "";
                    Global.FinishMessage2 = "";

                    if (string.IsNullOrEmpty(IISMsg))
                    {
                        if (Global.WindowsAuth)
                        {
                            Global.FinishMessage1 = "The Website has been set to 'Windows Authentication' (in IIS)";
                        }
                        else if (Global.FormsAuth)
                        {
                            Global.FinishMessage1 = "The Website has been set to 'Anonymous' and 'Forms' Authentication (in IIS)";
                        }
                        else if (Global.OAuth)
                        {
                            Global.FinishMessage1 = "The Website has been set to 'OAuth' Authentication (Anonymous in IIS)";
                        }
                    }
                    else
                    {
                        // For example, if Windows was chosen and SetIISWindowsAuth returned a
                        // message, the install still counts as a success, but the page shows this
                        // note followed by the Windows-only instruction.
                        Global.FinishMessage1 = "Note: The Authentication (in IIS) could not be changed.";

                        if (Global.WindowsAuth)
                        {
                            Global.FinishMessage2 = "Please ensure the Website has only 'Windows Authentication' enabled (in IIS)";
                        }
                        else if (Global.FormsAuth)
                        {
                            Global.FinishMessage2 = "Please ensure the Website has 'Anonymous' and 'Forms' Authentication enabled (in IIS)";
                        }
                        else if (Global.OAuth)
                        {
                            Global.FinishMessage2 = "Please ensure the Website has only 'Anonymous' Authentication enabled (in IIS)";
                        }
                    }
                }
                else
                {
                    // On failure, the text of the failing step becomes the first finish message.
                    Global.FinishSuccess = false;
                    Global.FinishMessage1 = Msg;
                }

                // The same hide-then-chain pattern as Previous: this form closes when FinishedForm
                // closes.
                this.Hide();

                FinishedForm dlg = new FinishedForm();

                dlg.Closed += (s, args) => this.Close();
                dlg.Show();
            }


            //-----------------
            // Upgrade Website

            if (Global.OptionSelected == 2)
            {
                // Records whether the authentication was switched, so the success page mentions
                // IIS only when something there was changed.
                bool AuthChanged = false;


                // confirm website exists
                if (Global.DoesWebsiteExist)
                {

                    // The wait cursor covers the backup, delete, copy and config steps, and is
                    // reset after them.
                    Cursor.Current = Cursors.WaitCursor;

                    // A copy of the current Web.config is made before anything is deleted. If that
                    // copy cannot be confirmed, the upgrade stops with "Web.config could not be
                    // copied" and no files are removed.
                    Msg = InstallActions.MakeCopyWebConfig();
                    if (string.IsNullOrEmpty(Msg))
                    {
                        // confirm Web.config copy exists
                        if (InstallActions.DoesWebConfigCopyExist())
                        {
                            // The copy's path is read from Global.WebConfigCopyFile and is used
                            // both for saving the old settings and for the delete step.
                            string WebConfigCopy = Global.WebConfigCopyFile;

                            // The result is either the old appSettings section, an empty string,
                            // or text starting with "ERROR"; only the last one ends the upgrade.
                            string OldAppSettingsSection = InstallActions.CopyAppSettingsSection(WebConfigCopy);
                            if (OldAppSettingsSection.StartsWith("ERROR"))
                            {
                                Msg = OldAppSettingsSection;
                            }

                            if (string.IsNullOrEmpty(Msg))
                            {
                                // The copy's path is passed in with the delete request.
                                Msg = InstallActions.DeleteWebsiteFiles(WebConfigCopy);
                                if (string.IsNullOrEmpty(Msg))
                                {
                                    Msg = InstallActions.CopyWebsiteFiles();
                                    if (string.IsNullOrEmpty(Msg))
                                    {
                                        // The old settings are restored only if the newly copied
                                        // files include a Web.config; otherwise neither restore
                                        // runs and Msg stays as it was.
                                        if (InstallActions.DoesWebConfigExist())
                                        {
                                            // With an empty section, the whole saved Web.config is
                                            // put back; with a section in hand, only that
                                            // appSettings section is placed into the new
                                            // Web.config.
                                            if (string.IsNullOrEmpty(OldAppSettingsSection))
                                            {
                                                Msg = InstallActions.ReinstateWebConfig();  // return old version
                                            }
                                            else
                                            {
                                                Msg = InstallActions.ReinstateAppSettingsInWebConfig(OldAppSettingsSection);  // keep old app settings section
                                            }
                                        }

                                        if (string.IsNullOrEmpty(Msg))
                                        {
                                            if (string.IsNullOrEmpty(Msg))
                                            {
                                                // The mode setting is written after the old settings
                                                // are restored, which is its position in the chain.
                                                Msg = InstallActions.UpdateAuthModeSettingInConfig(AuthMode);
                                            }

                                            if (string.IsNullOrEmpty(Msg) && Global.OAuth == true)
                                            {
                                                Msg = InstallActions.UpdateOAuthSettingsInConfig(Global.OAuthTenantId, Global.OAuthAppId, Global.OAuthCertificateType,
                                                    Global.OAuthCertificateData, Global.OAuthCertificatePassword, Global.OAuthCertificateLocation, Global.OAuthSecretCode,
                                                    Global.OAuthEncrypt);
                                            }

                                            if (string.IsNullOrEmpty(Msg))
                                            {
                                                InstallActions.UpdateAuthSettingInDatabase(AuthMode, Global.DatabaseServer,
                                                    Global.DatabaseDatabase, Global.DatabaseUser, Global.DatabasePassword);
                                            }


                                            // Authentication
                                            if (Global.CurrentAuthMode != AuthMode)
                                            {
                                                // The config and IIS authentication are changed only
                                                // when the stored mode differs. For example, with
                                                // CurrentAuthMode "FORMS" and Windows chosen,
                                                // AuthMode is "WINDOWS", so the config gets
                                                // "Windows", IIS is set to Windows authentication
                                                // and AuthChanged becomes true. With equal modes,
                                                // IIS is untouched and IISMsg stays empty.
                                                AuthChanged = true;
                                                if (Global.WindowsAuth)
                                                {
                                                    Msg = InstallActions.UpdateAuthenticationModeInConfig("Windows");
                                                    IISMsg = InstallActions.SetIISWindowsAuth(Global.SiteName, Global.WebsiteName);
                                                }
                                                else if (Global.FormsAuth)
                                                {
                                                    Msg = InstallActions.UpdateAuthenticationModeInConfig("Forms");
                                                    IISMsg = InstallActions.SetIISFormsAuth(Global.SiteName, Global.WebsiteName);
                                                }
                                                else if (Global.OAuth)
                                                {
                                                    Msg = InstallActions.UpdateAuthenticationModeInConfig("None");
                                                    IISMsg = InstallActions.SetIISOAuth(Global.SiteName, Global.WebsiteName);
                                                }
                                            }
                                        }

                                        if (string.IsNullOrEmpty(Msg))
                                        {
                                            // The connection fields are rewritten from Global
                                            // after the restore.
                                            Msg = InstallActions.UpdateConnectionFieldsWebsite(Global.DatabaseServer, Global.DatabaseDatabase,
                                            Global.DatabaseUser, Global.DatabasePassword);
                                        }

                                        if (string.IsNullOrEmpty(Msg))
                                        {
                                            Msg = InstallActions.EncryptPasswordWebConfig();
                                        }

                                        if (string.IsNullOrEmpty(Msg))
                                        {
                                            // The app pool named in Global is updated last, before
                                            // the version is recorded.
                                            Msg = InstallActions.UpdateAppPool(Global.WebsiteAppPoolName);
                                        }

                                        if (string.IsNullOrEmpty(Msg))
                                        {
                                            // An upgrade updates only the version key in the
                                            // registry; the site, name and path keys are left as
                                            // they are.
                                            InstallActions.UpdateRegistryKey("ProductVersion", Version);
                                        }
                                    }
                                }
                            }
                        }
                        else
                        {
                            // The copy step reported no error, but the copy was not found, so the
                            // upgrade stops before any files are deleted.
                            Msg = "Web.config could not be copied";
                        }
                    }

                    Cursor.Current = Cursors.Default;
                }
                else
                {
                    // Global.DoesWebsiteExist is false here, so nothing on disk or in IIS is
                    // touched.
                    Msg = "Website does not exist";
                }


                if (string.IsNullOrEmpty(Msg))
                {
                    Global.FinishSuccess = true;
                    Global.FinishMessage1 = "";
                    Global.FinishMessage2 = "";

                    if (string.IsNullOrEmpty(IISMsg))
                    {
                        // With the mode unchanged, both finish messages stay empty and the page
                        // shows only success.
                        if (AuthChanged == true)
                        {
                            if (Global.WindowsAuth)
                            {
                                Global.FinishMessage1 = "The Website has been set to 'Windows Authentication' (in IIS)";
                            }
                            else if (Global.FormsAuth)
                            {
                                Global.FinishMessage1 = "The Website has been set to 'Anonymous' and 'Forms' Authentication (in IIS)";
                            }
                            else if (Global.OAuth)
                            {
                                Global.FinishMessage1 = "The Website has been set to 'OAuth' Authentication (Anonymous in IIS)";
                            }
                        }
                    }
                    else
                    {
                        // The IIS note appears only when an authentication change was attempted
                        // and IIS reported a message.
                        Global.FinishMessage1 = "Note: The Authentication (in IIS) could not be changed.";

                        if (Global.WindowsAuth)
                        {
                            Global.FinishMessage2 = "Please ensure the Website has only 'Windows Authentication' enabled (in IIS)";
                        }
                        else if (Global.FormsAuth)
                        {
                            Global.FinishMessage2 = "Please ensure the Website has 'Anonymous' and 'Forms' Authentication enabled (in IIS)";
                        }
                        else if (Global.OAuth)
                        {
                            Global.FinishMessage2 = "For OAuth - please ensure the Website has only 'Anonymous' Authentication enabled (in IIS)";
                        }
                    }
                }
                else
                {
                    Global.FinishSuccess = false;
                    Global.FinishMessage1 = Msg;
                }

                this.Hide();

                FinishedForm dlg = new FinishedForm();

                dlg.Closed += (s, args) => this.Close();
                dlg.Show();
            }


            //-----------------
            // Upgrade Import Service

            if (Global.OptionSelected == 4)
            {
                // The service is stopped only if it is both installed and running. Any exception
                // from these calls becomes Msg and skips every step below.
                try
                {
                    if (ImportServiceActions.IsServiceInstalled() && ImportServiceActions.IsServiceRunning())
                    {
                        ImportServiceActions.StopService();
                    }
                }
                catch (Exception ex3)
                {
                    Msg = ex3.Message;
                }

                // With the service stopped, its files are replaced as for a website upgrade: the
                // config is kept aside, put back, its password encrypted, and the service started.
                if (string.IsNullOrEmpty(Msg))
                {
                    Msg = InstallActions.MakeCopyServiceConfig();
                }
                if (string.IsNullOrEmpty(Msg))
                {
                    // The path of the saved config copy is passed along with the delete request.
                    Msg = InstallActions.DeleteServiceFiles(Global.ServiceConfigCopyFile);
                }
                if (string.IsNullOrEmpty(Msg))
                {
                    // The new service files are copied from the installer's source folder into
                    // Global.ImportServicePath.
                    Msg = InstallActions.CopyFolder(InstallActions.GetSourceFilesPathImportService(), Global.ImportServicePath);
                }
                if (string.IsNullOrEmpty(Msg))
                {
                    Msg = InstallActions.ReinstateServiceConfig();
                }
                if (string.IsNullOrEmpty(Msg))
                {
                    Msg = InstallActions.EncryptPasswordServiceConfig();
                }
                if (string.IsNullOrEmpty(Msg))
                {
                    // The suffix chosen earlier is written into the service folder after the
                    // config is restored and encrypted.
                    Msg = InstallActions.WriteImportServiceSuffixToFile(Global.ImportServicePath, Global.ImportServiceSuffix);
                }
                if (string.IsNullOrEmpty(Msg))
                {
                    // The service is started last, so it starts only when every file and config
                    // step has succeeded.
                    Msg = ImportServiceActions.StartService();
                }


                // Unlike the website branches, this one clears FinishMessage2 in both outcomes and
                // never shows an IIS note.
                if (string.IsNullOrEmpty(Msg))
                {
                    Global.FinishSuccess = true;
                    Global.FinishMessage1 = "";
                    Global.FinishMessage2 = "";
                }
                else
                {
                    Global.FinishSuccess = false;
                    Global.FinishMessage1 = Msg;
                    Global.FinishMessage2 = "";
                }
    
                this.Hide();

                FinishedForm dlg = new FinishedForm();

                dlg.Closed += (s, args) => this.Close();
                dlg.Show();
            }
        }

        /// <summary>
        /// Opens the website's physical path; a non-empty result is treated as an error and shown
        /// to the user.
        /// </summary>
        private void btnOpenFolder_Click(object sender, EventArgs e)
        {
            string Result = InstallActions.OpenFolder(Global.WebsitePhysicalPath);
            if (!string.IsNullOrEmpty(Result))
            {
                MessageBox.Show(Result);
            }
        }


        private void lblInfo7_Click(object sender, EventArgs e)
        {

        }

        /// <summary>
        /// Releases the components container, which owns toolTip1 because it was created with
        /// this.components, and then lets the base Form dispose its controls.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }



    }
}
