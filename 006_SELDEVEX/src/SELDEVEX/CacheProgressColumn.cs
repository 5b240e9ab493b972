/*
 * Caches each progress column's description and default visibility for the whole application,
 * keyed by academic year and column number and stored as the text Description~ShowByDefault. The
 * two lookups split that text and fall back to a default when the entry is missing.
 */
using System;
using System.Collections.Generic;

namespace SELDEVEX
{
    public class CacheProgressColumn : baseStateManager<CacheProgressColumn>
    {
        protected override string CacheName
        {
            get { return "ProgressColumn"; }
        }

        protected override cacheType CacheType
        {
            get { return cacheType.Application; }
        }

        protected override List<string> KeyColumns
        {
            // Key order matters: a row with year A and column 3 is stored as ProgressColumn~A~3,
            // and the lookups below add the year first to match.
            get { return new List<string> { "AcademicYearID", "ProgressColumnNumber" }; }
        }

        protected override string SQLQuery
        {
            get { return "SELECT AcademicYearID, InYearGradeID AS ProgressColumnNumber, InYearGradeDescription + '~' + CAST([ShowByDefault] AS CHAR(1)) AS ProgressColumnData FROM InYearGradeSetting"; }
        }
      
        protected override List<QueryParameter> QueryParameters
        {
            get { return new List<QueryParameter>(); }
        }

        protected override string ValueColumn
        {
            get { return "ProgressColumnData"; }
        }

        public string ProgressColumnDescription(int InYearGradeID, string AcademicYearID)
        {
            List<string> KeyList = new List<string>();
            KeyList.Add(AcademicYearID);
            KeyList.Add(InYearGradeID.ToString());

            try
            {
                return GetCacheValue(KeyList).Split('~')[0];
            }
            catch
            {
                // A missing entry gives null, the Split throws, and the column is labelled with
                // its bare number instead.
                return InYearGradeID.ToString();
            }
        }

        public bool ProgressColumnEnabled(int InYearGradeID, string AcademicYearID)
        {
            List<string> KeyList = new List<string>();
            KeyList.Add(AcademicYearID);
            KeyList.Add(InYearGradeID.ToString());

            try
            {
                return GetCacheValue(KeyList).Split('~')[1] == "1";
            }
            catch
            {
                // Missing entries, and values with no second part, count as hidden.
                return false;
            }
        }
    }
}
