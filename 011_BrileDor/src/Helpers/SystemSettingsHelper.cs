/*
 * Reads system settings from a per-session SystemFlagListDTO stored under "SYSTEM_VALUES_CACHE".
 * SystemMGR loads it the first time a lookup finds it missing. The typed getters fall back from
 * SettingValue to DefaultValue to a hard-coded default. UpdateSettingValue changes only the cached
 * entry in session; nothing here writes it back, and ClearSessionCache drops the cache so it
 * reloads.
 */
using System;
using System.Linq;
using System.Data;
using System.Web;
using TC.DAL;
using TC.DAL.DataMGT;
using TC.DAL.DataMGT.DTO;
using TC.DAL.Exceptions;
using static TC.DALHelpers.MGRHelper;
using BrileDor.Helpers;

namespace BrileDor.Helpers
{
    public class SystemSettingsHelper
    {
        public enum SystemSettingName
        { 
            WebPlusSkillsDisplay = 8,
            WebPlusMarkbookCompleteTickColour = 32,
            WebPlusMarkbookCompleteBgdColour = 33,
            WebPlusMarkbookDisplay = 34
        }

        /// <summary>
        /// A missing setting, or one with both values empty, is compared as "HIDE". So
        /// IsSettingValue(x, "hide") is true for an absent setting. The comparison ignores case.
        /// </summary>
        public static bool IsSettingValue(string settingName, string requiredValue)
        {
            bool retval = false;

            string settingValue = "HIDE";

            var setting = GetSystemValueByName(settingName);
            if(setting != null)
            {
                if (!string.IsNullOrEmpty(setting.SettingValue))
                {
                    settingValue = setting.SettingValue;
                }
                else if (!string.IsNullOrEmpty(setting.DefaultValue))
                {
                    settingValue = setting.DefaultValue;
                }
            }

            retval = string.Equals(settingValue, requiredValue, StringComparison.OrdinalIgnoreCase);

            return retval;
        }


        public static SystemFlagDTO GetSystemValueByName(string key)
        {
            var systemValues = (SystemFlagListDTO)HttpContext.Current.Session["SYSTEM_VALUES_CACHE"];

            if (systemValues == null)
            {
                // SetSystemValuesCache throws on a failed load, so reaching the re-read means the
                // cache was just stored.
                SetSystemValuesCache(HttpContext.Current);
                systemValues = (SystemFlagListDTO)HttpContext.Current.Session["SYSTEM_VALUES_CACHE"];
            }

            // The name match is exact and case-sensitive, unlike UpdateSettingValue; the first
            // match wins, and no match gives null.
            return systemValues.DTOlist.Where(x => x.Name == key).FirstOrDefault();
        }

        public static SystemFlagDTO GetSystemValueByID(int key)
        {
            var systemValues = (SystemFlagListDTO)HttpContext.Current.Session["SYSTEM_VALUES_CACHE"];

            if (systemValues == null)
            {
                SetSystemValuesCache(HttpContext.Current);
                systemValues = (SystemFlagListDTO)HttpContext.Current.Session["SYSTEM_VALUES_CACHE"];
            }

            return systemValues.DTOlist.Where(x => x.ID == key).FirstOrDefault();
        }

        /// <summary>
        /// Builds params from the passed context but stores the result in
        /// HttpContext.Current.Session. A failed load throws MissingDataException as "friendly
        /// (error)"; otherwise it returns true.
        /// </summary>
        public static bool SetSystemValuesCache(HttpContext context)
        {
            var sessionParams = SessionHelper.GetSessionParams(context, TimeoutTypes.DataLoad);
            var sysMGR = new SystemMGR(sessionParams);
            var retval = sysMGR.LoadSystemValues();

            if (retval.Success)
            {
                HttpContext.Current.Session["SYSTEM_VALUES_CACHE"] = retval ?? throw new MissingDataException(string.Concat("Cannot Load SystemValues"));
            }
            else
            {
                var friendlyMsg = retval.FriendlyMsg;
                var errMsg = retval.ErrMsg;

                throw new MissingDataException(friendlyMsg + " (" + errMsg + ")");
            }

            return true;
        }

        public static bool UpdateSettingValue(string flagName, string newValue)
        {
            bool retval = false;

            // No load is triggered here: if the cache is not loaded yet, or no name matches
            // (case-insensitive), it returns false.
            var systemValues = (SystemFlagListDTO)HttpContext.Current.Session["SYSTEM_VALUES_CACHE"];
            if(systemValues != null)
            {
                foreach (SystemFlagDTO flag in systemValues.DTOlist)
                {
                    if (flag.Name.ToUpper() == flagName.ToUpper())
                    {
                        flag.SettingValue = newValue;
                        retval = true;
                        break;
                    }
                }
            }

            return retval;
        }

        public static int GetMarkbookStatsDaysGrace()
        {
            int retval = 14; // Default

            string flagValue = "";

            var flag = GetSystemValueByName("WebPlusMarkbookStatsDaysGrace");

            if (flag != null)
            {
                if (!string.IsNullOrEmpty(flag.SettingValue))
                {
                    flagValue = flag.SettingValue;
                }
                else if (!string.IsNullOrEmpty(flag.DefaultValue))
                {
                    flagValue = flag.DefaultValue;
                }

                if (!string.IsNullOrEmpty(flagValue))
                {
                    // TryParse sets retval to 0 on failure, so "abc" gives 0 rather than the
                    // default 14, while "7" gives 7.
                    int.TryParse(flagValue, out retval);
                }
            }

            return retval;
        }

        public static string GetLandingTab()
        {
            string retval = "INYEAR"; // Default

            string flagValue = "";

            var flag = GetSystemValueByName("WebPlusLandingTab");

            if (flag != null)
            {
                if (!string.IsNullOrEmpty(flag.SettingValue))
                {
                    flagValue = flag.SettingValue;
                }
                else if (!string.IsNullOrEmpty(flag.DefaultValue))
                {
                    flagValue = flag.DefaultValue;
                }

                if (!string.IsNullOrEmpty(flagValue))
                {
                    retval = flagValue;
                }
            }

            // Returned upper-cased, so a stored "markbook" comes back as "MARKBOOK".
            return retval.ToUpper();
        }

        public static int GetMaxStudentsAllowed()
        {
            int retval = 2000; // Default

            string flagValue = "";

            var flag = GetSystemValueByName("WebPlusMaxAllowedStudentsGrid");

            if (flag != null)
            {
                if (!string.IsNullOrEmpty(flag.SettingValue))
                {
                    flagValue = flag.SettingValue;
                }
                else if (!string.IsNullOrEmpty(flag.DefaultValue))
                {
                    flagValue = flag.DefaultValue;
                }

                if (!string.IsNullOrEmpty(flagValue))
                {
                    // As with days grace, an unparsable value gives 0, not 2000.
                    int.TryParse(flagValue, out retval);
                }
            }

            return retval;
        }

    }
}
