using System;
using System.Windows.Forms;

namespace EvreMex
{
    /// <summary>
    /// First step: chooses what to install and sets Global.OptionSelected (1 new website, 2
    /// upgrade website, 4 upgrade import service).
    /// </summary>
    public class StartupForm : Form
    {
        private RadioButton rdoNewWebsite;
        private RadioButton rdoUpgradeWebsite;
        private RadioButton rdoUpgradeImportService;

        /// <param name="reload">Coming back from a later step: the earlier choice is shown again.</param>
        public StartupForm(bool reload)
        {
            WizardControls.Setup(this, "Version " + InstallActions.GetApplicationVersion());
            WizardControls.AddLabel(this, "Welcome to the OneGradePlus Installer. Please choose an option:", 95, 40);
            rdoNewWebsite = WizardControls.AddRadioButton(this, "Install New Website", 140, 100);
            rdoUpgradeWebsite = WizardControls.AddRadioButton(this, "Upgrade Existing Website", 140, 140);
            rdoUpgradeImportService = WizardControls.AddRadioButton(this, "Upgrade Existing Import Service", 140, 180);
            WizardControls.AddNavigation(this, null, "Next", btnStartupNext_Click);

            int option = Global.OptionSelected;
            // A first run on a machine where the website was installed before suggests an upgrade.
            if (!reload)
            {
                option = string.IsNullOrEmpty(InstallActions.ReadRegistryKey("WebsiteName")) ? 1 : 2;
            }
            rdoUpgradeWebsite.Checked = option == 2;
            rdoUpgradeImportService.Checked = option == 4;
            rdoNewWebsite.Checked = !rdoUpgradeWebsite.Checked && !rdoUpgradeImportService.Checked;
        }

        private void btnStartupNext_Click(object sender, EventArgs e)
        {
            // Values entered earlier in this run are shown again when the step is revisited.
            bool reload = !string.IsNullOrEmpty(Global.SiteName);

            if (rdoNewWebsite.Checked)
            {
                Global.OptionSelected = 1;
                WizardControls.ShowNext(this, new NewWebsiteForm(reload));
            }
            else if (rdoUpgradeWebsite.Checked)
            {
                Global.OptionSelected = 2;
                WizardControls.ShowNext(this, new UpgradeWebsiteForm(reload));
            }
            else
            {
                Global.OptionSelected = 4;
                WizardControls.ShowNext(this, new UpgradeImportService(false));
            }
        }
    }
}
