/*
 * Caches the AcademicYear table for the whole application, keyed by academic year code. The query
 * packs each row's numeric ID and Visible flag into one '~'-joined string, so a row with ID 12 and
 * Visible 1 is stored as "12~1". Both public methods fetch that string through GetCacheValue,
 * split it on '~' and read one position.
 */
using System;
using System.Collections.Generic;
using System.Web;

namespace SELDEVEX
{
    public class CacheAcademicYear : baseStateManager<CacheAcademicYear>
    {
        #region baseStateManager Overrides
        protected override string CacheName
        {
            get
            {
                return "AcademicYear";
            }
        }

        protected override cacheType CacheType
        {
            get
            {
                return cacheType.Application;
            }
        }

        protected override List<string> KeyColumns
        {
            get
            {
                List<string> columns = new List<string>();
                columns.Add("AcademicYearCode");
                return columns;
            }
        }

        protected override string SQLQuery
        {
            get
            {
                // VARCHAR(11) is wide enough for any int including its sign; for example,
                // -2147483648 is 11 characters.
                return "SELECT AcademicYearID AS AcademicYearCode, CAST([ID] AS VARCHAR(11)) + '~' + CAST([Visible] AS CHAR(1)) AS AcademicYearData FROM AcademicYear";
            }
        }

        protected override List<QueryParameter> QueryParameters
        {
            get
            {
                return new List<QueryParameter>();
            }
        }

        protected override string ValueColumn
        {
            get
            {
                return "AcademicYearData";
            }
        }
        #endregion

        public int AcademicYearID(string AcademicYearCode)
        {
            List<string> keyValues = new List<string>();
            keyValues.Add(AcademicYearCode);
            // Position 0 is the ID, so "12~1" returns 12. Nothing is caught here, so any failure
            // in the lookup or in int.Parse reaches the caller.
            return int.Parse(GetCacheValue(keyValues).Split('~')[0]);
        }

        public bool AcademicYearEnabled(string AcademicYearCode)
        {
            List<string> keyValues = new List<string>();
            keyValues.Add(AcademicYearCode);

            // Position 1 is the Visible flag, and only the exact text "1" counts as enabled. For
            // example, "12~0" returns false.
            return GetCacheValue(keyValues).Split('~')[1] == "1";
        }
    }
}
