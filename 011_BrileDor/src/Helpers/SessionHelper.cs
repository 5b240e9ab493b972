/*
 * Wraps ASP.NET session state for the web layer. It traces each operation and records the user's
 * last and previous URLs, extra info and time. It keeps capped lists of error and popup messages,
 * reads the mode values held in session, and builds the SessionParams object that the data
 * managers take. PerformInitFunctions writes the tracking keys that GetLastUserOperation and the
 * Extra1/Extra2 getters read back. Group, course and learning-aim lookups go through
 * GetSessionParams and then TeachingGroupsMGR or LearningAimMGR. ClearSessionCache empties the
 * session except keys starting "KEEPCACHE_", so the timing and URL keys survive it.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Web;
using System.Web.Caching;
using BrileDor.BL.Extensions;
using static TC.DALHelpers.MGRHelper;
using TC.DAL.DataMGT.DTO;
using TC.DAL.DataMGT;
using TC.DAL.Utils;
using TC.DAL.Extensions;

namespace BrileDor.Helpers
{
    public class SessionHelper
    {
        /// <summary>
        /// Session key holding the List&lt;string&gt; that AddToErrorList appends to and
        /// GetSessionErrors returns.
        /// </summary>
        public const string _SessionErrors = "SessionErrors";

        /// <summary>
        /// Traces the call, then updates operation tracking, and returns the same context it was
        /// given.
        /// </summary>
        public static HttpContext PerformInitFunctions(
            HttpContext context,
            string procName,
            bool ajaxCall = false,
            string extraInfo1 = "",
            string extraInfo2 = ""
        )
        {
            // This function is to be called at the start of each method to update some flags in the session
            // and to use those flags in further checks

            // Not error, but note that someone is trying to do something
            TraceHelper.TraceNonError(context, procName, "Init");

            // Ajax calls only refresh the time and a separate ajax URL key. They leave the last
            // and previous page URLs and the extra info as they were, so background requests do
            // not shift the page history.
            if(ajaxCall)
            {
                SetLastUserOperationDetailsAjax(context);
            }
            else
            {
                SetLastUserOperationDetails(context, extraInfo1, extraInfo2);
            }

            return context;
        }

        // Error Message Handling (on session)

        public static void AddToErrorList(string error)
        {
            // Null or empty errors are dropped before session is touched.
            if (string.IsNullOrEmpty(error))
            {
                return;
            }

            List<string> msgs = null; 

            // With no session, a fresh local list is built and then discarded at the end, because
            // it cannot be stored.
            if (HttpContext.Current.Session != null)
            {
                msgs = (List<string>)HttpContext.Current.Session[_SessionErrors];
            }

            if (msgs == null)
            {
                msgs = new List<string>();
            }

            // The test runs before the add, so the list tops out at 101 entries: at 100 one more
            // is added, at 101 the rest are ignored. Nothing in this method clears it.
            if(msgs.Count() > 100)
            {
                // Protect against broken or missing asp.net session causing problems.
                return;
            }


            // Tabs, newlines and carriage returns are stripped, so "a\r\nb" is stored as "ab".
            msgs.Add(System.Text.RegularExpressions.Regex.Replace(error, @"\t|\n|\r", ""));

            // Storing back is what persists a newly created list.
            if (HttpContext.Current.Session != null)
            {
                HttpContext.Current.Session[_SessionErrors] = msgs;
            }
        }

        public static List<string> GetSessionErrors()
        {
            // Session is read with no null check here, so a live session is needed. A missing list
            // yields a new empty list that is not stored.
            List<string> msgs = (List<string>)HttpContext.Current.Session[_SessionErrors];

            if(msgs == null)
            {
                msgs = new List<string>();
            }

            return msgs;
        }

        // Pop Up Message Handling (on session)

        public static void AddMsgToSession(HttpContext context, string msg)
        {
            if (string.IsNullOrEmpty(msg))
            {
                return;
            }

            List<string> msgs = null;

            // The passed context is only tested for null; the list itself is read from
            // HttpContext.Current.Session. A null context therefore starts from an empty list.
            if (context != null)
            {
                msgs = (List<string>)HttpContext.Current.Session["POPUP_MSGS"];
            }
       
            if (msgs == null)
            {
                msgs = new List<string>();
            }

            // Same cap as the error list: at most 101 popup messages.
            if (msgs.Count() > 100)
            {
                // Protect against broken or missing asp.net session causing problems.
                return;
            }

            msgs.Add(System.Text.RegularExpressions.Regex.Replace(msg, @"\t|\n|\r", ""));

            if (HttpContext.Current.Session != null)
            {
                HttpContext.Current.Session["POPUP_MSGS"] = msgs;
            }
        }

        public static List<string> GetSessionMsgs(HttpContext context)
        {
            // A missing key gives an empty list that is not written to session.
            List<string> msgs = (List<string>)context.Session["POPUP_MSGS"];

            if (msgs == null)
            {
                msgs = new List<string>();
            }

            return msgs;
        }

        public static void ResetSessionMsgs(HttpContext context)
        {
            // Replaces the list with an empty one rather than removing the key; GetSessionMsgs
            // returns an empty list either way.
            context.Session["POPUP_MSGS"] = new List<string>();
        }

        // USer Operation timing etc (on session)

        public class LastOperationDetails
        {
            /// <summary>
            /// GetLastUserOperation fills every property with "" rather than null when the session
            /// key is absent.
            /// </summary>
            public string LastExtraInfo1 { get; set; }
            public string LastExtraInfo2 { get; set; }
            public string LastUrl { get; set; }
            public string PrevUrl { get; set; }
        }

        /// <summary>
        /// Reads HttpContext.Current.Session, not the context parameter. The URLs are stored as
        /// Request.Url objects by SetLastUserOperationDetails and come back here as their ToString
        /// text.
        /// </summary>
        public static LastOperationDetails GetLastUserOperation(HttpContext context)
        {
            LastOperationDetails lastOps = new LastOperationDetails();

            var extraInfo1 = HttpContext.Current.Session["USER_EXTRA_INFO1"];
            var extraInfo2 = HttpContext.Current.Session["USER_EXTRA_INFO2"];

            if (extraInfo1 == null)
            {
                lastOps.LastExtraInfo1 = "";
            }
            else
            {
                lastOps.LastExtraInfo1 = extraInfo1.ToString();
            }

            if (extraInfo2 == null)
            {
                lastOps.LastExtraInfo2 = "";
            }
            else
            {
                lastOps.LastExtraInfo2 = extraInfo2.ToString();
            }

            var lastUrl = HttpContext.Current.Session["KEEPCACHE_USER_LASTOPERATION_URL"];
            // PrevUrl is the URL recorded by the non-ajax operation before the most recent one.
            var prevUrl = HttpContext.Current.Session["KEEPCACHE_USER_PREVOPERATION_URL"];

            if (lastUrl == null)
            {
                lastOps.LastUrl = "";
            }
            else
            {
                lastOps.LastUrl = lastUrl.ToString();
            }

            if (prevUrl == null)
            {
                lastOps.PrevUrl = "";
            }
            else
            {
                lastOps.PrevUrl = prevUrl.ToString();
            }

            return lastOps;
        }

        public static string GetLastUserOperationExtra1(HttpContext context)
        {
            string retval = "";

            // Empty string when the key is absent; GetLastUserOperationExtra2 works the same way
            // on USER_EXTRA_INFO2.
            var extraInfo1 = HttpContext.Current.Session["USER_EXTRA_INFO1"];

            if (extraInfo1 != null)
            {
                retval = extraInfo1.ToString();
            }

            return retval;
        }

        public static string GetLastUserOperationExtra2(HttpContext context)
        {
            string retval = "";

            var extraInfo2 = HttpContext.Current.Session["USER_EXTRA_INFO2"];

            if (extraInfo2 != null)
            {
                retval = extraInfo2.ToString();
            }

            return retval;
        }

        public static void SetLastUserOperationDetailsAjax(
            HttpContext context
        )
        {
            // Shares the LASTOPERATION_TIME key with the non-ajax path, so the time reflects
            // whichever call came last.
            context.Session["KEEPCACHE_USER_LASTOPERATION_TIME"] = DateTime.Now;
            context.Session["KEEPCACHE_USER_LASTAJAXCALL_URL"] = context.Request.Url;
        }

        public static void SetLastUserOperationDetails(
            HttpContext context,
            string extraInfo1 = "", // optional
            string extraInfo2 = ""  // optional
        )
        {
            // Order matters: the previous URL is copied from the last one before the last is
            // overwritten. After visiting /a then /b, PREV is /a and LAST is /b; swapping these
            // lines would make both /b.
            context.Session["KEEPCACHE_USER_LASTOPERATION_TIME"] = DateTime.Now;
            context.Session["KEEPCACHE_USER_PREVOPERATION_URL"] = context.Session["KEEPCACHE_USER_LASTOPERATION_URL"];
            context.Session["KEEPCACHE_USER_LASTOPERATION_URL"] = context.Request.Url;

            // Always overwritten, and defaulting to "", so extra info from an earlier page does
            // not linger.
            context.Session["USER_EXTRA_INFO1"] = extraInfo1;
            context.Session["USER_EXTRA_INFO2"] = extraInfo2;
        }

        // Session Details (on session)

        public static string GetSessionId(HttpContext context)
        {
            // "UnknownSession" is returned when the context, its session or the id is missing.
            string retval = "UnknownSession"; // if no context

            if (context != null)
            {
                if (context.Session != null)
                {
                    if (context.Session.SessionID != null)
                    {
                        retval = context.Session.SessionID;
                    }
                }
            }

            return retval;
        }

        public static string GetSessionId()
        {
            // Same fallback as the overload above, but resolved from HttpContext.Current.
            return HttpContext.Current?.Session?.SessionID ?? "UnknownSession";
        }

        // Session values used by the DAL helpers

        public static string GetProductFromSession(HttpContext context)
        {
            string retval = "";

            // Missing key gives ""; the mode, mode-ID and record-status getters below follow the
            // same pattern on their own keys.
            var product = context.Session["STUDENTS_PRODUCT_EMVA"];

            if (product != null)
            {
                retval = product.ToString();
            }

            return retval;
        }

        public static string GetModeFromSession(HttpContext context)
        {
            string retval = "";

            var mode = context.Session["STUDENTS_MODE_EMVA"];

            if (mode != null)
            {
                retval = mode.ToString();
            }

            return retval;
        }

        public static string GetModeIDFromSession(HttpContext context)
        {
            string retval = "";

            var modeID = context.Session["STUDENTS_IDREF_EMVA"];

            if (modeID != null)
            {
                retval = modeID.ToString();
            }

            return retval;
        }

        public static string GetRecordStatusFromSession(HttpContext context)
        {
            string retval = "";

            var recstatus = context.Session["STUDENTS_RECORDSTATUS_EMVA"];

            if (recstatus != null)
            {
                retval = recstatus.ToString();
            }

            return retval;
        }

        /// <summary>
        /// Returns the mode ID only when the mode is "GROUP" (any case) and the ID passes
        /// IsStringNumeric; otherwise 0. For example, mode "group" with ID "42" gives 42, and mode
        /// "COURSE" gives 0.
        /// </summary>
        public static int GetGroupIDFromSessionMode(HttpContext context)
        {
            int retval = 0;

            var mode = context.Session["STUDENTS_MODE_EMVA"];

            if (mode != null)
            {
                if (mode.ToString().ToUpper() == "GROUP")
                {
                    var modeID = context.Session["STUDENTS_IDREF_EMVA"];

                    if (modeID != null)
                    {
                        if (StringExtensions.IsStringNumeric(modeID.ToString()))
                        {
                            retval = Convert.ToInt32(modeID);
                        }
                    }
                }
            }

            return retval;
        }

        /// <summary>
        /// For COURSE, a numeric mode ID is returned as is. For GROUP, the mode ID is treated as a
        /// group ID, and the group's CourseID is returned if loading it succeeds. Any other mode,
        /// no mode, or a failed load gives 0.
        /// </summary>
        public static int GetCourseIDFromSessionMode(HttpContext context)
        {
            int retval = 0;

            var mode = context.Session["STUDENTS_MODE_EMVA"];

            if (mode != null)
            {
                var modeUpper = mode.ToString().ToUpper();
                // GetModeIDFromSession already returns a string ("" when absent), so the ToString
                // calls below do not change it.
                var modeID = GetModeIDFromSession(context);

                if (modeUpper == "COURSE")
                {
                    if (StringExtensions.IsStringNumeric(modeID.ToString()))
                    {
                        retval = Convert.ToInt32(modeID);
                    }
                }
                else if (modeUpper == "GROUP")
                {

                    var sessionParams = SessionHelper.GetSessionParams(context, TimeoutTypes.DataLoad);
                    var groupMGR = new TeachingGroupsMGR(sessionParams);
                    // This branch has no numeric check, so a non-numeric or empty mode ID makes
                    // Convert.ToInt32 throw FormatException instead of returning 0.
                    TeachingGroupDTO groupToTest = groupMGR.LoadGroupForID(sessionParams.AcademicYear, Convert.ToInt32(modeID));
                    if (groupToTest.Success)
                    {
                        retval = groupToTest.CourseID;
                    }
                }

            }

            return retval;
        }

        /// <summary>
        /// Same lookup as the GROUP branch above, for a given group ID; 0 on a failed load.
        /// </summary>
        public static int GetCourseIDFromGroupID
        (
            HttpContext context,
            int groupID
        )
        {
            int retval = 0;

            var sessionParams = SessionHelper.GetSessionParams(context, TimeoutTypes.DataLoad);
            var groupMGR = new TeachingGroupsMGR(sessionParams);
            TeachingGroupDTO groupToTest = groupMGR.LoadGroupForID(sessionParams.AcademicYear, groupID);
            if (groupToTest.Success)
            {
                retval = groupToTest.CourseID;
            }
               

            return retval;
        }

        public static TeachingGroupDTO GetGroupDTO(HttpContext context, int groupID)
        {
            TeachingGroupDTO retval;
            var sessionParams = GetSessionParams(context, TimeoutTypes.DataLoad);
            var groupMGR = new TeachingGroupsMGR(sessionParams);
            // IDs of zero or less skip the database and return a failed DTO with a message, so
            // callers can test Success on both paths.
            if (groupID > 0)
            {
                retval = groupMGR.LoadGroupForID(sessionParams.AcademicYear, groupID);
            }
            else
            {
                retval = new TeachingGroupDTO();
                retval.Success = false;
                retval.FriendlyMsg = "Missing groupID Parameter";
                retval.ErrMsg = "Missing groupID Parameter";
            }
            return retval;
        }

        public static LearningAimDTO GetLearningAimDTO(HttpContext context, string learnRef)
        {
            LearningAimDTO retval;
            var sessionParams = GetSessionParams(context, TimeoutTypes.DataLoad);
            var learnMGR = new LearningAimMGR(sessionParams);
            // A null or empty ref gets the same failed-DTO treatment instead of a database call.
            if (!string.IsNullOrEmpty(learnRef))
            {
                retval = learnMGR.LoadLearningAimForRef(sessionParams.AcademicYear, learnRef);
            }
            else
            {
                retval = new LearningAimDTO();
                retval.Success = false;
                retval.FriendlyMsg = "Missing learnRef Parameter";
                retval.ErrMsg = "Missing learnRef Parameter";
            }
            return retval;
        }

        /// <summary>
        /// Gathers everything the data managers need: timeout by operation type, selected academic
        /// year, user name, connection string, session id, staff id and admin flag.
        /// </summary>
        public static SessionParams GetSessionParams(
            HttpContext context, 
            TimeoutTypes timeoutType = TimeoutTypes.DataLoad
        )
        {
            SessionParams retval = new SessionParams();

            // 'context' may be null in some areas, so fall back to HttpContext.Current before any of the GetUserLoginDetails etc. calls which use it.
            if (context == null)
            {
                context = HttpContext.Current;
            }

            // Timeouts: DataLoad, DataSave and Search come from config, SlowReport is a fixed 900
            // seconds, and any other type gets 30 seconds.
            retval.TimeoutType = timeoutType;

            // ConfigHelper uses the context to ensure that settings specific to the system running are used e.g. timeouts

            if (timeoutType == TimeoutTypes.DataLoad)
            {
                retval.TimeoutSeconds = ConfigHelper.GetDataLoadTimeoutSeconds();
            }
            else if (timeoutType == TimeoutTypes.DataSave)
            {
                retval.TimeoutSeconds = ConfigHelper.GetDataSaveTimeoutSeconds();
            }
            else if (timeoutType == TimeoutTypes.Search)
            {
                retval.TimeoutSeconds = ConfigHelper.GetSearchTimeoutSeconds();
            }
            else if (timeoutType == TimeoutTypes.SlowReport)
            {
                retval.TimeoutSeconds = 900; // Not settable by user - just support for strange edge cases should they arise. (15 mins in this case)
            }
            else
            {
                retval.TimeoutSeconds = 30;
            }

            // The academic year comes from SystemCache, not from the context.
            retval.AcademicYear = BrileDor.Cache.SystemCache.GetSelectedYear();

            retval.LoggedInUserName = SecurityHelper.GetUserName(context);

            retval.ConnectionString = ConfigHelper.GetConnectionString();

            // Uses the context overload, so the fallback above still yields "UnknownSession" if no
            // session exists.
            var appSessionID = SessionHelper.GetSessionId(context);
            retval.SessionID = appSessionID;

            var userLoginDetails = SecurityHelper.GetUserLoginDetails(context);  // context needed as code accesses Session object

            // Empty or null StaffID becomes -1. A non-numeric one makes Convert.ToInt32 throw
            // FormatException.
            if (!string.IsNullOrEmpty(userLoginDetails.StaffID))
            {
                retval.StaffID = Convert.ToInt32(userLoginDetails.StaffID);
            }
            else
            {
                retval.StaffID = -1;
            }

            retval.IsAdmin = userLoginDetails.IsAdmin;

            return retval;
        }

        /// <summary>
        /// Removes every session item whose name does not start with "KEEPCACHE_". Errors are
        /// reported in the returned string instead of thrown. Error lists, popup messages, extra
        /// info and SYSTEM_VALUES_CACHE are all cleared; the last of these is reloaded by
        /// SystemSettingsHelper on its next lookup.
        /// </summary>
        public static string ClearSessionCache(HttpContext context)
        {
            string retval = "";

            try
            {
                // Names are collected first, because removing items while enumerating
                // Session.Contents would invalidate the enumerator.
                List<string> itemNames = new List<string>();

                foreach (string sess in context.Session.Contents) // NB: references to context needed as code accesses Session object
                {
                    if (!string.IsNullOrEmpty(sess))
                    {
                        // Upper-casing makes the prefix test case-insensitive, so "KeepCache_x" is
                        // kept as well.
                        itemNames.Add(sess.ToUpper());
                    }
                }

                foreach (string itemName in itemNames)
                {
                    if (!itemName.StartsWith("KEEPCACHE_"))
                    {
                        context.Session.Remove(itemName); // NB: references to context needed as code accesses Session object
                    }
                }

                retval = "Session Cached Cleared";
            }
            catch (Exception ex)
            {
                retval = "Error clearing Session: " + ex.Message;
            }

            return retval;
        }



    }
}
