/*
 * Caches, application-wide, the grade marked as default for ungraded points qualifications under
 * the single constant key '1', and returns it through DefaultGrade.
 */
using System.Collections.Generic;
namespace SELDEVEX
{
    public class CacheUngradedPointsGradeDefault : baseStateManager<CacheUngradedPointsGradeDefault>
    {

        protected override string CacheName
        {
            get { return "UngradedPointsGradeDefault"; }
        }

        protected override baseStateManager<CacheUngradedPointsGradeDefault>.cacheType CacheType
        {
            get { return baseStateManager<CacheUngradedPointsGradeDefault>.cacheType.Application; }
        }

        protected override List<string> KeyColumns
        {
            get { return new List<string> { "DefaultGrade" }; }
        }

        protected override string SQLQuery
        {
            // Every matching row gets key '1', so if several rows are flagged default, CacheData
            // overwrites the entry and the last row read wins.
            get { return "SELECT '1' AS DefaultGrade, Grade FROM UnGradedQualifications_PointsGrades WHERE DefaultGrade = 1"; }
        }

        protected override List<QueryParameter> QueryParameters
        {
            get { return new List<QueryParameter>(); }
        }

        protected override string ValueColumn
        {
            get { return "Grade"; }
        }

        public string DefaultGrade()
        {
            List<string> KeyList = new List<string>();
            // This literal must match the constant key produced by the query.
            KeyList.Add("1");
            return CodeLibrary.NZ( GetCacheValue(KeyList) ,"P");
        }
    }
}
