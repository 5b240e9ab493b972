/*
 * Caches the current user's permissions in session state, so each session holds only the rows for
 * its own user. A stored procedure is run with the session's user ID and the licence string. Its
 * rows are keyed by permission category, type and name, with the HasPermission column as the
 * value. Both methods build that three-part key from enum names and parse the cached value as a
 * boolean.
 */
using System.Collections.Generic;
using System.Web;
using System.Data;

namespace SELDEVEX
{
    public class CacheUserPermission : baseStateManager<CacheUserPermission>
    {
        #region baseStateManager Overrides
        protected override string CacheName
        {
            get
            {
                return "PermissionUser";
            }
        }

        protected override cacheType CacheType
        {
            get
            {
                return cacheType.Session;
            }
        }

        protected override List<string> KeyColumns
        {
            get
            {
                List<string> columns = new List<string>();
                columns.Add("PermissionCategory");
                columns.Add("PermissionType");
                columns.Add("PermissionName");              
                return columns;
            }
        }

        protected override string SQLQuery
        {
            get
            {
                return "EXEC spCacheUserPermission @UserID, @ProductCode";
            }
        }

        protected override List<QueryParameter> QueryParameters
        {
            get
            {
                List<QueryParameter> queryParameters = new List<QueryParameter>();
                // Both values are read from the session and the licence at the moment this
                // property is evaluated.
                queryParameters.Add(new QueryParameter() { Tag = "UserID", ReplaceValue = SessionHelper.GetSessionValue(SessionHelper.SessionVariable.UserID), DataType = SqlDbType.Int });
                queryParameters.Add(new QueryParameter() { Tag = "@ProductCode", ReplaceValue = LicenceKey.ValidLicenceString(), DataType = SqlDbType.VarChar });
                return queryParameters;
            }
        }

        protected override string ValueColumn
        {
            get
            {
                return "HasPermission";
            }
        }
        #endregion

        public bool HasPermission(Permission.PermissionCategory PermissionCategory, Permission.PermissionType PermissionType, string PermissionName)
        {
            List<string> keyValues = new List<string>();
            keyValues.Add(PermissionCategory.ToString());
            keyValues.Add(PermissionType.ToString());
            keyValues.Add(PermissionName);

            // bool.TryParse accepts only "True" or "False" in any letter case. Anything else,
            // including "1", an empty string or null, leaves boolValue false.
            bool.TryParse(GetCacheValue(keyValues), out bool boolValue);

            return boolValue;
        }

        public bool HasDashboardPermission(int DashboardID, Permission.PermissionType PermissionType)
        {
            List<string> keyValues = new List<string>();
            keyValues.Add(Permission.PermissionCategory.Dashboard.ToString());
            keyValues.Add(PermissionType.ToString());
            // Dashboard permissions are named with a prefix plus the ID; for example, DashboardID
            // 7 becomes "Dashboard7".
            keyValues.Add("Dashboard" + DashboardID.ToString());

            bool.TryParse(GetCacheValue(keyValues), out bool boolValue);           

            return boolValue;
        }
    }
}
