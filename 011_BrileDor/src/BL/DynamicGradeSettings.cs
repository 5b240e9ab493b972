/*
 * Returns the dynamic criteria settings for a course from the application cache. On a miss it
 * loads them through MarkBookMGR, using session parameters built from the current HTTP request,
 * and caches the result for 30 minutes. Every read, write and removal uses the same per-course
 * key. RemoveFromCache drops that key so the next GetDynamicCriteria call for the course reloads.
 */
using BrileDor.Helpers;
using System.Threading.Tasks;
using TC.DAL.DataMGT;
using TC.DALHelpers;

using static BrileDor.AppCacheHelper;

namespace BrileDor.BL
{
    public class DynamicGradeSettings
    {
        public async Task<DynamicCriteria> GetDynamicCriteria(int courseId)
        {            
            var cacheKey = AppCacheKeys.DynamicCriteriaCourse_.ToString();

            var settings = AppCacheHelper.Get<DynamicCriteria>(getKey(courseId));
            if (settings != null) 
                return settings;

            settings = await GetDynamicCriteriaSettings(courseId);
            AppCacheHelper.Set<DynamicCriteria>(getKey(courseId), settings, System.TimeSpan.FromMinutes(30));

            return settings;
        }

        async Task<DynamicCriteria> GetDynamicCriteriaSettings(int courseId)
        {

            MGRHelper.SessionParams sessionParams = SessionHelper.GetSessionParams(
                SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, "MarkbookData", true, "", ""), MGRHelper.TimeoutTypes.Medium);

            MarkBookMGR markBookMGR = new MarkBookMGR(sessionParams);
            return await markBookMGR.GetDynamicCriteriaSettings(courseId);
        }

        /// <summary>
        /// Joins the enum member's name and the course ID, so course 42 gives
        /// "DynamicCriteriaCourse_42" and each course has its own cache entry.
        /// </summary>
        static string getKey(int courseId)
        {
            var cacheKey = AppCacheKeys.DynamicCriteriaCourse_.ToString();
            return string.Format("{0}{1}", cacheKey, courseId);
        }

        public static void RemoveFromCache(int courseId)
        {
            AppCacheHelper.Remove(getKey(courseId));
        }
    }
}
