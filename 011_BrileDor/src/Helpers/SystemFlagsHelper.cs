/*
 * Maps the AuthMode config string to SystemAuthType and reads boolean system flags from
 * SystemFlagsCache by numeric ID. The SystemFlagsID values are the IDs cast to int for that
 * lookup.
 */
using BrileDor.Cache;
using System;
using System.Linq;
using System.Web;
using TC.DAL;
using TC.DAL.DataMGT;
using TC.DAL.DataMGT.DTO;
using TC.DAL.Exceptions;

namespace BrileDor.Helpers
{
    public class SystemFlagsHelper
    {
        public enum SystemAuthType
        {
            DemoMode = 1,
            WindowsAuth = 2,
            FormsAuth = 3,
            OAuth = 4
        }

        public enum SystemFlagsID
        {
            DEPRECATED_UseWindowsAuthentication = 1, // deprecated
            AllowEnglishMathsStartingGradestobeenteredintoOneGradeWeb = 14,
            ShowInYearEffortGradesinWeb = 24,
            WebTraceOn = 125
        }


        public static bool Deprecated__GetSystemFlagBool(HttpContext context, SystemFlagsID flagID)
        {
            var flag = (SystemFlagsCache.GetSystemFlagByID((int)flagID));
            // An unknown flag ID throws MissingDataException. Its message text is fixed and does
            // not include the requested flagID.
            return flag == null ? throw new MissingDataException(string.Concat("Cannot Load SystemFlag UseWindowsAuthentication")) : flag.FlagValue;
        }

        /// <summary>
        /// Matching is case-insensitive, so "oauth" gives OAuth. Any value outside the four names,
        /// such as "Saml", throws instead of falling back to a default.
        /// </summary>
        public static SystemAuthType GetSystemAuthSetting()
        {
            SystemAuthType retval;

            string authMode = ConfigHelper.GetAuthMode();

            if (authMode.ToUpper() == "DEMO")
            {
                retval = SystemAuthType.DemoMode;
            }
            else if (authMode.ToUpper() == "WINDOWS")
            {
                retval = SystemAuthType.WindowsAuth;
            }
            else if (authMode.ToUpper() == "FORMS")
            {
                retval = SystemAuthType.FormsAuth;
            }
            else if (authMode.ToUpper() == "OAUTH")
            {
                retval = SystemAuthType.OAuth;
            }
            else
            {
                throw new Exception("Invalid AuthMode in config");
            }

            return retval;
        }



    }
}
