/*
 * Collects the settings for a new website under an existing IIS site: the parent site, website
 * name, folder, app pool and authentication mode. These are pre-filled either from the server's
 * site list or from values saved earlier. Changing the site or the website name triggers handlers
 * that rewrite the dependent fields, so the order in which fields are assigned matters. On Next
 * the form validates its fields, copies them into the shared Global state, asks InstallActions to
 * check them and to look up the pool, website and port, then hides itself and opens the OAuth or
 * database step. Previous reopens the start form instead, and the opened form closes this hidden
 * one when it closes.
 */
#pragma warning disable IDE1006
namespace EvreMex
{
    using Microsoft.Web.Administration;
    using System;
    using System.Diagnostics;
    using System.IO;
    using System.Linq;
    using System.Windows.Forms;

    public class NewWebsiteForm : Form
    {
        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.TextBox txtAppPoolName;
        private System.Windows.Forms.Label label1;
        /// <summary>
        /// Despite its prefix this is a label: the caption beside the site drop-down.
        /// </summary>
        private System.Windows.Forms.Label cboWebsites;
        private System.Windows.Forms.ComboBox cboSites;
        private System.Windows.Forms.TextBox txtWebsite;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.Button btnNewWebsiteNext;
        private Label lblPhysicalPath;
        /// <summary>
        /// Read-only in the designer, so its text changes only through the folder dialog and the
        /// site and website-name handlers.
        /// </summary>
        private TextBox txtPhysicalPath;
        private Label lblMsg;
        private Label label9;
        private FolderBrowserDialog folderBrowserDialog1;
        private Button btnFolder;
        /// <summary>
        /// The three authentication radio buttons share one container, so at most one is checked;
        /// Windows is checked by default.
        /// </summary>
        private RadioButton rdoWinAuth;
        private RadioButton rdoFormsAuth;
        private Button btnNewWebsitePrev;
        private Button btnWinAuthInfo;
        private Button btnFormsAuthInfo;
        private Label label4;
        private Button btnIIS;
        private Button btnOAuthInfo;
        private RadioButton rdoOAuth;

        /// <summary>
        /// reload is true when returning to this step; it restores the values saved in Global
        /// instead of deriving defaults from the chosen site.
        /// </summary>
        public NewWebsiteForm(bool reload)
        {
            this.InitializeComponent();
            int selectedIdx = -1;

            int defaultIdx = -1;
            ServerManager iisManager = new ServerManager();
            int websiteCount = iisManager.Sites.Count;
            // selectedIdx is the index of the item just added. A lone site is always chosen.
            // Otherwise the last name containing the marker wins, and the default site counts only
            // if nothing was picked before it. For sites [Default Web Site, Intranet, X], where X
            // contains the marker, defaultIdx goes 0, then 2.
            foreach (Site s in iisManager.Sites)
            {
                this.cboSites.Items.Add(s.Name);
                selectedIdx++;
                // Only 1 website, so select it
                if (websiteCount == 1)
                {
                    defaultIdx = selectedIdx;
                }
                else if (s.Name.ToUpper().Contains("ONEGRADE"))
                {
                    defaultIdx = selectedIdx;
                }
                else if ((defaultIdx == -1)
                    && s.Name.ToUpper().Contains("DEFAULT WEB SITE"))
                {
                    defaultIdx = selectedIdx;
                }
            }

            if (defaultIdx >= 0)
            {
                // Setting SelectedIndex raises SelectedIndexChanged, so the site handler fills the
                // fields here. When nothing matched, no site is selected and Next refuses to
                // continue.
                this.cboSites.SelectedIndex = defaultIdx;
            }

            if (reload)
            {
                // On a drop-down list, assigning Text selects the item with that name; the saved
                // values written next then replace whatever the site handler filled in.
                this.cboSites.Text = Global.SiteName;
                this.txtWebsite.Text = Global.WebsiteName;
                // The pool is restored after the website name because the website name's
                // TextChanged handler sets the pool to the name.
                this.txtAppPoolName.Text = Global.WebsiteAppPoolName;
                this.txtPhysicalPath.Text = Global.WebsitePhysicalPath;

                // If none of the saved flags is set, the designer default (Windows) stays checked.
                if (Global.WindowsAuth)
                {
                    this.rdoWinAuth.Checked = true;
                }
                else if (Global.FormsAuth)
                {
                    this.rdoFormsAuth.Checked = true;
                }
                else if (Global.OAuth)
                {
                    this.rdoOAuth.Checked = true;
                }
            }
            else if (this.cboSites.SelectedIndex > -1)
            {
                string selectedSiteName = this.cboSites.SelectedItem.ToString();
                // Recomputes the fields for the selected site, repeating what the selection
                // handler already did.
                this.UpdateSiteChanged(selectedSiteName);
            }

            this.UpdatePhysicalLabel();
        }

        /// <summary>
        /// Fills the website fields from the chosen site. A site whose name contains the marker is
        /// treated as the target itself: the website becomes its root "/", the pool takes the
        /// site's name and the folder comes from the root directory. Any other site gets the fixed
        /// default name, pool and folder under wwwroot.
        /// </summary>
        private void UpdateSiteChanged(string selectedSiteName)
        {
            ServerManager iisManager = new ServerManager();
            if (selectedSiteName.ToUpper().Contains("ONEGRADE"))
            {
                Site developmentWebsite = iisManager.Sites[selectedSiteName];
                if (developmentWebsite != null)
                {
                    // Single throws unless exactly one root application exists, and likewise for
                    // its root virtual directory; the null check only covers a site name that was
                    // not found.
                    Microsoft.Web.Administration.Application rootApplication = developmentWebsite.Applications.Where(
                        a => a.Path == "/").Single();
                    VirtualDirectory rootDirectory = rootApplication.VirtualDirectories.Where(
                        v => v.Path == "/").Single();

                    this.txtPhysicalPath.Text = rootDirectory.PhysicalPath;
                }

                // Assigning "/" fires the website-name handler, which ignores that value, so the
                // pool and folder set here are kept.
                this.txtWebsite.Text = "/";
                this.txtAppPoolName.Text = selectedSiteName;
            }
            else
            {
                // The name is assigned first because its handler rewrites the pool and, for
                // folders under inetpub, the path; the next two lines then set both explicitly.
                this.txtWebsite.Text = "OneGradePlus";
                this.txtAppPoolName.Text = "OneGradePlus";
                this.txtPhysicalPath.Text = @"C:\inetpub\wwwroot\OneGradePlus";
            }
        }

        private void button2_Click(object sender, EventArgs e)
        {
            try
            {
                // Creates a website from fixed sample values and shows any exception from IIS in a
                // message box rather than letting it escape.
                CreateIISWebsite("test3", "testhost.example", @"C:\inetpub\wwwroot\t3", "_T3");
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message);
            }
        }

        private void button4_Click(object sender, EventArgs e)
        {
            // Lists the application paths of the default site, one message box each.
            ShowWebsites("testhost.example", "Default Web Site");
        }

        private void btnNewWebsitePrev_Click(object sender, EventArgs e)
        {
            // The form is hidden, not closed, so the application keeps running; closing the start
            // form then closes this one.
            this.Hide();
            var displayForm = new StartupForm(true);
            displayForm.Closed += (s, args) => this.Close();
            displayForm.Show();
        }

        private void btnNewWebsiteNext_Click(object sender, EventArgs e)
        {
            this.lblMsg.Text = "";
            // The folder is looked up under the current working directory; the check is skipped
            // while a debugger is attached.
            bool bOneGradeFolderExists = System.IO.Directory.Exists(System.IO.Directory.GetCurrentDirectory() + @"\OneGradePlus-Website");

            // when debugging, don't check for OneGradePlus Folder
            bool debuggerAttached = false;
            if (Debugger.IsAttached)
            {
                //when in debug mode
                debuggerAttached = true;
            }

            // Checks run in order and only the first failure is reported; nothing is saved until
            // all of them pass.
            if (this.cboSites.SelectedIndex < 0)
            {
                MessageBox.Show("Please select an IIS Site");
            }
            else if (string.IsNullOrEmpty(this.txtAppPoolName.Text))
            {
                MessageBox.Show("Website App Pool is Missing");
            }
            else if (string.IsNullOrEmpty(this.txtWebsite.Text))
            {
                MessageBox.Show("Website Name is Missing");
            }
            else if (string.IsNullOrEmpty(this.txtPhysicalPath.Text))
            {
                MessageBox.Show("Website Physical Path is Missing");
            }
            else if (!bOneGradeFolderExists && !debuggerAttached)
            {
                MessageBox.Show("OneGradePlus Folder does not exist (it should be located same as this executable)");
            }
            else
            {
                // Values go into Global before InstallActions validates them, so they stay stored
                // even when that check returns an error.
                Global.SiteName = this.cboSites.SelectedItem.ToString();
                Global.WebsiteAppPoolName = this.txtAppPoolName.Text;
                Global.WebsiteName = this.txtWebsite.Text;
                Global.WebsitePhysicalPath = this.txtPhysicalPath.Text;
                Global.WindowsAuth = this.rdoWinAuth.Checked;
                Global.FormsAuth = this.rdoFormsAuth.Checked;
                Global.OAuth = this.rdoOAuth.Checked;


                // A null or empty string means the values passed; anything else is the message
                // shown to the user.
                string err = InstallActions.CheckNewWebSiteValues(Global.WebsiteAppPoolName, 
                    Global.SiteName, Global.WebsiteName, Global.WebsitePhysicalPath);

                if (string.IsNullOrEmpty(err))
                {
                    Global.DoesAppPoolExist = InstallActions.DoesAppPoolExist(Global.WebsiteAppPoolName);

                    Global.DoesWebsiteExist = InstallActions.DoesWebsiteExist(
                        Global.SiteName, Global.WebsiteName);

                    string portNum = InstallActions.GetWebsitePortNumber(Global.SiteName);
                    // Failures come back as text prefixed with ERROR:. Substring(6) drops exactly
                    // those six characters, so "ERROR:no binding" shows "no binding". Returning
                    // here leaves the form visible.
                    if (portNum.StartsWith("ERROR:"))
                    {
                        MessageBox.Show(portNum.Substring(6));
                        return;
                    }

                    Global.WebsitePort = portNum;

                    this.Hide();

                    // OAuth goes to its own step first. Otherwise the database step opens,
                    // pre-filled when a database server was already saved.
                    if (Global.OAuth)
                    {
                        var displayForm = new OAuthForm("NEW_WEBSITE");
                        displayForm.Closed += (s, args) => this.Close();
                        displayForm.Show();
                    }
                    else if (string.IsNullOrEmpty(Global.DatabaseServer))
                    {
                        var displayForm = new DatabaseForm("NEW_WEBSITE");
                        displayForm.Closed += (s, args) => this.Close();
                        displayForm.Show();
                    }
                    else
                    {
                        var displayForm = new DatabaseForm("NEW_WEBSITE",
                            Global.DatabaseServer, Global.DatabaseDatabase,
                            Global.DatabaseUser, Global.DatabasePassword,
                            Global.DatabaseDefaultTimeout);
                        displayForm.Closed += (s, args) => this.Close();
                        displayForm.Show();
                    }
                }
                else
                {
                    MessageBox.Show(err);
                }
            }
        }

        private void btnFolder_Click(object sender, EventArgs e)
        {
            // https://stackoverflow.com/questions/11729959/how-to-make-a-folder-browser-dialog-to-start-in-a-specific-folder
            string initialPath = txtPhysicalPath.Text;

            // if folder doesnt exist, start at the wwwroot folder
            if (!Directory.Exists(initialPath) && initialPath.ToUpper().StartsWith(@"C:\INETPUB\WWWROOT\"))
            {
                // Only a missing path under wwwroot falls back to the root; a missing path
                // elsewhere is passed to the dialog unchanged.
                initialPath = @"c:\inetpub\wwwroot\";
            }
            this.folderBrowserDialog1.ShowNewFolderButton = true;
            this.folderBrowserDialog1.SelectedPath = initialPath;
            if (folderBrowserDialog1.ShowDialog() == DialogResult.OK)
            {
                // The path box is read-only, so picking a folder here is the user's direct way to
                // change it; the label is refreshed afterward.
                this.txtPhysicalPath.Text = this.folderBrowserDialog1.SelectedPath;
                this.UpdatePhysicalLabel();
            }
        }

        private void UpdatePhysicalLabel()
        {
            if (System.IO.Directory.Exists(this.txtPhysicalPath.Text))
            {
                this.lblPhysicalPath.Text = "Website Physical Path";
            }
            else
            {
                this.lblPhysicalPath.Text = "Website Physical Path";
            }
        }

        /// <summary>
        /// Shows one message box per application path of the named site.
        /// </summary>
        private static void ShowWebsites(string hostname, string websiteName) {
            ServerManager serverManager = new ServerManager();
            var apps = serverManager.Sites[websiteName].Applications;

            // Application
            foreach (var app in apps) {
                MessageBox.Show(app.Path);
            }
        }

        private static void ShowSites(string hostname) {
            ServerManager serverManager = new ServerManager();

            // Site
            foreach (var site in serverManager.Sites) {
                MessageBox.Show(site.Name);
            }
        }

        /// <summary>
        /// Adds a site bound on port 80 for any address with the given host header; for example,
        /// host "testhost.example" gives binding "*:80:testhost.example". The pool is set as the
        /// default for applications added later and on each existing one, including the root
        /// created by Add. Nothing reaches IIS until CommitChanges.
        /// </summary>
        private static void CreateIISWebsite(string websiteName, string hostname, string phyPath, string appPool) {
            ServerManager serverManager = new ServerManager();
            var website = serverManager.Sites.Add(websiteName, "http", "*:80:" + hostname, phyPath);

            serverManager.Sites[websiteName].ApplicationDefaults.ApplicationPoolName = appPool;

            var apps = serverManager.Sites[websiteName].Applications;

            foreach (var app in apps) {
                app.ApplicationPoolName = appPool;
            }

            // save it
            serverManager.CommitChanges();
        }

        private void cboSites_SelectedIndexChanged(object sender, EventArgs e)
        {
            string selectedSiteName = this.cboSites.SelectedItem.ToString();

            this.UpdateSiteChanged(selectedSiteName);
        }

        /// <summary>
        /// Keeps the pool, and for folders under inetpub also the path, in step with the name. Only
        /// one kind of slash is removed: forward slashes if any, otherwise backslashes, so
        /// "my/site" becomes "mysite". The bare "/" used for a site root changes nothing.
        /// </summary>
        private void txtWebsite_TextChanged(object sender, EventArgs e)
        {
            // lets continue the path and appsite here
            string website = this.txtWebsite.Text;

            if (website != "/")
            {
                if (website.Contains("/"))
                {
                    website = this.txtWebsite.Text.Replace("/", "");
                }
                else if (website.Contains(@"\"))
                {
                    website = this.txtWebsite.Text.Replace(@"\", "");
                }

                // The match ignores case, and the folder becomes wwwroot plus the cleaned name;
                // for example, "shop" gives C:\inetpub\wwwroot\shop.
                if (this.txtPhysicalPath.Text.ToUpper().Contains("INETPUB"))
                {
                    this.txtPhysicalPath.Text = @"C:\inetpub\wwwroot\" + website;
                }

                this.txtAppPoolName.Text = website;
            }
        }

        /// <summary>
        /// Shows the manual IIS steps for this mode; the info buttons start hidden in the designer.
        /// </summary>
        private void btnWinAuthInfo_Click(object sender, EventArgs e)
        {
            MessageBox.Show("This requires futher IIS Setup:\n\n" +
                "Once the website has been created, please ensure " +
                "it only has 'Windows' Authentication Enabled (in IIS)");
        }

        private void btnFormsAuthInfo_Click(object sender, EventArgs e)
        {
            MessageBox.Show("This requires futher IIS Setup:\n\n" +
                "Once the website has been created, please ensure " +
                "it only has 'Anonymous' and 'Forms' Authentication Enabled " +
                " (in IIS)");
        }

        private void btnOAuthInfo_Click(object sender, EventArgs e)
        {
            MessageBox.Show("This requires futher IIS Setup:\n\n" +
                "Once the website has been created, please ensure " +
                "it only has 'Anonymous' Authentication Enabled " +
                " (in IIS)");
        }


        private void btnIIS_Click(object sender, EventArgs e)
        {
            try
            {
                string path = @"C:\Windows\System32\inetsrv\InetMgr.exe";

                if (System.IO.File.Exists(path))
                {
                    // Launches IIS Manager from its fixed system path; a start failure is caught
                    // and shown below.
                    Process.Start(path);
                }
                else
                {
                    MessageBox.Show("Could not find File: " + path);
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message);
            }
        }

        /// <summary>
        /// Disposes the designer's component container along with the form.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (this.components != null))
            {
                this.components.Dispose();
            }

            base.Dispose(disposing);
        }

        /// <summary>
        /// Designer layout: creates the controls and wires the site, website-name and button
        /// handlers. It starts with the IIS and info buttons hidden, the folder box read-only and
        /// Windows authentication checked.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager componentResourceManager =
                new System.ComponentModel.ComponentResourceManager(typeof(NewWebsiteForm));
            this.txtAppPoolName = new System.Windows.Forms.TextBox();
            this.label1 = new System.Windows.Forms.Label();
            this.cboWebsites = new System.Windows.Forms.Label();
            this.cboSites = new System.Windows.Forms.ComboBox();
            this.txtWebsite = new System.Windows.Forms.TextBox();
            this.label2 = new System.Windows.Forms.Label();
            this.btnNewWebsiteNext = new System.Windows.Forms.Button();
            this.lblPhysicalPath = new System.Windows.Forms.Label();
            this.txtPhysicalPath = new System.Windows.Forms.TextBox();
            this.lblMsg = new System.Windows.Forms.Label();
            this.label9 = new System.Windows.Forms.Label();
            this.folderBrowserDialog1 = new System.Windows.Forms.FolderBrowserDialog();
            this.btnFolder = new System.Windows.Forms.Button();
            this.rdoWinAuth = new System.Windows.Forms.RadioButton();
            this.rdoFormsAuth = new System.Windows.Forms.RadioButton();
            this.btnNewWebsitePrev = new System.Windows.Forms.Button();
            this.label4 = new System.Windows.Forms.Label();
            this.btnFormsAuthInfo = new System.Windows.Forms.Button();
            this.btnWinAuthInfo = new System.Windows.Forms.Button();
            this.btnIIS = new System.Windows.Forms.Button();
            this.btnOAuthInfo = new System.Windows.Forms.Button();
            this.rdoOAuth = new System.Windows.Forms.RadioButton();
            this.SuspendLayout();
            // 
            // txtAppPoolName
            // 
            this.txtAppPoolName.Font = new System.Drawing.Font("Microsoft Sans Serif", 10F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.txtAppPoolName.Location = new System.Drawing.Point(359, 216);
            this.txtAppPoolName.Name = "txtAppPoolName";
            this.txtAppPoolName.Size = new System.Drawing.Size(438, 26);
            this.txtAppPoolName.TabIndex = 5;
            this.txtAppPoolName.Text = "OneGradePlus";
            // 
            // label1
            // 
            this.label1.AutoSize = true;
            this.label1.Font = new System.Drawing.Font("Microsoft Sans Serif", 10F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.label1.Location = new System.Drawing.Point(146, 215);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(163, 20);
            this.label1.TabIndex = 2;
            this.label1.Text = "New App Pool Name";
            // 
            // cboWebsites
            // 
            this.cboWebsites.AutoSize = true;
            this.cboWebsites.Font = new System.Drawing.Font("Microsoft Sans Serif", 10F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.cboWebsites.Location = new System.Drawing.Point(146, 79);
            this.cboWebsites.Name = "cboWebsites";
            this.cboWebsites.Size = new System.Drawing.Size(114, 20);
            this.cboWebsites.TabIndex = 2;
            this.cboWebsites.Text = "Select IIS Site";
            // 
            // cboSites
            // 
            this.cboSites.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboSites.Font = new System.Drawing.Font("Microsoft Sans Serif", 10F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.cboSites.FormattingEnabled = true;
            this.cboSites.Location = new System.Drawing.Point(359, 73);
            this.cboSites.Name = "cboSites";
            this.cboSites.Size = new System.Drawing.Size(438, 28);
            this.cboSites.TabIndex = 1;
            this.cboSites.SelectedIndexChanged += new System.EventHandler(this.cboSites_SelectedIndexChanged);
            // 
            // txtWebsite
            // 
            this.txtWebsite.Font = new System.Drawing.Font("Microsoft Sans Serif", 10F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.txtWebsite.Location = new System.Drawing.Point(359, 126);
            this.txtWebsite.Name = "txtWebsite";
            this.txtWebsite.Size = new System.Drawing.Size(438, 26);
            this.txtWebsite.TabIndex = 2;
            this.txtWebsite.Text = "OneGradePlus";
            this.txtWebsite.TextChanged += new System.EventHandler(this.txtWebsite_TextChanged);
            // 
            // label2
            // 
            this.label2.AutoSize = true;
            this.label2.Font = new System.Drawing.Font("Microsoft Sans Serif", 10F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.label2.Location = new System.Drawing.Point(146, 124);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(157, 20);
            this.label2.TabIndex = 2;
            this.label2.Text = "New Website Name";
            // 
            // btnNewWebsiteNext
            // 
            this.btnNewWebsiteNext.Font = new System.Drawing.Font("Microsoft Sans Serif", 10F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.btnNewWebsiteNext.Location = new System.Drawing.Point(828, 414);
            this.btnNewWebsiteNext.Name = "btnNewWebsiteNext";
            this.btnNewWebsiteNext.Size = new System.Drawing.Size(125, 32);
            this.btnNewWebsiteNext.TabIndex = 9;
            this.btnNewWebsiteNext.Text = "Next";
            this.btnNewWebsiteNext.UseVisualStyleBackColor = true;
            this.btnNewWebsiteNext.Click += new System.EventHandler(this.btnNewWebsiteNext_Click);
            // 
            // lblPhysicalPath
            // 
            this.lblPhysicalPath.AutoSize = true;
            this.lblPhysicalPath.Font = new System.Drawing.Font("Microsoft Sans Serif", 10F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblPhysicalPath.Location = new System.Drawing.Point(146, 169);
            this.lblPhysicalPath.Name = "lblPhysicalPath";
            this.lblPhysicalPath.Size = new System.Drawing.Size(177, 20);
            this.lblPhysicalPath.TabIndex = 2;
            this.lblPhysicalPath.Text = "Website Physical Path";
            // 
            // txtPhysicalPath
            // 
            this.txtPhysicalPath.Font = new System.Drawing.Font("Microsoft Sans Serif", 10F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.txtPhysicalPath.Location = new System.Drawing.Point(359, 170);
            this.txtPhysicalPath.Name = "txtPhysicalPath";
            this.txtPhysicalPath.ReadOnly = true;
            this.txtPhysicalPath.Size = new System.Drawing.Size(438, 26);
            this.txtPhysicalPath.TabIndex = 3;
            this.txtPhysicalPath.Text = "C:\\inetpub\\wwwroot\\OneGradePlus";
            // 
            // lblMsg
            // 
            this.lblMsg.AutoSize = true;
            this.lblMsg.Font = new System.Drawing.Font("Microsoft Sans Serif", 12F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblMsg.Location = new System.Drawing.Point(28, 371);
            this.lblMsg.Name = "lblMsg";
            this.lblMsg.Size = new System.Drawing.Size(17, 25);
            this.lblMsg.TabIndex = 11;
            this.lblMsg.Text = ".";
            // 
            // label9
            // 
            this.label9.AutoSize = true;
            this.label9.Font = new System.Drawing.Font("Microsoft Sans Serif", 11F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.label9.Location = new System.Drawing.Point(95, 39);
            this.label9.Name = "label9";
            this.label9.Size = new System.Drawing.Size(178, 24);
            this.label9.TabIndex = 2;
            this.label9.Text = "Install New Website:";
            // 
            // btnFolder
            // 
            this.btnFolder.Location = new System.Drawing.Point(803, 170);
            this.btnFolder.Name = "btnFolder";
            this.btnFolder.Size = new System.Drawing.Size(35, 28);
            this.btnFolder.TabIndex = 4;
            this.btnFolder.Text = "...";
            this.btnFolder.UseVisualStyleBackColor = true;
            this.btnFolder.Click += new System.EventHandler(this.btnFolder_Click);
            // 
            // rdoWinAuth
            // 
            this.rdoWinAuth.AutoSize = true;
            this.rdoWinAuth.Checked = true;
            this.rdoWinAuth.Font = new System.Drawing.Font("Microsoft Sans Serif", 10F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.rdoWinAuth.Location = new System.Drawing.Point(358, 271);
            this.rdoWinAuth.Name = "rdoWinAuth";
            this.rdoWinAuth.Size = new System.Drawing.Size(98, 24);
            this.rdoWinAuth.TabIndex = 6;
            this.rdoWinAuth.TabStop = true;
            this.rdoWinAuth.Text = "Windows";
            this.rdoWinAuth.UseVisualStyleBackColor = true;
            // 
            // rdoFormsAuth
            // 
            this.rdoFormsAuth.AutoSize = true;
            this.rdoFormsAuth.Font = new System.Drawing.Font("Microsoft Sans Serif", 10F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.rdoFormsAuth.Location = new System.Drawing.Point(358, 304);
            this.rdoFormsAuth.Name = "rdoFormsAuth";
            this.rdoFormsAuth.Size = new System.Drawing.Size(78, 24);
            this.rdoFormsAuth.TabIndex = 7;
            this.rdoFormsAuth.Text = "Forms";
            this.rdoFormsAuth.UseVisualStyleBackColor = true;
            // 
            // btnNewWebsitePrev
            // 
            this.btnNewWebsitePrev.Font = new System.Drawing.Font("Microsoft Sans Serif", 10F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.btnNewWebsitePrev.Location = new System.Drawing.Point(7, 413);
            this.btnNewWebsitePrev.Name = "btnNewWebsitePrev";
            this.btnNewWebsitePrev.Size = new System.Drawing.Size(127, 33);
            this.btnNewWebsitePrev.TabIndex = 8;
            this.btnNewWebsitePrev.Text = "Previous";
            this.btnNewWebsitePrev.UseVisualStyleBackColor = true;
            this.btnNewWebsitePrev.Click += new System.EventHandler(this.btnNewWebsitePrev_Click);
            // 
            // label4
            // 
            this.label4.AutoSize = true;
            this.label4.Font = new System.Drawing.Font("Microsoft Sans Serif", 10F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.label4.Location = new System.Drawing.Point(146, 265);
            this.label4.Name = "label4";
            this.label4.Size = new System.Drawing.Size(115, 20);
            this.label4.TabIndex = 2;
            this.label4.Text = "Authentication";
            // 
            // btnFormsAuthInfo
            // 
            this.btnFormsAuthInfo.BackColor = System.Drawing.Color.Transparent;
            this.btnFormsAuthInfo.FlatAppearance.BorderSize = 0;
            this.btnFormsAuthInfo.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.btnFormsAuthInfo.ForeColor = System.Drawing.Color.Transparent;
            this.btnFormsAuthInfo.Image = global::EvreMex.Properties.Resources.icons8_info_18;
            this.btnFormsAuthInfo.Location = new System.Drawing.Point(557, 301);
            this.btnFormsAuthInfo.Name = "btnFormsAuthInfo";
            this.btnFormsAuthInfo.Size = new System.Drawing.Size(29, 27);
            this.btnFormsAuthInfo.TabIndex = 13;
            this.btnFormsAuthInfo.UseVisualStyleBackColor = false;
            this.btnFormsAuthInfo.Visible = false;
            this.btnFormsAuthInfo.Click += new System.EventHandler(this.btnFormsAuthInfo_Click);
            // 
            // btnWinAuthInfo
            // 
            this.btnWinAuthInfo.BackColor = System.Drawing.Color.Transparent;
            this.btnWinAuthInfo.FlatAppearance.BorderSize = 0;
            this.btnWinAuthInfo.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.btnWinAuthInfo.ForeColor = System.Drawing.Color.Transparent;
            this.btnWinAuthInfo.Image = global::EvreMex.Properties.Resources.icons8_info_18;
            this.btnWinAuthInfo.Location = new System.Drawing.Point(557, 267);
            this.btnWinAuthInfo.Name = "btnWinAuthInfo";
            this.btnWinAuthInfo.Size = new System.Drawing.Size(29, 27);
            this.btnWinAuthInfo.TabIndex = 12;
            this.btnWinAuthInfo.UseVisualStyleBackColor = false;
            this.btnWinAuthInfo.Visible = false;
            this.btnWinAuthInfo.Click += new System.EventHandler(this.btnWinAuthInfo_Click);
            // 
            // btnIIS
            // 
            this.btnIIS.Location = new System.Drawing.Point(804, 75);
            this.btnIIS.Name = "btnIIS";
            this.btnIIS.Size = new System.Drawing.Size(38, 28);
            this.btnIIS.TabIndex = 13;
            this.btnIIS.Text = "IIS";
            this.btnIIS.UseVisualStyleBackColor = true;
            this.btnIIS.Visible = false;
            this.btnIIS.Click += new System.EventHandler(this.btnIIS_Click);
            // 
            // btnOAuthInfo
            // 
            this.btnOAuthInfo.BackColor = System.Drawing.Color.Transparent;
            this.btnOAuthInfo.FlatAppearance.BorderSize = 0;
            this.btnOAuthInfo.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.btnOAuthInfo.ForeColor = System.Drawing.Color.Transparent;
            this.btnOAuthInfo.Image = global::EvreMex.Properties.Resources.icons8_info_18;
            this.btnOAuthInfo.Location = new System.Drawing.Point(557, 333);
            this.btnOAuthInfo.Name = "btnOAuthInfo";
            this.btnOAuthInfo.Size = new System.Drawing.Size(29, 27);
            this.btnOAuthInfo.TabIndex = 14;
            this.btnOAuthInfo.UseVisualStyleBackColor = false;
            this.btnOAuthInfo.Visible = false;
            this.btnOAuthInfo.Click += new System.EventHandler(this.btnOAuthInfo_Click);
            // 
            // rdoOAuth
            // 
            this.rdoOAuth.AutoSize = true;
            this.rdoOAuth.Font = new System.Drawing.Font("Microsoft Sans Serif", 10F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.rdoOAuth.Location = new System.Drawing.Point(358, 335);
            this.rdoOAuth.Name = "rdoOAuth";
            this.rdoOAuth.Size = new System.Drawing.Size(192, 24);
            this.rdoOAuth.TabIndex = 8;
            this.rdoOAuth.Text = "MS-OAuth 2.0 (Entra)";
            this.rdoOAuth.UseVisualStyleBackColor = true;
            // 
            // NewWebsiteForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(8F, 16F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(965, 458);
            this.Controls.Add(this.btnOAuthInfo);
            this.Controls.Add(this.rdoOAuth);
            this.Controls.Add(this.btnIIS);
            this.Controls.Add(this.btnFormsAuthInfo);
            this.Controls.Add(this.btnWinAuthInfo);
            this.Controls.Add(this.btnNewWebsitePrev);
            this.Controls.Add(this.rdoFormsAuth);
            this.Controls.Add(this.rdoWinAuth);
            this.Controls.Add(this.btnFolder);
            this.Controls.Add(this.lblMsg);
            this.Controls.Add(this.txtPhysicalPath);
            this.Controls.Add(this.btnNewWebsiteNext);
            this.Controls.Add(this.txtWebsite);
            this.Controls.Add(this.cboSites);
            this.Controls.Add(this.label9);
            this.Controls.Add(this.label4);
            this.Controls.Add(this.lblPhysicalPath);
            this.Controls.Add(this.label2);
            this.Controls.Add(this.cboWebsites);
            this.Controls.Add(this.label1);
            this.Controls.Add(this.txtAppPoolName);
            this.Icon = ((System.Drawing.Icon)(componentResourceManager.GetObject("$this.Icon")));
            this.MaximizeBox = false;
            this.Name = "NewWebsiteForm";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "OneGradePlus Installer - New Website";
            this.ResumeLayout(false);
            this.PerformLayout();

        }
    }
}
