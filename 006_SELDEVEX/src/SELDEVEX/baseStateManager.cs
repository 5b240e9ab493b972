/*
 * Generic base for lookup caches held in session or application state. A subclass names the cache
 * and supplies the query, its parameters, the key columns and the value column. CacheData runs the
 * query, stamps the time and stores each row's value under Name~key1~key2. GetCacheValue builds
 * the same key and first calls RefreshCache, which reloads the whole cache when the entry is
 * missing, empty or stamped before the expiry date. SetCacheExpired moves that expiry date to now.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Web;

namespace SELDEVEX
{
    public abstract class baseStateManager<T>
    {
        protected enum cacheType
        {
            Application,
            Session
        }

        protected abstract string SQLQuery { get; }
        protected virtual List<QueryParameter> QueryParameters { get; }
        protected abstract cacheType CacheType { get; }
        protected abstract string CacheName { get; }
        protected abstract List<string> KeyColumns { get; }
        protected abstract string ValueColumn { get; }

        /// <summary>
        /// Static, so one value per closed type T is shared by every instance and every user in the
        /// process; it stays null until the first lookup sets it.
        /// </summary>
        private static DateTime? CacheExpiryDate { get; set; }

        /// <summary>
        /// Session caches take their age from the session timestamp entry; a subclass can override
        /// this to date each row from its own value.
        /// </summary>
        protected virtual DateTime? RowExpiryDate(string CacheValue)
        { 
            return DateTime.Parse(System.Web.HttpContext.Current.Session[CacheName + "~Timestamp"].ToString());
        }

        public void CacheData()
        {
            if (CacheType == cacheType.Session)
                System.Web.HttpContext.Current.Session[CacheName + "~TimeStamp"] = DateTime.Now;
            else if (CacheType == cacheType.Application)
                System.Web.HttpContext.Current.Application[CacheName + "~TimeStamp"] = DateTime.Now;

            DataHelper DH = new SELDEVEX.DataHelper();
            DH.SQLQuery = SQLQuery;
            DH.QueryParameters = QueryParameters;
            DataTable MyConfig = new System.Data.DataTable();
            MyConfig = DH.CreateDataTable();

            foreach (DataRow DR in MyConfig.Rows)
            {
                string CacheKey = string.Empty;
                string CacheData = string.Empty;

                foreach (string S in KeyColumns)
                {
                    // Key parts are joined with '~', so key values A and 3 give A~3 and the entry
                    // Name~A~3; the trailing '~' is removed after the loop, which throws if
                    // KeyColumns is empty.
                    CacheKey += DR[S].ToString();
                    CacheKey += "~";
                    CacheData = DR[ValueColumn].ToString();
                }

                CacheKey = CacheKey.Remove(CacheKey.Length - 1);

                if (CacheType == cacheType.Session)
                    System.Web.HttpContext.Current.Session[CacheName + "~" + CacheKey] = CacheData;
                else if (CacheType == cacheType.Application)
                    System.Web.HttpContext.Current.Application[CacheName + "~" + CacheKey] = CacheData;
            }
        }

        protected string GetCacheValue(List<string> KeyDataColumns)
        {
            string CacheKey = string.Empty;

            foreach (string S in KeyDataColumns)
            {
                CacheKey += S;
                CacheKey += "~";
            }

            CacheKey = CacheKey.Remove(CacheKey.Length - 1);

            // Session caches are read only while a UserID is in session; otherwise the method
            // returns the text "false" instead of a cached value.
            if (System.Web.HttpContext.Current.Session["UserID"] != null && CacheType == cacheType.Session)
            {
                RefreshCache(CacheName, CacheKey);
                // The 'as string' cast yields null for a key that is still missing after the
                // refresh.
                return System.Web.HttpContext.Current.Session[CacheName + "~" + CacheKey] as string;
            }
            else if (CacheType == cacheType.Application)
            {
                RefreshCache(CacheName, CacheKey);
                return System.Web.HttpContext.Current.Application[CacheName + "~" + CacheKey] as string;
            }
            else
            {
                return "false";
            }
        }

        private void RefreshCache(string CacheName, string CacheKey)
        {
            // The first lookup in the process sets the expiry to now, so any entries stamped
            // before that moment reload once.
            if (CacheExpiryDate == null)
                CacheExpiryDate = DateTime.Now;
            
            string CacheValue = string.Empty;
            DateTime TempCacheExpiryDate = new DateTime();

            if (CacheType == cacheType.Session)
            {
                if (System.Web.HttpContext.Current.Session[CacheName + "~" + CacheKey] != null)
                {
                    CacheValue = System.Web.HttpContext.Current.Session[CacheName + "~" + CacheKey].ToString();

                    DateTime? RowExpiry = RowExpiryDate(CacheValue);
                    if (RowExpiry != null)
                    {
                        TempCacheExpiryDate = RowExpiry.Value;
                    }
                }
            }
            else if (CacheType == cacheType.Application)
            {
                if (System.Web.HttpContext.Current.Application[CacheName + "~" + CacheKey] != null)
                {
                    CacheValue = System.Web.HttpContext.Current.Application[CacheName + "~" + CacheKey].ToString();
                    TempCacheExpiryDate = DateTime.Parse(System.Web.HttpContext.Current.Application[CacheName + "~Timestamp"].ToString());
                }
            }
            
            // An entry that is missing or empty reloads the whole cache on every lookup, because
            // CacheData writes nothing for that key; otherwise a reload happens only when the
            // stamp predates CacheExpiryDate.
            if (string.IsNullOrEmpty(CacheValue) || TempCacheExpiryDate < CacheExpiryDate)
            {
                CacheData();
            }
        }

        public void SetCacheExpired()
        {
            // Every instance for this T sees the new date, so the next lookup reloads entries
            // stamped before now.
            CacheExpiryDate = DateTime.Now;
        }
    }
}
