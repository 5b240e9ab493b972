using System;
using System.Windows.Forms;

namespace EvreMex
{
    static class Program
    {
        /// <summary>
        /// The wizard is a chain of forms: each one hides itself, shows the next and closes when
        /// the next one closes, so closing the last form ends the program.
        /// </summary>
        [STAThread]
        static void Main()
        {
            Application.EnableVisualStyles();
            Application.SetCompatibleTextRenderingDefault(false);
            Application.Run(new StartupForm(false));
        }
    }
}
