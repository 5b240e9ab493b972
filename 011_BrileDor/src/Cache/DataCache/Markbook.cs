/*
 * Markbook helpers: two licence checks and a background colour lookup for markbook structure
 * levels. The colour comes from the levels returned by DataHelper.RetrieveMarkbookStructureLevels
 * for the given request.
 */
using BrileDor.Helpers;
using BrileDor.Models;
using System;
using System.Collections.Generic;
using System.Web;
using TC.DAL.DataMGT;
using TC.DAL.DataMGT.DTO;
using TC.DAL.Utils;
using static TC.DALHelpers.MGRHelper;

namespace BrileDor.Cache.DataCache
{
    public class Markbook
    {
        /// <summary>
        /// The only difference from IsMarkbookLicensed is that the WebPlusMarkbookDisplay setting
        /// name is passed to IsProductLicensed instead of an empty string.
        /// </summary>
        public static bool IsMarkbookLicensedOrSettingAllowed(HttpContext context)
        {
            bool verify = false;

            OGWPermission.Products product = OGWPermission.Products.MarkBook;
            string systemSetting = SystemSettingsHelper.SystemSettingName.WebPlusMarkbookDisplay.ToString();
            verify = SecurityHelper.IsProductLicensed(context, product, systemSetting);

            return verify;
        }

        /// <summary>
        /// Passes an empty setting name, so only the product itself is given to the licence check.
        /// </summary>
        public static bool IsMarkbookLicensed(HttpContext context)
        {
            bool verify = false;

            OGWPermission.Products product = OGWPermission.Products.MarkBook;
            verify = SecurityHelper.IsProductLicensed(context, product, "");

            return verify;
        }

        /// <summary>
        /// Maps level 1 to "UNIT", level 2 to "ASSESSMENT" and level 3 to "CRITERIA". The match on
        /// Description ignores case because both sides are upper-cased. The first matching entry's
        /// BackgroundColour is returned. Any other level, no matching entry or an unsuccessful
        /// retrieval gives an empty string.
        /// </summary>
        public static string MarkbookMaintLevelColour(HttpContext context, int level)
        {
            string bgColour = "";

            var results = DataHelper.RetrieveMarkbookStructureLevels(context);
            if (results.Success)
            {
                var structureLevels = new List<MarkbookMaintTypeViewModel>();
                foreach (var dto in results.DTOlist)
                {
                    if (level == 1 && dto.Description.ToUpper() == "UNIT")
                    {
                        bgColour = dto.BackgroundColour;
                        break;
                    }
                    if (level == 2 && dto.Description.ToUpper() == "ASSESSMENT")
                    {
                        bgColour = dto.BackgroundColour;
                        break;
                    }
                    if (level == 3 && dto.Description.ToUpper() == "CRITERIA")
                    {
                        bgColour = dto.BackgroundColour;
                        break;
                    }
                }
            }

            return bgColour;
        }

    }
}
