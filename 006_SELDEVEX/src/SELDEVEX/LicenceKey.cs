/*
 * Reads licence status from application-level values stored under keys such as "LicenceVA".
 * IsValid gives a yes/no answer, GetLicenceValidity parses the stored text into the enum, and
 * ValidLicenceString lists every licence type that IsValid accepts. Callers elsewhere in the
 * document use IsValid to gate pages.
 */
using System;
using System.Web;

namespace SELDEVEX
{
    public class LicenceKey
    {
        public LicenceKey()
        {

        }
        public String Module { get; set; }
        public Boolean Valid { get; set; }
        public Int32 Users { get; set; }
        public LicenceValidity Validity { get; set; }

        public enum LicenceType {
            VA = 1, 
            EM = 2,
            WM = 3
        }

        public enum LicenceValidity
        {
            Valid,
            Invalid,
            Expired
        }

        /// <summary>
        /// Returns false when the key is missing or its value is exactly "Invalid". Any other
        /// stored text, including "Expired", returns true.
        /// </summary>
        public static Boolean IsValid(LicenceType LicenceType)
        {
            String ApplicationName = "Licence" + LicenceType.ToString();
            if (ApplicationHelper.HasApplicationValue(ApplicationName))
            {
                return ApplicationHelper.GetApplicationValue(ApplicationName) == LicenceValidity.Invalid.ToString() ? false : true;
            }
            else
            {
                return false;
            }
        }

        /// <summary>
        /// Enum.Parse throws if the stored text is not a LicenceValidity member name. A missing key
        /// returns Invalid.
        /// </summary>
        public static LicenceValidity GetLicenceValidity(LicenceType LicenceType)
        {
            String ApplicationName = "Licence" + LicenceType.ToString();
            if (ApplicationHelper.HasApplicationValue(ApplicationName))
            {
                return (LicenceValidity)Enum.Parse(typeof(LicenceValidity), ApplicationHelper.GetApplicationValue(ApplicationName));
            }
            else
            {
                return LicenceValidity.Invalid;
            }
        }

        /// <summary>
        /// Example: if VA and WM pass IsValid, the result is "VA,WM". If none pass, it is "No
        /// Licence".
        /// </summary>
        public static String ValidLicenceString()
        {
            String Result = String.Empty;

            Array t = Enum.GetValues(typeof(LicenceKey.LicenceType));
            foreach (LicenceType i in t)
            {
                if (IsValid(i))
                {
                    Result += i.ToString().Replace("Licence", "");
                    Result += ","; 
                }
            }

            if (Result.Length > 0)
            {
                return Result.TrimEnd(new char[] { ',' });
            }
            else
            {
                return "No Licence";
            }
           
        }
    }
}
