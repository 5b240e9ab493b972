/*
 * Starts the installer's Windows Forms window and exposes its settings, each read from the
 * application config's appSettings on every access.
 */
using System;
using System.Configuration;
using System.Windows.Forms;

namespace Installer
{
    static class Program
    {
        /// <summary>
        /// Windows Forms needs a single-threaded apartment for COM-based features such as common
        /// dialogs.
        /// </summary>
        [STAThread]
        static void Main()
        {
            Application.EnableVisualStyles();
            // Must run before any window is created; false selects GDI text rendering.
            Application.SetCompatibleTextRenderingDefault(false);
            Application.Run(new FormInstaller());
        }
    }

    public static class ConfigSetting
    {
        public static String InstallerVersion
        {
            get
            {
                return ConfigurationManager.AppSettings["InstallerVersion"];
            }
        }

        public static String MinimumUpgradeVersion
        {
            get
            {
                return ConfigurationManager.AppSettings["MinimumUpgradeVersion"];
            }
        }

        public static String ProductName
        {
            get
            {
                // The key contains a space and must match the config entry exactly; a missing key
                // yields null.
                return ConfigurationManager.AppSettings["Product Name"];
            }
        }

        public static String ProductCode
        {
            get
            {
                return ConfigurationManager.AppSettings["Product Code"];
            }
        }
    }
}
