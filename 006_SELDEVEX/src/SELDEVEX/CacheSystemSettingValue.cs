/*
 * Caches one effective value per system setting for the whole application, keyed by
 * SystemSettingID. The query uses the stored SystemSettingValue when its length is above zero and
 * DefaultValue otherwise. The lookup method returns that string as it is, without splitting it.
 */
using System.Collections.Generic;
using System.Web;

namespace SELDEVEX
{
    public class CacheSystemSettingValue : baseStateManager<CacheSystemSettingValue>
    {
        #region baseStateManager Overrides
        protected override string CacheName
        {
            get
            {
                return "SystemSettingValue";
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
                columns.Add("SystemSettingID");
                return columns;
            }
        }

        protected override List<QueryParameter> QueryParameters
        {
            get
            {
                return new List<QueryParameter>();
            }
        }

        protected override string SQLQuery
        {
            get
            {
                // LEN ignores trailing spaces and LEN(NULL) is NULL. As a result, a value made
                // only of spaces, or a NULL value, also falls back to DefaultValue.
                return "SELECT SystemSettingID, CASE WHEN LEN(SystemSettingValue) > 0 THEN SystemSettingValue ELSE DefaultValue END AS SystemSettingValue FROM SystemSettingValue";
            }
        }

        protected override string ValueColumn
        {
            get
            {
                return "SystemSettingValue";
            }
        }
        #endregion

        public string SystemSettingValue(SystemSetting.SystemSettingValueName SystemSettingValueName)
        {
            List<string> keyValues = new List<string>();
            // The enum member's underlying integer is the key. Enum members must therefore carry
            // the same numbers as the SystemSettingID rows they name.
            keyValues.Add(((int)SystemSettingValueName).ToString());
            return GetCacheValue(keyValues);
        }
    }
}
