/*
 * Lets the user pick an IIS site, name the website and its folder, and choose Windows, Forms or
 * OAuth sign-in. On a first visit these values come from the registry, and the sign-in mode comes
 * from the website's config; on a reload they come from Global. Next validates the input, stores
 * it in Global and looks up the application pool. If a config file exists, it also reads the
 * current sign-in mode, the database connection and, once per run, the OAuth settings. OAuth goes
 * on to the OAuth step in upgrade mode; the other choices go straight to confirmation.
 */
using Microsoft.Web.Administration;
using System;
using System.Linq;
using System.Windows.Forms;

namespace EvreMex
{
    /// <summary>
    /// Upgrade of an installed website: the site, website and folder (from the registry at first),
    /// and the authentication wanted. The current authentication mode and the database connection
    /// are read from the website's web.config.
    /// </summary>
    public class UpgradeWebsiteForm : Form
    {
        private ComboBox cboSites;
        private TextBox txtWebsite;
        private TextBox txtPhysicalPath;
        private RadioButton rdoWinAuth;
        private RadioButton rdoFormsAuth;
        private RadioButton rdoOAuth;

        /// <param name="reload">Coming back from a later step: the values in Global are shown again.</param>
        public UpgradeWebsiteForm(bool reload)
        {
            WizardControls.Setup(this, "Upgrade Website");
            WizardControls.AddLabel(this, "Upgrade Existing Website:", 95, 40);
            WizardControls.AddLabel(this, "IIS Site", 60, 103);
            // Because the list is a DropDownList, only existing site names can be chosen; a stored
            // name that matches no site leaves nothing selected, and Next then refuses to
            // continue.
            cboSites = new ComboBox { DropDownStyle = ComboBoxStyle.DropDownList, Location = new System.Drawing.Point(300, 100), Width = 440 };
            Controls.Add(cboSites);
            txtWebsite = WizardControls.AddTextBox(this, "Website Name", 145, "");
            txtPhysicalPath = WizardControls.AddTextBox(this, "Website Physical Path", 190, "");
            WizardControls.AddLabel(this, "Authentication", 60, 240);
            rdoWinAuth = WizardControls.AddRadioButton(this, "Windows", 300, 238);
            rdoFormsAuth = WizardControls.AddRadioButton(this, "Forms", 300, 268);
            rdoOAuth = WizardControls.AddRadioButton(this, "MS-OAuth 2.0 (Entra)", 300, 298);
            WizardControls.AddNavigation(this, btnUpgradeWebsitePrev_Click, "Next", btnUpgradeWebsiteNext_Click);

            // The ServerManager is disposed as soon as the site names have been copied into the
            // list.
            using (ServerManager serverManager = new ServerManager())
            {
                foreach (Site site in serverManager.Sites)
                {
                    cboSites.Items.Add(site.Name);
                }
            }

            if (reload)
            {
                cboSites.Text = Global.SiteName;
                txtWebsite.Text = Global.WebsiteName;
                txtPhysicalPath.Text = Global.WebsitePhysicalPath;
                rdoFormsAuth.Checked = Global.FormsAuth;
                rdoOAuth.Checked = Global.OAuth;
            }
            else
            {
                cboSites.Text = InstallActions.ReadRegistryKey("WebsiteSite");
                txtWebsite.Text = InstallActions.ReadRegistryKey("WebsiteName");
                txtPhysicalPath.Text = InstallActions.ReadRegistryKey("WebsitePath");

                // The website's current authentication mode is selected to start with.
                Global.WebsitePhysicalPath = txtPhysicalPath.Text;
                // The mode is upper-cased, so "Forms" and "forms" both select Forms; any value
                // other than FORMS or OAUTH leaves both unchecked.
                string authMode = InstallActions.GetWebsiteConfigItemValue("OGP_AUTH_MODE").ToUpper();
                rdoFormsAuth.Checked = authMode == "FORMS";
                rdoOAuth.Checked = authMode == "OAUTH";
            }
            // Windows is checked exactly when neither other option is, so one choice is always
            // selected.
            rdoWinAuth.Checked = !rdoFormsAuth.Checked && !rdoOAuth.Checked;
        }

        private void btnUpgradeWebsitePrev_Click(object sender, EventArgs e)
        {
            WizardControls.ShowNext(this, new StartupForm(true));
        }

        private void btnUpgradeWebsiteNext_Click(object sender, EventArgs e)
        {
            // Only the first failing check is reported, in this order: site, website name, path,
            // source folder.
            if (cboSites.SelectedIndex < 0)
            {
                MessageBox.Show("Please select an IIS Site");
                return;
            }
            if (string.IsNullOrEmpty(txtWebsite.Text))
            {
                MessageBox.Show("Website Name is Missing");
                return;
            }
            if (string.IsNullOrEmpty(txtPhysicalPath.Text))
            {
                MessageBox.Show("Website Physical Path is Missing");
                return;
            }
            // ConfirmForm removes the website's files before it copies these in.
            if (!System.IO.Directory.Exists(InstallActions.GetSourceFilesPathWebsite()))
            {
                MessageBox.Show("OneGradePlus Folder does not exist (it should be located same as this executable)");
                return;
            }

            // Nothing is written to Global until every check has passed.
            Global.SiteName = cboSites.SelectedItem.ToString();
            Global.WebsiteName = txtWebsite.Text;
            Global.WebsitePhysicalPath = txtPhysicalPath.Text;
            Global.WindowsAuth = rdoWinAuth.Checked;
            Global.FormsAuth = rdoFormsAuth.Checked;
            Global.OAuth = rdoOAuth.Checked;

            Global.DoesWebsiteExist = InstallActions.DoesWebsiteExist(Global.SiteName, Global.WebsiteName);
            using (ServerManager serverManager = new ServerManager())
            {
                // The application match ignores leading slashes and case, so the path "/Web"
                // matches the name "web".
                Microsoft.Web.Administration.Application app = serverManager.Sites[Global.SiteName].Applications
                    .FirstOrDefault(a => a.Path.TrimStart('/').ToUpper() == Global.WebsiteName.TrimStart('/').ToUpper());
                // No matching application leaves the pool name empty.
                Global.WebsiteAppPoolName = app == null ? "" : app.ApplicationPoolName;
            }

            // What the website uses now: ConfirmForm compares the mode and writes the connection
            // back (encrypted again).
            if (InstallActions.DoesWebConfigExist())
            {
                // Without a config file these values keep whatever Global already held.
                Global.CurrentAuthMode = InstallActions.GetWebsiteConfigItemValue("OGP_AUTH_MODE").ToUpper();
                Global.DatabaseServer = InstallActions.GetWebsiteConfigItemValue("OGP_CONNECTION_SERVER");
                Global.DatabaseDatabase = InstallActions.GetWebsiteConfigItemValue("OGP_CONNECTION_DATABASE");
                Global.DatabaseUser = InstallActions.GetWebsiteConfigItemValue("OGP_CONNECTION_USER");
                Global.DatabasePassword = InstallActions.DecryptPassword(InstallActions.GetWebsiteConfigItemValue("OGP_CONNECTION_PASSWORD"));
                // The OAuth settings are loaded from the config only while the tenant ID is empty,
                // so values entered in the OAuth step survive a trip back here.
                if (string.IsNullOrEmpty(Global.OAuthTenantId))
                {
                    Global.OAuthTenantId = InstallActions.GetWebsiteConfigItemValue("OGP_OAUTH_TENANTID");
                    Global.OAuthAppId = InstallActions.GetWebsiteConfigItemValue("OGP_OAUTH_APPID");
                    Global.OAuthCertificateType = InstallActions.GetWebsiteConfigItemValue("OGP_OAUTH_CERTIFICATETYPE");
                    Global.OAuthCertificateData = InstallActions.GetWebsiteConfigItemValue("OGP_OAUTH_CERTIFICATEDATA");
                    Global.OAuthCertificatePassword = InstallActions.GetWebsiteConfigItemValue("OGP_OAUTH_CERTIFICATEPASSWORD");
                    Global.OAuthCertificateLocation = InstallActions.GetWebsiteConfigItemValue("OGP_OAUTH_CERTIFICATELOCATION");
                    Global.OAuthSecretCode = InstallActions.GetWebsiteConfigItemValue("OGP_OAUTH_SECRETCODE");
                }
            }

            if (Global.OAuth)
            {
                WizardControls.ShowNext(this, new OAuthForm("UPGRADE_WEBSITE"));
            }
            else
            {
                WizardControls.ShowNext(this, new ConfirmForm());
            }
        }
    }
}
