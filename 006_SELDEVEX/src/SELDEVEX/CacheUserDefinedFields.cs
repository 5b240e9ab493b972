/*
 * Caches user-defined labels for the whole application, keyed by system name and table name. The
 * query stores each row as label~flag. A NULL or blank UserDefinedName becomes the text 'Empty'
 * with flag '0'. Callers can therefore tell a real label from the placeholder through
 * UserDefinedFieldsEnabled.
 */
using System;
using System.Collections.Generic;
using System.Web;

namespace SELDEVEX
{
    public class CacheUserDefinedFields : baseStateManager<CacheUserDefinedFields>
    {
        #region baseStateManager Overrides
        protected override string CacheName
        {
            get
            {
                return "UserDefinedFields";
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
                columns.Add("SystemName");
                columns.Add("TableName"); 
                return columns;
            }
        }

        protected override string SQLQuery
        {
            get
            {
                // For example, a UserDefinedName of two spaces gives "Empty~0", while 'Region'
                // gives "Region~1".
                return "SELECT SystemName, TableName, CASE WHEN UserDefinedName IS NULL OR RTRIM(LTRIM(UserDefinedName)) = '' THEN 'Empty' ELSE UserDefinedName END  + '~' + CASE WHEN UserDefinedName IS NULL OR RTRIM(LTRIM(UserDefinedName)) = '' THEN '0' ELSE '1' END AS UserDefinedFieldsData FROM UserDefinedFields";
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
                return "UserDefinedFieldsData";
            }
        }       
        #endregion

        public string UserDefinedFieldsText(string SystemName, string TableName)
        {
            List<string> keyValues = new List<string>();
            keyValues.Add(SystemName);
            keyValues.Add(TableName);

            // For a blank name this returns the placeholder "Empty", not an empty string. Failures
            // in the lookup or split are not caught.
            return GetCacheValue(keyValues).Split('~')[0];
        }        

        public bool UserDefinedFieldsEnabled(string SystemName, string TableName)
        {
            List<string> keyValues = new List<string>();
            keyValues.Add(SystemName);
            keyValues.Add(TableName);
            
            try
            {
                // Returns false when the flag is '0' or when any exception occurs during the
                // lookup or split.
                return GetCacheValue(keyValues).Split('~')[1] == "1";
            }
            catch
            {
                return false;
            }
        }
    }
}
