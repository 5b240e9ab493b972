/*
 * Lets the user pick an installed import service, or type its name, and shows that service's
 * status and executable path. Each time the selection changes or focus leaves the box, the name is
 * checked against the service-name prefix and the text after that prefix is stored in Global as
 * the suffix. The status shown is then looked up for the name rebuilt from that suffix. Next
 * repeats the check, stores the service folder in Global and opens the confirmation step.
 */
using System;
using System.ServiceProcess;
using System.Windows.Forms;

namespace EvreMex
{
    /// <summary>
    /// Upgrade of an installed import service: picks the service (OneGradeImportService or
    /// OneGradeImportService_&lt;suffix&gt;), which sets Global.ImportServiceSuffix and the
    /// service folder Global.ImportServicePath.
    /// </summary>
    public class UpgradeImportService : Form
    {
        /// <summary>
        /// An editable combo, so a name that is not in the list can also be typed.
        /// </summary>
        private ComboBox cboServices;
        private Label lblServiceStatus;

        /// <param name="reload">Coming back from a later step: the service chosen before is shown again.</param>
        public UpgradeImportService(bool reload)
        {
            WizardControls.Setup(this, "Upgrade Import Service");
            WizardControls.AddLabel(this, "Upgrade Existing Import Service:", 95, 40);
            WizardControls.AddLabel(this, "Import Service Name", 60, 103);
            cboServices = new ComboBox { Location = new System.Drawing.Point(300, 100), Width = 440 };
            Controls.Add(cboServices);
            // The label's text starts empty and is filled by the status lookup or by an error
            // message; its maximum width makes long text wrap.
            lblServiceStatus = WizardControls.AddLabel(this, "", 300, 150);
            lblServiceStatus.MaximumSize = new System.Drawing.Size(480, 0);
            WizardControls.AddNavigation(this, btnUpgradeImportServicePrev_Click, "Next", btnUpgradeImportServiceNext_Click);

            // If listing the services fails, the form stays usable: the list is empty and the
            // label shows the reason.
            try
            {
                foreach (ServiceController service in ImportServiceActions.GetInstalledServicesWithPrefix())
                {
                    cboServices.Items.Add(service.ServiceName);
                }
            }
            catch (Exception ex)
            {
                lblServiceStatus.Text = "Unable to list the installed services: " + ex.Message;
            }

            // On a reload, or when nothing was found, the box shows the name built from the stored
            // suffix; otherwise the first service found is selected.
            if (reload || cboServices.Items.Count == 0)
            {
                cboServices.Text = Global.ImportServiceNameWithSuffix();
            }
            else
            {
                cboServices.SelectedIndex = 0;
            }
            // The handlers are attached after the first value is set, so the status is worked out
            // once by the direct call below rather than by an event.
            cboServices.SelectedIndexChanged += (s, e) => ShowServiceStatus();
            cboServices.Leave += (s, e) => ShowServiceStatus();
            ShowServiceStatus();
        }

        /// <summary>Sets the suffix from the service name; false when the name is not an import service's.</summary>
        private bool SetImportServiceSuffix()
        {
            string name = cboServices.Text.Trim();
            // The prefix match ignores case.
            if (!name.ToUpper().StartsWith(Global.ImportServiceNamePrefix.ToUpper()))
            {
                return false;
            }
            // The suffix is what follows the prefix, with leading underscores removed. For a
            // prefix P, "P_North" gives "North" and "P" alone gives "". This call changes Global
            // even when it is only made to show the status.
            Global.ImportServiceSuffix = name.Substring(Global.ImportServiceNamePrefix.Length).TrimStart('_');
            return true;
        }

        private void ShowServiceStatus()
        {
            // For a name without the prefix, the label keeps whatever it showed before.
            if (!SetImportServiceSuffix())
            {
                return;
            }
            try
            {
                lblServiceStatus.Text = ImportServiceActions.GetServiceStatusMsg() + Environment.NewLine
                    + ImportServiceActions.GetServicePathIncFilename(Global.ImportServiceNameWithSuffix());
            }
            catch (Exception ex)
            {
                lblServiceStatus.Text = "Unable to read the service status: " + ex.Message;
            }
        }

        private void btnUpgradeImportServicePrev_Click(object sender, EventArgs e)
        {
            // Reload mode makes the start step show the import-service choice again.
            WizardControls.ShowNext(this, new StartupForm(true));
        }

        private void btnUpgradeImportServiceNext_Click(object sender, EventArgs e)
        {
            if (!SetImportServiceSuffix())
            {
                MessageBox.Show("The Import Service Name must start with " + Global.ImportServiceNamePrefix);
                return;
            }

            // The folder of the installed service; the default folder when Windows cannot tell it.
            string path = ImportServiceActions.GetServicePathNoFilename(Global.ImportServiceNameWithSuffix());
            // For example, "C:\Svc\" is stored as "C:\Svc".
            Global.ImportServicePath = path.StartsWith("Error:") ? Global.ImportServicePathWithSuffix() : path.TrimEnd('\\');

            WizardControls.ShowNext(this, new ConfirmForm());
        }
    }
}
