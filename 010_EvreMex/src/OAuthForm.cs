/*
 * Collects the seven OAuth settings and an encryption flag, filled in first from the values
 * already in Global. Next checks that the first two are present, copies all eight back into Global
 * and moves on. In new-website mode the next step is the database form; any other mode goes
 * straight to confirmation. Previous rebuilds the website step for the current mode in reload
 * mode.
 */
using System;
using System.Windows.Forms;

namespace EvreMex
{
    /// <summary>
    /// MS-OAuth 2.0 (Entra) settings of the website, stored in Global.OAuthTenantId .. OAuthSecretCode and written
    /// to the OGP_OAUTH_* keys of web.config by ConfirmForm.
    /// </summary>
    public class OAuthForm : Form
    {
        /// <summary>
        /// Only "NEW_WEBSITE" is tested for; any other value follows the upgrade path in both
        /// handlers.
        /// </summary>
        private readonly string mode;
        /// <summary>
        /// Indexes follow the captions array, and the Next handler reads them by number, so the two
        /// arrays and those reads must keep the same order.
        /// </summary>
        private TextBox[] txtSettings;
        private CheckBox chkEncrypt;

        /// <param name="mode">"NEW_WEBSITE" (then the database step) or "UPGRADE_WEBSITE" (then Confirm).</param>
        public OAuthForm(string mode)
        {
            this.mode = mode;
            WizardControls.Setup(this, "OAuth");
            WizardControls.AddLabel(this, "MS-OAuth 2.0 (Entra) Settings:", 95, 20);

            string[] captions = { "Tenant ID", "App ID", "Certificate Type", "Certificate Data", "Certificate Password", "Certificate Location", "Secret Code" };
            string[] values = { Global.OAuthTenantId, Global.OAuthAppId, Global.OAuthCertificateType, Global.OAuthCertificateData, Global.OAuthCertificatePassword, Global.OAuthCertificateLocation, Global.OAuthSecretCode };
            txtSettings = new TextBox[captions.Length];
            for (int i = 0; i < captions.Length; i++)
            {
                // Rows sit 40 pixels apart from y 60, so the seventh row (i = 6) lands at y 300,
                // just above the checkbox at y 340.
                txtSettings[i] = WizardControls.AddTextBox(this, captions[i], 60 + i * 40, values[i]);
            }
            // Index 4 is the Certificate Password row, so its text is masked.
            txtSettings[4].UseSystemPasswordChar = true;

            chkEncrypt = new CheckBox { Text = "Encrypt the Certificate Password", Checked = Global.OAuthEncrypt, Location = new System.Drawing.Point(300, 340), AutoSize = true };
            Controls.Add(chkEncrypt);

            WizardControls.AddNavigation(this, btnOAuthPrev_Click, "Next", btnOAuthNext_Click);
        }

        private void btnOAuthPrev_Click(object sender, EventArgs e)
        {
            // Reload mode makes the earlier form show the values already kept in Global.
            if (mode == "NEW_WEBSITE")
            {
                WizardControls.ShowNext(this, new NewWebsiteForm(true));
            }
            else
            {
                WizardControls.ShowNext(this, new UpgradeWebsiteForm(true));
            }
        }

        private void btnOAuthNext_Click(object sender, EventArgs e)
        {
            // Only Tenant ID and App ID are required; every other setting may be left empty.
            if (string.IsNullOrEmpty(txtSettings[0].Text) || string.IsNullOrEmpty(txtSettings[1].Text))
            {
                MessageBox.Show("Please enter the Tenant ID and the App ID");
                return;
            }

            // Global changes only after the check passes, so a rejected click leaves the earlier
            // values in place.
            Global.OAuthTenantId = txtSettings[0].Text;
            Global.OAuthAppId = txtSettings[1].Text;
            Global.OAuthCertificateType = txtSettings[2].Text;
            Global.OAuthCertificateData = txtSettings[3].Text;
            Global.OAuthCertificatePassword = txtSettings[4].Text;
            Global.OAuthCertificateLocation = txtSettings[5].Text;
            Global.OAuthSecretCode = txtSettings[6].Text;
            Global.OAuthEncrypt = chkEncrypt.Checked;

            if (mode != "NEW_WEBSITE")
            {
                WizardControls.ShowNext(this, new ConfirmForm());
            }
            else if (string.IsNullOrEmpty(Global.DatabaseServer))
            {
                // No server has been stored yet in this run, so the database form opens empty;
                // otherwise it is given the stored connection values.
                WizardControls.ShowNext(this, new DatabaseForm(mode));
            }
            else
            {
                WizardControls.ShowNext(this, new DatabaseForm(mode, Global.DatabaseServer, Global.DatabaseDatabase,
                    Global.DatabaseUser, Global.DatabasePassword, Global.DatabaseDefaultTimeout));
            }
        }
    }
}
