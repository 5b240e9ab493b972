/*
 * Caches, per session, whether each academic year is enabled for the logged-in user. For years
 * other than the current one the flag is '1' when the user appears in either student view for that
 * year; the current year takes its Visible flag instead. baseStateManager runs the query, stores
 * one value per year code and reloads it when needed.
 */
using System;
using System.Collections.Generic;
using System.Data;


namespace SELDEVEX
{
    public class CacheAcademicYearStudent : baseStateManager<CacheAcademicYearStudent>
    
    {
        protected override string CacheName
        {
            get { return "AcademicYearStudent"; }
        }

        protected override cacheType CacheType
        {
            get { return cacheType.Session; }
        }

        protected override List<string> KeyColumns
        {
            get { return new List<string> { "AcademicYearCode" }; }
        }

        protected override string SQLQuery
        {
            get { return "SELECT A.AcademicYearID AS AcademicYearCode, CASE WHEN S.AcademicYearID IS NULL THEN '0' ELSE '1' END AS AcademicYearData FROM AcademicYear A LEFT JOIN (SELECT DISTINCT AcademicYearID FROM vStudentUser WHERE UserID = @UserID UNION SELECT DISTINCT AcademicYearID FROM vEngMatStudentUser WHERE UserID = @UserID) S ON A.AcademicYearID = S.AcademicYearID WHERE A.AcademicYearID <> dbo.GetAcademicYearFromDate(GETDATE()) UNION SELECT AcademicYearID AS AcademicYearCode, CAST([Visible] AS CHAR(1)) AS AcademicYearData FROM AcademicYear WHERE AcademicYearID = dbo.GetAcademicYearFromDate(GETDATE())"; }
        }

        protected override List<QueryParameter> QueryParameters
        {
            // The user ID is read from session each time this property is read, so the cached rows
            // belong to whoever was logged in when CacheData last ran.
            get { return new List<QueryParameter>() { new QueryParameter { Tag = "UserID", ReplaceValue = SessionHelper.GetUserID(), DataType = SqlDbType.Int } }; }
        }

        protected override string ValueColumn
        {
            get { return "AcademicYearData"; }
        }

        public bool AcademicYearEnabled(string AcademicYearCode)
        {
            List<string> KeyList = new List<string>();
            KeyList.Add(AcademicYearCode);
            // Without a UserID in session, GetCacheValue returns "false", so the year reads as
            // disabled; a code with no cached row gives null and the Split throws.
            return GetCacheValue(KeyList).Split('~')[0] == "1";

        }
    }
}
