/*
 * Runs a step-by-step installer whose pages are tab pages with hidden headers, each paired with a
 * side link label named like its page ("tabServerDetail" and "lnkServerDetail"). On load it sets
 * the titles, fills the website list and restores earlier answers from a per-product key under
 * HKEY_LOCAL_MACHINE. Next checks the current page with StepValidation, moves forward, then
 * StepOptions shapes the page just entered. Install saves the answers back to the registry and
 * starts a BackgroundWorker that runs the database, website and process agent installers in that
 * order. The worker reads form values through Invoke, and progress reports drive the bar until
 * completion moves the wizard to the Finish page.
 */
using Microsoft.Win32;
using SELDEVEX.Installer;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

namespace Installer
{
    public partial class FormInstaller : Form
    {
        /// <summary>
        /// Install or upgrade mode, set by SetVariables inside DoWork; each Run*Installer method
        /// reads it on the worker thread to choose Install() or Upgrade().
        /// </summary>
        SELDEVEX.Installer.Installer.InstallerType InstallerType
        {
            get;
            set;
        }

        /// <summary>
        /// Names from the non-null environment grid cells, built by SetVariables; passed to the
        /// database and website installers, and multiplied into the step total in UpdateProgress,
        /// so it must be filled before the first progress report arrives.
        /// </summary>
        List<string> InstallEnvironments
        {
            get;
            set;
        }

        /// <summary>
        /// Controls whose values persist between runs, stored under each control's Name. It stays
        /// empty until LoadControlsFromRegistry fills it, and StoreDataInRegistry walks the same
        /// array, so adding a control here makes it both restored and saved; only exact TextBox,
        /// CheckBox, RadioButton, ComboBox and DataGridView types are converted.
        /// </summary>
        Control[] ControlsToStoreInRegistry = new Control[] { };

        public FormInstaller()
        {
            InitializeComponent();

        }

        private void FormInstaller_Load(object sender, EventArgs e)
        {
            // Load runs after InitializeComponent has built every control, so the registry values
            // restored here overwrite designer defaults.
            LoadFormComponents();
        }

        #region Events
        private void LoadFormComponents()
        {
            // Flat buttons with a fixed one-pixel item size hide the tab strip, so pages change
            // only in code and the link labels serve as the visible step list.
            this.tabSteps.Appearance = TabAppearance.FlatButtons;
            this.tabSteps.ItemSize = new Size(0, 1);
            this.tabSteps.SizeMode = TabSizeMode.Fixed;
            // The first page has nothing to go back to, and Install belongs to the Confirm page;
            // after this, TabSteps_SelectedIndexChanged decides button visibility.
            btnPrevious.Visible = false;
            btnInstall.Visible = false;

            // Attached after the designer has already selected index 0, so it does not run for the
            // first page; it fires on every later page change, including ones made in code.
            this.tabSteps.SelectedIndexChanged += new EventHandler(this.TabSteps_SelectedIndexChanged);

            // The title has the form "<product> Installer Version <version>" and is substituted
            // into the {0} placeholders that the designer put in the header and finish labels.
            string installerTitle = ConfigSetting.ProductName + " Installer Version " + ConfigSetting.InstallerVersion;

            this.Text = installerTitle;
            // After formatting, the text no longer holds a placeholder, so repeating this would
            // leave it unchanged.
            lblAgreementHeader.Text = string.Format(lblAgreementHeader.Text, installerTitle);
            lblFinishMessage.Text = string.Format(lblFinishMessage.Text, installerTitle);

            bool hasErrorLoadingWebsites = false;

            // Any exception while listing websites is swallowed; the flag hides the Website
            // component further down instead of stopping the form from loading.
            try
            {
                ddlWebsite.DataSource = InstallerWebApplication.WebsiteComboList();
            }
            catch 
            {
                hasErrorLoadingWebsites = true;
            }

            // Runs after the combo's data source is bound, so a stored SelectedIndex can be
            // checked against the items already loaded.
            LoadControlsFromRegistry();

            // The password box is not in ControlsToStoreInRegistry, so it is never restored; it is
            // prefilled only while the user name still holds the designer default.
            if (txtSQLServerUserName.Text == "AppUserAccount")
            {
                txtSQLServerUserPassword.Text = "<SQL_SERVER_PASSWORD>";
            }

            // Applied after the registry restore, so a stored true for the Website box cannot
            // bring back a component whose website list failed to load.
            if (hasErrorLoadingWebsites)
            {
                chkComponentWebsite.Checked = false;
                chkComponentWebsite.Visible = false;
            }

            // A fresh grid holds only its new-row placeholder (one row, null value) and gets a
            // default environment name; once the registry has added rows, the count is above one
            // and this is skipped.
            if (grdEnvironments.Rows.Count == 1
                && grdEnvironments.Rows[0].Cells[0].Value == null)
            {
                grdEnvironments.Rows[0].Cells[0].Value = "OneGrade";
            }

        }

        /// <summary>
        /// For each listed control, reads the value named after it from the product key and
        /// converts the text back according to the control's exact runtime type. A missing key or
        /// value leaves the designer default, and the key is opened read-only and closed again for
        /// each control.
        /// </summary>
        private void LoadControlsFromRegistry()
        {

            ControlsToStoreInRegistry = new Control[] {
                rbInstall
                , rbUpgrade
                , chkComponentDatabase
                , chkComponentProcessAgent
                , chkComponentWebsite
                , txtServerName
                , txtSQLServerUserName
                , chkServerWindowsAuthentication
                , txtLicenceFilePath
                , grdEnvironments 
                , txtDatabaseFilePathMDF
                , txtDatabaseFilePathLDF
                , chkInstallDemoData
                , ddlWebsite
                , txtWebAppFilePath
                , chkWebAppWindowsAuthentication
                , txtProcessAgentFilePath
            };

            foreach(var control in ControlsToStoreInRegistry)
            {
                RegistryKey key;
                key = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\\TorreVan\\" + ConfigSetting.ProductCode);

                if (key != null)
                {
                    if (key.GetValue(control.Name) != null)
                    {
                        Type ct = control.GetType();
                        string val = key.GetValue(control.Name).ToString();

                        if (ct.Equals(typeof(TextBox)))
                        {
                            control.Text = val;
                        }
                        else if (ct.Equals(typeof(CheckBox)))
                        {
                            ((CheckBox)control).Checked = bool.Parse(val);
                        }
                        else if (ct.Equals(typeof(RadioButton)))
                        {
                            ((RadioButton)control).Checked = bool.Parse(val);
                        }
                        else if (ct.Equals(typeof(ComboBox)))
                        {
                            // The stored value is a SelectedIndex and is applied only if that
                            // index exists in the current list: with 3 items, a stored 3 gives 3
                            // >= 4, false, and the selection stays as is, while a stored -1 passes
                            // and clears the selection.
                            if (((ComboBox)control).Items.Count >= int.Parse(val) + 1)
                            {
                                ((ComboBox)control).SelectedIndex = int.Parse(val);
                            }
                        }

                        else if (ct.Equals(typeof(DataGridView)))
                        {
                            // Rows were saved joined by '|', so "A|B" adds rows "A" and "B"; an
                            // empty stored string still yields one row whose value is "", which is
                            // not null, so the default-environment step in LoadFormComponents is
                            // skipped.
                            string[] rows = val.Split('|');

                            foreach (string row in rows)
                            {
                                ((DataGridView)control).Rows.Add(new[] { row });
                            }
                        }
                    }

                    // Closed inside the loop because the key is reopened for every control.
                    key.Close();
                }
                
            }
        }

        /// <summary>
        /// Highlights the link for the new page and sets the buttons. The checks run top to bottom
        /// and later ones override earlier ones: on tabConfirm the index &gt; 0 block first shows
        /// Next and Previous, then the Confirm block hides Next and shows Install.
        /// </summary>
        private void TabSteps_SelectedIndexChanged(object sender, EventArgs e)
        {

            TabControl tabControl = (TabControl)sender;
            // The link name is the tab name with every "tab" replaced by "lnk"; First() throws if
            // no control has that name, so each tab page needs a matching link label.
            LinkLabel currentTabLink = ((LinkLabel)this.Controls.Find(tabControl.SelectedTab.Name.Replace("tab", "lnk"), true).First());
            currentTabLink.Font = new Font(currentTabLink.Font, FontStyle.Underline);
            // LinkColor is set only here, so every visited step stays red, while GoToNextTab and
            // btnPrevious_Click reset the underline so that only the current step stays
            // underlined.
            currentTabLink.LinkColor = Color.Red;

            if (tabControl.SelectedIndex == 0)//licence agreement
            {
                btnInstall.Visible = false;
                btnNext.Visible = true;
                btnPrevious.Visible = false;
            }
            if (tabControl.SelectedIndex > 0)//other steps
            {
                btnInstall.Visible = false;
                btnNext.Visible = true;
                btnPrevious.Visible = true;
            }
            if (tabControl.SelectedTab.Name == "tabConfirm")//summary
            {
                btnInstall.Visible = true;
                btnNext.Visible = false;
                btnPrevious.Visible = true;
            }
            if (tabControl.SelectedTab.Name == "tabInstall")//install
            {
                btnInstall.Visible = true;
                btnNext.Visible = false;
                btnPrevious.Visible = false;
            }
            if (tabControl.SelectedTab.Name == "tabFinish")//finish
            {
                btnInstall.Visible = false;
                btnNext.Visible = false;
                btnPrevious.Visible = false;
            }

        }

        private void btnInstall_Click(object sender, EventArgs e)
        {
            // Moving to the Install page first makes the progress bar visible before work starts;
            // the answers are saved before the worker runs, so they persist even if installation
            // fails.
            GoToNextTab();
            btnInstall.Visible = false;
            RunValidation();
            StoreDataInRegistry();
            RunInstaller();
        }

        private void RunValidation()
        {
        }

        /// <summary>
        /// Wires the three worker events and starts the worker. DoWork runs on a pool thread, so
        /// every read of a form control goes through Invoke.
        /// </summary>
        private void RunInstaller()
        {
            backgroundWorkerInstall.ProgressChanged += (sender, e) => UpdateProgress(sender, e);
            
            backgroundWorkerInstall.DoWork += (sender, e) =>
            {
                bool installDatabase = false, installWebsite = false, installProcessAgent = false;
                // Invoke blocks until the delegate has run on the UI thread, so InstallerType,
                // InstallEnvironments and the three flags are set before the checks below.
                Invoke(new Action(() =>
                {
                    SetVariables();
                    installDatabase = chkComponentDatabase.Checked;
                    installWebsite = chkComponentWebsite.Checked;
                    installProcessAgent = chkComponentProcessAgent.Checked;
                }));

                // Components run in a fixed order: database, website, process agent. An exception
                // in one skips the rest and arrives as e.Error in RunWorkerCompleted.
                if (installDatabase)
                {
                    RunDatabaseInstaller();
                }
                if (installWebsite)
                {
                    RunWebsiteInstaller();
                }
                if (installProcessAgent)
                {
                    RunProcessAgentInstaller();
                }
            };

            backgroundWorkerInstall.RunWorkerCompleted += (sender, e) =>
            {
                // Runs on the UI thread. On error, the finish text is replaced by the last step
                // label, the message and the stack trace; in every case the wizard then moves from
                // Install to the Finish page.
                if (e.Error != null)
                {
                    lblFinishMessage.Text = "There was an error with the installation." + System.Environment.NewLine
                        + lblInstallStep.Text + System.Environment.NewLine 
                        + " Error: " + e.Error.Message + System.Environment.NewLine
                        + " Stace Trace: " + System.Environment.NewLine + e.Error.StackTrace;
                }

                GoToNextTab();
            };

            backgroundWorkerInstall.RunWorkerAsync();

        }

        /// <summary>
        /// Called only inside Invoke from DoWork, so it reads the radio buttons and grid on the UI
        /// thread.
        /// </summary>
        private void SetVariables()
        {
            this.InstallerType = rbInstall.Checked ? SELDEVEX.Installer.Installer.InstallerType.Install : SELDEVEX.Installer.Installer.InstallerType.Upgrade;
            this.InstallEnvironments = new List<string>();

            foreach (DataGridViewRow row in grdEnvironments.Rows)
            {
                // The null check skips the grid's new-row placeholder; rows restored from the
                // registry with an empty string are still added.
                if (row.Cells[0].Value != null)
                {
                    string environment = row.Cells[0].Value.ToString();
                    this.InstallEnvironments.Add(environment);
                }
            }
        }

        /// <summary>
        /// Creates the database installer and gives it the worker so it can report progress. It
        /// copies the form settings on the UI thread, then runs the install or upgrade on the
        /// worker thread, which is where the long work happens.
        /// </summary>
        private void RunDatabaseInstaller()
        {
            InstallerDatabase InstallerDatabase = new InstallerDatabase();
            InstallerDatabase.BackgroundWorkerInstall = backgroundWorkerInstall;

            Invoke(new Action(() =>
            {
            InstallerDatabase.ServerName = txtServerName.Text;
            InstallerDatabase.SQLServerUserName = txtSQLServerUserName.Text;
            InstallerDatabase.SQLServerPassword = txtSQLServerUserPassword.Text;
            InstallerDatabase.UseWindowsAuthentication = chkServerWindowsAuthentication.Checked;
            InstallerDatabase.InstallEnvironments = InstallEnvironments;  
            InstallerDatabase.InstallLoginPassword = txtCollegeLiveUserPassword.Text;
            InstallerDatabase.DatabaseFilePathMDF = txtDatabaseFilePathMDF.Text;
            InstallerDatabase.DatabaseFilePathLDF = txtDatabaseFilePathLDF.Text;
            InstallerDatabase.AdministratorPassword = txtAdministratorPassword.Text;
            // The reference backup folder comes from FileHelper.ApplicationPath with
            // "Database\\Reference", not from the form.
            InstallerDatabase.ReferenceBackupPath = SELDEVEX.FileHelper.ApplicationPath("Database\\Reference");
            InstallerDatabase.InstallDemoData = chkInstallDemoData.Checked;
            }));

            if (this.InstallerType == SELDEVEX.Installer.Installer.InstallerType.Install)
            {
                InstallerDatabase.Install();
            }
            else
            {
                InstallerDatabase.Upgrade();
            }

        }

        private void RunWebsiteInstaller()
        {
            InstallerWebApplication InstallerWebApplication = new InstallerWebApplication();
            InstallerWebApplication.BackgroundWorkerInstall = backgroundWorkerInstall;
            // Assigned outside Invoke because it is a field of the form that SetVariables has
            // already filled, not a control read.
            InstallerWebApplication.InstallEnvironments = InstallEnvironments;
            Invoke(new Action(() =>
            {
            InstallerWebApplication.WebAppFilePath = txtWebAppFilePath.Text;

            // This call is already on the UI thread, so the inner Invoke runs at once; if no
            // website is selected, SelectedValue is null and ToString throws, which ends the
            // worker with an error.
            ddlWebsite.Invoke(new Action(() =>
              {
                  InstallerWebApplication.WebsiteName = ddlWebsite.SelectedValue.ToString();
              })
          );

            InstallerWebApplication.UseWindowsAuthentication = chkWebAppWindowsAuthentication.Checked;
            InstallerWebApplication.ServerName = txtServerName.Text;
            InstallerWebApplication.SQLServerUserName = txtSQLServerUserName.Text;
            InstallerWebApplication.SQLServerPassword = txtSQLServerUserPassword.Text;
            InstallerWebApplication.SQLUseWindowsAuthentication = chkServerWindowsAuthentication.Checked;
            }));

            if (this.InstallerType == SELDEVEX.Installer.Installer.InstallerType.Install)
            {
                InstallerWebApplication.Install();
            }
            else
            {
                InstallerWebApplication.Upgrade();
            }
        }

        /// <summary>
        /// Gets the install path and SQL credentials from the form; the process agent also receives
        /// the CollegeLiveUser password box, which the designer leaves hidden.
        /// </summary>
        private void RunProcessAgentInstaller()
        {
            InstallerProcessAgent InstallerProcessAgent = new InstallerProcessAgent();
            InstallerProcessAgent.BackgroundWorkerInstall = backgroundWorkerInstall;
            Invoke(new Action(() =>
            {
            InstallerProcessAgent.ProcessAgentFilePath = txtProcessAgentFilePath.Text;

            InstallerProcessAgent.ServerName = txtServerName.Text;
            InstallerProcessAgent.SQLServerUserName = txtSQLServerUserName.Text;
            InstallerProcessAgent.SQLServerPassword = txtSQLServerUserPassword.Text;
            InstallerProcessAgent.SQLUseWindowsAuthentication = chkServerWindowsAuthentication.Checked;

            InstallerProcessAgent.CollegeLiveUserPassword = txtCollegeLiveUserPassword.Text;
            }));

            if (this.InstallerType == SELDEVEX.Installer.Installer.InstallerType.Install)
            {
                InstallerProcessAgent.Install();
            }
            else
            {
                InstallerProcessAgent.Upgrade();
            }
        }

        private void lnkAgreement_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
        {
            ChangeSteps(sender);
        }

        /// <summary>
        /// Turns a link name into its page name, e.g. "lnkComponent" to "tabComponent". A jump made
        /// this way skips StepValidation and StepOptions, and it leaves the old link's underline in
        /// place.
        /// </summary>
        private void ChangeSteps(object sender)
        {
            string nextTabName = "tab" + ((LinkLabel)sender).Name.Replace("lnk", "");

            tabSteps.SelectedTab = tabSteps.TabPages[nextTabName];
        }


        private void lnkComponent_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
        {
            ChangeSteps(sender);
        }

        private void lnkServerDetail_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
        {
            ChangeSteps(sender);
        }

        private void lnkInstallationOption_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
        {
            ChangeSteps(sender);
        }

        private void lnkConfirm_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
        {
            ChangeSteps(sender);
        }

        private void lnkInstall_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
        {
            ChangeSteps(sender);
        }

        private void lnkFinish_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
        {
            ChangeSteps(sender);
        }

        /// <summary>
        /// The current page is validated first, then the wizard moves on, and StepOptions runs
        /// after the move so it shapes the page being entered.
        /// </summary>
        private void btnNext_Click(object sender, EventArgs e)
        {
            if (StepValidation())
            {
                GoToNextTab();
                StepOptions();
            }
        }

        private void GoToNextTab()
        {
            // The new link is highlighted by SelectedIndexChanged when the index changes below;
            // this method only clears the leaving link's underline.
            int nextTabIndex = tabSteps.SelectedIndex + 1;

            // Make the link label appear normal
            LinkLabel currentTabLink = ((LinkLabel)this.Controls.Find(tabSteps.SelectedTab.Name.Replace("tab", "lnk"), true).First());
            currentTabLink.Font = new Font(currentTabLink.Font, FontStyle.Regular);

            tabSteps.SelectedIndex = nextTabIndex;
        }

        private void btnPrevious_Click(object sender, EventArgs e)
        {

            // Goes back one page without validation; StepOptions does not run, so visibility set
            // on the forward pass stays in place.
            int nextTabIndex = tabSteps.SelectedIndex - 1;


            // Make the link label appear normal
            LinkLabel currentTabLink = ((LinkLabel)this.Controls.Find(tabSteps.SelectedTab.Name.Replace("tab", "lnk"), true).First());
            currentTabLink.Font = new Font(currentTabLink.Font, FontStyle.Regular);

            tabSteps.SelectedIndex = nextTabIndex;
        }

        /// <summary>
        /// Checks only the current page and returns false after showing a message for the first
        /// failed rule; pages with no branch here always pass, because result is never set to
        /// false.
        /// </summary>
        private bool StepValidation()
        {
            bool result = true;

            string currentTab = tabSteps.SelectedTab.Name;

            // licence agreement
            if (currentTab == "tabAgreement")
            {
                if (!chkLicenceAgreement.Checked)
                {
                    MessageBox.Show("Please confirm the licencing agreement", "Installer Problem");
                    return false;
                }
            }

            // Components
            else if (currentTab == "tabComponent")
            {
                // Hidden boxes still count if checked, for example when restored from the
                // registry.
                if (
                    !chkComponentDatabase.Checked
                    && !chkComponentProcessAgent.Checked
                    && !chkComponentWebsite.Checked
                    )
                {
                    MessageBox.Show("Please select at least one component", "Installer Problem");
                    return false;
                }
            }

            // server details
            else if (currentTab == "tabServerDetail")
            {
                // Connection tests can take time; every failing path below resets the cursor to
                // Arrow before returning.
                Cursor = Cursors.WaitCursor;

                // If the database server is visible then test the SQL connection with the supplied SQL credentials
                if (grpServer.Visible)
                {
                    DataHelperInstaller helper = new DataHelperInstaller();
                    helper.SQLConnectionString = SELDEVEX.DatabaseConnection.BuildSQLConnectionString(txtServerName.Text, "Master", txtSQLServerUserName.Text, txtSQLServerUserPassword.Text, chkServerWindowsAuthentication.Checked, 15);

                    var connectionResult = helper.ValidateConnection();
                    // ValidateConnection signals success with the string "true"; any other text
                    // counts as failure and is shown to the user.
                    if (connectionResult != "true")
                    {
                        MessageBox.Show("Unable to connect to the SQL Server with the supplied parameters: " + connectionResult, "Installer Problem");
                        Cursor = Cursors.Arrow;
                        return false;
                    }

                    foreach (DataGridViewRow row in grdEnvironments.Rows)
                    {
                        if (row.Cells[0].Value != null)
                        {
                            string environment = row.Cells[0].Value.ToString();

                            helper.SQLConnectionString = SELDEVEX.DatabaseConnection.BuildSQLConnectionString(txtServerName.Text, environment, txtSQLServerUserName.Text, txtSQLServerUserPassword.Text, chkServerWindowsAuthentication.Checked, 15);

                            connectionResult = helper.ValidateConnection();

                            // Per environment: an upgrade needs the database to accept a
                            // connection, while an install with the database component needs it to
                            // refuse one, since a successful connection means the database already
                            // exists; an install without that component accepts either result.
                            if (rbUpgrade.Checked)
                            {
                                if (connectionResult != "true")
                                {
                                    // Could not connect using the supplied credentials

                                    MessageBox.Show("Unable to connect to the SQL Server Database '" + environment + "' with the supplied parameters: " + connectionResult, "Installer Problem");
                                    Cursor = Cursors.Arrow;
                                    return false;
                                }
                            }

                            if (chkComponentDatabase.Checked && rbInstall.Checked)
                            {
                                if (connectionResult == "true")
                                {
                                    MessageBox.Show("The SQL Server Database '" + environment + "' already exists. Please delete the database first if you wish to install ", "Installer Problem");
                                    Cursor = Cursors.Arrow;
                                    return false;
                                }
                            }
                        }

                    }
                    
                }

                // check environments grid
                int environmentCount = 0;
                // The loop stops at the first non-null row, so environmentCount is only 0 or 1 and
                // works as a yes-or-no check.
                foreach (DataGridViewRow row in grdEnvironments.Rows)
                {
                    if (row.Cells[0].Value != null)
                    {
                        environmentCount++;
                        break;
                    }
                }

                if (environmentCount == 0)
                {
                    MessageBox.Show("Please add at least one environment", "Installer Problem");
                    Cursor = Cursors.Arrow;
                    return false;
                }

                Cursor = Cursors.Arrow;
            }

            // Installation options
            else if (currentTab == "tabInstallationOption")
            {
                // Database
                if (grpServerDatabase.Visible)
                {
                    if (string.IsNullOrEmpty(txtDatabaseFilePathMDF.Text))
                    {
                        MessageBox.Show("Please supply a Database MDF File path", "Installer Problem");
                        return false;
                    }
                    if (string.IsNullOrEmpty(txtDatabaseFilePathLDF.Text))
                    {
                        MessageBox.Show("Please supply a Database LDF File path", "Installer Problem");
                        return false;
                    }
                    // At least 8 characters: "Passwor" (7) fails and "Password" (8) passes.
                    if (txtAdministratorPassword.Text.Length < 8)
                    {
                        MessageBox.Show("Please supply an Administrator Password of at least 8 characters", "Installer Problem");
                        return false;
                    }

                    if (txtAdministratorPassword.Text != txtAdministratorPasswordConfirm.Text)
                    {
                        MessageBox.Show("The Administrator passwords do not match", "Installer Problem");
                        return false;
                    }
                }

                // Website
                if (grpWebsite.Visible)
                {
                    if (string.IsNullOrEmpty(txtWebAppFilePath.Text))
                    {
                        MessageBox.Show("Please supply a Website File path", "Installer Problem");
                        return false;
                    }
                    if (ddlWebsite.Visible)
                    {
                        // ToString on SelectedValue means an item whose value is an empty string
                        // is rejected here.
                        if (string.IsNullOrEmpty(ddlWebsite.SelectedValue.ToString()))
                        {
                            MessageBox.Show("Please supply a Website", "Installer Problem");
                            return false;
                        }
                    }

                    foreach (DataGridViewRow row in grdEnvironments.Rows)
                    {
                        if (row.Cells[0].Value != null)
                        {
                            // Check that the website directory does not already exist - if it does then abort.
                            string websitePath = txtWebAppFilePath.Text + "\\" + row.Cells[0].Value?.ToString();

                            if (rbUpgrade.Checked)
                            {
                                if (!System.IO.Directory.Exists(websitePath))
                                {
                                    MessageBox.Show("The Website file path '" + websitePath + "' does not exist", "Installer Problem");
                                    return false;
                                }

                            }
                            else
                            if (rbInstall.Checked)
                            {
                                if (System.IO.Directory.Exists(websitePath))
                                {
                                    MessageBox.Show("The Website file path '" + websitePath + "' already exists. If you wish to install then please delete the folder first.", "Installer Problem");
                                    return false;
                                }
                            }
                        }
                    }
                }

                // Process Agent
                if (grpProcessAgent.Visible)
                {
                    if (string.IsNullOrEmpty(txtProcessAgentFilePath.Text))
                    {
                        MessageBox.Show("Please supply a Process Agent File path", "Installer Problem");
                        return false;
                    }

                    // Check that the Process Agent folder does not already exist - if it does then abort.
                    string processAgentPath = txtProcessAgentFilePath.Text + "\\" + ConfigSetting.ProductCode;
                   
                    if (rbUpgrade.Checked)
                    {
                        if (!System.IO.Directory.Exists(processAgentPath))
                        {
                            MessageBox.Show("The Process Agent path '" + processAgentPath + "' does not exist", "Installer Problem");
                            return false;
                        }
                    }
                    else
                    if (rbInstall.Checked)
                    {
                        if (System.IO.Directory.Exists(processAgentPath))
                        {
                            MessageBox.Show("The Process Agent path '" + processAgentPath + "' already exists. If you wish to install then please delete the folder first.", "Installer Problem");
                            return false;
                        }
                    }

                }
            }

            return result;
        }

        /// <summary>
        /// Called just after a forward move and shapes the page that was entered according to the
        /// install mode and components chosen earlier.
        /// </summary>
        private void StepOptions()
        {
            var selectedTabName = tabSteps.SelectedTab.Name;

            // Server Details
            if (selectedTabName == "tabServerDetail")
            {
                // The SQL group is hidden only for an upgrade without the database component; the
                // label wording follows the mode.
                grpServer.Visible = (rbInstall.Checked || chkComponentDatabase.Checked);
                lblEnvironments.Text = (rbInstall.Checked ? "Create one or more Web environments" : "Update one or more Web environments");

                if (rbInstall.Checked)
                {
                    lblInstructionServerDetails.Text = "Create one or more Web environments (e.g. OneGrade and OneGradeTraining). This will create the web application(s) on IIS server." + System.Environment.NewLine
                    + "Enter the SQL Server connection details the web application will use to connect to the SQL Server";
                }
                else
                {
                    lblInstructionServerDetails.Text = "Update one or more Web environments (e.g. OneGrade and OneGradeTraining). This will update the web application(s) on IIS server.";
                }
            }
            
            // Installation options
            if (selectedTabName == "tabInstallationOption")
            {
                // The database group appears only for a fresh install with the database component.
                // Site choice and Windows authentication appear only for an install, and the
                // process agent group follows its checkbox.
                grpServerDatabase.Visible = rbInstall.Checked && chkComponentDatabase.Checked;
                grpWebsite.Visible = chkComponentWebsite.Checked;
                ddlWebsite.Visible = rbInstall.Checked;
                lblWebsite.Visible = rbInstall.Checked;
               chkWebAppWindowsAuthentication.Visible = rbInstall.Checked;
                grpProcessAgent.Visible = chkComponentProcessAgent.Checked;

                // A database-only upgrade has nothing to set on this page, so the wizard jumps on
                // to Confirm; setting SelectedIndex fires SelectedIndexChanged, which highlights
                // the Confirm link, and the rest of this method still updates the skipped page's
                // instructions.
                if (rbUpgrade.Checked && chkComponentDatabase.Checked && !chkComponentWebsite.Checked && !chkComponentProcessAgent.Checked)
                {
                    LinkLabel currentTabLink = ((LinkLabel)this.Controls.Find(tabSteps.SelectedTab.Name.Replace("tab", "lnk"), true).First());
                    currentTabLink.Font = new Font(currentTabLink.Font, FontStyle.Regular);

                    tabSteps.SelectedIndex = (tabSteps.SelectedIndex + 1);

                }

                if (rbInstall.Checked)//install
                {
                    lblInstructionInstallationOptions.Text = "Select the Website under which to install the web application(s). The Web application files will be installed in the location specified." + System.Environment.NewLine
                        + "To enable windows authentication for the web application, tick the checkbox.";
                }
                else//upgrade
                {
                    lblInstructionInstallationOptions.Text = "The Web application files will be updated in the location specified.";
                }
            }
        }

        private void lblFinishMessage_Click(object sender, EventArgs e)
        {

        }

        private void label1_Click(object sender, EventArgs e)
        {

        }
        #endregion

        #region Methods

        /// <summary>
        /// Writes each listed control's value under the product key, which is created with
        /// read/write access if it is missing. The key is opened for writing and closed once per
        /// control; the booleans from checkboxes and radio buttons are written in string form,
        /// which bool.Parse reads back in LoadControlsFromRegistry.
        /// </summary>
        private void StoreDataInRegistry()
        {
            RegistryKey key;

            foreach (var control in ControlsToStoreInRegistry)
            {
                string productKey = "SOFTWARE\\TorreVan\\" + ConfigSetting.ProductCode;

                key = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(productKey, true);

                if (key == null)
                {
                    key = Microsoft.Win32.Registry.LocalMachine.CreateSubKey(productKey, Microsoft.Win32.RegistryKeyPermissionCheck.ReadWriteSubTree);
                }

                Type ct = control.GetType();

                if (ct.Equals(typeof(TextBox)))
                {
                    key.SetValue(control.Name, control.Text);
                }
                else if (ct.Equals(typeof(CheckBox)))
                {
                    key.SetValue(control.Name, ((CheckBox)control).Checked);
                }
                else if (ct.Equals(typeof(RadioButton)))
                {
                    key.SetValue(control.Name, ((RadioButton)control).Checked);
                }
                else if (ct.Equals(typeof(ComboBox)))
                {
                    // The index is stored rather than the value, so a restore selects by position,
                    // and that works only while the website list keeps the same order.
                    key.SetValue(control.Name, ((ComboBox)control).SelectedIndex);
                }

                else if (ct.Equals(typeof(DataGridView)))
                {
                    // Joins the non-empty cells with '|', e.g. "A", "B" and the placeholder give
                    // "A|B|", which TrimEnd turns into "A|B"; a name containing '|' comes back as
                    // several rows on the next load.
                    string value = string.Empty;

                    foreach (DataGridViewRow row in ((DataGridView)control).Rows)
                    {
                        if (row.Cells[0].Value != null)
                        {
                            if (!string.IsNullOrEmpty(row.Cells[0].Value.ToString()))
                            {
                                value += row.Cells[0].Value?.ToString() + "|";
                            }
                        }
                    }

                    if (value.Length > 0)
                    {
                        value = value.TrimEnd('|');
                    }

                    key.SetValue(control.Name, value);
                }

                key.Close();
            }
        }

        /// <summary>
        /// Runs on the UI thread for each ReportProgress. The total is the chosen components'
        /// per-environment step counts times the number of environments, plus fixed extras; for
        /// example, 2 environments at 4 website steps each give 8 steps, a step of 100 / 8 = 12 by
        /// integer division, and a bar ending at 96.
        /// </summary>
        private void UpdateProgress(object sender, ProgressChangedEventArgs e)
        {
            // Calculate the sum ofsteps
            int numerOfSteps = 0;
            if (rbInstall.Checked)
            {
                // For each install step

                if (chkComponentDatabase.Checked)
                {
                    numerOfSteps += SELDEVEX.Installer.InstallerDatabase.InstallExtraSteps
                        + (SELDEVEX.Installer.InstallerDatabase.InstallStepsCount * InstallEnvironments.Count);
                }

                if (chkComponentWebsite.Checked)
                {

                    numerOfSteps += SELDEVEX.Installer.InstallerWebApplication.InstallStepsCount
                        * InstallEnvironments.Count;
                }

                if (chkComponentProcessAgent.Checked)
                {
                    numerOfSteps += SELDEVEX.Installer.InstallerProcessAgent.InstallStepsCount;
                }
            }
            else
            {
                // For each Upgrade step

                if (chkComponentDatabase.Checked)
                {
                    numerOfSteps += SELDEVEX.Installer.InstallerDatabase.UpgradeExtraSteps
                        + (SELDEVEX.Installer.InstallerDatabase.UpgradeStepsCount * InstallEnvironments.Count);
                }

                if (chkComponentWebsite.Checked)
                {

                    numerOfSteps += SELDEVEX.Installer.InstallerWebApplication.UpgradeStepsCount
                        * InstallEnvironments.Count;
                }

                if (chkComponentProcessAgent.Checked)
                {
                    numerOfSteps += SELDEVEX.Installer.InstallerProcessAgent.UpgradeStepsCount;
                }
            }

            int step = 100 / numerOfSteps;

            progressBarInstall.Step = step;
            // A report with percentage 0 only changes the label text and leaves the bar where it
            // is.
            if (e.ProgressPercentage > 0)
            {
                progressBarInstall.PerformStep();
            }

            // The same text ends up in the finish message if the worker later fails.
            lblInstallStep.Text = e.UserState.ToString();
        }

        #endregion

        private void grpWebsite_Enter(object sender, EventArgs e)
        {

        }

        private void txtLicenceFile_TextChanged(object sender, EventArgs e)
        {

        }

        #region Initialize component
        private void lblAgreementHeader_Click(object sender, EventArgs e)
        {

        }

        private void lnkAgreemnt_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
        {
            // Opens the terms page, whose address is built from the product code, through the
            // shell's default handler.
            System.Diagnostics.Process.Start("http://www.vendor.example/ProductInformation/" + ConfigSetting.ProductCode + "TermsAndConditions");
        }

        private void grdEnvironments_CellContentClick(object sender, DataGridViewCellEventArgs e)
        {

        }
        #endregion
    }
}
