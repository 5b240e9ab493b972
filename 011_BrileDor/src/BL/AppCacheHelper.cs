using System;
using System.Web;
using System.Web.Caching;

namespace BrileDor
{
    /// <summary>Keys of the values kept in the application cache; a key may be followed by an ID.</summary>
    public enum AppCacheKeys
    {
        DynamicCriteriaCourse_
    }

    /// <summary>The application cache that all users share (HttpRuntime.Cache), with absolute expiry.</summary>
    public static class AppCacheHelper
    {
        public static T Get<T>(string key) where T : class
        {
            return HttpRuntime.Cache[key] as T;
        }

        public static void Set<T>(string key, T value, TimeSpan expiry) where T : class
        {
            if (value == null) Remove(key);
            else HttpRuntime.Cache.Insert(key, value, null, DateTime.UtcNow.Add(expiry), System.Web.Caching.Cache.NoSlidingExpiration);
        }

        public static void Remove(string key)
        {
            HttpRuntime.Cache.Remove(key);
        }
    }
}
