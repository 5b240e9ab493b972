/*
 * Holds static, process-wide settings that any code can read or overwrite at run time.
 */
namespace SELDEVEX
{
    public class GlobalSetting
    {
        private static string _AlviTecWebServiceAddress = "http://www.webservice.example";
        public static string AlviTecWebServiceAddress
        {
            get { return _AlviTecWebServiceAddress; }
            set { _AlviTecWebServiceAddress = value; }
        }

        /// <summary>
        /// ApplicationHelper.ApplicationStartup reads this flag to decide whether licence keys are
        /// checked.
        /// </summary>
        private static bool _RequiresLicence = true;
        public static bool RequiresLicence
        {
            get { return _RequiresLicence; }
            set { _RequiresLicence = value; }
        }

        public static string ProductName = "OneGrade";
        public static bool GridHasTallModeDefault = false;
        
    }
}
