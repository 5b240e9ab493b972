/*
 * Serves the home area of the web application. It decides where a user lands after login, and
 * turns deep links by group code or group ID into redirects to the Groups pages. It also lets a
 * configured student be impersonated, and feeds grids with log files, database errors and import
 * job data. Every action first derives a procedure name from the controller path and runs the
 * session init helper on the current HttpContext; most then check a permission through
 * SecurityHelper before doing any work. State is shared through the ASP.NET session
 * (impersonation, logging and saved query-string keys) and through SystemCache's selected academic
 * year, which DisplayGroupCode and DisplayGroupID set and Index and the job grids read.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Web;
using System.Web.Mvc;
using Kendo.Mvc.UI;
using Kendo.Mvc.Extensions;
using TC.DAL.Utils;
using TC.DAL.Extensions;
using TC.DAL.DataMGT.DTO;
using TC.DAL.DataMGT;
using TC.DALHelpers;
using BrileDor.Models;
using BrileDor.BL.Extensions;
using BrileDor.Helpers;
using BrileDor.Cache;
using System.Net.Http;
using System.Linq.Expressions;
using System.Data;
using System.Collections.Generic;
using Newtonsoft.Json;
using Newtonsoft.Json.Converters;
using System.Dynamic;
using BrileDor.Properties;
using System.Collections.Specialized;

namespace BrileDor.Controllers {
    public class HomeController : Controller {
        /// <summary>
        /// Built in the static initializer, where the current stack frame's method is the type
        /// constructor, so DeclaringType is this controller. PathGet combines the shortened full
        /// name with the action path to form each procName used for tracing and permission checks.
        /// </summary>
        private static string _ClassName                     = StringUtils.ShortenFullNamespace(new StackFrame().GetMethod().DeclaringType.FullName);

        /// <summary>
        /// Permission levels handed to CheckUserAndPermission: Index checks against None,
        /// DisplayGroupCode tries both Staff and Student, the log and error grids require Staff and
        /// the job grids require Admin.
        /// </summary>
        private static        OGWPermission.Permission _StaffPermission  = OGWPermission.Permission.Staff;
        private static        OGWPermission.Permission _StudentPermission  = OGWPermission.Permission.Student;
        private static        OGWPermission.Permission _AdminPermission  = OGWPermission.Permission.Admin;
        private static        OGWPermission.Permission _NonePermission   = OGWPermission.Permission.None;

        /// <summary>
        /// Shared by Index and both job grids as the message when no academic year is selected.
        /// </summary>
        string _MissingAcademicYearMsg = ("Academic Year is missing");

        /// <summary>
        /// Switches the current session to a student view using the student reference stored in the
        /// WebPlusImpersonateStudentRef system setting; if that setting is absent or empty it just
        /// redirects to Home/Index. The session flag, the rewritten user details and the student
        /// details are all stored before the academic-year cache is rebuilt, which is given the
        /// updated user DTO and the student reference.
        /// </summary>
        [AllowAnonymous]
        public ActionResult ImpersonateStudent()
        {
            string procName = ControllerExtensions.PathGet(this, _ClassName);
            // PerformInitFunctions returns the HttpContext that every later session and security
            // call is given; page actions pass false here, while the Ajax endpoints below pass
            // true.
            HttpContext context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, procName, false);
            string studentRef = "";
            // A null DTO and an empty SettingValue both leave studentRef empty, which falls
            // through to the redirect at the end.
            SystemFlagDTO dto = SystemSettingsHelper.GetSystemValueByName("WebPlusImpersonateStudentRef");
            if (dto != null)
            {
                if (!string.IsNullOrEmpty(dto.SettingValue))
                {
                    studentRef = dto.SettingValue;
                }
                else
                {
                    studentRef = "";
                }
            }
            if (!string.IsNullOrEmpty(studentRef))
            {
                // Set the Impersonated flag
                context.Session["SESSION_STUDENT_IMPERSONATE"] = true;
                // The logged-in user's record is kept, since UserName and UserId are reused below,
                // but its staff and admin identity is blanked so it now reads as a student only;
                // StaffID becomes the string -1 rather than empty.
                UserDetsDTO userDTO = SecurityHelper.GetUserLoginDetails(context);
                userDTO.IsStudent = true;
                userDTO.IsStaff = false;
                userDTO.IsAdmin = false;
                userDTO.PermissionGroupName = "Impersonated Student";
                userDTO.PermissionGroupTypeName = "Student";
                userDTO.StaffCode = "";
                userDTO.StaffEmail = "";
                userDTO.StaffEnabled = false;
                userDTO.StaffID = "-1";
                userDTO.StaffMobile = null;
                SecurityHelper.SetUserLoginDetails(context, userDTO);

                // Setup the academic Year
                StudentDetsDTO studentDTO = new StudentDetsDTO();
                // The year is taken from the current selection before the academic-year cache is
                // cleared below.
                studentDTO.AcademicYearID = SystemCache.GetSelectedYear();
                studentDTO.UserName = userDTO.UserName;
                studentDTO.UserId = userDTO.UserId;
                studentDTO.StudentRef = studentRef;
                // Both product flags are set, so the impersonated student meets Index's test that
                // a student is EM or VA.
                studentDTO.IsEMStudent = true;
                studentDTO.IsVAStudent = true;
                studentDTO.Success = true;

                // Save Student Details in Security Helper
                SecurityHelper.SetStudentLoginDetails(context, studentDTO);

                // Load Academic Year Cache
                SystemCache.ClearAcademicYearValues();
                SystemCache.SetAcademicYearssCache(context, userDTO, studentRef);

                // Show Impersonate Page
                return View();
            }

            return RedirectToAction("Index", "Home");
        }

        /// <summary>
        /// Landing page after login that routes the user by role. Unknown roles, students without
        /// EM or VA access and any user without a selected academic year go to
        /// Error/MissingDataError with a friendly and a technical message. An admin who is not
        /// staff sees the technical-message view, and a student goes to Groups/VAStudentMode. Staff
        /// with groups go to Groups/StaffGroups, and anyone else sees the getting-started view.
        /// </summary>
        [AllowAnonymous]
        public ActionResult Index() {
            string procName = ControllerExtensions.PathGet(this, _ClassName);
            HttpContext context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, procName, false);


            // A failed check against the None level sends the user to Login/Index before any
            // session state is touched.
            if (!SecurityHelper.CheckUserAndPermission(context, this, procName, _NonePermission)) {
                return RedirectToAction("Index", "Login");
            }

            // Defaults the impersonation flag to false so later reads of the session key find a
            // value rather than null; ImpersonateStudent is what sets it to true.
            if(context.Session["SESSION_STUDENT_IMPERSONATE"] == null)            {
                context.Session["SESSION_STUDENT_IMPERSONATE"] = false;
            }

            BaseViewModel result = new BaseViewModel();
            UserDetsDTO userDTO = SecurityHelper.GetUserLoginDetails(context);
            bool isAdmin = userDTO.IsAdmin;
            bool isStaff = userDTO.IsStaff;
            bool isStudent = userDTO.IsStudent;

            ViewBag.ShowGettingStartedMsg = false;

            // The checks below only ever clear this flag, and the academic-year check runs only
            // while it is still true, so a role failure keeps its own messages.
            result.IsSuccess = true;
            // A user flagged with several roles passes here; a student is then checked for product
            // access even when also staff or admin.
            if (!isStaff && !isAdmin && !isStudent) {
                result.IsSuccess = false;
                result.FriendlyMsg = "Type of User is unrecognised";
                result.ErrorMsg = "";
            } else if (isStudent) {
                TraceHelper.TraceNonError(context, procName, "Home.Index.isStudent");
                bool isStudentAccess_OK = false;
                StudentDetsDTO studentDTO = SecurityHelper.GetStudentLoginDetails(context);
                if (studentDTO != null)
                {
                    if (studentDTO.IsEMStudent || studentDTO.IsVAStudent)
                    {
                        isStudentAccess_OK = true;
                    }
                }
                if (!isStudentAccess_OK) {
                    result.IsSuccess = false;
                    result.FriendlyMsg = Properties.Resources.MSG_MISSING_STUDENT_ACCESS;
                    result.ErrorMsg = "Student isn't VA or EM";
                }
            }
            // A missing year gives students the same resource message as missing access, with the
            // detail kept in ErrorMsg, while other users see the shared missing-year text.
            if(result.IsSuccess && string.IsNullOrEmpty(SystemCache.GetSelectedYear()))
            {
                result.IsSuccess = false;
                if (isStudent) {
                    result.FriendlyMsg = Properties.Resources.MSG_MISSING_STUDENT_ACCESS;
                    result.ErrorMsg = "Academic Years could not be found";
                }
                else {
                    result.FriendlyMsg = _MissingAcademicYearMsg;
                    result.ErrorMsg = "";
                }
            }



            if (result.IsSuccess) {
                // An admin who is also staff skips this branch and is routed like staff; an admin
                // who is not staff stops here even if also flagged as a student.
                if (!isStaff & isAdmin)
                {
                    ViewBag.ShowTechyMsg = true;
                    ViewBag.ShowGettingStartedMsg = false;
                    ViewBag.TechyMsg = (Properties.Resources.MSG_TECH_MSG);
                    return View();
                }
                else if (isStudent) {
                    TraceHelper.TraceNonError(context, procName, "Home.Index.RedirectToAction VAStudentMode");
                    return RedirectToAction("VAStudentMode", "Groups");
                }
                else if (ScriptCache.GetAllMyGroupsCount(context) != "0")
                {
                    return RedirectToAction("StaffGroups", "Groups", new { groupTypeRequired = "All" });
                }
                else
                {
                    ViewBag.ShowTechyMsg = false;
                    ViewBag.ShowGettingStartedMsg = true;
                    return View();
                }
            }

            // Reached only when a check cleared IsSuccess; the messages are traced and then passed
            // as route values to the error page.
            TraceHelper.TraceNonError(context, procName, result.FriendlyMsg + " Error=" + result.ErrorMsg);
            return RedirectToAction("MissingDataError", "Error", new { procName = procName, friendlyMsg = result.FriendlyMsg, ogwMessage = result.ErrorMsg });
        }


        //
        // GET: /Home/LogFiles
        public ActionResult LogFiles()
        {
            // Builds the page that hosts the log grid; it only reports on the configured trace
            // folder, and the file list itself is loaded by LogFiles_Read.
            string procName = ControllerExtensions.PathGet(this, _ClassName);
            HttpContext context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, procName, false);

            ViewBag.Title = "View Error Logs";

            LogFilesViewModel result = new LogFilesViewModel();

            result.PathVirtual = ConfigHelper.GetTraceLocation();
            result.PathPhysical = ConfigHelper.GetTraceLocationPhysical();
            result.PathMessage = "Server Log Folder: " + result.PathPhysical;

            // An unset virtual path is reported before any existence check, so
            // DoesTraceLocationExist is consulted only when a path is configured; an empty
            // PathError means the folder was found.
            if (string.IsNullOrEmpty(result.PathVirtual)) {
                result.PathError = "Server Log Folder is not set";
            } else {
                if (ConfigHelper.DoesTraceLocationExist())
                {
                    result.PathError = "";
                }
                else {
                    result.PathError = "Server Log Folder does not exist: " + result.PathVirtual;
                }
            }

            return View(result);
        }

        /// <summary>
        /// Static page that only sets a heading and welcome text for its view.
        /// </summary>
        public ActionResult Student() {
            ViewBag.Hdg = "Student Page";
            ViewBag.WelcomeMsg = "Welcome to the Student Page";
            return View();
        }

        /// <summary>
        /// Deep-link entry that takes an academic year and a group code, validates them, selects
        /// the year and redirects to the matching group page. When the caller isn't authorised yet,
        /// the incoming query string is parked in the session and the user is sent to login. On the
        /// next call with an empty query string, the parked values are used instead of the
        /// parameters.
        /// </summary>
        public ActionResult DisplayGroupCode(string academicYear="", string groupCode = "")
        {
            string procName = ControllerExtensions.PathGet(this, _ClassName);
            HttpContext context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, procName, false);
            // Taken from the raw request rather than the bound parameters, so its Count shows
            // whether the caller sent any query string at all.
            NameValueCollection incQS = base.Request.QueryString;
            string errorMessage = "";
            // The saved query string is read and cleared at once, so at most one later request
            // uses it; a second unauthorised call finds it non-null and goes to Home/Index rather
            // than to login again.
            object sessionQS = context.Session["DISPLAYGROUPCODE_QUERYSTRINGS"];
            context.Session["DISPLAYGROUPCODE_QUERYSTRINGS"] = null;

            // Both checks run, and a user who passes the staff check takes the staff path even if
            // also a student.
            bool isAuthorised_Staff = SecurityHelper.CheckUserAndPermission(context, this, procName, _StaffPermission);
            bool isAuthorised_Student = SecurityHelper.CheckUserAndPermission(context, this, procName, _StudentPermission);
            if (!isAuthorised_Staff && !isAuthorised_Student)
            {
                if (sessionQS == null)
                {
                    context.Session["DISPLAYGROUPCODE_QUERYSTRINGS"] = incQS;
                    return RedirectToAction("Index", "Login");
                }
                else
                {
                    return RedirectToAction("Index", "Home");
                }
            }

            if (isAuthorised_Staff) { 
                // Saved values apply only when this request has no query string at all; a request
                // that carries its own parameters ignores what was saved.
                if (incQS.Count == 0 && sessionQS != null)
                {
                    incQS = (NameValueCollection)sessionQS;
                    academicYear = incQS["academicYear"];
                    groupCode = incQS["groupCode"];
                }
            }
            else if (!isAuthorised_Staff && isAuthorised_Student) {
                if (incQS.Count == 0 && sessionQS != null)
                {
                    incQS = (NameValueCollection)sessionQS;
                    academicYear = incQS["academicYear"];
                    // A student resuming from saved values loses the group code, so once the year
                    // is validated the empty-code check redirects to Home/Index.
                    groupCode = "";
                }
            }

            // ===================================================================================
            //                          VALIDATE PARMS
            // ===================================================================================
            if (!string.IsNullOrEmpty(academicYear))
            {
                // Accepted forms are five characters containing a slash, or four characters
                // without one, which get a slash inserted after the first two: 2324 becomes 23/24.
                // Any other length is rejected; the characters themselves are checked only by
                // IsYearValid below.
                if (academicYear.Contains("/"))
                {
                    if (academicYear.Length != 5)
                    {
                        errorMessage = "Academic Year parameter is Invalid (" + academicYear + ")";
                    }
                }
                else
                {
                    if (academicYear.Length == 4)
                    {
                        academicYear = academicYear.Substring(0, 2) + "/" + academicYear.Substring(2);
                    }
                    else
                    {
                        errorMessage = "Academic Year parameter is Invalid (" + academicYear + ")";
                    }
                }
            }
            else
            {
                errorMessage = "Academic Year parameter is Missing";
            }
            if (string.IsNullOrEmpty(errorMessage))
            {
                // The normalised year must be known to SystemCache, and only then is it made the
                // selected year that later pages read.
                if (SystemCache.IsYearValid(academicYear))
                {
                    SystemCache.SetSelectedYear(academicYear);
                }
                else
                {
                    errorMessage = "Academic Year parameter is Invalid (" + academicYear + ")";
                }
            }
            if (string.IsNullOrEmpty(errorMessage))
            {
                // A valid year with no group code still counts as success and lands on Home/Index
                // with the year already selected.
                if (string.IsNullOrEmpty(groupCode))
                {
                    return RedirectToAction("Index", "Home");
                }

                int foundGroupID = -1;
                string foundGroupIDList = "";
                string groupTypeRequired = "GROUP";
                string groupProduct = "";
                // Several groups can share one code in a year, so a list comes back.
                TeachingGroupListDTO groupDTO = new TeachingGroupsMGR(SessionHelper.GetSessionParams(context)).LoadGroupsForCode(academicYear, groupCode);
                if (groupDTO.ResultCount > 0)
                {
                    // Exactly one match redirects straight to its students page. VA products,
                    // compared case-insensitively through ToUpper, go to Groups/VAStudents; any
                    // other product goes to Groups/EMStudents with the product code passed along.
                    if (groupDTO.DTOlist.Count == 1)
                    {
                        foundGroupID = groupDTO.DTOlist[0].GroupID;
                        groupProduct = groupDTO.DTOlist[0].GroupTypeProduct;
                        if (groupProduct.ToUpper() == "VA")
                        {
                            return RedirectToAction("VAStudents", "Groups", new { groupTypeRequired = groupTypeRequired, groupID = foundGroupID, staffCode = "" });
                        }
                        else {
                            return RedirectToAction("EMStudents", "Groups", new { productCode = groupProduct, groupTypeRequired = groupTypeRequired, groupID = foundGroupID, staffCode = "" });
                        }
                    }
                    // Several matches are joined into a comma list and handed to
                    // Groups/StaffGroupIDs; for example, IDs 12, 15 and 20 become 12,15,20.
                    foreach (TeachingGroupDTO dto in groupDTO.DTOlist)
                    {
                        if (foundGroupIDList == "")
                        {
                            foundGroupIDList = dto.GroupID.ToString();
                        }
                        else
                        {
                            foundGroupIDList += "," + dto.GroupID.ToString();
                        }
                    }
                    return RedirectToAction("StaffGroupIDs", "Groups", new { groupIDs = foundGroupIDList });
                }
                else
                {
                    // A ResultCount of zero or less is treated as not found.
                    errorMessage = "GroupCode (" + groupCode + ") not found";
                }
            }

            if (string.IsNullOrEmpty(errorMessage))
            {
                ViewBag.ErrorMessage = "Unknown Error";
                return View();
            }
            ViewBag.ErrorMessage = errorMessage;
            return View();
        }

        /// <summary>
        /// Staff-only deep link by numeric group ID. The year must already be valid in the cache,
        /// since no four-digit form is rewritten here as it is in DisplayGroupCode. The ID must be
        /// positive, and the group must load for that year; the action then redirects to the VA or
        /// EM students page in the same way as DisplayGroupCode.
        /// </summary>
        public ActionResult DisplayGroupID(string academicYear = "", int groupID = 0)
        {
            string procName = ControllerExtensions.PathGet(this, _ClassName);
            HttpContext context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, procName, false);

            if (!SecurityHelper.CheckUserAndPermission(context, this, procName, _StaffPermission))
            {
                return RedirectToAction("Index", "Login");
            }

            string errorMessage = "";
            string groupTypeRequired = "GROUP";
            string groupProduct = "";

            // ===================================================================================
            //                          VALIDATE PARMS
            // ===================================================================================
            if (string.IsNullOrEmpty(academicYear))
            {
                errorMessage = "Academic Year parameter is missing";
            }
            else
            {
                if (SystemCache.IsYearValid(academicYear))
                {
                    SystemCache.SetSelectedYear(academicYear);
                }
                else
                {
                    errorMessage = "Academic Year parameter is Invalid";
                }
            }
            // The ID test runs only after the year passes, so the first failure's message is the
            // one shown; the default of 0 counts as missing.
            if (string.IsNullOrEmpty(errorMessage) && groupID <= 0)
            {
                errorMessage = "Group ID is missing";
            }

            if (string.IsNullOrEmpty(errorMessage)) {
                MGRHelper.SessionParams Params = SessionHelper.GetSessionParams(context);
                TeachingGroupDTO dto = new TeachingGroupsMGR(Params).LoadGroupForID(academicYear, groupID);
                if (dto.Success)
                {
                    // The ID is taken back from the loaded DTO, and its product decides which
                    // Groups page follows.
                    groupID = dto.GroupID;
                    groupProduct = dto.GroupTypeProduct;
                }
                else
                {
                    errorMessage = "Invalid 'GroupCode' parameter";
                }
            }

            if (string.IsNullOrEmpty(errorMessage))
            {
                if (groupProduct.ToUpper() == "VA")
                {
                    return RedirectToAction("VAStudents", "Groups", new { groupTypeRequired = groupTypeRequired, groupID = groupID, staffCode = "" });
                }
                else
                {
                    return RedirectToAction("EMStudents", "Groups", new { productCode = groupProduct, groupTypeRequired = groupTypeRequired, groupID = groupID, staffCode = "" });
                }
            }

            ViewBag.ErrorMessage = errorMessage;
            return View();
        }

        //
        // POST/LOGFILES_READ: /Home/LogFiles_Read
        [HttpPost]
        public ActionResult LogFiles_Read([DataSourceRequest] DataSourceRequest request, bool includeErrors, bool includeLogs) {
            // Returns, newest first, the log files the caller may see as grid rows. Admins see
            // every file whose name contains _LOG_, _ERROR_ or _DALERROR_. Every caller also sees
            // files tagged with their own upper-cased user name: for user abc, those containing
            // _USERLOG_ABC_ or _USERERROR_ABC_. includeLogs and includeErrors switch the two kinds
            // on separately.
            string procName = ControllerExtensions.PathGet(this, _ClassName);
            HttpContext context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, procName, true);
            OGWPermission.CallType calltype = OGWPermission.CallType.Ajax;
            if (!SecurityHelper.CheckUserAndPermission(context, this, procName, _StaffPermission))
            {
                // For Ajax calls a failed check returns script carrying the redirect URL rather
                // than a redirect result.
                return JavaScript(SecurityHelper.PermissionRedirectURL(this, _StaffPermission, calltype));
            }

            List<FileViewModel> files = new List<FileViewModel>();

            string userName = SecurityHelper.GetUserLoginDetails(context).UserName;
            // With an empty name the per-user tags would be _USERLOG__ and _USERERROR__; the
            // placeholder turns them into _USERLOG_UNKNOWN_USER_ and _USERERROR_UNKNOWN_USER_.
            if (string.IsNullOrEmpty(userName)) {
                userName = "unknown_user";
            }

            bool isAdmin = false;
            OGWPermission.Permission adminReqd = OGWPermission.Permission.Admin;
            // Admin is tested separately from the Staff check above, and only admins get the
            // general log and error files.
            if (SecurityHelper.IsPermissionAllowed(context, adminReqd))
            {
                isAdmin = true;
            }

            // A null listing leaves the list empty, and the grid gets zero rows.
            string[] filelist = BrileDor.Helpers.TraceHelper.GetLogFiles();
            if (filelist != null) {
                // open files
                string logSearchText = "_LOG_";
                string errorSearchText = "_ERROR_";
                string dalerrorSearchText = "_DALERROR_";
                string userLogSearchText = "_USERLOG_" + userName.ToUpper() + "_";
                string userErrorSearchText = "_USERERROR_" + userName.ToUpper() + "_";
                int id = 0;
                bool addToOutput;
                // The tests run in order and the first hit wins; names are compared upper-cased,
                // so file name case does not matter. The shared tags do not match the per-user
                // ones: _USERLOG_ does not contain _LOG_, because there the L follows an R rather
                // than an underscore.
                foreach (string file in filelist) {
                    addToOutput = false;
                    if (includeLogs && file.ToUpper().Contains(logSearchText) && isAdmin) {
                        addToOutput = true;
                    } else if (includeErrors && file.ToUpper().Contains(errorSearchText) && isAdmin) {
                        addToOutput = true;
                    } else if (includeErrors && file.ToUpper().Contains(dalerrorSearchText) && isAdmin) {
                        addToOutput = true;
                    } else if (includeLogs && file.ToUpper().Contains(userLogSearchText)) {
                        addToOutput = true;
                    } else if (includeErrors && file.ToUpper().Contains(userErrorSearchText)) {
                        addToOutput = true;
                    } else {
                        addToOutput = false;
                    }

                    if (addToOutput ) {
                        // IDs count only the files that are added and follow listing order; they
                        // are assigned before the sort, so they are not in date order.
                        id += 1;
                        FileInfo fi = new FileInfo(file);
                        FileViewModel filerow = new FileViewModel();
                        filerow.ID = id;
                        filerow.FileName = fi.Name;
                        filerow.FileSize = fi.Length.ToString();
                        filerow.DateModified = fi.LastWriteTime.ToOnegradeDateString() + " " + fi.LastWriteTime.ToShortTimeString();
                        // Sortable stamp: a four-digit year, then month, day, hour, minute and
                        // second as two-digit upper-case hex. Each part has a fixed width, so
                        // string order follows time order; month 10 becomes 0A and month 9 becomes
                        // 09, and 0A sorts after 09.
                        filerow.OrderField = fi.LastWriteTime.Year.ToString() + fi.LastWriteTime.Month.ToString("X2") + fi.LastWriteTime.Day.ToString("X2") + fi.LastWriteTime.Hour.ToString("X2") + fi.LastWriteTime.Minute.ToString("X2") + fi.LastWriteTime.Second.ToString("X2");
                        files.Add(filerow);
                    }

                    
                }
                files = files.OrderByDescending(p => p.OrderField).ToList();
            }

            string logText = string.Format("{0} Log Files", files.Count);
            BrileDor.Helpers.TraceHelper.TraceNonError(context, procName, logText);

            // ToDataSourceResult applies the grid request's paging, sorting and filtering to the
            // list; MaxJsonLength is raised to int.MaxValue so that large results are not rejected
            // by the serializer's default size limit.
            JsonResult result = Json(files.ToDataSourceResult(request));

            result.MaxJsonLength = int.MaxValue;
            return (result);
        }

        //
        // POST/DATABASEERRORS_READ: /Home/DatabaseErrors_Read
        [HttpPost]
        public ActionResult DatabaseErrors_Read([DataSourceRequest] DataSourceRequest request)
        {
            // Staff grid of database errors loaded through SystemMGR. On success the DTO list goes
            // straight to the grid. On failure the error is traced and returned as a
            // DataSourceResult whose Errors carry ERRORTYPE=AJAXWARNING, the procName and both
            // messages as KEY=value strings.
            string procName = ControllerExtensions.PathGet(this, _ClassName);
            HttpContext context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, procName, true);
            OGWPermission.CallType calltype = OGWPermission.CallType.Ajax;
            if (!SecurityHelper.CheckUserAndPermission(context, this, procName, _StaffPermission))
            {
                return JavaScript(SecurityHelper.PermissionRedirectURL(this, _StaffPermission, calltype));
            }

            List<FileViewModel> files = new List<FileViewModel>();

            string userName = SecurityHelper.GetUserLoginDetails(context).UserName;
            if (string.IsNullOrEmpty(userName))
            {
                userName = "unknown_user";
            }

            ErrorListDTO errDTO = new SystemMGR(SessionHelper.GetSessionParams(context)).LoadDatabaseErrors();

            if (errDTO.Success)
            {
                TraceHelper.TraceNonError(context, procName, "Success: DatabaseErrors Loaded");
                JsonResult result = Json(errDTO.DTOlist.ToDataSourceResult(request));
                result.MaxJsonLength = int.MaxValue;
                return (result);
            }
            else
            {
                TraceHelper.TraceError(context, procName, "Error: " + errDTO.ErrMsg);
                List<String> ErrorElements = new List<String>();
                ErrorElements.Add("ERRORTYPE=AJAXWARNING");
                ErrorElements.Add("PROCNAME=" + procName);
                ErrorElements.Add("FriendlyMsg=" + errDTO.FriendlyMsg);
                ErrorElements.Add("ERRORMSG=" + errDTO.ErrMsg);

                DataSourceResult loadingResult = new DataSourceResult { Errors = ErrorElements };
                return Json(loadingResult);
            }
        }

        //
        // POST/PERFORMLOADLOGFILES_AJAXPOST: /Home/PerformLoadLogFiles_AjaxPost
        public ActionResult PerformLoadLogFiles_AjaxPost([DataSourceRequest] DataSourceRequest request, string filename) {
            // Returns the lines of one log file as grid rows. The file name is used only when it
            // matches an entry from the log folder listing; an unmatched or empty name, or
            // contents that come back null, yields an empty grid.
            string procName = ControllerExtensions.PathGet(this, _ClassName);
            HttpContext context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, procName, true);

            string[] filelist = null;
            if (IsListedLogFile(filename)) {
                filelist = BrileDor.Helpers.TraceHelper.GetLogFileContents(filename);
            }
            if (filelist == null) {
                filelist = new string[0];
            }
            JsonResult result = Json(filelist.ToDataSourceResult(request));
            result.MaxJsonLength = int.MaxValue;
            return (result);
        }


        /// <summary>
        /// Matches the requested name against GetLogFiles by bare file name or by full path,
        /// ignoring case, so only files that the listing returns can be read; a null or empty name,
        /// or a null listing, gives false.
        /// </summary>
        private static bool IsListedLogFile(string filename)
        {
            if (string.IsNullOrEmpty(filename)) {
                return false;
            }
            string[] logFiles = BrileDor.Helpers.TraceHelper.GetLogFiles();
            if (logFiles == null) {
                return false;
            }
            return logFiles.Any(f => string.Equals(Path.GetFileName(f), filename, StringComparison.OrdinalIgnoreCase)
                                  || string.Equals(f, filename, StringComparison.OrdinalIgnoreCase));
        }

        /// <summary>
        /// Sets the per-session logging flag to ON and queues a notice in the session; the response
        /// body is just an empty JSON string.
        /// </summary>
        public ActionResult PerformSwitchLoggingOn_AjaxPost([DataSourceRequest] DataSourceRequest request)
        {
            string procName = ControllerExtensions.PathGet(this, _ClassName);
            HttpContext context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, procName, true);
            context.Session["USER_LOGGING_FLAG"] = "ON";
            SessionHelper.AddMsgToSession(context, "Logging has been turned On");

            JsonResult result = Json("");
            result.MaxJsonLength = int.MaxValue;
            return (result);
        }

        /// <summary>
        /// Mirror of the switch-on action, storing OFF in the same session key.
        /// </summary>
        public ActionResult PerformSwitchLoggingOff_AjaxPost([DataSourceRequest] DataSourceRequest request)
        {
            string procName = ControllerExtensions.PathGet(this, _ClassName);
            HttpContext context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, procName, true);
            context.Session["USER_LOGGING_FLAG"] = "OFF";
            SessionHelper.AddMsgToSession(context, "Logging has been turned Off");

            JsonResult result = Json("");
            result.MaxJsonLength = int.MaxValue;
            return (result);
        }


        //
        // GET/JOBPOLL_AJAXREAD: /Home/JobPoll_AjaxRead
        public ActionResult JobPoll_AjaxRead([DataSourceRequest] DataSourceRequest request)
        {
            // Admin grid of import polling rows. It requires a selected academic year, loads the
            // poll table through SystemMGR and maps each row's ID, Name and PollDetails into view
            // models; Name and PollDetails are left unset when the column is DBNull.
            string procName = ControllerExtensions.PathGet(this, _ClassName);
            HttpContext context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, procName, true);
            OGWPermission.CallType calltype = OGWPermission.CallType.Ajax;
            if (!SecurityHelper.CheckUserAndPermission(context, this, procName, _AdminPermission))
            {
                return JavaScript(SecurityHelper.PermissionRedirectURL(this, _AdminPermission, calltype));
            }


            BaseViewModel result = new BaseViewModel();
            List<ImportPollViewModel> feeds = new List<ImportPollViewModel>();

            int staffID = Convert.ToInt32(SecurityHelper.GetUserLoginDetails(context).StaffID);

            if (string.IsNullOrEmpty(SystemCache.GetSelectedYear()))
            {
                result.IsSuccess = false;
                result.ErrorMsg = result.FriendlyMsg = _MissingAcademicYearMsg;
            }
            else {
                MGRHelper.SessionParams Params = SessionHelper.GetSessionParams(context);
                BaseDTO dto = new SystemMGR(Params).LoadJobPoll();
                if (dto.Success)
                {
                    // Only the first table of the returned DataSet is read, and ID is converted
                    // without a DBNull test, so every row needs a value there.
                    foreach (DataRow row in dto.ds.Tables[0].Rows)
                    {
                        ImportPollViewModel feed = new ImportPollViewModel();
                        feed.ID = Convert.ToInt32(row["ID"]);
                        if (!Convert.IsDBNull(row["Name"]))
                        {
                            feed.ImportName = Convert.ToString(row["Name"]);
                        }
                        if (!Convert.IsDBNull(row["PollDetails"]))
                        {
                            feed.PollDetails = Convert.ToString(row["PollDetails"]);
                        }
                        feeds.Add(feed);
                    }
                    int count = feeds.Count();
                    result.SuccessMsg = string.Format("{0} ImportPoll Loaded", count);
                    result.IsSuccess = true;
                }
                else
                {
                    result.ErrorMsg = dto.ErrMsg;
                    result.FriendlyMsg = "An error occured loading the ImportPoll";
                    result.IsSuccess = true;
                }
            }

            // IsSuccess is false here only for a missing academic year, and then the messages go
            // back to the grid as an ERRORTYPE=AJAX error list.
            if (result.IsSuccess)
            {
                TraceHelper.TraceNonError(context, procName, "Success: " + result.SuccessMsg);
                return Json(feeds.ToDataSourceResult(request));
            }
            else
            {
                TraceHelper.TraceNonError(context, procName, "Error: " + result.ErrorMsg);
                List<String> ErrorElements = new List<String>();
                ErrorElements.Add("ERRORTYPE=AJAX");
                ErrorElements.Add("PROCNAME=" + procName);
                ErrorElements.Add("FriendlyMsg=" + result.FriendlyMsg);
                ErrorElements.Add("ERRORMSG=" + result.ErrorMsg);

                DataSourceResult loadingResult = new DataSourceResult { Errors = ErrorElements };
                return Json(loadingResult);
            }
        }

        //
        // GET/JOBSCHEDULE_AJAXREAD: /Home/JobSchedule_AjaxRead
        public ActionResult JobSchedule_AjaxRead([DataSourceRequest] DataSourceRequest request)
        {
            // Admin grid of schedule entries for the fixed job name OneGradeImportService, mapped
            // row by row into the same view model type as the poll grid; it has the same
            // academic-year precondition.
            string procName = ControllerExtensions.PathGet(this, _ClassName);
            HttpContext context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, procName, true);
            OGWPermission.CallType calltype = OGWPermission.CallType.Ajax;
            if (!SecurityHelper.CheckUserAndPermission(context, this, procName, _AdminPermission))
            {
                return JavaScript(SecurityHelper.PermissionRedirectURL(this, _AdminPermission, calltype));
            }


            BaseViewModel result = new BaseViewModel();
            List<ImportPollViewModel> feeds = new List<ImportPollViewModel>();

            int staffID = Convert.ToInt32(SecurityHelper.GetUserLoginDetails(context).StaffID);

            string jobName = "OneGradeImportService";

            if (string.IsNullOrEmpty(SystemCache.GetSelectedYear()))
            {
                result.IsSuccess = false;
                result.ErrorMsg = result.FriendlyMsg = _MissingAcademicYearMsg;
            }
            else {
                MGRHelper.SessionParams Params = SessionHelper.GetSessionParams(context);
                BaseDTO dto = new SystemMGR(Params).LoadJobSchedule(jobName);
                if (dto.Success)
                {
                    foreach (DataRow row in dto.ds.Tables[0].Rows)
                    {
                        ImportPollViewModel feed = new ImportPollViewModel();
                        // JobScheduleID and the seven day columns below are converted without a
                        // DBNull test, so they need values; the text fields start as empty strings
                        // and are filled only from non-null columns.
                        feed.ID = Convert.ToInt32(row["JobScheduleID"]);
                        feed.JobName = "";
                        if (!Convert.IsDBNull(row["JobName"]))
                        {
                            string jobID = Convert.ToString(row["JobID"]);
                            string jobNameVal = Convert.ToString(row["JobName"]);
                            // Name and job ID are combined, so name Import with ID 7 gives Import
                            // (7).
                            feed.JobName = jobNameVal + " (" + jobID + ")";
                        }
                        feed.JobType = "";
                        if (!Convert.IsDBNull(row["JobType"]))
                        {
                            feed.JobType = Convert.ToString(row["JobType"]);
                        }
                        feed.JobTypeRefID = "";
                        if (!Convert.IsDBNull(row["JobTypeRefID"]))
                        {
                            feed.JobTypeRefID = Convert.ToString(row["JobTypeRefID"]);
                        }
                        if (!Convert.IsDBNull(row["StartExecution"]))
                        {
                            DateTime val = Convert.ToDateTime(row["StartExecution"]);
                            // Dates are shown as the app's date string plus the long time, and a
                            // null date leaves its field unset rather than empty.
                            feed.StartDetails = val.ToOnegradeDateString() + " " + val.ToLongTimeString();
                        }
                        if (!Convert.IsDBNull(row["StopExecution"]))
                        {
                            DateTime val = Convert.ToDateTime(row["StopExecution"]);
                            feed.StopDetails = val.ToOnegradeDateString() + " " + val.ToLongTimeString();
                        }
                        if (!Convert.IsDBNull(row["LastExecuted"]))
                        {
                            DateTime val = Convert.ToDateTime(row["LastExecuted"]);
                            feed.LastExecuted = val.ToOnegradeDateString() + " " + val.ToLongTimeString();
                        }
                        feed.ExecutionMessage = "";
                        if (!Convert.IsDBNull(row["ExecutionMessage"]))
                        {
                            feed.ExecutionMessage = Convert.ToString(row["ExecutionMessage"]);
                        }
                        // Each day field is set to Yes only when its flag is true; a false flag
                        // leaves the field untouched.
                        if (Convert.ToBoolean(row["ExecuteSunday"]))
                        {
                            feed.ExecuteSun = "Yes";
                        }
                        if (Convert.ToBoolean(row["ExecuteMonday"]))
                        {
                            feed.ExecuteMon = "Yes";
                        }
                        if (Convert.ToBoolean(row["ExecuteTuesday"]))
                        {
                            feed.ExecuteTue = "Yes";
                        }
                        if (Convert.ToBoolean(row["ExecuteWednesday"]))
                        {
                            feed.ExecuteWed = "Yes";
                        }
                        if (Convert.ToBoolean(row["ExecuteThursday"]))
                        {
                            feed.ExecuteThu = "Yes";
                        }
                        if (Convert.ToBoolean(row["ExecuteFriday"]))
                        {
                            feed.ExecuteFri = "Yes";
                        }
                        if (Convert.ToBoolean(row["ExecuteSaturday"]))
                        {
                            feed.ExecuteSat = "Yes";
                        }
                        feeds.Add(feed);
                    }
                    int count = feeds.Count();
                    result.SuccessMsg = string.Format("{0} ImportPoll Loaded", count);
                    result.IsSuccess = true;
                }
                else
                {
                    result.ErrorMsg = dto.ErrMsg;
                    result.FriendlyMsg = "An error occured loading the ImportPoll";
                    result.IsSuccess = true;
                }
            }

            // Same response shape as the poll grid: rows on success, and an ERRORTYPE=AJAX error
            // list when no year is selected.
            if (result.IsSuccess)
            {
                TraceHelper.TraceNonError(context, procName, "Success: " + result.SuccessMsg);
                return Json(feeds.ToDataSourceResult(request));
            }
            else
            {
                TraceHelper.TraceNonError(context, procName, "Error: " + result.ErrorMsg);
                List<String> ErrorElements = new List<String>();
                ErrorElements.Add("ERRORTYPE=AJAX");
                ErrorElements.Add("PROCNAME=" + procName);
                ErrorElements.Add("FriendlyMsg=" + result.FriendlyMsg);
                ErrorElements.Add("ERRORMSG=" + result.ErrorMsg);

                DataSourceResult loadingResult = new DataSourceResult { Errors = ErrorElements };
                return Json(loadingResult);
            }
        }

    }
}
