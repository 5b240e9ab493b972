/*
 * Caches every system setting flag application-wide as a one-character value keyed by the flag's
 * ID, and answers whether a given flag is on.
 */
using System.Collections.Generic;

namespace SELDEVEX
{
    public class CacheSystemSettingFlag : baseStateManager<CacheSystemSettingFlag>
    {
        protected override string CacheName
        {
            get { return "SystemSettingFlag"; }
        }

        protected override baseStateManager<CacheSystemSettingFlag>.cacheType CacheType
        {
            get { return baseStateManager<CacheSystemSettingFlag>.cacheType.Application; }
        }

        protected override List<string> KeyColumns
        {
            get { return new List<string> { "ID" }; }
        }

        protected override List<QueryParameter> QueryParameters
        {
            get { return new List<QueryParameter>(); }
        }

        protected override string SQLQuery
        {
            get { return "SELECT ID, CAST(Value AS CHAR(1)) AS SystemSettingValue FROM SystemSettingFlag"; }
        }

        protected override string ValueColumn
        {
            get { return "SystemSettingValue"; }
        }

        public bool SystemSettingValue(SystemSetting.SystemSettingFlagName SystemSettingFlagName)
        {
            List<string> KeyList = new List<string>();
            // The enum member's integer value must equal the ID column, since that is the cache
            // key; a flag with no row compares null to "1" and reads as off.
            KeyList.Add(((int)SystemSettingFlagName).ToString());
            return GetCacheValue(KeyList) == "1";
        }
    }
}
