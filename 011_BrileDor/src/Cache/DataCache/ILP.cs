/*
 * Reports whether the ILP product is licensed and reads two ILP URL system settings. Each setting
 * read uses SettingValue, falls back to DefaultValue when that is empty, and returns an empty
 * string when neither is set or the setting is not found.
 */
using System;
using System.Web;
using BrileDor.Helpers;
using BrileDor.Models;
using TC.DAL.DataMGT.DTO;
using TC.DAL.Utils;

namespace BrileDor.Cache.DataCache
{
    public class ILP
    {
        /// <summary>
        /// Licence check for the ILP product with no setting name passed; false unless
        /// SecurityHelper reports it licensed.
        /// </summary>
        public static bool IsILPAllowed(HttpContext context)
        {
            bool retVal = false;

            if (SecurityHelper.IsProductLicensed(context, OGWPermission.Products.ILP, ""))
            {
                retVal = true;
            }

            return retVal;
        }

        /// <summary>
        /// Reads WebPlusILPStudentURL: SettingValue first, then DefaultValue, else an empty string.
        /// </summary>
        public static string GetILPStudentURLSetting()
        {
            string retVal = "";

            SystemFlagDTO getData = SystemSettingsHelper.GetSystemValueByName("WebPlusILPStudentURL");
            if (getData != null)
            {
                if (!String.IsNullOrEmpty(getData.SettingValue))
                {
                    retVal = getData.SettingValue;
                }
                else if (!String.IsNullOrEmpty(getData.DefaultValue))
                {
                    retVal = getData.DefaultValue;
                }
            }

            return retVal;
        }

        /// <summary>
        /// Same fallback as the student URL, applied to WebPlusILPPreviewURL.
        /// </summary>
        public static string GetILPPreviewURLSetting()
        {
            string retVal = "";

            SystemFlagDTO getData = SystemSettingsHelper.GetSystemValueByName("WebPlusILPPreviewURL");
            if (getData != null)
            {
                if (!String.IsNullOrEmpty(getData.SettingValue))
                {
                    retVal = getData.SettingValue;
                }
                else if (!String.IsNullOrEmpty(getData.DefaultValue))
                {
                    retVal = getData.DefaultValue;
                }
            }

            return retVal;
        }

    }
}
