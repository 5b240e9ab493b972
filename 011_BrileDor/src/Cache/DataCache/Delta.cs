/*
 * Delta-tracking support for grid views: a licence check, category and flag lookups,
 * column-visibility rules and one system setting. The full category list and the flag list are
 * each loaded once through DeltaMGR and kept in the user's session under fixed keys. The heading,
 * title and hidden helpers take HttpContext.Current and read through those two loaders, so they
 * need a request that has session state. ClearDeltaFlagsList drops the stored flag list so that
 * the next lookup reloads it. The active-category list and the latest date do not use that caching
 * path.
 */
using BrileDor.Helpers;
using BrileDor.Models;
using System;
using System.Linq;
using System.Web;
using System.Web.Caching;
using TC.DAL.DataMGT;
using TC.DAL.DataMGT.DTO;
using TC.DAL.Utils;
using static TC.DALHelpers.MGRHelper;

namespace BrileDor.Cache.DataCache
{
    public class Delta
    {
        /// <summary>
        /// True only when SecurityHelper reports the DeltaTracking product as licensed; an empty
        /// string is passed as the setting name.
        /// </summary>
        public static bool IsDeltaAllowed(HttpContext context)
        {
            bool flag = false;

            if (SecurityHelper.IsProductLicensed(context, OGWPermission.Products.DeltaTracking, ""))
            {
                flag = true;
            }

            return flag;
        }

        /// <summary>
        /// Caches per session: the first call loads through DeltaMGR and stores the result under
        /// "DELTA_CATEGORIES_LIST", and later calls return that stored object. Category changes
        /// made later are not seen while the entry exists, and nothing in this class removes it.
        /// </summary>
        public static DeltaCategoryListDTO LoadAllDeltaCategoriesList(HttpContext context)
        {
            DeltaCategoryListDTO dlist = new DeltaCategoryListDTO();

            string key = "DELTA_CATEGORIES_LIST";
            var cache = context.Session[key];
            if (cache == null)
            {
                // get data from database and add to cache
                SessionParams sessionParams = SessionHelper.GetSessionParams(context, TimeoutTypes.Current);
                var mgr = new DeltaMGR(sessionParams);
                // Passes false, where LoadActiveDeltaCategoriesList passes true for the same call;
                // this cached list is the one every category lookup below reads.
                dlist = mgr.LoadAllDeltaCategories(false);
                context.Session[key] = dlist;
            }
            else
            {
                // cache hit
                dlist = (DeltaCategoryListDTO)cache;
            }

            // return
            return dlist;
        }

        /// <summary>
        /// Not cached: every call builds a new DeltaMGR from the current session parameters and
        /// loads the list again.
        /// </summary>
        public static DeltaCategoryListDTO LoadActiveDeltaCategoriesList(HttpContext context)
        {
            DeltaCategoryListDTO dlist = new DeltaCategoryListDTO();

            SessionParams sessionParams = SessionHelper.GetSessionParams(context, TimeoutTypes.Current);
            var mgr = new DeltaMGR(sessionParams);
            dlist = mgr.LoadAllDeltaCategories(true);

            // return
            return dlist;
        }

        /// <summary>
        /// Looks the sequence up in the cached full category list and returns its ShortDisplayName,
        /// or an empty string when no category has that sequence.
        /// </summary>
        public static string DeltaCategoryHeading(int seqID)
        {
            string retHeading = "";

            HttpContext context = HttpContext.Current;
            if (seqID == 1)
            {
                seqID = 1;
            }
            DeltaCategoryDTO getDTO = LoadAllDeltaCategoriesList(context).GetDeltaCategory(seqID);
            if (getDTO != null)
            {
                retHeading = getDTO.ShortDisplayName;
            }

            return retHeading;
        }

        /// <summary>
        /// Prefixes the category's DisplayName, so a category named Attendance gives "Category:
        /// Attendance"; an unknown sequence gives an empty string.
        /// </summary>
        public static string DeltaCategoryTitle(int seqID)
        {
            string retTitle = "";

            HttpContext context = HttpContext.Current;
            DeltaCategoryDTO getDTO = LoadAllDeltaCategoriesList(context).GetDeltaCategory(seqID);
            if (getDTO != null)
            {
                retTitle = "Category: " + getDTO.DisplayName;
            }

            return retTitle;
        }

        /// <summary>
        /// Without a mode the non-student rules apply.
        /// </summary>
        public static bool IsDeltaCategoryHidden(int seqID)
        {
            return IsDeltaCategoryHidden(seqID, false);
        }

        /// <summary>
        /// Takes the mode from the grid model, so modelData must not be null.
        /// </summary>
        public static bool IsDeltaCategoryHidden(int seqID, GroupGridViewModel modelData)
        {
            return IsDeltaCategoryModeHidden(seqID, modelData.Mode);
        }

        /// <summary>
        /// Turns the mode string into the student flag through SystemHelper.IsStudentMode, then
        /// applies the shared rules.
        /// </summary>
        public static bool IsDeltaCategoryModeHidden(int seqID, string mode)
        {
            if (SystemHelper.IsStudentMode(mode))
            {
                return IsDeltaCategoryHidden(seqID, true);
            }

            return IsDeltaCategoryHidden(seqID, false);
        }

        /// <summary>
        /// Defaults to hidden, so an unknown sequence is always hidden. A category is shown when it
        /// is active; in student mode it must also contribute to the student score. For example, an
        /// active category that does not contribute is shown to staff but hidden from students.
        /// </summary>
        public static bool IsDeltaCategoryHidden(int seqID, bool isStudentMode)
        {
            bool retVal = true;

            HttpContext context = HttpContext.Current;
            DeltaCategoryDTO getDTO = LoadAllDeltaCategoriesList(context).GetDeltaCategory(seqID);
            if (getDTO != null)
            {
                if (isStudentMode)
                {
                    if ((getDTO.IsActive) && (getDTO.ContributeToStudentScore))
                    {
                        retVal = false;
                    }
                }
                else
                {
                    if (getDTO.IsActive)
                    {
                        retVal = false;
                    }
                }
            }

            // return
            return retVal;
        }

        /// <summary>
        /// The external column is shown only when the external URL setting is neither null nor
        /// empty.
        /// </summary>
        public static bool IsDeltaExternalColHidden()
        {
            bool retVal = true;

            string urlSetting = Students.GetExternalURLSetting();
            if (!String.IsNullOrEmpty(urlSetting))
            {
                retVal = false;
            }

            // return
            return retVal;
        }

        /// <summary>
        /// Always true, so the watchlist column is hidden in every case.
        /// </summary>
        public static bool IsDeltaWatchlistColHidden()
        {
            return true;
        }

        /// <summary>
        /// Only reads the session value under "DELTA_LATEST_DATE" and returns its ToString(); an
        /// empty string is returned when nothing is stored there.
        /// </summary>
        public static string DeltaLatestDate()
        {
            string retVal = "";

            HttpContext context = HttpContext.Current;

            string datecacheKey = "DELTA_LATEST_DATE";
            var cache2 = context.Session[datecacheKey];
            if (cache2 != null)
            {
                retVal = cache2.ToString();
            }

            // return
            return retVal;
        }

        /// <summary>
        /// Follows the same session-cache pattern as the category list, under "DELTA_FLAGS_LIST";
        /// ClearDeltaFlagsList empties that key.
        /// </summary>
        public static DeltaFlagListDTO LoadDeltaFlagsList(HttpContext context)
        {
            DeltaFlagListDTO dlist = new DeltaFlagListDTO();

            string key = "DELTA_FLAGS_LIST";
            var cache = context.Session[key];
            if (cache == null)
            {
                // get data from database and add to cache
                SessionParams sessionParams = SessionHelper.GetSessionParams(context, TimeoutTypes.Current);
                var mgr = new DeltaMGR(sessionParams);
                dlist = mgr.LoadAllDeltaFlags(false);
                context.Session[key] = dlist;
            }
            else
            {
                // cache hit
                dlist = (DeltaFlagListDTO)cache;
            }

            // return
            return dlist;
        }

        /// <summary>
        /// Setting the key to null makes the next LoadDeltaFlagsList call take the load branch and
        /// store a fresh list.
        /// </summary>
        public static void ClearDeltaFlagsList(HttpContext context)
        {
            string key = "DELTA_FLAGS_LIST";
            context.Session[key] = null;
        }

        /// <summary>
        /// Flags are matched by system name, built from the sequence: 3 becomes
        /// "StudentFlagValue3". The first match decides the heading: ShortDisplayName, else
        /// DisplayName, else SystemName. With no match the result is an empty string.
        /// </summary>
        public static string DeltaFlagHeading(int seqID)
        {
            string retHeading = "";

            HttpContext context = HttpContext.Current;
            DeltaFlagListDTO allFlagsList = LoadDeltaFlagsList(context);
            if (allFlagsList != null)
            {
                int index = 0;
                string systemName = String.Format("StudentFlagValue{0}", seqID);
                foreach (DeltaFlagDTO dto in allFlagsList.DTOlist)
                {
                    index++;
                    string getName = dto.SystemName;
                    if (getName == systemName)
                    {
                        retHeading = dto.ShortDisplayName;
                        if (String.IsNullOrEmpty(retHeading))
                        {
                            retHeading = dto.DisplayName;
                        }
                        // Both branches stop at the first matching flag, so any later flag with
                        // the same system name is never read.
                        if (!String.IsNullOrEmpty(retHeading))
                        {
                            break;
                        }
                        else
                        {
                            retHeading = dto.SystemName;
                            break;
                        }
                    }
                }
            }

            return retHeading;
        }

        /// <summary>
        /// Uses the first flag whose system name matches, prefixing its DisplayName with "Flag: "
        /// even when that name is empty; with no match it returns an empty string.
        /// </summary>
        public static string DeltaFlagTitle(int seqID)
        {
            string retTitle = "";

            HttpContext context = HttpContext.Current;
            DeltaFlagListDTO allFlagsList = LoadDeltaFlagsList(context);
            if (allFlagsList != null)
            {
                int index = 0;
                string systemName = String.Format("StudentFlagValue{0}", seqID);
                foreach (DeltaFlagDTO dto in allFlagsList.DTOlist)
                {
                    index++;
                    string getName = dto.SystemName;
                    if (getName == systemName)
                    {
                        retTitle = "Flag: " + dto.DisplayName;
                        break;
                    }
                }
            }

            return retTitle;
        }

        /// <summary>
        /// Stays hidden unless the first flag matching "StudentFlagValue" plus the sequence is
        /// active; an inactive match or no match keeps it hidden.
        /// </summary>
        public static bool IsDeltaFlagHidden(int seqID)
        {
            bool retVal = true;

            HttpContext context = HttpContext.Current;
            DeltaFlagListDTO allFlagsList = LoadDeltaFlagsList(context);
            if (allFlagsList != null)
            {
                int index = 0;
                string systemName = String.Format("StudentFlagValue{0}", seqID);
                foreach (DeltaFlagDTO dto in allFlagsList.DTOlist)
                {
                    index++;
                    string getName = dto.SystemName;
                    if (getName == systemName)
                    {
                        if (!dto.IsActive)
                        {
                            break;
                        }
                        retVal = false;
                        break;
                    }
                }
            }

            return retVal;
        }

        /// <summary>
        /// Reads DeltaNumWeeksTrend, taking SettingValue, else DefaultValue, else "0", and returns
        /// it as a string without parsing.
        /// </summary>
        public static string DeltaChangeAgainstSetting()
        {
            string retVal = "0";

            SystemFlagDTO getData = SystemSettingsHelper.GetSystemValueByName("DeltaNumWeeksTrend");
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
