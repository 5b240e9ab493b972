/*
 * Reports whether each of four labels should be hidden by reading the configured name through
 * ScriptCache and treating a null or empty name as hidden.
 */
using BrileDor.Models;
using System.Web;
using BrileDor.Helpers;
using TC.DAL.DataMGT;
using TC.DAL.DataMGT.DTO;
using TC.DAL.Exceptions;

namespace BrileDor.Cache.DataCache
{
    public class General
    {
        /// <summary>
        /// Returns true when ScriptCache.GetNTGName gives null or "", and false for any non-empty
        /// name.
        /// </summary>
        public static bool IsNTGhidden()
        {
            var isHidden = false;
            var ntgName = ScriptCache.GetNTGName();
            if (string.IsNullOrEmpty(ntgName))
            {
                isHidden = true;
            }
            return isHidden;
        }
        /// <summary>
        /// Applies the same rule to the NTG Plus name.
        /// </summary>
        public static bool IsNTGPlusHidden()
        {
            var isHidden = false;
            var _NTGPlusName = ScriptCache.GetNTGPlusName();
            if (string.IsNullOrEmpty(_NTGPlusName))
            {
                isHidden = true;
            }
            return isHidden;
        }
        public static bool IsPTGhidden()
        {
            var isHidden = false;
            var _PTGName = ScriptCache.GetPTGName();
            if (string.IsNullOrEmpty(_PTGName))
            {
                isHidden = true;
            }
            return isHidden;
        }
        /// <summary>
        /// Applies the same rule to the department name from ScriptCache.GetDepartmentName.
        /// </summary>
        public static bool IsDepthidden()
        {
            var isHidden = false;
            var _DTGName = ScriptCache.GetDepartmentName();
            if (string.IsNullOrEmpty(_DTGName))
            {
                isHidden = true;
            }
            return isHidden;
        }

    }
}
