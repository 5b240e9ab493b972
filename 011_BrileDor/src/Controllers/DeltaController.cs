/*
 * Serves the AJAX endpoints behind a Delta student view: a student or enrolment grid, weekly score
 * charts, a category dropdown, a watch-list toggle, an interventions grid and a category bandings
 * grid. The main grid read turns a mode and a cargo value into a load key, checks either student
 * or staff permission and then the DELTA licence, and calls DeltaMGR.LoadDeltaStudentsForMode. It
 * then stores the loaded list and a DeltaExtraViewModel in the ASP.NET session.
 * PerformDeltaExtraData_AjaxGet only reads that session entry back, so it returns real values only
 * after a successful grid read in the same session. Each action gets its HttpContext from
 * SessionHelper.PerformInitFunctions near its start, and the student-specific reads go through
 * CanViewStudent.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Linq;
using System.Web;
using System.Web.Mvc;
using Kendo.Mvc.Extensions;
using Kendo.Mvc.UI;
using BrileDor.BL.Extensions;
using BrileDor.Cache;
using BrileDor.Cache.DataCache;
using BrileDor.Helpers;
using BrileDor.Models;
using TC.DAL.DataMGT;
using TC.DAL.DataMGT.DTO;
using TC.DAL.Extensions;
using TC.DAL.Utils;
using static TC.DAL.Utils.OGWPermission;
using TC.DALHelpers;

namespace BrileDor.Controllers {
    /// <summary>
    /// MVC controller whose actions return JSON, or a JavaScript redirect result, for Kendo-bound
    /// grids and charts. Its fields hold only session key names, messages and permission constants,
    /// so any state shared between calls lives in the user's session.
    /// </summary>
    public class DeltaController : Controller {

        /// <summary>
        /// Session key for the VA product's "being edited" state; the grid read sets it to null
        /// whenever a deltaMode override is applied and productType is "VA".
        /// </summary>
        private string _SessionKeyStudentBeingEditedVA = "STUDENTS_BEING_EDITED_VA";
        /// <summary>
        /// EM counterpart of the key above; it is cleared instead for any productType other than
        /// "VA", including null.
        /// </summary>
        private string _SessionKeyStudentBeingEditedEM = "STUDENTS_BEING_EDITED_EM";
        /// <summary>
        /// Used as both ErrorMsg and FriendlyMsg when SystemCache returns a null or empty selected
        /// year, in the grid read and in the watch-list update.
        /// </summary>
        private string _MissingAcademicYearMsg = "Academic Year is missing";
        /// <summary>
        /// Set by the grid read when mode is "GROUP" but groupID is zero or negative.
        /// </summary>
        private string _MissingGroupIDMsg = "Group ID not found";

        #region Constructor, Properties

        /// <summary>
        /// Computed once when the type is initialised: the current frame is the static field
        /// initializer, whose declaring type is this controller, and its shortened full name is
        /// passed to PathGet in each action to build the method name used for permission checks and
        /// tracing.
        /// </summary>
        private static string _ClassName = StringUtils.ShortenFullNamespace((new StackFrame()).GetMethod().DeclaringType.FullName);

        /// <summary>
        /// Required for the staff path of the grid read and checked first in CanViewStudent; it is
        /// also the permission passed to PermissionRedirectURL when CanViewStudent fails, even for
        /// a student login.
        /// </summary>
        private static Permission _StaffPermission = Permission.STAFF_ACCESS;

        /// <summary>
        /// Required for logins in a student mode, both in the grid read and as CanViewStudent's
        /// fallback check.
        /// </summary>
        private static Permission _StudentPermission = Permission.STUDENT_ACCESS;

        #endregion Constructor, Properties

        #region Action - Read from SP (Delta Grid Ajax Read)

        /// <summary>
        /// Ajax read data.
        /// </summary>
        /// <param name="request">Request.</param>
        /// <returns>ActionResult.</returns>
        public ActionResult DeltaGrid_AjaxRead([DataSourceRequest] DataSourceRequest request,
                                                string productType,
                                                string mode,
                                                string deltaMode,
                                                string viewType,
                                                int changeAgainstValue,
                                                bool allCourses,
                                                int radioSelected,
                                                int groupID,
                                                string deltaCargo,
                                                string cargoValue) {
            // Only the STUDENT and DEPT branches use this, to build ViewBag titles; it does not
            // change with productType.
            string titlePrefix = "VA";
            // Identifies this action to the security checks and to every trace line written below.
            string methodFullname = this.PathGet(_ClassName);
            // Gives the HttpContext whose Session is read and written throughout the method, so it
            // has to come before any session access.
            HttpContext context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, methodFullname);
            // Only one of these four targets is filled from cargoValue, chosen by mode below; the
            // others stay empty strings.
            string learningAimRef = "";
            string courseCode = "";
            string studentRef = "";
            string department = "";
            // Set when a deltaMode override is applied, and later triggers clearing of the
            // product's "being edited" session key.
            bool isDelta = false;
            // A recognised deltaMode replaces both mode and cargoValue. For example, mode "GROUP"
            // with deltaMode "COURSE" and deltaCargo "ABC" becomes mode "COURSE" with cargoValue
            // "ABC". An empty, null or other deltaMode leaves the request's mode untouched, and
            // null does not throw because both comparisons are plain string equality.
            if ((deltaMode != "") && (deltaMode == "COURSE")) {
                mode = deltaMode;
                cargoValue = deltaCargo;
                isDelta = true;
            }
            else if ((deltaMode != "") && (deltaMode == "STUDENT")) {
                mode = deltaMode;
                cargoValue = deltaCargo;
                isDelta = true;
            }
            else if ((deltaMode != "") && (deltaMode == "LEARN")) {
                mode = deltaMode;
                cargoValue = deltaCargo;
                isDelta = true;
            }
            // The first matching branch wins, so "STUDENT" is taken before the IsStudentMode test.
            // "GROUP" matches none of them, which leaves all four targets empty because a group is
            // identified by groupID instead.
            if (mode == "COURSE") {
                courseCode = cargoValue;
            }
            else if (mode == "STUDENT") {
                studentRef = cargoValue;
            }
            else if (SystemHelper.IsStudentMode(mode)) {
                studentRef = cargoValue;
            }
            else if (mode == "LEARN") {
                learningAimRef = cargoValue;
            }
            else if (mode == "DEPT") {
                department = cargoValue;
            }
            // Initialise keys for Student Mode determination...
            context.Session["STUDENTS_MODE_EMVA"] = SystemHelper.TransformStudentMode(mode);
            // Written before the student-mode override further down, so for a student login the
            // session holds the cargo as requested and not the login's own StudentRef.
            context.Session["STUDENTS_CARGO_EMVA"] = cargoValue;
            // Only requests that carried a deltaMode override reset the edit state, and only for
            // the product named in productType.
            if (isDelta) {
                if (productType == "VA") {
                    context.Session[_SessionKeyStudentBeingEditedVA] = null;
                }
                else {
                    context.Session[_SessionKeyStudentBeingEditedEM] = null;
                }
            }
            // Student-mode requests use the student permission and the student's own login
            // details, while all other modes need the staff permission.
            if (SystemHelper.IsStudentMode(mode)) {
                // Student Access...
                bool success = true;
                // A failed check does not return at once; the success flag collects every failure
                // so that a single redirect below handles them all.
                if (!SecurityHelper.CheckUserAndPermission(context, this, methodFullname, _StudentPermission)) {
                    success = false;
                }
                StudentDetsDTO studentLoginDetails = SecurityHelper.GetStudentLoginDetails(context);
                if (studentLoginDetails != null) {
                    if (studentLoginDetails.IsVAStudent ||
                        studentLoginDetails.IsEMStudent) {
                        // Replaces the requested cargo with the login's own StudentRef, so the
                        // student load below uses that ref whatever value the client sent.
                        cargoValue = studentLoginDetails.StudentRef;
                        studentRef = cargoValue;
                    }
                    else {
                        success = false;
                    }
                }
                else {
                    success = false;
                }
                // An empty StudentRef from the login details also counts as a failure.
                if (string.IsNullOrEmpty(cargoValue)) {
                    success = false;
                }
                if (!success) {
                    // Student failures redirect to the Login controller's Index action, whereas
                    // staff failures below return a JavaScript result.
                    return RedirectToAction("Index", "Login");
                }
            }
            else {
                // Staff Access Check...
                if (!SecurityHelper.CheckUserAndPermission(context, this, methodFullname, _StaffPermission)) {
                    // The redirect URL is built for the staff permission with CallType.SYNCH and
                    // sent back as a JavaScript result for the client to run.
                    String UserRedirectURL = SecurityHelper.PermissionRedirectURL(this, _StaffPermission, CallType.SYNCH);
                    return JavaScript(UserRedirectURL);
                }
            }
            // Check user's Licence Product Security Level...
            Products licenceProduct = Products.DELTA;
            // The licence check runs after either permission path, so both student and staff
            // requests need the DELTA product licence.
            if (!SecurityHelper.CheckLicenceProductOk(context, this, methodFullname, licenceProduct, "")) {
                String redirectURL = SecurityHelper.LicenceRedirectURL(this, licenceProduct, CallType.SYNCH);
                return JavaScript(redirectURL);
            }
            // Common variables...
            BaseViewModel viewModelBase = new BaseViewModel();
            // Stays empty unless a load succeeds and viewType is "STUDENT" or "ENROL", and is the
            // data returned to the grid on success.
            List<StudentDeltaGridViewModel> viewModelDataGrid = new List<StudentDeltaGridViewModel>();
            DeltaExtraViewModel viewModelDeltaExtra = new DeltaExtraViewModel();
            // This object is saved to session under "DELTA_EXTRA_DATA" after a successful load and
            // is later served by PerformDeltaExtraData_AjaxGet.
            viewModelDeltaExtra.ViewType = viewType;
            viewModelDeltaExtra.LatestDate = "";
            // Radio values 1, 2 and 3 map to "SCORES", "VALUES" and "CHANGE"; any other value
            // leaves Mode at its default. The raw radioSelected is also passed unchanged to the
            // load and to the grid copy.
            if (radioSelected == 1) {
                viewModelDeltaExtra.Mode = "SCORES";
            }
            else if (radioSelected == 2) {
                viewModelDeltaExtra.Mode = "VALUES";
            }
            else if (radioSelected == 3) {
                viewModelDeltaExtra.Mode = "CHANGE";
            }
            // StaffID is parsed with Convert.ToInt32, so an empty value leaves the ID at -1 and a
            // non-numeric value throws a FormatException.
            UserDetsDTO userLoginDetails = SecurityHelper.GetUserLoginDetails(context);
            int currentUserLoginID = -1;
            string currentUserStaffID = userLoginDetails.StaffID;
            if (!string.IsNullOrEmpty(currentUserStaffID)) {
                currentUserLoginID = Convert.ToInt32(currentUserStaffID);
            }
            String connectionString = this.GetConnectionString();
            string selectedYear = SystemCache.GetSelectedYear();
            // With no selected year, no data manager is created and the method falls through to
            // the error response.
            if (string.IsNullOrEmpty(selectedYear)) {
                viewModelBase.IsSuccess = false;
                viewModelBase.ErrorMsg = viewModelBase.FriendlyMsg = _MissingAcademicYearMsg;
            }
            else {
                // Use this next instance wherever local connection string is required!
                MGRHelper.SessionParams sessionParams = SessionHelper.GetSessionParams(context, MGRHelper.TimeoutTypes.UI);
                TeachingGroupsMGR teachingGroupsMGR = new TeachingGroupsMGR(sessionParams);
                CourseMGR courseMGR = new CourseMGR(sessionParams);
                LearningAimMGR learningAimMGR = new LearningAimMGR(sessionParams);
                DepartmentMGR departmentMGR = new DepartmentMGR(sessionParams);
                DeltaMGR deltaMGR = new DeltaMGR(sessionParams);
                // FUNCTIONALITY SPECIFIC DATA LOAD
                int courseID = -1;
                // ***************************************************************************
                // Maximum Student Records allowed...
                int maxStudentsAllowed = SystemSettingsHelper.GetMaxStudentsAllowed();
                // ***************************************************************************
                StudentListDTO studentListDTO = null;
                // The category and flag lists come from DataCache and are passed into every
                // student load.
                DeltaCategoryListDTO deltaCategoryListDTO = DataCache.Delta.LoadAllDeltaCategoriesList(context);
                DeltaFlagListDTO deltaFlagListDTO = DataCache.Delta.LoadDeltaFlagsList(context);
                // The key combines viewType with a product suffix, so viewType "STUDENT" and
                // productType "EM" give "STUDENTS_DELTA_STUDENT_EM". Any productType other than
                // "VA" gets the "_EM" suffix.
                String sessionKeyViewData = "STUDENTS_DELTA_" + viewType + "_VA";
                if (productType != "VA") {
                    sessionKeyViewData = "STUDENTS_DELTA_" + viewType + "_EM";
                }
                if (studentListDTO == null) {
                    // The branches are tried in the order GROUP, COURSE, LEARN, student (STUDENT
                    // or a student mode), and DEPT or DEPARTMENT. A mode that matches none of them
                    // leaves studentListDTO null and sets no messages.
                    if (mode == "GROUP") {
                        TeachingGroupDTO groupInstance = new TeachingGroupDTO();
                        // A positive groupID loads the group for the selected year to pick up its
                        // course ID and course code.
                        if (groupID > 0) {
                            groupInstance = teachingGroupsMGR.LoadGroupForID(selectedYear, groupID);
                            string groupCode = groupInstance.GroupCode;
                            courseID = groupInstance.CourseID;
                            courseCode = groupInstance.CourseCode;
                        }
                        else {
                            viewModelBase.IsSuccess = false;
                            viewModelBase.ErrorMsg = viewModelBase.FriendlyMsg = _MissingGroupIDMsg;
                        }
                        // The load key is the group ID as text; groupID 42 is sent as "42".
                        studentListDTO = deltaMGR.LoadDeltaStudentsForMode(
                                                        "GROUP",
                                                        selectedYear,
                                                        currentUserLoginID,
                                                        deltaFlagListDTO,
                                                        deltaCategoryListDTO,
                                                        viewType,
                                                        changeAgainstValue,
                                                        allCourses,
                                                        radioSelected,
                                                        groupID.ToString(),
                                                        maxStudentsAllowed);
                        // As in every branch, the load's Success flag sets IsSuccess, and on
                        // failure the list's ErrMsg and FriendlyMsg are copied across.
                        if (studentListDTO.Success) {
                            viewModelBase.IsSuccess = true;
                        }
                        else {
                            viewModelBase.IsSuccess = false;
                            viewModelBase.ErrorMsg = studentListDTO.ErrMsg;
                            viewModelBase.FriendlyMsg = studentListDTO.FriendlyMsg;
                        }
                    }
                    else if (mode == "COURSE") {
                        CourseDTO courseDTO = new CourseDTO();
                        // courseID is still -1 when this branch runs, because only the GROUP
                        // branch sets it, so the course is first resolved by code. For example,
                        // courseCode "ABC" resolving to ID 17 leads to LoadCourseForID(year, 17).
                        if (courseID <= 0) {
                            CourseDTO courseForCode = courseMGR.LoadCourseForCode(selectedYear, courseCode);
                            if (courseForCode.Success) {
                                courseID = courseForCode.ID;
                            }
                        }
                        if (courseID > 0) {
                            courseDTO = courseMGR.LoadCourseForID(selectedYear, courseID);
                        }
                        else {
                            // Without a positive ID, a failed CourseDTO is built locally so that
                            // the common failure path below reports "Course Code Not Found".
                            courseDTO.Success = false;
                            courseDTO.ErrMsg = courseDTO.FriendlyMsg = "Course Code Not Found";
                        }
                        if (courseDTO.Success) {
                            // The load key is the numeric course ID as text, not the course code.
                            studentListDTO = deltaMGR.LoadDeltaStudentsForMode(
                                                            "COURSE",
                                                            selectedYear,
                                                            currentUserLoginID,
                                                            deltaFlagListDTO,
                                                            deltaCategoryListDTO,
                                                            viewType,
                                                            changeAgainstValue,
                                                            allCourses,
                                                            radioSelected,
                                                            courseID.ToString(),
                                                            maxStudentsAllowed);
                            if (studentListDTO.Success) {
                                viewModelBase.IsSuccess = true;
                            }
                            else {
                                viewModelBase.IsSuccess = false;
                                viewModelBase.ErrorMsg = studentListDTO.ErrMsg;
                                viewModelBase.FriendlyMsg = studentListDTO.FriendlyMsg;
                            }
                        }
                        else {
                            viewModelBase.IsSuccess = false;
                            viewModelBase.ErrorMsg = courseDTO.ErrMsg;
                            viewModelBase.FriendlyMsg = courseDTO.FriendlyMsg;
                        }
                    }
                    else if (mode == "LEARN") {
                        // The title is set before validation, so an empty ref still produces the
                        // title "Learning Aim: ".
                        ViewBag.Title = "Learning Aim: " + learningAimRef;
                        if (string.IsNullOrEmpty(learningAimRef)) {
                            viewModelBase.IsSuccess = false;
                            viewModelBase.ErrorMsg = viewModelBase.FriendlyMsg = "Learning Aim Ref is Missing";
                        }
                        else {
                            // The ref is checked for the selected year before loading. The load
                            // then uses the mode name "LearningAim", not the request's "LEARN",
                            // and passes the ref string itself as the key.
                            LearningAimDTO learningAimDTO = learningAimMGR.LoadLearningAimForRef(selectedYear, learningAimRef);
                            if (learningAimDTO.Success) {
                                studentListDTO = deltaMGR.LoadDeltaStudentsForMode(
                                                                "LearningAim",
                                                                selectedYear,
                                                                currentUserLoginID,
                                                                deltaFlagListDTO,
                                                                deltaCategoryListDTO,
                                                                viewType,
                                                                changeAgainstValue,
                                                                allCourses,
                                                                radioSelected,
                                                                learningAimRef,
                                                                maxStudentsAllowed);
                                if (studentListDTO.Success) {
                                    viewModelBase.IsSuccess = true;
                                }
                                else {
                                    viewModelBase.IsSuccess = false;
                                    viewModelBase.ErrorMsg = studentListDTO.ErrMsg;
                                    viewModelBase.FriendlyMsg = studentListDTO.FriendlyMsg;
                                }
                            }
                            else {
                                viewModelBase.IsSuccess = false;
                                viewModelBase.ErrorMsg = learningAimDTO.ErrMsg;
                                viewModelBase.FriendlyMsg = learningAimDTO.FriendlyMsg;
                            }
                        }
                    }
                    else if ((mode == "STUDENT") || (SystemHelper.IsStudentMode(mode))) {
                        // Work out correct title...
                        ViewBag.Title = (titlePrefix + " Student Ref: " + studentRef);
                        // Get Student Data...
                        string loadMode = "STUDENT";
                        // Student logins load with "STUDENTVIEW" and staff with "STUDENT"; for a
                        // student login, studentRef was already replaced with the login's own ref.
                        if (SystemHelper.IsStudentMode(mode)) {
                            loadMode = "STUDENTVIEW";
                        }
                        studentListDTO = deltaMGR.LoadDeltaStudentsForMode(
                                                        loadMode,
                                                        selectedYear,
                                                        currentUserLoginID,
                                                        deltaFlagListDTO,
                                                        deltaCategoryListDTO,
                                                        viewType,
                                                        changeAgainstValue,
                                                        allCourses,
                                                        radioSelected,
                                                        studentRef,
                                                        maxStudentsAllowed);
                        if (studentListDTO.Success) {
                            viewModelBase.IsSuccess = true;
                        }
                        else {
                            viewModelBase.IsSuccess = false;
                            viewModelBase.ErrorMsg = studentListDTO.ErrMsg;
                            viewModelBase.FriendlyMsg = studentListDTO.FriendlyMsg;
                        }
                    }
                    else if ((mode == "DEPT") || (mode == "DEPARTMENT")) {
                        // Work out correct title...
                        ViewBag.Title = (titlePrefix + " Department: " + department);
                        // Because cargo is routed to department only for mode "DEPT", a request
                        // with mode "DEPARTMENT" always reaches this branch with an empty name and
                        // gets "Dept Name is Missing".
                        if (string.IsNullOrEmpty(department)) {
                            viewModelBase.IsSuccess = false;
                            viewModelBase.ErrorMsg = viewModelBase.FriendlyMsg = "Dept Name is Missing";
                        }
                        else {
                            // The department name is resolved to its ID, which is passed as text
                            // under the load mode "COLLEGESTRUCTURE".
                            DepartmentDTO departmentDTO = departmentMGR.GetDepartmentForName(selectedYear, department);
                            if (departmentDTO.Success) {
                                string departmentID = departmentDTO.ID.ToString();
                                studentListDTO = deltaMGR.LoadDeltaStudentsForMode(
                                                                "COLLEGESTRUCTURE",
                                                                selectedYear,
                                                                currentUserLoginID,
                                                                deltaFlagListDTO,
                                                                deltaCategoryListDTO,
                                                                viewType,
                                                                changeAgainstValue,
                                                                allCourses,
                                                                radioSelected,
                                                                departmentID,
                                                                maxStudentsAllowed);
                                if (studentListDTO.Success) {
                                    viewModelBase.IsSuccess = true;
                                }
                                else {
                                    viewModelBase.IsSuccess = false;
                                    viewModelBase.ErrorMsg = studentListDTO.ErrMsg;
                                    viewModelBase.FriendlyMsg = studentListDTO.FriendlyMsg;
                                }
                            }
                            else {
                                viewModelBase.IsSuccess = false;
                                viewModelBase.ErrorMsg = departmentDTO.ErrMsg;
                                viewModelBase.FriendlyMsg = departmentDTO.FriendlyMsg;
                            }
                        }
                    }
                }
                else {
                    viewModelBase.IsSuccess = true;
                }
                // On success the raw list is cached under the viewType and product key, and the
                // extra data entry is reset before it is rebuilt and stored again below.
                if (viewModelBase.IsSuccess) {
                    context.Session[sessionKeyViewData] = studentListDTO;
                    context.Session["DELTA_EXTRA_DATA"] = null;
                    // LatestDate becomes the formatted form of the greatest LatestDataDate,
                    // compared by ticks. For dates of 1, 5 and 3 March the 5 March value wins.
                    // Because the comparison is strict, the first of several equal dates is kept,
                    // and a DateTime.MinValue date (0 ticks) never sets it.
                    if (viewType == "STUDENT") {
                        long latestTime = 0;
                        foreach (StudentDTO dto in studentListDTO.DTOlist) {
                            DateTime latestDataDate = dto.LatestDataDate;
                            if (dto.LatestDataDate.Ticks > latestTime) {
                                latestTime = dto.LatestDataDate.Ticks;
                                viewModelDeltaExtra.LatestDate = dto.LatestDataDate.ToOnegradeDateString();
                            }
                        }
                        // Student rows take changeAgainstValue and radioSelected, which shape the
                        // change and value columns; enrolment rows below need neither.
                        viewModelDataGrid = StudentDeltaGridViewModel.CopyDatabaseToViewModelDeltaStudents(
                                                                          studentListDTO.DTOlist,
                                                                          changeAgainstValue,
                                                                          radioSelected);
                    }
                    else if (viewType == "ENROL") {
                        // Enrolment views carry no latest date. A viewType other than "STUDENT" or
                        // "ENROL" leaves the grid empty, so the success message reports 0.
                        viewModelDeltaExtra.LatestDate = "";
                        viewModelDataGrid = StudentDeltaGridViewModel.CopyDatabaseToViewModelDeltaEnrolments(studentListDTO.DTOlist);
                    }
                    // Stored whatever the viewType, for the extra-data action to read.
                    context.Session["DELTA_EXTRA_DATA"] = viewModelDeltaExtra;
                    int rowCount = viewModelDataGrid.Count();
                    viewModelBase.IsSuccess = true;
                    // rowCount counts grid rows, which are enrolment rows in the ENROL view; 25
                    // rows give "25 Students Loaded (Year=" followed by the selected year and ")".
                    viewModelBase.SuccessMsg = string.Format("{0} Students Loaded (Year={1})", rowCount, selectedYear);
                }
                else {
                    viewModelBase.IsSuccess = false;
                    // Messages are copied again only when a list was loaded; otherwise the
                    // messages set by the course, learning aim, department or group checks remain.
                    if (studentListDTO != null) {
                        viewModelBase.ErrorMsg = studentListDTO.ErrMsg;
                        viewModelBase.FriendlyMsg = studentListDTO.FriendlyMsg;
                    }
                }
            }
            if (viewModelBase.IsSuccess) {
                TraceHelper.TraceNonError(context,
                                          methodFullname,
                                          "Success: " + viewModelBase.SuccessMsg);
                // ToDataSourceResult applies the Kendo request's paging, sorting and filtering on
                // the server. MaxJsonLength is raised so that large student lists are not rejected
                // by the serializer's default size limit. Because Json is called without AllowGet,
                // MVC serves this only on non-GET requests.
                JsonResult result = Json(viewModelDataGrid.ToDataSourceResult(request));
                result.MaxJsonLength = int.MaxValue;
                return result;
            }
            else {
                // Combines both messages, so a course failure reads "Course Code Not Found (Course
                // Code Not Found)".
                string errorMessage = viewModelBase.FriendlyMsg + " (" + viewModelBase.ErrorMsg + ")";
                TraceHelper.TraceNonError(context,
                                          methodFullname,
                                          "Error: " + errorMessage);
                // *****************************************************************************
                // No exceptions should be allowed to get here...
                // *****************************************************************************
                // ... so encapsulate and 'manually' return as an Error...
                List<string> Errors = new List<string>() { "ERRORTYPE=AJAX", "PROCNAME=" + methodFullname, "FriendlyMsg=" + viewModelBase.FriendlyMsg, "ERRORMSG=" + viewModelBase.ErrorMsg };
                DataSourceResult result = new DataSourceResult { Errors = Errors };
                return Json(result);
            }
        }

        #endregion Action - Read from SP (Delta Grid Ajax Read)

        #region Action - Read from SP (Delta Student Scores Chart Ajax Read)

        /// <summary>
        /// Ajax read data.
        /// </summary>
        /// <param name="request">Request.</param>
        /// <returns>ActionResult.</returns>
        public ActionResult DeltaStudentScoresChart_AjaxRead([DataSourceRequest] DataSourceRequest request,
                                                             string deltaStudentMode,
                                                             int deltaStudentID,
                                                             string deltaStudentRef,
                                                             int deltaCatSeq,
                                                             int deltaCatSelectionID) {
            // Builds a chart series for one student, with XValue as the week sequence and YValue
            // as that week's value. It can add a comparison category in YValue3 and intervention
            // markers in XValue2 and YValue2.
            string methodFullname = this.PathGet(_ClassName);
            HttpContext context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, methodFullname);
            String connectionString = this.GetConnectionString();
            string selectedYear = SystemCache.GetSelectedYear();
            // Common variables...
            BaseViewModel viewModelBase = new BaseViewModel();
            DeltaCategoryListDTO deltaCategoryListDTO = DataCache.Delta.LoadAllDeltaCategoriesList(context);
            // The result starts empty and grows by one element per point through Array.Resize, so
            // a deltaStudentID of zero or less returns an empty JSON array.
            GraphDataViewModel[] viewModelGraph = new GraphDataViewModel[0];
            if (deltaStudentID > 0) {
                DeltaMGR deltaMGR = new DeltaMGR(SessionHelper.GetSessionParams(context, MGRHelper.TimeoutTypes.UI));
                bool interventionsNeeded;
                DeltaWeeklyScoreListDTO deltaWeeklyScoreListDTO = new DeltaWeeklyScoreListDTO();
                // "STUDENTSCORE" loads the overall weekly scores and turns on intervention
                // markers. Other modes first resolve a category and then load its weekly scores
                // ("CATSCORE") or weekly values ("CATVALUE").
                if (deltaStudentMode == "STUDENTSCORE") {
                    interventionsNeeded = true;
                    deltaWeeklyScoreListDTO = deltaMGR.LoadDeltaStudentWeeklyScores(selectedYear, deltaStudentID);
                }
                else {
                    interventionsNeeded = false;
                    int deltaCategoryID = 0;
                    // deltaCatSeq is a position looked up in the cached category list, not an ID;
                    // when no category is found the ID stays 0 and nothing is loaded.
                    DeltaCategoryDTO deltaCategoryDTO = deltaCategoryListDTO.GetDeltaCategory(deltaCatSeq);
                    if (deltaCategoryDTO != null) {
                        deltaCategoryID = deltaCategoryDTO.ID;
                    }
                    if (deltaCategoryID > 0) {
                        if (deltaStudentMode == "CATSCORE") {
                            deltaWeeklyScoreListDTO = deltaMGR.LoadDeltaStudentCategoryWeeklyScores(
                                                                    selectedYear,
                                                                    deltaCategoryID,
                                                                    deltaStudentID);
                        }
                        else if (deltaStudentMode == "CATVALUE") {
                            deltaWeeklyScoreListDTO = deltaMGR.LoadDeltaStudentCategoryWeeklyValues(
                                                                    selectedYear,
                                                                    deltaCategoryID,
                                                                    deltaStudentID);
                        }
                    }
                }
                if (deltaWeeklyScoreListDTO.Success) {
                    // Interventions and the comparison scores for deltaCatSelectionID are both
                    // fetched before the loop in every mode, but they are used only in
                    // STUDENTSCORE mode.
                    DeltaInterventionListDTO deltaInterventionListDTO = deltaMGR.LoadStudentInterventions(selectedYear, deltaStudentRef);
                    DeltaWeeklyScoreListDTO deltaWeeklyScoreListDTO2 = deltaMGR.LoadDeltaStudentCategoryWeeklyScores(selectedYear,
                                                                                                   deltaCatSelectionID,
                                                                                                   deltaStudentID);
                    int itemSeq = 0;
                    foreach (DeltaWeeklyScoreDTO dto in deltaWeeklyScoreListDTO.DTOlist) {
                        itemSeq++;
                        GraphDataViewModel viewModel = new GraphDataViewModel();
                        // The name is derived from the ID, so student 12 is labelled "Student_12".
                        viewModel.StudentName = string.Format("Student_{0}", deltaStudentID);
                        viewModel.Year = selectedYear;
                        viewModel.XValue = Convert.ToDecimal(dto.WeekSeq);
                        viewModel.YValue = Convert.ToDecimal(dto.WeekValue);
                        // The comparison applies only when a real category is selected; the
                        // dropdown's placeholder has ID -1, so it adds nothing. For each point,
                        // the first comparison row with the same WeekSeq supplies YValue3, and a
                        // week with no match leaves YValue3 unset.
                        if (deltaStudentMode == "STUDENTSCORE" &&
                            deltaCatSelectionID > 0) {
                            foreach (DeltaWeeklyScoreDTO scoreDTO in deltaWeeklyScoreListDTO2.DTOlist) {
                                if (scoreDTO.WeekSeq == dto.WeekSeq) {
                                    viewModel.YValue3 = Convert.ToDecimal(scoreDTO.WeekValue);
                                    break;
                                }
                            }
                        }
                        Array.Resize(ref viewModelGraph, viewModelGraph.Length + 1);
                        viewModelGraph[viewModelGraph.Length - 1] = viewModel;
                    }
                    // An intervention whose WeekNum equals an existing point's XValue marks that
                    // point: Size is set to 1, Info is numbered, and XValue and YValue are copied
                    // into XValue2 and YValue2 so the marker sits on the line. Otherwise a new
                    // point is appended with XValue2 as the week and YValue2 as 0, and with no
                    // XValue or YValue. For points in weeks 1 to 5 and interventions in weeks 3
                    // and 8, week 3 gets "Intervention #1" and a separate week-8 marker gets
                    // "Intervention #2".
                    if (interventionsNeeded) {
                        int itemSeq2 = 0;
                        foreach (DeltaInterventionDTO dto2 in deltaInterventionListDTO.DTOlist) {
                            itemSeq2++;
                            bool matchfound = false;
                            // The search stops at the first point for that week, so a second
                            // intervention in the same week overwrites the first one's Info on the
                            // same point.
                            for (int i = 0; i < viewModelGraph.Length; i++) {
                                GraphDataViewModel viewModel2 = viewModelGraph[i];
                                if (viewModel2.XValue == dto2.WeekNum) {
                                    viewModel2.Size = 1;
                                    viewModel2.Info = string.Format("Intervention #{0}", itemSeq2);
                                    viewModel2.XValue2 = Convert.ToDecimal(viewModel2.XValue);
                                    viewModel2.YValue2 = Convert.ToDecimal(viewModel2.YValue);
                                    matchfound = true;
                                    break;
                                }
                            }
                            if (!matchfound) {
                                GraphDataViewModel viewModel2 = new GraphDataViewModel();
                                viewModel2.Size = 1;
                                viewModel2.Info = string.Format("Intervention #{0}", itemSeq2);
                                viewModel2.XValue2 = Convert.ToDecimal(dto2.WeekNum);
                                viewModel2.YValue2 = Convert.ToDecimal(0);
                                Array.Resize(ref viewModelGraph, viewModelGraph.Length + 1);
                                viewModelGraph[viewModelGraph.Length - 1] = viewModel2;
                            }
                        }
                    }
                }
            }
            return Json(viewModelGraph);
        }

        #endregion Action - Read from SP (Delta Student Scores Chart Ajax Read)

        #region Action - Read from SP (Delta Enrolment CatValues Chart Ajax Read)

        /// <summary>
        /// Ajax read data.
        /// </summary>
        /// <param name="request">Request.</param>
        /// <returns>ActionResult.</returns>
        public ActionResult DeltaEnrolmentCatValuesChart_AjaxRead([DataSourceRequest] DataSourceRequest request,
                                                                  int enrolmentID,
                                                                  string studentRef,
                                                                  string categoryName) {
            // Builds a weekly category-value series for the student behind an enrolment, using the
            // same point shape as the score chart but with no comparison or intervention data.
            string methodFullname = this.PathGet(_ClassName);
            HttpContext context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, methodFullname);
            String connectionString = this.GetConnectionString();
            string selectedYear = SystemCache.GetSelectedYear();
            // Common variables...
            BaseViewModel viewModelBase = new BaseViewModel();
            // Get Delta Category
            int deltaCategoryID = 0;
            // The category is matched by SystemName, ignoring case through ToUpper, and the first
            // match wins; a null categoryName throws a NullReferenceException here.
            foreach (DeltaCategoryDTO dto in DataCache.Delta.LoadAllDeltaCategoriesList(context).DTOlist) {
                if (dto.SystemName.ToUpper() == categoryName.ToUpper()) {
                    deltaCategoryID = dto.ID;
                    break;
                }
            }
            GraphDataViewModel[] viewModelGraph = new GraphDataViewModel[0];
            MGRHelper.SessionParams sessionParams = SessionHelper.GetSessionParams(context, MGRHelper.TimeoutTypes.UI);
            DeltaMGR deltaMGR = new DeltaMGR(sessionParams);
            StudentMGR studentMGR = new StudentMGR(sessionParams);
            // Maps the enrolment ID to the student ID that the weekly-value load needs.
            int deltaStudentID = studentMGR.GetOGPStudentID(enrolmentID);
            // Both IDs must be positive; otherwise the empty array is returned.
            if ((deltaCategoryID > 0) &&
                (deltaStudentID > 0)) {
                DeltaWeeklyScoreListDTO deltaWeeklyScoreListDTO = deltaMGR.LoadDeltaStudentCategoryWeeklyValues(selectedYear,
                                                                                                                deltaCategoryID,
                                                                                                                deltaStudentID);
                if (deltaWeeklyScoreListDTO.Success) {
                    int itemSeq = 0;
                    foreach (DeltaWeeklyScoreDTO dto2 in deltaWeeklyScoreListDTO.DTOlist) {
                        itemSeq++;
                        GraphDataViewModel viewModel = new GraphDataViewModel();
                        viewModel.StudentName = string.Format("Student_{0}", deltaStudentID);
                        viewModel.Year = selectedYear;
                        viewModel.XValue = Convert.ToDecimal(dto2.WeekSeq);
                        viewModel.YValue = Convert.ToDecimal(dto2.WeekValue);
                        Array.Resize(ref viewModelGraph, viewModelGraph.Length + 1);
                        viewModelGraph[viewModelGraph.Length - 1] = viewModel;
                    }
                }
            }
            return Json(viewModelGraph);
        }

        #endregion Action - Read from SP (Delta Enrolment CatValues Chart Ajax Read)

        #region Action - Read from SP (Delta Category Selection Ajax Read)

        /// <summary>
        /// Ajax read data.
        /// </summary>
        /// <param name="request">Request.</param>
        /// <returns>ActionResult.</returns>
        public ActionResult DeltaCategorySelection_AjaxRead([DataSourceRequest] DataSourceRequest request,
                                                             string mode) {
            // Feeds the category dropdown: a placeholder item first, then one item for each
            // category in the active list, filtered further in student modes.
            string methodFullname = this.PathGet(_ClassName);
            HttpContext httpContext = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, methodFullname);
            String connectionString = this.GetConnectionString();
            DeltaCategoryListDTO deltaCategoryListDTO = DataCache.Delta.LoadActiveDeltaCategoriesList(httpContext);
            DeltaCategorySelectionViewModel[] viewModelGraph = new DeltaCategorySelectionViewModel[0];
            DeltaCategorySelectionViewModel viewModel = new DeltaCategorySelectionViewModel();
            // The placeholder's ID of -1 is what the score chart treats as "no comparison", since
            // it adds YValue3 only for IDs above zero.
            viewModel.ID = -1;
            viewModel.CategoryName = "Please Select...";
            Array.Resize(ref viewModelGraph, viewModelGraph.Length + 1);
            viewModelGraph[viewModelGraph.Length - 1] = viewModel;
            // In student modes a category must be both IsActive and ContributeToStudentScore; in
            // other modes every category from the active list is offered.
            bool consolidateOnly = SystemHelper.IsStudentMode(mode);
            foreach (DeltaCategoryDTO dto in deltaCategoryListDTO.DTOlist) {
                bool saveOK = false;
                if (consolidateOnly) {
                    if (dto.IsActive &&
                        dto.ContributeToStudentScore) {
                        saveOK = true;
                    }
                }
                else {
                    saveOK = true;
                }
                if (saveOK) {
                    viewModel = new DeltaCategorySelectionViewModel();
                    viewModel.ID = dto.ID;
                    // The label adds the weighting to the short name, so a category named
                    // "Attendance" with weighting 2 shows as "Attendance [weighting 2]".
                    viewModel.CategoryName = String.Format("{0} [weighting {1}]",
                                                            dto.ShortDisplayName,
                                                            dto.Weighting);
                    Array.Resize(ref viewModelGraph, viewModelGraph.Length + 1);
                    viewModelGraph[viewModelGraph.Length - 1] = viewModel;
                }
            }
            // AllowGet lets the dropdown fetch this list with an HTTP GET.
            return Json(viewModelGraph, JsonRequestBehavior.AllowGet);
        }

        #endregion Action - Read from SP (Delta Category Selection Ajax Read)

        #region Action - Read from SP (Delta StudentScores Ajax Read)

        /// <summary>
        /// Redirect to 'single' Delta view, in order to perform scores view for a student.
        /// </summary>
        /// <param name="request">Request.</param>
        /// <returns>ActionResult.</returns>
        public ActionResult DeltaStudentScores_AjaxRead([DataSourceRequest] DataSourceRequest request,
                                                         string deltaStudentMode,
                                                         int deltaStudentID,
                                                         string deltaStudentRef,
                                                         int changeAgainstValue) {
            // Returns the grid rows for one student, using viewType "STUDENT", radio option 1 and
            // all courses, and ignoring the caller's own choices apart from changeAgainstValue.
            // Unlike the main grid read, it writes nothing to session.
            string methodFullname = this.PathGet(_ClassName);
            HttpContext context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, methodFullname);
            // Staff may view any ref, while a student login passes only for its own ref; a failure
            // returns the staff-permission redirect as JavaScript.
            if (!CanViewStudent(context, methodFullname, deltaStudentRef)) {
                String UserRedirectURL = SecurityHelper.PermissionRedirectURL(this, _StaffPermission, CallType.SYNCH);
                return JavaScript(UserRedirectURL);
            }
            String connectionString = this.GetConnectionString();
            string selectedYear = SystemCache.GetSelectedYear();
            UserDetsDTO userLoginDetails = SecurityHelper.GetUserLoginDetails(context);
            int currentUserLoginID = -1;
            string currentUserStaffID = userLoginDetails.StaffID;
            if (!string.IsNullOrEmpty(currentUserStaffID)) {
                // Same StaffID parsing as the grid read: -1 when empty, and an exception when
                // non-numeric.
                currentUserLoginID = Convert.ToInt32(currentUserStaffID);
            }
            // Common variables...
            DeltaMGR deltaMGR = new DeltaMGR(SessionHelper.GetSessionParams(context, MGRHelper.TimeoutTypes.UI));
            int maxStudentsAllowed = SystemSettingsHelper.GetMaxStudentsAllowed();
            DeltaCategoryListDTO deltaCategoryListDTO = DataCache.Delta.LoadAllDeltaCategoriesList(context);
            DeltaFlagListDTO deltaFlagListDTO = DataCache.Delta.LoadDeltaFlagsList(context);
            String viewType = "STUDENT";
            int radioSelected = 1;
            bool viewAll = true;
            List<StudentDeltaGridViewModel> viewModelDataGrid = StudentDeltaGridViewModel.CopyDatabaseToViewModelDeltaStudents(
                                                                    deltaMGR.LoadDeltaStudentsForMode(
                                                                                "STUDENT",
                                                                                selectedYear,
                                                                                currentUserLoginID,
                                                                                deltaFlagListDTO,
                                                                                deltaCategoryListDTO,
                                                                                viewType,
                                                                                changeAgainstValue,
                                                                                viewAll,
                                                                                radioSelected,
                                                                                deltaStudentRef,
                                                                                maxStudentsAllowed).DTOlist,
                                                                    changeAgainstValue,
                                                                    radioSelected);

            // Uses the same Kendo shaping and raised length limit as the main grid read, and is
            // likewise returned without AllowGet.
            JsonResult result = Json(viewModelDataGrid.ToDataSourceResult(request));
            result.MaxJsonLength = int.MaxValue;
            return result;
        }

        #endregion Action - Read from SP (Delta StudentScores Ajax Read)

        #region Action - Read from SP (Perform Delta Extra Data Ajax Get)

        /// <summary>
        /// Ajax read data.
        /// </summary>
        /// <param name="request">Request.</param>
        /// <returns>ActionResult.</returns>
        public ActionResult PerformDeltaExtraData_AjaxGet([DataSourceRequest] DataSourceRequest request) {
            // Returns the DeltaExtraViewModel left in session by the most recent successful grid
            // read, or a new default object when none is stored.
            string methodFullname = this.PathGet(_ClassName);
            HttpContext context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, methodFullname);
            DeltaExtraViewModel viewModel = new DeltaExtraViewModel();
            // Within this controller, the entry is set to null at the start of the grid read's
            // success path and then reset to the built object, so a read made between those two
            // steps gets the default.
            object data = context.Session["DELTA_EXTRA_DATA"];
            if (data != null) {
                viewModel = (DeltaExtraViewModel)data;
            }
            return Json(viewModel, JsonRequestBehavior.AllowGet);
        }

        #endregion Action - Read from SP (Perform Delta Extra Data Ajax Get)

        #region Action - Read from SP (Perform Delta Watch Listed Ajax Get)

        /// <summary>
        /// Ajax read data.
        /// </summary>
        /// <param name="request">Request.</param>
        /// <returns>ActionResult.</returns>
        public ActionResult PerformDeltaWatchListed_AjaxGet([DataSourceRequest] DataSourceRequest request,
                                                            int StudentID,
                                                            bool isWatchListed) {
            // Adds the student to the current staff user's watch list or removes it, depending on
            // isWatchListed, and returns a message string as JSON.
            string methodFullname = this.PathGet(_ClassName);
            HttpContext context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, methodFullname);
            BaseViewModel viewModelBase = new BaseViewModel();
            string responseMsg = "";
            // The user ID comes from StaffID exactly as in the grid read, so an empty StaffID
            // sends -1 to the update.
            UserDetsDTO userLoginDetails = SecurityHelper.GetUserLoginDetails(context);
            int currentUserLoginID = -1;
            string currentUserStaffID = userLoginDetails.StaffID;
            if (!string.IsNullOrEmpty(currentUserStaffID)) {
                currentUserLoginID = Convert.ToInt32(currentUserStaffID);
            }
            String connectionString = this.GetConnectionString();
            string selectedYear = SystemCache.GetSelectedYear();
            if (string.IsNullOrEmpty(selectedYear)) {
                viewModelBase.IsSuccess = false;
                viewModelBase.ErrorMsg = viewModelBase.FriendlyMsg = _MissingAcademicYearMsg;
            }
            else {
                // This update uses the Notification timeout type instead of the UI timeout used by
                // the read actions.
                BaseDTO baseDTO = new DeltaMGR(SessionHelper.GetSessionParams(context, MGRHelper.TimeoutTypes.Notification)).UpdateStudentWatchList(selectedYear,
                                                                                                          currentUserLoginID,
                                                                                                          StudentID,
                                                                                                          isWatchListed);
                if (baseDTO.Success) {
                    // The success message reflects the requested change, not any state returned by
                    // the update.
                    if (isWatchListed) {
                        responseMsg = "Student Added to Watchlist";
                    }
                    else {
                        responseMsg = "Student Removed from Watchlist";
                    }
                    TraceHelper.TraceNonError(context,
                                              methodFullname,
                                              "Success: " + responseMsg);
                }
                else {
                    // The caller receives only the friendly message; the technical ErrMsg is
                    // written to the trace.
                    responseMsg = baseDTO.FriendlyMsg;
                    TraceHelper.TraceNonError(context,
                                              methodFullname,
                                              "Error: " + baseDTO.ErrMsg);
                }
            }
            // When the selected year is missing no update runs and responseMsg is still the empty
            // string, which is what gets returned.
            return Json(responseMsg, JsonRequestBehavior.AllowGet);
        }

        #endregion Action - Read from SP (Perform Delta Watch Listed Ajax Get)

        #region Action - Read from SP (Delta Interventions Ajax Read)

        /// <summary>
        /// Ajax read data.
        /// </summary>
        /// <param name="request">Request.</param>
        /// <returns>ActionResult.</returns>
        public ActionResult StudentInterventions_AjaxRead([DataSourceRequest] DataSourceRequest request,
                                                           string StudentRef) {
            // Lists a student's interventions for the selected year as Kendo grid rows.
            string methodFullname = this.PathGet(_ClassName);
            HttpContext context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, methodFullname);
            // Common variables...
            BaseViewModel viewModelBase = new BaseViewModel();
            List<StudentInterventionViewModel> viewModelDataGrid = new List<StudentInterventionViewModel>();
            // An empty ref returns an empty grid without a permission check, because nothing is
            // read.
            if (string.IsNullOrEmpty(StudentRef)) {
                viewModelBase.IsSuccess = true;
                viewModelBase.SuccessMsg = "No data read (missing Studentref)";
            }
            else {
                // The permission check applies only once a ref is present, and shares the
                // student-access rules of CanViewStudent.
                if (!CanViewStudent(context, methodFullname, StudentRef)) {
                    String UserRedirectURL = SecurityHelper.PermissionRedirectURL(this, _StaffPermission, CallType.SYNCH);
                    return JavaScript(UserRedirectURL);
                }
                string selectedYear = SystemCache.GetSelectedYear();
                String connectionString = this.GetConnectionString();
                DeltaInterventionListDTO deltaInterventionListDTO = new DeltaMGR(SessionHelper.GetSessionParams(context, MGRHelper.TimeoutTypes.UI)).LoadStudentInterventions(
                                                                                                                           selectedYear,
                                                                                                                           StudentRef);
                if (deltaInterventionListDTO.DTOlist.Count > 0) {
                    int itemSeq = 0;
                    // InterventionSeq counts from 1 in the order LoadStudentInterventions returns
                    // the rows, which is the same order the score chart uses to number
                    // "Intervention #n".
                    foreach (DeltaInterventionDTO dto in deltaInterventionListDTO.DTOlist) {
                        itemSeq++;
                        StudentInterventionViewModel viewModelRow = new StudentInterventionViewModel();
                        viewModelRow.InterventionSeq = itemSeq;
                        viewModelRow.InterventionID = dto.ID;
                        viewModelRow.InterventionDate = (dto.InterventionDate).ToOnegradeDateString();
                        viewModelRow.InterventionInformation = dto.Information;
                        viewModelRow.InterventionWeekNum = dto.WeekNum;
                        // Joins course code and title with a single space, so "ABC" and "Maths"
                        // become "ABC Maths".
                        viewModelRow.Course = dto.CourseCode + " " + dto.CourseTitle;
                        viewModelDataGrid.Add(viewModelRow);
                    }
                }
            }
            return Json(viewModelDataGrid.ToDataSourceResult(request));
        }

        #endregion Action - Read from SP (Delta Interventions Ajax Read)

        #region Action - Read from SP (Category Bands Ajax Read)

        /// <summary>
        /// Ajax read data.
        /// </summary>
        /// <param name="request">Request.</param>
        /// <returns>ActionResult.</returns>
        public ActionResult CategoryBandings_AjaxRead([DataSourceRequest] DataSourceRequest request,
                                                      string deltaStudentMode,
                                                      int deltaCatSeq) {
            // Lists the score bands of the category found at deltaCatSeq, giving each band's
            // score, name and value range.
            string methodFullname = this.PathGet(_ClassName);
            HttpContext context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, methodFullname);
            // Common variables...
            BaseViewModel viewModelBase = new BaseViewModel();
            List<DeltaCategoryBandingViewModel> viewModelDataGrid = new List<DeltaCategoryBandingViewModel>();
            // A sequence of zero or less returns an empty grid.
            if (deltaCatSeq <= 0) {
                viewModelBase.IsSuccess = true;
                viewModelBase.SuccessMsg = "No data read (missing Delta Category ID)";
            }
            else {
                String connectionString = this.GetConnectionString();
                DeltaMGR deltaMGR = new DeltaMGR(SessionHelper.GetSessionParams(context, MGRHelper.TimeoutTypes.UI));
                DeltaCategoryListDTO deltaCategoryListDTO = DataCache.Delta.LoadAllDeltaCategoriesList(context);
                // Resolves the category by sequence exactly as the score chart does; when no
                // category is found, the grid stays empty.
                DeltaCategoryDTO deltaCategoryDTO = deltaCategoryListDTO.GetDeltaCategory(deltaCatSeq);
                if (deltaCategoryDTO != null) {
                    int deltaCategoryID = deltaCategoryDTO.ID;
                    DeltaCategoryBandingListDTO deltaCategoryBandingListDTO = deltaMGR.LoadDeltaCategoryBandings(
                                                                                        deltaCategoryID);
                    // Rows are added only when the load succeeds and returns at least one band.
                    if ((deltaCategoryBandingListDTO.Success) &&
                         (deltaCategoryBandingListDTO.DTOlist.Count > 0)) {
                        int itemSeq = 0;
                        foreach (DeltaCategoryBandingDTO dto in deltaCategoryBandingListDTO.DTOlist) {
                            itemSeq++;
                            DeltaCategoryBandingViewModel viewModelRow = new DeltaCategoryBandingViewModel();
                            viewModelRow.ID = dto.ID;
                            // Seq numbers the bands from 1 in load order, independent of their
                            // database IDs.
                            viewModelRow.Seq = itemSeq;
                            viewModelRow.DeltaScore = dto.DeltaScore;
                            viewModelRow.DeltaScoreName = dto.DeltaScoreName;
                            viewModelRow.MinimumValue = dto.MinValue;
                            viewModelRow.MaximumValue = dto.MaxValue;
                            viewModelDataGrid.Add(viewModelRow);
                        }
                    }
                }
            }
            // Returned without AllowGet, so MVC serves this only on non-GET requests.
            return Json(viewModelDataGrid.ToDataSourceResult(request));
        }

        #endregion Action - Read from SP (Category Bands Ajax Read)

        /// <summary>
        /// Staff permission alone is enough, for any ref including an empty one. Otherwise the
        /// login needs the student permission and must have login details whose StudentRef exactly
        /// equals the non-empty requested ref, compared with case-sensitive string equality.
        /// </summary>
        private bool CanViewStudent(HttpContext context, string methodFullname, string studentRef) {
            if (SecurityHelper.CheckUserAndPermission(context, this, methodFullname, _StaffPermission)) {
                return true;
            }
            if (!SecurityHelper.CheckUserAndPermission(context, this, methodFullname, _StudentPermission)) {
                return false;
            }
            StudentDetsDTO studentLoginDetails = SecurityHelper.GetStudentLoginDetails(context);
            return (studentLoginDetails != null) &&
                   !string.IsNullOrEmpty(studentRef) &&
                   (studentLoginDetails.StudentRef == studentRef);
        }

    } // End Controller.''

} // End Namespace.''
