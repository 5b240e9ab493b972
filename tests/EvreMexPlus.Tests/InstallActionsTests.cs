/*
 * Exercises the installer's actions on a website folder and two of its forms. NewWebsite creates a
 * temporary folder, writes web.config into it from a template, and points the static
 * Global.WebsitePhysicalPath at that folder. The InstallActions calls take no path and then read
 * and rewrite that file, so NewWebsite must run first. The form tests point
 * IIS_APPLICATIONHOST_CONFIG at a file in an empty temporary folder, set the Global names, and
 * read private controls or message-box text by reflection.
 */
using System;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using TC.DALHelpers;
using Xunit;

namespace EvreMex.Tests
{
    public class InstallActionsTests
    {
        /// <summary>
        /// The template starts in Forms mode, both in the OGP_AUTH_MODE key and in system.web, and
        /// its {0} is swapped for the appSettings entries that a test passes in.
        /// </summary>
        private const string SampleWebConfig = @"<?xml version=""1.0"" encoding=""utf-8""?>
<configuration>
  <appSettings>
    <add key=""OGP_AUTH_MODE"" value=""FORMS"" />
    {0}
  </appSettings>
  <system.web>
    <authentication mode=""Forms"" />
  </system.web>
</configuration>";

        private static string NewFolder()
        {
            // Each call gets a new random folder under the temp path; nothing removes it
            // afterwards.
            string dir = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName());
            Directory.CreateDirectory(dir);
            return dir;
        }

        /// <summary>A website folder whose web.config holds the given appSettings entries.</summary>
        private static string NewWebsite(string settings)
        {
            Global.WebsitePhysicalPath = NewFolder();
            string webConfig = Path.Combine(Global.WebsitePhysicalPath, "web.config");
            File.WriteAllText(webConfig, SampleWebConfig.Replace("{0}", settings));
            return webConfig;
        }

        [Fact]
        public void NewWebsiteConfig_GetsAuthModeConnectionAndEncryptedPassword()
        {
            // The connection string holds placeholders, and the four separate keys start empty.
            string webConfig = NewWebsite(@"<add key=""OGP_CONNECTION_STRING"" value=""Server={SERVER};Database={DATABASE};User ID={USER};Password={PASSWORD};Trusted_Connection=False;"" />
    <add key=""OGP_CONNECTION_SERVER"" value="""" />
    <add key=""OGP_CONNECTION_DATABASE"" value="""" />
    <add key=""OGP_CONNECTION_USER"" value="""" />
    <add key=""OGP_CONNECTION_PASSWORD"" value="""" />");

            // Each action returns an empty string on success.
            Assert.Equal("", InstallActions.UpdateAuthenticationModeInConfig("Windows"));
            Assert.Equal("", InstallActions.UpdateConnectionFieldsWebsite("localhost", "OneGrade", "ogp", "s3cret"));
            Assert.Equal("", InstallActions.UpdateAuthModeSettingInConfig("WINDOWS"));
            Assert.Equal("", InstallActions.EncryptPasswordWebConfig());

            Assert.Contains(@"<authentication mode=""Windows"" />", File.ReadAllText(webConfig));
            Assert.Equal("WINDOWS", InstallActions.GetWebsiteConfigItemValue("OGP_AUTH_MODE"));
            Assert.Equal("localhost", InstallActions.GetWebsiteConfigItemValue("OGP_CONNECTION_SERVER"));
            Assert.Equal("OneGrade", InstallActions.GetWebsiteConfigItemValue("OGP_CONNECTION_DATABASE"));
            Assert.Equal("ogp", InstallActions.GetWebsiteConfigItemValue("OGP_CONNECTION_USER"));
            string password = InstallActions.GetWebsiteConfigItemValue("OGP_CONNECTION_PASSWORD");
            // The stored password is "ENCRYPTED:" followed by the legacy encryption of "s3cret",
            // not the plain text.
            Assert.Equal("ENCRYPTED:" + LegacyEncryptDecrypt.Encrypt("s3cret"), password);

            // A second run leaves an encrypted password as it is.
            Assert.Equal("", InstallActions.EncryptPasswordWebConfig());
            Assert.Equal(password, InstallActions.GetWebsiteConfigItemValue("OGP_CONNECTION_PASSWORD"));
        }

        [Fact]
        public void EncryptPasswordWebConfig_SplitsAFullConnectionStringIntoTheTemplateAndKeys()
        {
            // Only a full connection string is present here, with none of the separate keys.
            NewWebsite(@"<add key=""OGP_CONNECTION_STRING"" value=""Server=db1;Database=OneGrade;User ID=u1;Password=p1;"" />");

            Assert.Equal("", InstallActions.EncryptPasswordWebConfig());

            // The string is rewritten into the placeholder template, with Trusted_Connection=False
            // added even though the source had none. Its parts are moved into their own keys, and
            // the password is encrypted.
            Assert.Equal("Server={SERVER};Database={DATABASE};User ID={USER};Password={PASSWORD};Trusted_Connection=False;",
                InstallActions.GetWebsiteConfigItemValue("OGP_CONNECTION_STRING"));
            Assert.Equal("db1", InstallActions.GetWebsiteConfigItemValue("OGP_CONNECTION_SERVER"));
            Assert.Equal("u1", InstallActions.GetWebsiteConfigItemValue("OGP_CONNECTION_USER"));
            Assert.Equal("ENCRYPTED:" + LegacyEncryptDecrypt.Encrypt("p1"), InstallActions.GetWebsiteConfigItemValue("OGP_CONNECTION_PASSWORD"));
        }

        [Fact]
        public void WriteImportServiceSuffixToFile_ReplacesTheFileAndRefusesAMissingFolder()
        {
            string dir = NewFolder();
            // The old content "SERVICESUFFIX=OLD" must be replaced, not added to, which gives
            // "SERVICESUFFIX=B".
            File.WriteAllText(Path.Combine(dir, "ImportServiceSuffix.txt"), "SERVICESUFFIX=OLD");

            Assert.Equal("", InstallActions.WriteImportServiceSuffixToFile(dir, "B"));
            Assert.Equal("SERVICESUFFIX=B", File.ReadAllText(Path.Combine(dir, "ImportServiceSuffix.txt")));
            // A target folder that does not exist gives a message starting "TargetDir (" instead
            // of an exception.
            Assert.StartsWith("TargetDir (", InstallActions.WriteImportServiceSuffixToFile(Path.Combine(dir, "missing"), "B"));
        }
    

        [Fact]
        public void NewWebsiteForm_ReloadKeepsTheSavedAppPoolName()
        {
            string dir = NewFolder();
            // applicationHost.config is looked up in the empty temporary folder.
            Environment.SetEnvironmentVariable("IIS_APPLICATIONHOST_CONFIG", Path.Combine(dir, "applicationHost.config"));
            Global.SiteName = "Default Web Site";
            Global.WebsiteName = "Portal";
            Global.WebsiteAppPoolName = "PortalPool";
            Global.WebsitePhysicalPath = dir;
            using (var form = new NewWebsiteForm(true))
            {
                // With true passed, the form reloads the saved settings, and its private pool text
                // box must show the saved name "PortalPool".
                var pool = (TextBox)typeof(NewWebsiteForm).GetField("txtAppPoolName", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(form);
                Assert.Equal("PortalPool", pool.Text);
            }
        }

        [Fact]
        public void UpgradeWebsiteNext_StopsWhenThePayloadIsMissing()
        {
            string dir = NewFolder(), cwd = Directory.GetCurrentDirectory(), shown = null;
            Environment.SetEnvironmentVariable("IIS_APPLICATIONHOST_CONFIG", Path.Combine(dir, "applicationHost.config"));
            Global.SiteName = "Default Web Site";
            Global.WebsiteName = "OneGradePlus";
            Global.WebsitePhysicalPath = dir;
            // The payload folder "OneGradePlus" is looked for relative to the current directory,
            // and the empty temporary folder has none. The previous directory is saved in cwd and
            // restored afterwards.
            Directory.SetCurrentDirectory(dir);
            using (var form = new UpgradeWebsiteForm(true))
            using (var timer = new Timer { Interval = 50 })
            {
                form.Show();
                // The click handler blocks inside a modal message box. That box runs its own
                // message loop, which fires this timer every 50 ms. Each tick closes any visible
                // message-box form and keeps its text from the private msgbox_text field.
                timer.Tick += (s, e) =>
                {
                    foreach (Form box in Application.OpenForms.Cast<Form>().Where(f => f.GetType().Name == "MessageBoxForm" && f.Visible).ToList())
                    {
                        shown = (string)box.GetType().GetField("msgbox_text", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(box);
                        box.Close();
                    }
                };
                timer.Start();
                typeof(UpgradeWebsiteForm).GetMethod("btnUpgradeWebsiteNext_Click", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(form, new object[] { null, EventArgs.Empty });
            }
            Directory.SetCurrentDirectory(cwd);

            Assert.Equal("OneGradePlus Folder does not exist (it should be located same as this executable)", shown);
        }
    }
}
