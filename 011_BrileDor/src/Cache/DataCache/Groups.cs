/*
 * Keeps the current staff member's teaching groups for the selected academic year in the ASP.NET
 * session. The groups are fetched once through TeachingGroupsMGR and stored under
 * "SESSION_ALL_GROUPS_FOR_" plus the year. ClearAllgroups nulls the same key so the next
 * GetAllMyGroups call reloads. A separate method reads the flag about ad-hoc group creation by
 * administrators.
 */
using System.Collections.Generic;
using System.Web;
using BrileDor.Helpers;
using TC.DAL.DataMGT;
using TC.DAL.DataMGT.DTO;

namespace BrileDor.Cache.DataCache
{
    public static class Groups
    {

        #region public static List<TeachingGroupDTO> GetAllMyGroups(HttpContext context)        

        /// <summary>
        /// Loads groups in the "All" category for the logged-in staff ID. A failed load is not
        /// stored, so the method returns an empty list and retries on the next call. A cached entry
        /// must be a List&lt;TeachingGroupDTO&gt;, or the cast throws.
        /// </summary>
        public static List<TeachingGroupDTO> GetAllMyGroups(HttpContext context)
        {
            string category = "All";
            string year = SystemCache.GetSelectedYear();        
            string key = "SESSION_ALL_GROUPS_FOR_{YEAR}";
            if (key.Contains("{YEAR}"))
            {
                key = key.Replace("{YEAR}", year);
            }
            List<TeachingGroupDTO> list = new List<TeachingGroupDTO>();


            var data = context.Session[key];
            
            if (data == null)
            {
               
                UserDetsDTO login = SecurityHelper.GetUserLoginDetails(context);
                string connectionString = ConfigHelper.GetConnectionString();
                int timeoutSeconds = ConfigHelper.GetDataLoadTimeoutSeconds();
                string sessionID = SessionHelper.GetSessionId(context);
                                           
                TeachingGroupsMGR mgr = new TeachingGroupsMGR(SessionHelper.GetSessionParams(context, TC.DALHelpers.MGRHelper.TimeoutTypes.Medium));
                TeachingGroupListDTO dto = mgr.LoadGroupsForStaff(year, login.StaffIDInt, category);
                
                if (dto.Success)
                {
                    context.Session[key] = dto.DTOlist;
                    list = dto.DTOlist;
                }                                 
            }
            else
            {
                list = (List<TeachingGroupDTO>)data;
            }


            return list;
        }

        #endregion

        #region public static void ClearAllgroups(System.Web.HttpContext context)
        /// <summary>
        /// Clears only the entry for the currently selected year; lists cached while another year
        /// was selected stay in the session.
        /// </summary>
        public static void ClearAllgroups(System.Web.HttpContext context)
        {
            string year = SystemCache.GetSelectedYear();
            string key = "SESSION_ALL_GROUPS_FOR_{YEAR}";
            if (key.Contains("{YEAR}"))
            {
                key = key.Replace("{YEAR}", year);
            }

            context.Session[key] = null;
        }
        #endregion

        /// <summary>
        /// Returns the Groups_OnlyADsCreateAdhocGroups flag's value, or false when the flag is not
        /// found.
        /// </summary>
        public static bool IsOnlyAdministratorsCreateAdhocGroups()
        {
            bool isSuppress = false;
            SystemFlagDTO sfDto = SystemFlagsCache.GetSystemFlagByID((int)SystemFlags.Groups_OnlyADsCreateAdhocGroups);
            if (sfDto != null)
            {
                isSuppress = sfDto.FlagValue;
            }
            return isSuppress;
        }


    }
}
