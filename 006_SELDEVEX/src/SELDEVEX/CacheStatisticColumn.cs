/*
 * Caches statistic column labels and enabled flags for the whole application, keyed by academic
 * year ID and statistic column name. The query joins StatisticColumnText and the enabled bit with
 * '~', so a stored value looks like "Attendance~1". The two methods fetch that string with
 * GetCacheValue and read position 0 or position 1.
 */
using System;
using System.Collections.Generic;
using System.Web;

namespace SELDEVEX
{
    public class CacheStatisticColumn : baseStateManager<CacheStatisticColumn>
    {
        #region baseStateManager Overrides
        protected override string CacheName
        {
            get
            {
                return "StatisticColumn";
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
                columns.Add("AcademicYearID");
                columns.Add("StatisticColumnName");
                return columns;
            }
        }

        protected override string SQLQuery
        {
            get
            {
                return "SELECT AcademicYearID, StatisticColumnName, StatisticColumnText + '~' + CAST(StatisticColumnEnabled AS CHAR(1)) AS StatisticColumnData FROM StatisticColumn";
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
                return "StatisticColumnData";
            }
        }
        #endregion

        public string StatisticColumnText(int AcademicYearID, string StatisticColumnName)
        {
            List<string> keyValues = new List<string>();
            keyValues.Add(AcademicYearID.ToString());
            keyValues.Add(StatisticColumnName);
            // Unlike StatisticColumnEnabled there is no catch here, so lookup or split failures
            // reach the caller. For example, "Attendance~1" returns "Attendance".
            return GetCacheValue(keyValues).Split('~')[0];
        }

        public bool StatisticColumnEnabled(int AcademicYearID, string StatisticColumnName)
        {
            List<string> keyValues = new List<string>();
            keyValues.Add(AcademicYearID.ToString());
            keyValues.Add(StatisticColumnName);

            // Any exception while looking up or splitting the value gives false. A stored flag of
            // "0", as in "Attendance~0", also gives false.
            try
            {
                return GetCacheValue(keyValues).Split('~')[1] == "1";
            }
            catch
            {
                return false;
            }
        }        
    }
}
