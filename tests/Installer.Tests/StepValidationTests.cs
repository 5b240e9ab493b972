/*
 * Checks the installer form's step validation without a database. Each test fills private controls
 * of a shown FormInstaller through reflection, selects a tab, and calls the private StepOptions
 * and StepValidation methods. A WinForms timer captures and closes any message box that validation
 * opens. The assembly attribute below runs every test in this assembly one at a time, because the
 * message boxes are found through the process-wide Application.OpenForms.
 */
using System;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace Installer.Tests
{
    /// <summary>
    /// FormInstaller.StepValidation on the steps that need no database: the page's groups are
    /// shown by StepOptions from the component choices, as btnNext does.
    /// </summary>
    public class StepValidationTests : IDisposable
    {
        private readonly FormInstaller form = new FormInstaller();

        /// <summary>
        /// xUnit makes a new class instance for each test, so each test shows its own form here and
        /// disposes it in Dispose.
        /// </summary>
        public StepValidationTests()
        {
            form.Show();
        }

        public void Dispose()
        {
            form.Dispose();
        }

        /// <summary>
        /// Reads a private field by name; a name that does not exist makes GetField return null,
        /// and the call then fails with a NullReferenceException.
        /// </summary>
        private T Get<T>(string name)
        {
            return (T)typeof(FormInstaller).GetField(name, BindingFlags.NonPublic | BindingFlags.Instance).GetValue(form);
        }

        private object Call(string method)
        {
            // Any exception from the invoked method reaches the test wrapped in a
            // TargetInvocationException.
            return typeof(FormInstaller).GetMethod(method, BindingFlags.NonPublic | BindingFlags.Instance).Invoke(form, null);
        }

        /// <summary>Enters the tab with the given choices, then validates it; returns the message shown, or null when it passes.</summary>
        private string Validate(string tab, bool install, bool database, bool website, params string[] environments)
        {
            // Both radio buttons are set explicitly, and the process agent is always left out, so
            // only the database and website choices vary.
            Get<RadioButton>("rbInstall").Checked = install;
            Get<RadioButton>("rbUpgrade").Checked = !install;
            Get<CheckBox>("chkComponentDatabase").Checked = database;
            Get<CheckBox>("chkComponentWebsite").Checked = website;
            Get<CheckBox>("chkComponentProcessAgent").Checked = false;
            DataGridView grid = Get<DataGridView>("grdEnvironments");
            grid.Rows.Clear();
            foreach (string environment in environments)
            {
                grid.Rows.Add(environment);
            }
            // The tab is selected before StepOptions runs, so StepOptions shows the groups of that
            // page.
            Get<TabControl>("tabSteps").SelectedTab = Get<TabPage>(tab);
            Call("StepOptions");

            string shown = null;
            using (Timer timer = new Timer { Interval = 50 })
            {
                timer.Tick += (s, e) =>
                {
                    foreach (Form box in Application.OpenForms.Cast<Form>().Where(f => f.GetType().Name == "MessageBoxForm" && f.Visible).ToList())
                    {
                        shown = (string)box.GetType().GetField("msgbox_text", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(box);
                        box.Close();
                    }
                };
                timer.Start();
                // StepValidation runs while the timer is active; any message box it opens is
                // modal, so the timer ticks inside that box's message loop.
                bool passed = (bool)Call("StepValidation");
                // Validation must fail exactly when it shows a message.
                Assert.Equal(passed, shown == null);
            }
            return shown;
        }

        [Theory]
        [InlineData("short12", "short12", "Please supply an Administrator Password of at least 8 characters")]
        [InlineData("password1", "password2", "The Administrator passwords do not match")]
        [InlineData("password1", "password1", null)]
        public void AdministratorPassword_NeedsEightCharactersAndTheSameConfirmation(string password, string confirmation, string message)
        {
            // The data file paths are filled in, so the cases differ only in the two password
            // fields.
            Get<TextBox>("txtDatabaseFilePathMDF").Text = "C:\\Data";
            Get<TextBox>("txtDatabaseFilePathLDF").Text = "C:\\Data";
            Get<TextBox>("txtAdministratorPassword").Text = password;
            Get<TextBox>("txtAdministratorPasswordConfirm").Text = confirmation;

            // "short12" has seven characters and fails the length rule; "password1" has nine and
            // passes unless the confirmation differs.
            Assert.Equal(message, Validate("tabInstallationOption", true, true, false, "OneGrade"));
        }

        [Theory]
        [InlineData(new string[0], "Please add at least one environment")]
        [InlineData(new[] { "OneGrade" }, null)]
        public void EnvironmentGrid_NeedsAtLeastOneEnvironment(string[] environments, string message)
        {
            // An upgrade of the website alone asks for no SQL Server login.
            Assert.Equal(message, Validate("tabServerDetail", false, false, true, environments));
        }

        [Theory]
        [InlineData(true, true, "already exists")]
        [InlineData(true, false, null)]
        [InlineData(false, true, null)]
        [InlineData(false, false, "does not exist")]
        public void WebsiteFolder_MustBeNewOnInstallAndPresentOnUpgrade(bool install, bool folderExists, string message)
        {
            // For an install, a "OneGrade" folder that already exists under the path is refused.
            // For an upgrade, a missing one is refused.
            string webAppFilePath = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName());
            Directory.CreateDirectory(webAppFilePath);
            if (folderExists)
            {
                Directory.CreateDirectory(Path.Combine(webAppFilePath, "OneGrade"));
            }
            Get<TextBox>("txtWebAppFilePath").Text = webAppFilePath;

            string shown = Validate("tabInstallationOption", install, false, true, "OneGrade");

            if (message == null)
            {
                Assert.Null(shown);
            }
            else
            {
                Assert.Contains(message, shown);
            }
        }
    }
}
