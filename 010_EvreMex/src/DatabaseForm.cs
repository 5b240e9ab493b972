/*
 * One page of the install wizard: it collects the database server, name, user and password, then
 * checks them when Next is pressed before moving to the confirmation page. Previous goes back to
 * the OAuth page or the new-website page, depending on Global.OAuth, and does not keep what was
 * typed here.
 */
using System;
using System.Windows.Forms;

namespace EvreMex
{
    /// <summary>
    /// Database step of a new website: the connection is tested with the installer's
    /// OGP_CONNECTION_STRING template before the values are stored in Global.
    /// </summary>
    public class DatabaseForm : Form
    {
        private readonly string mode;
        private readonly string defaultTimeout;
        private TextBox txtServer;
        private TextBox txtDatabase;
        private TextBox txtUser;
        private TextBox txtPassword;

        /// <summary>
        /// Opens with localhost, OneGrade, empty credentials and a 30-second timeout.
        /// </summary>
        public DatabaseForm(string mode)
            : this(mode, "localhost", "OneGrade", "", "", "30")
        {
        }

        public DatabaseForm(string mode, string server, string database, string user, string pw, string timeout)
        {
            this.mode = mode;
            // The timeout has no text box on this page; it is passed through unchanged to
            // Global.DatabaseDefaultTimeout.
            this.defaultTimeout = timeout;
            WizardControls.Setup(this, "Database");
            WizardControls.AddLabel(this, "OneGradePlus Database Connection:", 95, 40);
            txtServer = WizardControls.AddTextBox(this, "Database Server", 100, server);
            txtDatabase = WizardControls.AddTextBox(this, "Database Name", 145, database);
            txtUser = WizardControls.AddTextBox(this, "Database User", 190, user);
            txtPassword = WizardControls.AddTextBox(this, "Database Password", 235, pw);
            txtPassword.UseSystemPasswordChar = true;
            WizardControls.AddNavigation(this, btnDatabasePrev_Click, "Next", btnDatabaseNext_Click);
        }

        private void btnDatabasePrev_Click(object sender, EventArgs e)
        {
            if (Global.OAuth)
            {
                WizardControls.ShowNext(this, new OAuthForm(mode));
            }
            else
            {
                WizardControls.ShowNext(this, new NewWebsiteForm(true));
            }
        }

        private void btnDatabaseNext_Click(object sender, EventArgs e)
        {
            // The password may be empty; the server, database and user must all be filled in.
            if (string.IsNullOrEmpty(txtServer.Text) || string.IsNullOrEmpty(txtDatabase.Text) || string.IsNullOrEmpty(txtUser.Text))
            {
                MessageBox.Show("Please enter the Database Server, Database Name and Database User");
                return;
            }

            string template = InstallActions.GetConfigSetting("OGP_CONNECTION_STRING");

            // The wait cursor covers both tests, which run on the UI thread and block the form
            // until they finish.
            Cursor.Current = Cursors.WaitCursor;
            string err = InstallActions.TestConnection(template, txtServer.Text, txtDatabase.Text, txtUser.Text, txtPassword.Text);
            // The time zone is checked only after the connection succeeds. A non-empty result is
            // shown only as a note and does not stop the wizard.
            string timeZone = string.IsNullOrEmpty(err) ? InstallActions.TestDatabaseTimezone(template, txtServer.Text, txtDatabase.Text, txtUser.Text, txtPassword.Text) : "";
            Cursor.Current = Cursors.Default;

            if (!string.IsNullOrEmpty(err))
            {
                MessageBox.Show("Unable to connect to the Database: " + err);
                return;
            }
            if (!string.IsNullOrEmpty(timeZone))
            {
                MessageBox.Show("Note: the Database time zone is '" + timeZone + "', not London.");
            }

            // Global is filled only after the connection test has passed, so ConfirmForm receives
            // values that actually connected.
            Global.DatabaseServer = txtServer.Text;
            Global.DatabaseDatabase = txtDatabase.Text;
            Global.DatabaseUser = txtUser.Text;
            Global.DatabasePassword = txtPassword.Text;
            Global.DatabaseDefaultTimeout = defaultTimeout;

            WizardControls.ShowNext(this, new ConfirmForm());
        }
    }
}
