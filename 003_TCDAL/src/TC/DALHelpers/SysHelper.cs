/*
 * SysInfoDetails is a plain holder whose values, flags included, are all strings, so callers
 * format and parse them themselves. SysHelper exposes one static version lookup.
 */
using TC.DAL.Exceptions;
using TC.DAL.DataMGT;

namespace TC.DALHelpers
{
    public class SysInfoDetails
    {
        public string Name1 { get; set; }
        public string Name2 { get; set; }
        public string Name3 { get; set; }
        public string Name4 { get; set; }
        public string IsAuthenticated { get; set; }
        public string LoggedInOneGrade { get; set; }
        public string UsernameOneGrade { get; set; }
        public string AuthTypeOneGrade { get; set; }
        public string ConfigAuthType { get; set; }
        public string AuthenticationType { get; set; }
        public string SystemFlagAuthType { get; set; }
        public string QueryStore { get; set; }
        public string InfoMsg { get; set; }
        public string ErrMsg { get; set; }
    }

    public class SysHelper
    {
        public static string GetSystemversion()
        {
            return "";
        }

    }
} 
