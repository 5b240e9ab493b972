using System;
using System.Collections;
using System.Collections.Generic;
using System.Web;
using System.Web.Caching;
using Microsoft.Win32;
using BrileDor.BL;
using TC.DAL;
using TC.DAL.DataMGT;
using TC.DAL.DataMGT.DTO;


namespace BrileDor.Helpers
{
    /// <summary>
    /// Expires shared, application-wide cache entries.
    /// </summary>
    public class CacheHelper
    {
		private static object CacheLock = new object();

		/// <summary>
		/// The first call only stores the timestamp. After that, once 240 minutes or more have
		/// passed since the stored time, it resets the stamp and removes the staff, courses and
		/// grade-heading entries for the given year. Errors are returned as text.
		/// </summary>
		public static string SetCacheTimestamp(HttpContext context, DateTime currentTimestamp, string academicYearID)
		{
			string retval = "";

			try
			{
				var ts = context.Cache["SESSION_TIMESTAMP"];

				if (ts != null)
				{
					var lastTimestamp = Convert.ToDateTime(ts.ToString());

					if (currentTimestamp.Subtract(lastTimestamp).TotalMinutes >= 240) // 4 hrs (cache timeout minutes in webconfig is 240)
					{
						context.Cache["SESSION_TIMESTAMP"] = currentTimestamp;

						// Removal happens while enumerating the cache. The lock only serialises
						// callers of this method.
						lock (CacheLock) // probably, in theory, only gets hit at most once every few days, to update a datetime item, but ok to lock so no other thread can caues issues.
						{
							foreach (DictionaryEntry cacheItem in context.Cache)
							{
								// Note, wont' delete cache self e.g is not in the below list - if it ever grows or changes will need to alter its expiry minutes

								bool deleteCacheItem = false;
								string cacheKeyName = cacheItem.Key.ToString();

								// Keys are compared exactly. Year keys expand {YEAR}, so with year
								// "2324", SESSION_COURSES_FOR_{YEAR} becomes
								// SESSION_COURSES_FOR_2324.
								if (cacheKeyName == GetCacheSettingName("SESSION_All_STAFF", academicYearID))
								{
									deleteCacheItem = true;
								}
								else if (cacheKeyName == GetCacheSettingName("SESSION_COURSES_FOR_{YEAR}", academicYearID))
								{
									deleteCacheItem = true;
								}
								else if (cacheKeyName == GetCacheSettingName("SESSION_GRADE_HEADINGS_FOR_{YEAR}", academicYearID))
								{
									deleteCacheItem = true;
								}

								if (deleteCacheItem)
								{
									HttpContext.Current.Cache.Remove(cacheKeyName);
								}
							}
						}
					}
				}
				else
				{
					context.Cache["SESSION_TIMESTAMP"] = currentTimestamp;
				}
			}
			catch (Exception err)
			{
				retval = "Error during SetCacheTimestamp: " + err.Message;
			}

			return retval;
		}
		
		/// <summary>
		/// Substitutes the academic year for the {YEAR} placeholder. Keys without the placeholder
		/// are returned unchanged.
		/// </summary>
		private static string GetCacheSettingName(string keyName, string academicYearID)
		{
			string retval = "";

			if (keyName.Contains("{YEAR}"))
			{
				retval = keyName.Replace("{YEAR}", academicYearID);
			}
			else
			{
				retval = keyName;
			}

			return retval;
		}
	}
}
