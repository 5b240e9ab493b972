/*
 * Serves the shared MVC actions behind a system-information view and the AJAX calls for
 * academic-year selection, searching, session timers, session messages, an info-icon toggle,
 * external student links and cache clearing. Most actions first turn _ClassName into a path with
 * PathGet and pass it to SessionHelper.PerformInitFunctions, which returns the HttpContext used
 * for permission checks, session access and tracing. The year stored by PerformYearSelect_AjaxPost
 * through SystemCache.SetSelectedYear is read back by the search, filter and external-link
 * actions, so a year should be chosen before those run. Search and filter both build a %-wildcard
 * pattern, cap the result count, call SearchMGR.PerformSearch, and then keep and sort only the
 * rows in the ticked categories. The two timer actions share one session timestamp: one writes it
 * and the other reads it.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text.RegularExpressions;
using System.Web;
using System.Web.Mvc;
using BrileDor.BL.Extensions;
using BrileDor.Cache;
using BrileDor.Helpers;
using BrileDor.Models;
using TC.DAL.DataMGT.DTO;
using static TC.DALHelpers.MGRHelper;

using TC.DAL.DataMGT;
using TC.DAL.Utils;
using TC.DAL.Extensions;
using static TC.DAL.Utils.OGWPermission;

namespace BrileDor.Controllers
{
    /// <summary>
    /// Every action returns either a view or a JsonResult, and every POST action carries
    /// ValidateAntiForgeryToken, so each AJAX post from the page must include the anti-forgery
    /// token or it is rejected before the method body runs.
    /// </summary>
    public class GlobalController : Controller
    {
        #region constructor

        #endregion

        #region Class Constant Attributes

        /// <summary>
        /// Set once, when the class is first used: the stack frame belongs to the static
        /// initializer, so DeclaringType is this controller, and its full name is shortened by
        /// StringUtils.ShortenFullNamespace. Each action passes this value to PathGet to get the
        /// path used for initialisation, permission checks and trace entries.
        /// </summary>
        private static string _ClassName = StringUtils.ShortenFullNamespace((new System.Diagnostics.StackFrame()).GetMethod().DeclaringType.FullName);

        #endregion


        #region PerformGetSysInfo

        /// <summary>
        /// Only authenticated users reach this view; it copies AppSettings values into a
        /// SysInfoViewModel, and any missing key simply yields a null property.
        /// </summary>
        [Authorize]
        public ActionResult SysInfo()
        {

            string lPath = this.PathGet(_ClassName);
            // This view action passes false as the third argument, while every AJAX action passes
            // true; the returned context is not used here.
            SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, lPath,
                false, "", "");

            ViewBag.Title = "System Information";

            //Connection Detail
            string sConnectionServer = System.Configuration.ConfigurationManager.AppSettings["OGP_CONNECTION_SERVER"];
            string sConnectionDatabase = System.Configuration.ConfigurationManager.AppSettings["OGP_CONNECTION_DATABASE"];
            string sConnectionUser = System.Configuration.ConfigurationManager.AppSettings["OGP_CONNECTION_USER"];

            // Get details from the webConfig
            string sAuthMode = System.Configuration.ConfigurationManager.AppSettings["OGP_AUTH_MODE"];
            string sTraceType = System.Configuration.ConfigurationManager.AppSettings["OGP_TRACE_ALL"];
            string sTraceLocation = System.Configuration.ConfigurationManager.AppSettings["OGP_TRACE_LOCATION"];
            string sTraceKeep = System.Configuration.ConfigurationManager.AppSettings["OGP_TRACE_KEEPFOR"];

            // Get Timeouts
            string lTimeoutSearch = System.Configuration.ConfigurationManager.AppSettings["OGP_SEARCH_TIMEOUT_SECONDS"];
            string lTimeoutSave = System.Configuration.ConfigurationManager.AppSettings["OGP_DATASAVE_TIMEOUT_SECONDS"];
            string lTimeoutLoad = System.Configuration.ConfigurationManager.AppSettings["OGP_DATALOAD_TIMEOUT_SECONDS"];
            string lInactivity = System.Configuration.ConfigurationManager.AppSettings["OGP_TIMOUT_LOGOUT_SECONDS"];

            // Each display value is a string, so numeric settings are passed through as text
            // rather than parsed, except for the inactivity timeout below.
            SysInfoViewModel sysInfoModel = new SysInfoViewModel();

            // ScreenSize and BuildType are fixed values set here, not read from configuration.
            sysInfoModel.ScreenSize = "";
            sysInfoModel.BuildType = "Release";
            sysInfoModel.ConnectionServer = sConnectionServer;
            sysInfoModel.ConnectionDatabase = sConnectionDatabase;
            sysInfoModel.AuthMode = sAuthMode;

            // Maps the OGP_TRACE_ALL code to a label: "0" gives "Errors Only", "1" gives "Full
            // Trace", and any other non-empty value gives "None"; a missing or empty setting
            // leaves TraceType unassigned.
            if (!String.IsNullOrEmpty(sTraceType))
            {
                if (sTraceType == "0")
                    sysInfoModel.TraceType = "Errors Only";
                else if (sTraceType == "1")
                    sysInfoModel.TraceType = "Full Trace";
                else
                    sysInfoModel.TraceType = "None";
            }

            // HttpSessionState.Timeout is expressed in minutes, so this shows the session lifetime
            // in minutes, unlike the timeouts read above, whose keys are named in seconds.
            sysInfoModel.SessionTimeout = HttpContext.Session.Timeout.ToString();
            sysInfoModel.TraceLocation = sTraceLocation;
            sysInfoModel.TraceKeep = sTraceKeep;
            sysInfoModel.TimeoutSearch = lTimeoutSearch;
            sysInfoModel.TimeoutSave = lTimeoutSave;
            sysInfoModel.TimeoutLoad = lTimeoutLoad;

            // The setting is in seconds and is shown in whole minutes by integer division: "1800"
            // becomes "30", and "90" becomes "1" because the remainder is dropped.
            if (!String.IsNullOrEmpty(lInactivity))
            {
                int iInactivity = Convert.ToInt32(lInactivity) / 60;
                sysInfoModel.TimeoutInactivity = iInactivity.ToString();
            }

            // Reports how many items are currently stored in the session, for example "12
            // Objects".
            sysInfoModel.SessionDetails = HttpContext.Session.Count.ToString() + " Objects";
            return View(sysInfoModel);
        }
        #endregion


        #region Ajax Controller - PerformGetYears_AjaxRead

        /// <summary>
        /// Returns the academic years from SystemCache as JSON. JsonRequestBehavior.AllowGet is
        /// required because MVC refuses to return JSON to a GET request by default.
        /// </summary>
        [HttpGet]
        public JsonResult PerformGetYears_AjaxRead()
        {
            string lPath = this.PathGet(_ClassName);
            SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, lPath,
                true, "", "");
            
            List<SystemYear> lAcademicYearValues = SystemCache.GetAcademicYearValues();

            return Json(lAcademicYearValues, JsonRequestBehavior.AllowGet);
        }

        #endregion

        #region Ajax Controller - PerformYearSelect_AjaxPost
        /// <summary>
        /// Stores the chosen year through SystemCache.SetSelectedYear, with no checks here, and
        /// answers with an empty JSON string; the search, filter and external-link actions later
        /// read this value back with GetSelectedYear.
        /// </summary>
        [ValidateAntiForgeryToken]
        [HttpPost]
        public JsonResult PerformYearSelect_AjaxPost(string yearValue)
        {
            string lPath = this.PathGet(_ClassName);
            SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, lPath,
                true, "", "");

            SystemCache.SetSelectedYear(yearValue);

            return Json("");
        }
        #endregion

        #region PerformSearchOnegrade_AjaxPost
        /// <summary>
        /// Runs a search for the session's selected year. The subject boxes (VA, English, Maths)
        /// decide whether and what to query, and the category boxes then decide which returned rows
        /// are kept. The response always carries IsSuccess, and on success a count message.
        /// </summary>
        [ValidateAntiForgeryToken]
        [HttpPost]
        public JsonResult PerformSearchOnegrade_AjaxPost(
            string searchValue, bool calledFromPopup,
            string filterType, string sortValue, string resultCount,
            bool chkVA, bool chkEnglish, bool chkMaths,
            bool chkgroups, bool chklearningaims, bool chkcourses, bool chkdepartments, bool chkstudents)
        {
            string lPath = this.PathGet(_ClassName);
            HttpContext ct = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, lPath,
                true, "", "");

            SearchResultViewModel searchResultModel = new SearchResultViewModel();

            // Check Permission in session

            if (!SecurityHelper.CheckUserAndPermission(ct, this, lPath,
                    Permission.ReadOnly) &&
                !SecurityHelper.CheckUserAndPermission(ct, this, lPath,
                    Permission.ReadWrite))
            {
                // Either ReadOnly or ReadWrite permission is enough; a user with neither gets a
                // failure model straight away, and no search runs.
                searchResultModel.IsSuccess = false;
                searchResultModel.ErrorMsg = "You do not have the required Permission!";
                searchResultModel.FriendlyMsg = "You do not have the required Permission!";
                return Json(searchResultModel);
            }


            // Starting with an empty list lets the success branch count results even when no
            // subject box is ticked and no query runs.
            searchResultModel.DTOlist = new List<SearchResultDTO>();

            string connectionString = ConfigHelper.GetConnectionString();

            // Builds the match pattern from filterType, checked in the order EQUAL, CONTAINS,
            // STARTS, case-insensitively: " smith " gives "smith" for equals, "%smith%" for
            // contains, and "smith%" for starts-with. An empty search value becomes "%", which
            // matches everything. If filterType names none of the three, the pattern stays "".
            string searchPattern = "";

            //Check Search String
            if (String.IsNullOrEmpty(searchValue))
                searchPattern = "%";
            else
            {
                if (filterType.ToUpper().Contains("EQUAL"))
                    searchPattern = searchValue.Trim();
                else if (filterType.ToUpper().Contains("CONTAINS"))
                    searchPattern = "%" + searchValue.Trim() + "%";
                else if (filterType.ToUpper().Contains("STARTS"))
                    searchPattern = searchValue.Trim() + "%";
            }

            //Check Result Count
            if (String.IsNullOrEmpty(resultCount))
                resultCount = "100";
            else if (!resultCount.IsStringNumeric())
                resultCount = "100";
            else if (Convert.ToInt32(resultCount) > 1000)
                resultCount = "1000";

            //Check YearFrom
            string academicYearId = SystemCache.GetSelectedYear();
            // By this point resultCount is "100" when it was empty or non-numeric, and "1000" when
            // it was above 1000 (for example "2500" becomes "1000"); other numeric values pass
            // through unchanged. A missing year records a failure message here, but execution
            // continues, and IsSuccess is assigned again by whichever branch below runs.
            if (String.IsNullOrEmpty(academicYearId))
            {
                searchResultModel.IsSuccess = false;
                searchResultModel.FriendlyMsg = "Year is missing";
            }

            // Perform Search
            int searchTimeout = ConfigHelper.GetSearchTimeoutSeconds();
            // The manager is given the session id, the configured connection string and the search
            // timeout in seconds; it is created even when no subject box is ticked and no query
            // follows.
            SearchMGR searchMGR = new SearchMGR(
                SessionHelper.GetSessionId(ct),
                connectionString, searchTimeout);

            // The ticked options and the raw search text are copied onto the model whatever the
            // outcome, so they come back in every response that passes the permission check.
            searchResultModel.IsVASearch = chkVA;
            searchResultModel.IsESearch = chkEnglish;
            searchResultModel.IsMSearch = chkMaths;
            searchResultModel.Searchvalue = searchValue;
            searchResultModel.IsGroupsSearch = chkgroups;
            searchResultModel.IsLearningAimSearch = chklearningaims;
            searchResultModel.IsCoursesSearch = chkcourses;
            searchResultModel.IsDeptsSearch = chkdepartments;
            searchResultModel.IsStudentsSearch = chkstudents;

            // Only the subject boxes trigger a database query. With none ticked, the action
            // reports success with an empty list, whatever the category boxes say.
            if (chkVA || chkEnglish || chkMaths)
            {
                SearchResultListDTO searchDTO =
                    searchMGR.PerformSearch(sortValue,
                        chkVA, chkEnglish, chkMaths,
                        academicYearId, searchPattern, resultCount);

                if (searchDTO.Success)
                {
                    searchDTO.SearchValue = searchValue;

                    searchResultModel.DTOlist = new List<SearchResultDTO>();

                    // Keeps each row whose category is ticked; the else-if chain adds a row at
                    // most once. Learning aims match any category containing "LEARNING", while the
                    // other categories need an exact match, so a row with category "LEARNING_AIM"
                    // is kept only when chklearningaims is set.
                    foreach (SearchResultDTO s in searchDTO.DTOlist)
                    {
                        if (chkgroups && s.SearchCategory == "GROUP")
                            searchResultModel.DTOlist.Add(s);
                        else if (chkdepartments && s.SearchCategory == "DEPARTMENT")
                            searchResultModel.DTOlist.Add(s);
                        else if (chkcourses && s.SearchCategory == "COURSE")
                            searchResultModel.DTOlist.Add(s);
                        else if (chklearningaims && s.SearchCategory.Contains("LEARNING"))
                            searchResultModel.DTOlist.Add(s);
                        else if (chkstudents && s.SearchCategory == "STUDENT")
                            searchResultModel.DTOlist.Add(s);
                    }

                    // A sortValue containing "NAME" in any case sorts by SearchValue alone. Any
                    // other value sorts by category, then type code, then value; for example a
                    // COURSE row comes before a GROUP row whatever their names.
                    if (sortValue.ToUpper().Contains("NAME"))
                        searchResultModel.DTOlist.Sort(delegate(SearchResultDTO x, SearchResultDTO y)
                        {
                            return x.SearchValue.CompareTo(y.SearchValue);
                        });
                    else
                        searchResultModel.DTOlist = searchResultModel.DTOlist
                            .OrderBy(c => c.SearchCategory)
                            .ThenBy(c => c.SearchTypeCode)
                            .ThenBy(c => c.SearchValue)
                            .ToList();

                    searchResultModel.IsSuccess = true;

                }
                else
                {
                    // A failed query puts the manager's messages on the model and writes the
                    // technical message to the trace; DTOlist keeps the empty list created
                    // earlier.
                    string lFriendlyMsg = searchDTO.FriendlyMsg;
                    string lErrMsg = searchDTO.ErrMsg;
                    TraceHelper.TraceNonError(ct, lPath, "Error: " + lErrMsg);

                    searchResultModel.IsSuccess = false;
                    searchResultModel.ErrorMsg = lErrMsg;
                    searchResultModel.FriendlyMsg = lFriendlyMsg;

                }
            }
            else
            {
                // No subject ticked counts as success, with zero results.
                searchResultModel.IsSuccess = true;
            }

            // Builds the message from the kept rows, not from the raw query rows: if 40 rows came
            // back but only 3 were in ticked categories, the message says "3 Results found for
            // 'smith' (Year=…)".
            if (searchResultModel.IsSuccess)
            {
                int searchResults = searchResultModel.DTOlist.Count();

                searchResultModel.SuccessMsg = String.Format("{0} Results found for '{1}' (Year={2})",
                    searchResults, searchValue, academicYearId);
                
                TraceHelper.TraceNonError(ct, lPath, "Success: " + searchResultModel.SuccessMsg);
            }

            return Json(searchResultModel);
        }
        #endregion

        #region PerformFilterOnegrade_AjaxPost
        /// <summary>
        /// Works like the search action, with these differences: it needs Limited permission, it
        /// does not fill an empty search value with "%", it rejects an empty search when a subject
        /// is ticked, it caps results at 500 rather than 1000, and its non-name sort uses category
        /// only.
        /// </summary>
        [ValidateAntiForgeryToken]
        [HttpPost]
        public JsonResult PerformFilterOnegrade_AjaxPost(
            string searchValue,
            string filterType, string sortValue, string resultCount,
            bool chkVA, bool chkEnglish, bool chkMaths,
            bool chkgroups, bool chklearningaims, bool chkcourses, bool chkdepartments, bool chkstudents)
        {
            string lPath = this.PathGet(_ClassName);
            HttpContext ct = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, lPath,
                true, "", "");

            SearchResultViewModel searchResultModel = new SearchResultViewModel();

            // Check Permission in session

            if (!SecurityHelper.CheckUserAndPermission(ct, this, lPath,
                    Permission.Limited))
            {
                searchResultModel.IsSuccess = false;
                searchResultModel.ErrorMsg = "You do not have the required Permission!";
                searchResultModel.FriendlyMsg = "You do not have the required Permission!";
                return Json(searchResultModel);
            }


            // Initialised for the same reason as in the search action: the count below needs a
            // list even when no query runs.
            searchResultModel.DTOlist = new List<SearchResultDTO>();

            //Save Search String
            searchResultModel.Searchvalue = searchValue;

            // Save Categories
            searchResultModel.IsGroupsSearch = chkgroups;
            searchResultModel.IsLearningAimSearch = chklearningaims;
            searchResultModel.IsCoursesSearch = chkcourses;
            searchResultModel.IsDeptsSearch = chkdepartments;
            searchResultModel.IsStudentsSearch = chkstudents;

            // Save Subjects
            searchResultModel.IsVASearch = chkVA;
            searchResultModel.IsESearch = chkEnglish;
            searchResultModel.IsMSearch = chkMaths;

            //Check Search
            string searchPattern = "";
            // Unlike the search action, an empty search value leaves the pattern as "", and when a
            // subject is ticked the empty value is rejected further down.
            if (!String.IsNullOrEmpty(searchValue))
            {
                if (filterType.ToUpper().Contains("EQUAL"))
                    searchPattern = searchValue.Trim();
                else if (filterType.ToUpper().Contains("CONTAINS"))
                    searchPattern = "%" + searchValue.Trim() + "%";
                else if (filterType.ToUpper().Contains("STARTS"))
                    searchPattern = searchValue.Trim() + "%";
            }


            //Check Result Count
            if (String.IsNullOrEmpty(resultCount))
                resultCount = "100";
            else if (!resultCount.IsStringNumeric())
                resultCount = "100";
            else if (Convert.ToInt16(resultCount) > 500)
                resultCount = "500";

            //Check YearFrom
            string academicYearId = SystemCache.GetSelectedYear();

            // resultCount has been normalised to "100" when it was empty or non-numeric and capped
            // at "500" when it was above 500, using Convert.ToInt16 for the comparison. As in the
            // search action, only a ticked subject leads to a query.
            if (chkVA || chkEnglish || chkMaths)
            {
                SearchResultListDTO lResultSet = null;

                // Execute the Search!!
                string connectionString = ConfigHelper.GetConnectionString();

                // This check sits inside the subject branch, so an empty search value fails only
                // when a query would run; with no subject ticked, the action succeeds with an
                // empty list.
                if (String.IsNullOrEmpty(searchValue))
                {
                    searchResultModel.IsSuccess = false;
                    searchResultModel.FriendlyMsg = "Empty search string";
                    return Json(searchResultModel);
                }

                int searchTimeout = ConfigHelper.GetSearchTimeoutSeconds();
                SearchMGR searchMGR = new SearchMGR(SessionHelper.GetSessionId(ct),
                    connectionString, searchTimeout);
                SearchResultListDTO searchDTO = searchMGR.PerformSearch(sortValue,
                    chkVA, chkEnglish, chkMaths, 
                    academicYearId, searchPattern, resultCount);

                // Only a successful result is kept in lResultSet; on failure it stays null, the
                // block below is skipped, and IsSuccess remains false.
                if (searchDTO.Success)
                {
                    lResultSet = searchDTO;
                }
                else
                {
                    string lFriendlyMsg = searchDTO.FriendlyMsg;
                    string lErrMsg = searchDTO.ErrMsg;
                    searchResultModel.IsSuccess = false;
                    searchResultModel.ErrorMsg = lErrMsg;
                    searchResultModel.FriendlyMsg = lFriendlyMsg;
                    TraceHelper.TraceNonError(ct, lPath, "Error: " + lErrMsg);
                }

                if (lResultSet != null)
                {
                lResultSet.SearchValue = searchValue;

                searchResultModel.DTOlist = new List<SearchResultDTO>();

                // Uses the same category rules as the search action: one row is added at most
                // once, and learning aims match by substring.
                foreach (SearchResultDTO s in lResultSet.DTOlist)
                {
                    if (chkgroups && s.SearchCategory == "GROUP")
                        searchResultModel.DTOlist.Add(s);
                    else if (chkdepartments && s.SearchCategory == "DEPARTMENT")
                        searchResultModel.DTOlist.Add(s);
                    else if (chkcourses && s.SearchCategory == "COURSE")
                        searchResultModel.DTOlist.Add(s);
                    else if (chklearningaims && s.SearchCategory.Contains("LEARNING"))
                        searchResultModel.DTOlist.Add(s);
                    else if (chkstudents && s.SearchCategory == "STUDENT")
                        searchResultModel.DTOlist.Add(s);
                }

                // The non-name branch compares categories only, and List.Sort is not a stable
                // sort, so rows within one category may come back in any order.
                if (sortValue.ToUpper().Contains("NAME"))
                    searchResultModel.DTOlist.Sort(delegate(SearchResultDTO x, SearchResultDTO y)
                    {
                        return x.SearchValue.CompareTo(y.SearchValue);
                    });
                else
                    searchResultModel.DTOlist.Sort(delegate(SearchResultDTO x, SearchResultDTO y)
                    {
                        return x.SearchCategory.CompareTo(y.SearchCategory);
                    });

                searchResultModel.IsSuccess = true;
                }
            }
            else
            {
                searchResultModel.IsSuccess = true;
            }

            // This message has a different shape from the search action's: the year is quoted and
            // there are two spaces before it, so any client code that parses these messages has to
            // handle both forms.
            if (searchResultModel.IsSuccess)
            {
                int searchResults = searchResultModel.DTOlist.Count();
                searchResultModel.SuccessMsg =
                    String.Format("{0} Results found for '{1}'  (Year='{2}')",
                        searchResults, searchValue, academicYearId);
                TraceHelper.TraceNonError(ct, lPath, "Success: " + searchResultModel.SuccessMsg);
            }

            return Json(searchResultModel);
        }
        #endregion
        #region AJAX Controller - PerformClearSearchData

        /// <summary>
        /// Sets the three last-search session entries to null, which removes any stored VA, English
        /// and Maths results, and always reports success.
        /// </summary>
        [ValidateAntiForgeryToken]
        [HttpPost]
        public JsonResult PerformClearSearchData_AjaxPost()
        {
            string lPath = this.PathGet(_ClassName);
            HttpContext ct = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, lPath,
                true, "", "");

            SearchResultViewModel searchResultModel = new SearchResultViewModel();

            ct.Session["LAST_SEARCH_RESULTS_VA"] = null;
            ct.Session["LAST_SEARCH_RESULTS_ENGLISH"] = null;
            ct.Session["LAST_SEARCH_RESULTS_MATHS"] = null;

            searchResultModel.IsSuccess = true;
            return Json(searchResultModel);
        }
        #endregion


        #region Ajax Controller - PerformResetTimer
        /// <summary>
        /// Records the time of the user's last operation in the session, using local time. It skips
        /// PerformInitFunctions and only touches this one session key.
        /// </summary>
        [ValidateAntiForgeryToken]
        [HttpPost]
        public JsonResult PerformResetTimer_AjaxPost()
        {
            System.Web.HttpContext.Current.Session["KEEPCACHE_USER_LASTOPERATION_TIME"] = DateTime.Now;
                return Json("");
        }
        #endregion


        #region Ajax Controller - PerformCheckTimer
        [ValidateAntiForgeryToken]
        [HttpPost]
        public JsonResult PerformCheckTimer_AjaxPost()
        {
            HttpContext ct = System.Web.HttpContext.Current;
            
            CheckTimerViewModel checkTimerModel = new CheckTimerViewModel();

            // Reads the timestamp written by PerformResetTimer_AjaxPost; if that action has not
            // run in this session, the entry is null and a failure is returned instead of a
            // duration.
            object LastOpTimeObj = ct.Session["KEEPCACHE_USER_LASTOPERATION_TIME"];
            if (LastOpTimeObj == null)
            {
                checkTimerModel.IsSuccess = false;
                checkTimerModel.FriendlyMsg = "Time of Last Operation is Missing";
            }
            else
            {
                // The stored value is cast straight to DateTime, so it relies on the key holding
                // the DateTime written by the reset action. For example, a reset at 10:00:00 and a
                // check at 10:02:30 give 150 seconds.
                DateTime lastOpTime = (DateTime)LastOpTimeObj;
                DateTime rightNow = DateTime.Now;
                double timeDiff = (rightNow - lastOpTime).TotalSeconds;

                checkTimerModel.TimeSinceLastOperation = timeDiff;
                checkTimerModel.IsSuccess = true;
            }

            return Json(checkTimerModel);
        }

        [ValidateAntiForgeryToken]
        [HttpPost]
        public JsonResult PerformCheckForMsgs_AjaxPost()
        {
            string lPath = this.PathGet(_ClassName);
            HttpContext ct = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, lPath,
                true, "", "");
            
            string msg = "";
            // The messages come back as an object and are cast to List<string>. Only the first
            // entry is taken; an empty list leaves msg as "".
            object msgs = SessionHelper.GetSessionMsgs(ct);
            if (msgs != null)
            {
                List<string> lMsgs = (List<string>)msgs;
                foreach (string lMsg in lMsgs)
                {
                    msg = lMsg;
                    break;
                }
            }
            // The messages are reset whether or not any were read, so entries after the first are
            // not delivered by this call.
            SessionHelper.ResetSessionMsgs(ct);

            return Json(msg);
        }

        #endregion


        #region Toggle Info Icon
        /* Lets the user toggle the Info Icons and Info Modal */
        /* This will persist between pages! */

        [ValidateAntiForgeryToken]
        [HttpPost]
        public JsonResult PerformToggleFieldInfo_AjaxPost()
        {
            // Flips a session flag between "VISIBLE" and "HIDDEN" and returns the new value.
            // Because the flag lives in the session, the choice carries over to later pages.
            string lPath = this.PathGet(_ClassName);
            HttpContext ct = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, lPath,
                true, "", "");

            string infoIconOption = "";

            // A missing flag counts as "HIDDEN", so the first call turns it to "VISIBLE"; any
            // stored value other than "VISIBLE" also becomes "VISIBLE".
            object infoIconOptionObj = ct.Session["SESSION_DISPLAY_GRID_INFO_ICON"];
            if (infoIconOptionObj == null)
            {
                infoIconOption = "HIDDEN";
            }
            else
            {
                infoIconOption = infoIconOptionObj.ToString();
            }

            if (infoIconOption == "VISIBLE")
                infoIconOption = "HIDDEN";
            else
                infoIconOption = "VISIBLE";

            ct.Session["SESSION_DISPLAY_GRID_INFO_ICON"] = infoIconOption;

            return Json(infoIconOption);
        }
        #endregion

        #region Retrieve External Link Info
        /// <summary>
        /// Builds an external URL for a student from the configured template by replacing
        /// placeholders with escaped values. On any problem it returns a string starting with
        /// "Error:" instead of a URL, so the caller tells the two apart by that prefix.
        /// </summary>
        [ValidateAntiForgeryToken]
        [HttpPost]
        public JsonResult RetrieveExternalURL_AjaxPost(string studentRef)
        {
            string retVal = "";
            string lPath = this.PathGet(_ClassName);
            HttpContext ct = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, lPath,
                true, "", "");

            string lSelectedYear = SystemCache.GetSelectedYear();

            // Year value with forward and back slashes removed, for the {academicyear}
            // placeholder; for example "AB/CD" becomes "ABCD". {academicyearid} receives the year
            // unchanged.
            string lSelectedYearForExtLink = String.IsNullOrEmpty(lSelectedYear) ? "" : lSelectedYear.Replace("/", "").Replace("\\", "");

            if (!String.IsNullOrEmpty(lSelectedYear))
            {
                string extURLStr = DataCache.Students.GetExternalURLSetting();

                if (!String.IsNullOrEmpty(extURLStr))
                {
                    // The template is lowercased before the placeholders are replaced, so
                    // placeholders are found whatever their case in the setting, but the whole
                    // returned URL is lowercase too.
                    extURLStr = extURLStr.ToLower();
                    extURLStr = extURLStr.Replace("{studentref}", Uri.EscapeDataString(studentRef));
                    extURLStr = extURLStr.Replace("{academicyear}", Uri.EscapeDataString(lSelectedYearForExtLink));
                    extURLStr = extURLStr.Replace("{academicyearid}", Uri.EscapeDataString(lSelectedYear));


                    //External URL may request something like this - {StudentUserDefinedString01}
                    //this means that it would like us to request the contents of UDS field01
                    //so we first replace the "01" and look for this pattern
                    if (extURLStr.ToLower().Contains("{studentuserdefinedstring"))
                    {
                        // We look for the field index, which is right before the ending "}"   ( {StudentUserDefinedString01} )
                        //                                                                      012345678901234567890123456789
                        int startIdx = extURLStr.IndexOf("studentuserdefinedstring");
                        // "studentuserdefinedstring" is 24 characters long, so startIdx + 24 is
                        // the first character after the name. An "n" there produces an error about
                        // an unassigned field, a digit leads to a field lookup, and any other
                        // character leaves retVal as "", which is then traced as a success.
                        string fieldIndex = extURLStr.Substring(startIdx + 24, 1);
                        if (fieldIndex.ToLower() == "n")
                        {
                            retVal = "Error: StudentUserDefinedString has not been assigned - Please report this to your Administrator";
                        }
                        else if (fieldIndex.IsStringNumeric())
                        {
                            // Takes the name plus one following character. For example, with
                            // "{studentuserdefinedstring5}" in the template, tmpFieldIndex is
                            // "studentuserdefinedstring5" and tmpFind is
                            // "{studentuserdefinedstring5}", the text that the looked-up value
                            // replaces.
                            string tmpFieldIndex = extURLStr.Substring(startIdx, 25);
                            string tmpFind = "{" + tmpFieldIndex + "}";
                            // Looks up the student's user-defined value for the selected year
                            // through StudentMGR, using data-load timeout parameters from the
                            // session. A result beginning with "ERROR" in any case is returned
                            // as-is, and an empty result becomes an error string.
                            string encodedStudentRef = new StudentMGR(SessionHelper.GetSessionParams(ct, TimeoutTypes.DataLoad))
                                .GetStudentUserDefinedValue(lSelectedYear, studentRef, tmpFieldIndex);

                            if (!String.IsNullOrEmpty(encodedStudentRef))
                            {
                                // Better way to capture Error
                                if (encodedStudentRef.ToUpper().StartsWith("ERROR"))
                                    retVal = encodedStudentRef;
                                else
                                    retVal = extURLStr.Replace(tmpFind, Uri.EscapeDataString(encodedStudentRef));
                            }
                            else
                            {
                                retVal = "Error: Encoded StudentRef is empty (field=" + tmpFieldIndex + ")";
                            }
                        }
                    }

                    else
                    {
                        retVal = extURLStr;
                    }
                }

                else
                {
                    retVal = "Error: GetExternalURLSetting returned empty value";
                }
            }

            else
            {
                retVal = "Error: SelectedYear is Missing";
            }

            // Both outcomes go to the trace; successful results are prefixed with "Success: return
            // value=", while errors are written as they are.
            if (retVal.ToUpper().StartsWith("ERROR"))
            {
                TraceHelper.TraceNonError(ct, lPath, retVal); 
            }
            else
            {
                TraceHelper.TraceNonError(ct, lPath, "Success: return value=" + retVal); 
            }

            return Json(retVal);
        }

        #endregion

        #region Clear All Cache
        /// <summary>
        /// Clears the session cache through SessionHelper.ClearSessionCache and returns that
        /// helper's string result unchanged as JSON.
        /// </summary>
        [ValidateAntiForgeryToken]
        [HttpPost]
        public JsonResult ClearCache_AjaxPost()
        {
            string retVal = "";
            string lPath = this.PathGet(_ClassName);
            HttpContext ct = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, lPath,
                true, "", "");
            
            retVal = SessionHelper.ClearSessionCache(ct);
            return Json(retVal);
        }
        #endregion

        #region Helper Functions

        /// <summary>
        /// Replaces every occurrence of search, ignoring case. Regex.Escape makes the search text
        /// match literally, and doubling "$" stops the replacement from being read as a group
        /// reference: replacing "{StudentRef}" with "a$1" in "x{studentref}" gives "xa$1".
        /// </summary>
        static string ReplaceCaseInsensitive(string input, string search, string replacement)
        {
            string result = Regex.Replace(
                input,
                Regex.Escape(search),
                replacement.Replace("$", "$$"),
                RegexOptions.IgnoreCase
            );
            return result;
        }

        #endregion

    }
}
