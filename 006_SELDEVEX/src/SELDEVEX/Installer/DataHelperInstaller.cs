/*
 * Overrides the base data helper so the logged-in user it reports is always the fixed name
 * "Installer".
 */
namespace SELDEVEX.Installer
{
    public class DataHelperInstaller : DataHelper
    {
        protected override string GetLoggedInUser()
        {
            return "Installer";
        }
    }
}
