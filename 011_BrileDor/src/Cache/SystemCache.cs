/*
 * Keeps in session state the academic years available to the current user and the year they have
 * selected. GetAcademicYearValues loads the year list on first use through SetAcademicYearssCache
 * and stores it under "SYSTEM_YEARS_CACHE". The selected-year, validity and current-year checks
 * all read from that list. ClearAcademicYearValues removes both session entries, so the next call
 * reloads the years and picks the default year again.
 */
using BrileDor.Helpers;
using System;
using System.Collections.Generic;
using System.Web;
using TC.DAL.DataMGT;
using TC.DAL.DataMGT.DTO;
using TC.DAL.Exceptions;
using TC.DAL.Extensions;

namespace BrileDor.Cache
{
    public static class SystemCache
    {
        public static bool GetGroupTypeHidden(string groupTypeProduct)  // controls whether we have a No Group Type (that is more for B&O)
        {
            var hide = groupTypeProduct.ToUpper() == "ALL" ? false : false;
            return hide;
        }

        /// <summary>
        /// Stores the value exactly as given, without comparing it with the loaded years.
        /// </summary>
        public static void SetSelectedYear(string yearValue)
        {
            var context = HttpContext.Current;
            context.Session["KEEPCACHE_SELECTED_YEAR"] = yearValue;
        }

        public static string GetSelectedYear()
        {
            var yearValue = "";
            var lastValue = "";
            var context = HttpContext.Current;
            var sessionValue = context.Session["KEEPCACHE_SELECTED_YEAR"];
            // The default is the first year flagged as current, or the last year in the list if
            // none is flagged. For example, years A, B and C with none current select C, while the
            // same years with B current select B. If the list is empty, the selection becomes ""
            // and stays in session until cleared.
            if (sessionValue == null) {
                // fill it in

                var syears = GetAcademicYearValues();
                foreach(var syear in syears)
                {
                    lastValue = syear.YearValue;
                    if (syear.IsCurrent)
                    {
                        yearValue = syear.YearValue;
                        break;
                    }
                }
                if (string.IsNullOrEmpty(yearValue))
                {
                    yearValue = lastValue;
                }
                context.Session["KEEPCACHE_SELECTED_YEAR"] = yearValue;
            }
            else {
                yearValue = sessionValue.ToString();
            }
            return yearValue;
        }

        public static List<SystemYear> GetAcademicYearValues()
        {
            var context = HttpContext.Current;
            var values = (List<SystemYear>)context.Session["SYSTEM_YEARS_CACHE"];
            // Loading runs only when the session entry is null. An empty list from a failed load
            // counts as cached and is not retried until ClearAcademicYearValues runs.
            if (values == null)
            {
                var logonDetails = SecurityHelper.GetUserLoginDetails(context);
                SetAcademicYearssCache(context, logonDetails);
                values = (List<SystemYear>)context.Session["SYSTEM_YEARS_CACHE"];
            }
            return values;
        }

        public static void ClearAcademicYearValues()
        {
            var context = HttpContext.Current;
            context.Session["SYSTEM_YEARS_CACHE"] = null;
            context.Session["KEEPCACHE_SELECTED_YEAR"] = null;
        }

        public static bool IsYearValid(string yearToValildate)
        {
            var isValid = false;
            var syears = SystemCache.GetAcademicYearValues();
            foreach (var syear in syears)
            {
                // The comparison goes through ToUpper on both sides, so case does not matter.
                if (syear.YearValue.ToUpper() == yearToValildate.ToUpper())
                {
                    isValid = true;
                    break;
                }
            }
            return isValid;
        }

        public static bool IsCurrentYear(string yearToCheck)
        {
            var isCurrent = false;
            var syears = SystemCache.GetAcademicYearValues();
            foreach (var syear in syears)
            {
                // The loop stops at the first matching year, so a match that is not current
                // returns false without looking further.
                if (syear.YearValue.ToUpper() == yearToCheck.ToUpper())
                {
                    if (syear.IsCurrent)
                    {
                        isCurrent = true;
                    }
                    break;
                }
            }
            return isCurrent;
        }


        #region Load Cache
        /// <summary>
        /// Loads the years for the logged-in user. When the session flag
        /// "SESSION_STUDENT_IMPERSONATE" is true, it loads the impersonation years instead, passing
        /// cargo to the loader and ignoring logonDetails. It returns true or throws.
        /// </summary>
        public static bool SetAcademicYearssCache(HttpContext context, UserDetsDTO logonDetails, string cargo = "")
        {
            List<SystemYear> newValuesList = new List<SystemYear>();
            var isLoggedInAsImpersonated = false;
            var fromSession = context.Session["SESSION_STUDENT_IMPERSONATE"];
            if (fromSession != null)
            {
                isLoggedInAsImpersonated = Convert.ToBoolean(fromSession);
            }

            var mgr = new SystemMGR(new TC.DALHelpers.MGRHelper.SessionParams
            {
                TimeoutSeconds = ConfigHelper.GetDataLoadTimeoutSeconds(),
                LoggedInUserName = SecurityHelper.GetUserName(context),
                ConnectionString = ConfigHelper.GetConnectionString(),
                SessionID = SessionHelper.GetSessionId(context)
            });
            TCDataSet ds;
            if (isLoggedInAsImpersonated)
            {
                ds = mgr.LoadAcademicYearsImpersonate(cargo);
            }
            else
            {
                ds = mgr.LoadAcademicYears(logonDetails.IsStudent, logonDetails.UserId, logonDetails.UserName);
            }
            // If the load fails or returns no rows, an empty list is stored rather than an error
            // being raised.
            if (ds.Success)
            {
                if (ds.Tables[0].Rows.Count >= 1)
                {
                    foreach (System.Data.DataRow dr in ds.Tables[0].Rows)
                    {
                        var newValue = new SystemYear();
                        // IDs are numbered 1, 2, 3 and so on in row order, not taken from the
                        // data.
                        newValue.ID = newValuesList.Count + 1;
                        // Both name and value hold AcademicYearID, so the display text equals the
                        // stored key.
                        newValue.YearName = Convert.ToString(dr["AcademicYearID"]);
                        newValue.YearValue = Convert.ToString(dr["AcademicYearID"]);
                        newValue.IsCurrent = Convert.ToBoolean(dr["IsCurrentAcademicYear"]);
                        newValuesList.Add(newValue);
                    }
                }
            }
            HttpContext.Current.Session["SYSTEM_YEARS_CACHE"] = newValuesList ?? throw new MissingDataException("Cannot Load Academic Years");
            return true;
        }

        #endregion // Load

    }
}
