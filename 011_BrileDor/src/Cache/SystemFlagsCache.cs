/*
 * Caches system flags in session state and answers three configuration questions: flag lookup by
 * numeric ID, whether the authentication mode counts as Windows or demo, and which landing tab to
 * open. GetSystemFlagByID loads the flag list on first use through SetSystemFlagsCache, which
 * throws MissingDataException when the load fails.
 */
using System.Linq;
using System.Web;
using BrileDor.Cache.DataCache;
using BrileDor.Helpers;
using TC.DAL.DataMGT;
using TC.DAL.DataMGT.DTO;
using TC.DAL.Exceptions;

namespace BrileDor.Cache
{
    public class SystemFlagsCache
    {
        /// <summary>
        /// Each member has an explicit number, so reordering the members does not change their
        /// values.
        /// </summary>
        public enum SystemSettingFlags
        {
            MarkbookCanEditMarksRecordedByOthers = 29,          // allow to edit any mark, even th eone recorded by someone else   (YES/NO)
            MarkbookDefaultAutoSave = 30,                       // AutoSave Marks enabled by default for those teachers that have it in their permissions (YES/NO)
            OnlyMarkbookAdministratorsCanCreateMarkbook = 37,   // Those without MARKBOOK_ADMIN permission will not be able to create a Markbook  (YES/NO)
        }
        public static SystemFlagDTO GetSystemFlagByID(int key)
        {

            var mdto = (SystemFlagListDTO)HttpContext.Current.Session["SYSTEM_FLAGS_CACHE"];
            if (mdto == null)
            {
                SetSystemFlagsCache(HttpContext.Current);
                mdto = (SystemFlagListDTO)HttpContext.Current.Session["SYSTEM_FLAGS_CACHE"];
            }
            // Returns the first flag whose ID equals key, or null when there is none.
            return mdto.DTOlist.Where(x => x.ID == key).FirstOrDefault();

        }

        public static bool SetSystemFlagsCache(HttpContext context)
        {
            var dto = new SystemMGR(SessionHelper.GetSessionParams(context)).LoadSystemFlags();
            if (dto.Success)
            {
                HttpContext.Current.Session["SYSTEM_FLAGS_CACHE"] = dto ?? throw new MissingDataException("Cannot Load SystemFlags");
            }
            else
            {
                var friendlyMsg = dto.FriendlyMsg;
                var errMsg = dto.ErrMsg;
                // The message combines both texts; for example, a friendly message of "Load
                // failed" and an error of "timeout" give "Load failed (timeout)".
                throw new MissingDataException(friendlyMsg + " (" + errMsg + ")");
            }
            return true;
        }

        public static bool IsWindowsOrDemoAuth(HttpContext context)
        {
            var authVal = SystemFlagsHelper.GetSystemAuthSetting();
            // OAuth also returns true here, alongside demo mode and Windows authentication. Any
            // other mode returns false.
            if (authVal == SystemFlagsHelper.SystemAuthType.DemoMode || authVal == SystemFlagsHelper.SystemAuthType.WindowsAuth || authVal == SystemFlagsHelper.SystemAuthType.OAuth)
            {
                return true;
            }
            return false;
        }

        public static string GetLandingTabSetting()
        {
            var tabSetting = SystemSettingsHelper.GetLandingTab();
            // The comparisons are exact and case-sensitive before the final ToUpper, so a stored
            // "markbook" matches nothing and becomes "".
            if (tabSetting == "MARKBOOK") {
                if (!Markbook.IsMarkbookLicensed(HttpContext.Current))
                {
                    tabSetting = "";
                }
            }
            else if (tabSetting == "DELTA")
            {
                if (!Delta.IsDeltaAllowed(HttpContext.Current))
                {
                    tabSetting = "";
                }
            }
            else if (tabSetting == "ILP")
            {
                if (!ILP.IsILPAllowed(HttpContext.Current))
                {
                    tabSetting = "";
                }
            }
            else if (tabSetting == "SKILLS")
            {
                if (!Skills.IsSkillsAllowed())
                {
                    tabSetting = "";
                }
            }
            else if (tabSetting == "INYEAR") // DISABLED
            {
                // INYEAR always maps to "", the same as an unknown value.
                tabSetting = "";
            }
            else
            {
                tabSetting = "";
            }
            // Only MARKBOOK, DELTA, ILP or SKILLS can come back, each only when its module check
            // passes; every other case gives "".
            return tabSetting.ToUpper();
        }

    }
}
