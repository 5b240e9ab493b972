/*
 * Reads three string settings by name through SystemSettingsHelper and returns "" when a setting
 * is missing or has no usable value. The URL setting is skipped in favour of the ILP student URL
 * when ILP is allowed.
 */
using BrileDor.Models;
using TC.DAL.DataMGT;
using BrileDor.Helpers;
using TC.DAL.DataMGT.DTO;

namespace BrileDor.Cache.DataCache
{
    public class Students
    {
        /// <summary>
        /// Prefers SettingValue, then DefaultValue. For example, an empty SettingValue with a
        /// DefaultValue of "X" yields "X", and both empty yields "".
        /// </summary>
        public static string GetExternalTextSetting()
        {
            var settingText = "";
            var flag = SystemSettingsHelper.GetSystemValueByName("WebPlusExternalStudentText");
            // A missing setting leaves settingText as "".
            if (flag != null) // can be null
            {

                if (!string.IsNullOrEmpty(flag.SettingValue))
                {
                    settingText = flag.SettingValue;
                }
                else if (!string.IsNullOrEmpty(flag.DefaultValue))
                {
                    settingText = flag.DefaultValue;
                }
            }
            return settingText;
        }
        public static string GetExternalURLSetting()
        {
            var settingText = "";
            // When ILP is allowed, the URL comes from the ILP settings and
            // WebPlusExternalStudentURL is not read at all.
            if (ILP.IsILPAllowed(System.Web.HttpContext.Current))
            {
                settingText = ILP.GetILPStudentURLSetting();
            }
            else
            {
                var flag = SystemSettingsHelper.GetSystemValueByName("WebPlusExternalStudentURL");
                if (flag != null) // can be null
                {

                    if (!string.IsNullOrEmpty(flag.SettingValue))
                    {
                        settingText = flag.SettingValue;
                    }
                    else if (!string.IsNullOrEmpty(flag.DefaultValue))
                    {
                        settingText = flag.DefaultValue;
                    }
                }
            }
            return settingText;
        }

        /// <summary>
        /// Unlike the two methods above, this one never falls back to DefaultValue: a missing
        /// setting or an empty SettingValue gives "".
        /// </summary>
        public static string GetImpersonateStudentRefSetting()
        {
            var refValue = "";
            var flag = SystemSettingsHelper.GetSystemValueByName("WebPlusImpersonateStudentRef");
            if (flag != null) // can be null
            {
                if (!string.IsNullOrEmpty(flag.SettingValue))
                {
                    refValue = flag.SettingValue;
                }
                else
                {
                    refValue = "";
                }
            }
            return refValue;
        }
    }
}
