/*
 * Serves the AJAX reads behind the markbook maintenance screen's Ofqual import dropdowns, unit
 * grid and group pickers. Every action first resolves procName, initialises the session context,
 * checks the user against _StaffPermission and then checks the ONEGRADE_WEB licence for the
 * WebPlusMarkbookDisplay setting; a failed check returns a redirect URL, as script or as JSON,
 * instead of data. The three GET actions feed dropdowns and put a placeholder row with ID -1 at
 * index 0 when their load succeeds. The POST actions collect success or error into a
 * BaseViewModel, trace the outcome and then return either the data or an error payload in a shape
 * their caller expects.
 */
using BrileDor.BL.Extensions;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Web;
using System.Web.Mvc;
using Kendo.Mvc.UI;
using Kendo.Mvc.Extensions;
using static TC.DAL.Utils.OGWPermission;
using BrileDor.Helpers;
using BrileDor.Models;
using static TC.DALHelpers.MGRHelper;
using TC.DAL.DataMGT;
using TC.DAL.DataMGT.DTO;
using BrileDor.Cache;

namespace BrileDor.Controllers
{
    public partial class MarkbookMaintController : Controller
    {
        /// <summary>
        /// Returns every course for the year picked in SystemCache as a plain JSON array; the Kendo
        /// request is accepted but not applied, so no paging or sorting happens here.
        /// </summary>
        [HttpGet]
        public ActionResult MarkbookMaint_ImportOfqualCourses_AjaxRead([DataSourceRequest] DataSourceRequest request)
        {
            // procName is reused for session initialisation, both security checks and tracing, so
            // it must be set before any of them run.
            String procName = this.PathGet(_ClassName);
            // The returned context is what all later helper calls read session, user and tracing
            // state from.
            HttpContext context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, procName, false, "", "");
            CallType callType = CallType.SEARCH;
            // The permission check comes before the licence check, so a user lacking both is sent
            // to the permission redirect; the URL is wrapped as a JavaScript result for the AJAX
            // caller.
            if (!SecurityHelper.CheckUserAndPermission(context, this, procName, _StaffPermission))
            { return JavaScript(SecurityHelper.PermissionRedirectURL(this, _StaffPermission, callType)); }

            Products product = Products.ONEGRADE_WEB;
            string name = SystemSettingsHelper.SystemSettingName.WebPlusMarkbookDisplay.ToString();
            // Licence is checked for the product together with the named system setting, and
            // failure yields the licence redirect rather than data.
            if (!SecurityHelper.CheckLicenceProductOk(context, this, procName, product, name))
            { return JavaScript(SecurityHelper.LicenceRedirectURL(this, Products.ONEGRADE_WEB, callType)); }

            var sessionParams = SessionHelper.GetSessionParams(context, TimeoutTypes.STANDARD);
            // The year comes from SystemCache, not from the session's AcademicYear used by the
            // group and learning aim reads below.
            var selectedAcYear = SystemCache.GetSelectedYear();
            var mgr = new MarkBookMaintMGR(sessionParams);
            var dtomList = DataCache.Courses.LoadCoursesForYear(context, selectedAcYear, true, true);

            // AllowGet is required because MVC refuses to serialise JSON for a GET request by
            // default and throws instead.
            return Json(dtomList, JsonRequestBehavior.AllowGet);
        }

        /// <summary>
        /// Lists the teaching groups of one course for a dropdown, with a "Select Group..." row
        /// first.
        /// </summary>
        [HttpGet]
        public ActionResult MarkbookMaint_ImportOfqualGroups_AjaxRead([DataSourceRequest] DataSourceRequest request, int courseID)
        {
            String procName = this.PathGet(_ClassName);
            HttpContext context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, procName, false, "", "");
            CallType callType = CallType.SEARCH;
            if (!SecurityHelper.CheckUserAndPermission(context, this, procName, _StaffPermission))
            { return JavaScript(SecurityHelper.PermissionRedirectURL(this, _StaffPermission, callType)); }

            Products product = Products.ONEGRADE_WEB;
            string name = SystemSettingsHelper.SystemSettingName.WebPlusMarkbookDisplay.ToString();
            if (!SecurityHelper.CheckLicenceProductOk(context, this, procName, product, name))
            { return JavaScript(SecurityHelper.LicenceRedirectURL(this, Products.ONEGRADE_WEB, callType)); }

            // A courseID of zero or less skips the load entirely and returns an empty array, so
            // the dropdown stays blank until a course is picked.
            if (courseID > 0)
            {
                SessionParams sessionParams = SessionHelper.GetSessionParams(context, TimeoutTypes.STANDARD);
                // Groups are looked up in "COURSEID" mode against the session's academic year.
                var result = new TeachingGroupsMGR(sessionParams).LoadGroupsForModeID(sessionParams.AcademicYear, "COURSEID", courseID, "");
                if (result.Success)
                {
                    // The placeholder uses GroupID -1, a value the client must read as no
                    // selection; it is inserted only after a successful load.
                    TeachingGroupDTO dtom = new TeachingGroupDTO { GroupID = -1, GroupCode = "Select Group...", GroupTitle = "" };
                    result.DTOlist.Insert(0, dtom);
                    return Json(result.DTOlist, JsonRequestBehavior.AllowGet);
                }
            }
            // Reached both for a missing course and for a failed load, so a load error reaches the
            // client only as an empty list.
            return Json(new List<TeachingGroupDTO>(), JsonRequestBehavior.AllowGet);
        }

        /// <summary>
        /// Builds the learning aim dropdown in three ways: by course with an optional text filter,
        /// as a prompt-only list when there is no course and no text, or by unit search when only
        /// text is given.
        /// </summary>
        [HttpGet]
        public ActionResult MarkbookMaint_ImportOfqualLearningAims_AjaxRead([DataSourceRequest] DataSourceRequest request, int courseID, string filterText = "")
        {
            String procName = this.PathGet(_ClassName);
            HttpContext context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, procName, false, "", "");
            CallType callType = CallType.SEARCH;
            if (!SecurityHelper.CheckUserAndPermission(context, this, procName, _StaffPermission))
            { return JavaScript(SecurityHelper.PermissionRedirectURL(this, _StaffPermission, callType)); }

            Products product = Products.ONEGRADE_WEB;
            string name = SystemSettingsHelper.SystemSettingName.WebPlusMarkbookDisplay.ToString();
            if (!SecurityHelper.CheckLicenceProductOk(context, this, procName, product, name))
            { return JavaScript(SecurityHelper.LicenceRedirectURL(this, Products.ONEGRADE_WEB, callType)); }

            var result = new LearningAimListDTO();
            var sessionParams = SessionHelper.GetSessionParams(context, TimeoutTypes.STANDARD);
            var mgr = new LearningAimMGR(sessionParams);
            // The placeholder text becomes the LearningAimRef of the first row, so it is what the
            // dropdown shows before a choice is made.
            string placeholderText = "Select LearningAim...";

            if (courseID > 0)
            {
                // For example, courseID 5 with filterText "abc" loads the aims of course 5 and
                // then keeps only those whose LearningAimRef contains "ABC" ignoring case.
                result = mgr.LoadLearningAimForCourse(sessionParams.AcademicYear, courseID);
                // Filtering happens in memory after the course load, with both sides upper-cased
                // for a case-insensitive substring match.
                if (!string.IsNullOrEmpty(filterText))
                { result.DTOlist = result.DTOlist.Where(x => x.LearningAimRef.ToUpper().Contains(filterText.ToUpper())).ToList(); }
            }
            else
            {
                // With no course and no text nothing is loaded; Success is set by hand so the
                // prompt row is still added and the list holds only that row.
                if (string.IsNullOrEmpty(filterText))
                {
                    placeholderText = "--- Type to filter LearningAims ---";
                    result.Success = true;
                }
                else
                {
                    // With text but no course the text is passed to the unit lookup, and the
                    // placeholder tells the user whether anything matched.
                    result = mgr.LoadLearningAimByUnit(filterText);
                    if (result.DTOlist.Count > 0)
                    { placeholderText = "Select LearningAim..."; }
                    else
                    { placeholderText = "--- No LearningAims Found ---"; }
                }

            }

            // On a failed load no placeholder is inserted and whatever list the manager returned
            // is sent as is.
            if (result.Success)
            {
                LearningAimDTO dtom = new LearningAimDTO { ID = -1, LearningAimRef = placeholderText, LearningAimRefTitle = "" };
                result.DTOlist.Insert(0, dtom);
            }

            JsonResult jsres = Json(result.DTOlist, JsonRequestBehavior.AllowGet);
            // Raising MaxJsonLength stops the serializer's default length limit from throwing when
            // the aim list is large.
            jsres.MaxJsonLength = Int32.MaxValue;
            return jsres;


        }

        /// <summary>
        /// Returns the Ofqual unit rows for one learning aim reference to a Kendo grid, validating
        /// in order: selected year, learnRef present, learning aim found through the session
        /// helper, then the unit load.
        /// </summary>
        [HttpPost]
        public ActionResult MarkbookMaint_Units_AjaxRead([DataSourceRequest] DataSourceRequest request, string learnRef)
        {
            String procName = this.PathGet(_ClassName);
            HttpContext context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, procName, true, "", "");
            CallType callType = CallType.SEARCH;
            if (!SecurityHelper.CheckUserAndPermission(context, this, procName, _StaffPermission))
            { return JavaScript(SecurityHelper.PermissionRedirectURL(this, _StaffPermission, callType)); }

            Products product = Products.ONEGRADE_WEB;
            string name = SystemSettingsHelper.SystemSettingName.WebPlusMarkbookDisplay.ToString();
            if (!SecurityHelper.CheckLicenceProductOk(context, this, procName, product, name))
            { return JavaScript(SecurityHelper.LicenceRedirectURL(this, Products.ONEGRADE_WEB, callType)); }

            var returnResult = new BaseViewModel();

            var resultRet = new BaseViewModel();
            string selectedAcYear = SystemCache.GetSelectedYear();
            var assessmentsList = new List<MarkbookMaintOfqualUnitDTO>();

            // Without a selected year no lookup is attempted and the shared missing-year message
            // is reported.
            if (string.IsNullOrEmpty(selectedAcYear))
            {
                returnResult.IsSuccess = false;
                returnResult.ErrorMsg = returnResult.FriendlyMsg = _MissingAcademicYearMsg;
            }
            else
            {
                var sessionParams = SessionHelper.GetSessionParams(context, TimeoutTypes.STANDARD);

                // An empty or null learnRef stops here with a fixed message used for both the
                // error and the friendly text.
                if (string.IsNullOrEmpty(learnRef))
                {
                    returnResult.IsSuccess = false;
                    returnResult.ErrorMsg = returnResult.FriendlyMsg = "LearnRef is Missing";
                }
                else
                {
                    // The session helper's lookup acts as a gate: only its Success flag and
                    // FriendlyMsg are used, and the unit data is then loaded by learnRef alone.
                    LearningAimDTO dto = BrileDor.Helpers.SessionHelper.GetLearningAimDTO(context, learnRef);
                    if (dto.Success)
                    {
                        // A failed unit load copies the manager's own error and friendly messages
                        // into the result.
                        var result = new MarkBookMaintMGR(sessionParams).LoadOfqualUnitData(learnRef);
                        if (result.Success)
                        {
                            assessmentsList = result.DTOlist;
                            returnResult.IsSuccess = true;
                            // For example, 12 rows gives the trace message "Loaded 12 Ofqual
                            // records".
                            returnResult.SuccessMsg = string.Format("Loaded {0} Ofqual records", result.DTOlist.Count);
                        }
                        else
                        {
                            returnResult.IsSuccess = false;
                            returnResult.ErrorMsg = result.ErrMsg;
                            returnResult.FriendlyMsg = result.FriendlyMsg;
                        }
                    }
                    else
                    {
                        returnResult.IsSuccess = false;
                        returnResult.ErrorMsg = returnResult.FriendlyMsg = dto.FriendlyMsg;
                    }
                }
            }

            if (returnResult.IsSuccess)
            {
                TraceHelper.TraceNonError(context, procName, "Success: " + returnResult.SuccessMsg);
                // ToDataSourceResult applies the grid's paging, sorting and filtering from the
                // request to the loaded list on the server.
                JsonResult jsres = Json(assessmentsList.ToDataSourceResult(request));
                jsres.MaxJsonLength = Int32.MaxValue;
                return jsres;
            }
            else
            {
                TraceHelper.TraceError(context, procName, "Error: " + returnResult.ErrorMsg);

                // Errors travel as key=value strings in a DataSourceResult's Errors, so the Kendo
                // data source gets them through its error path instead of as rows.
                List<string> errors = new List<string>();
                errors.Add("ERRORTYPE=AJAXWARNING");
                errors.Add("PROCNAME=" + procName);
                errors.Add("FriendlyMsg=" + returnResult.FriendlyMsg);
                errors.Add("ERRORMSG=" + returnResult.ErrorMsg);
                DataSourceResult dsr = new DataSourceResult { Errors = errors };
                // No AllowGet is needed here because this action only answers POST.
                return Json(dsr);
            }
        }

        /// <summary>
        /// Reports, for one group, whether the logged-on staff member teaches it, whether they may
        /// administer the markbook, and which course the group belongs to.
        /// </summary>
        [HttpPost]
        public ActionResult MarkbookMaint_LoadGroupInfo_AjaxRead([DataSourceRequest] DataSourceRequest request, int selectedGroupID)
        {

            String procName = this.PathGet(_ClassName);
            HttpContext context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, procName, true, "", "");
            // Unlike the GET reads, failed checks here return the redirect URL as JSON rather than
            // as script.
            CallType callType = CallType.INFO;
            if (!SecurityHelper.CheckUserAndPermission(context, this, procName, _StaffPermission))
            { return Json(SecurityHelper.PermissionRedirectURL(this, _StaffPermission, callType)); }

            Products product = Products.ONEGRADE_WEB;
            string name = SystemSettingsHelper.SystemSettingName.WebPlusMarkbookDisplay.ToString();
            if (!SecurityHelper.CheckLicenceProductOk(context, this, procName, product, name))
            { return Json(SecurityHelper.LicenceRedirectURL(this, Products.ONEGRADE_WEB, callType)); }

            var returnResult = new BaseViewModel();
            var resultRet = new BaseViewModel();
            string selectedAcYear = SystemCache.GetSelectedYear();
            var assessmentsList = new List<MarkbookMaintGroupElementsViewModel>();
            bool IsStaffAssignedToGroup = false;
            bool canAdministerMarkbook = false;

            int selectedCourseId = -1;
            string selectedCourseCode = "";
            string selectedCourseDisplay = "";

            // A missing selected year fails the call even though the group lookup below does not
            // itself use that year.
            if (string.IsNullOrEmpty(selectedAcYear))
            {
                returnResult.IsSuccess = false;
                returnResult.ErrorMsg = returnResult.FriendlyMsg = _MissingAcademicYearMsg;
            }
            else
            {
                var sqlCn = this.GetConnectionString();
                var timeout = ConfigHelper.GetDataLoadTimeoutSeconds();
                var sessionId = SessionHelper.GetSessionId(context);

                // Zero or negative group IDs are rejected before any lookup.
                if (selectedGroupID <= 0)
                {
                    returnResult.IsSuccess = false;
                    returnResult.ErrorMsg = "GroupID is Missing";
                    returnResult.FriendlyMsg = "GroupID is Missing";
                }
                else
                {
                    // The group's details come from the session helper, and its CourseID,
                    // CourseCode and CourseTitle fill the course fields.
                    var dto = BrileDor.Helpers.SessionHelper.GetGroupDTO(context, selectedGroupID);
                    if (dto.Success)
                    {
                        selectedCourseId = dto.CourseID;
                        selectedCourseCode = dto.CourseCode;
                        // For example, code "MATH" and title "Maths" give the display text "MATH
                        // Maths".
                        selectedCourseDisplay = dto.CourseCode + " " + dto.CourseTitle;

                        int staffID = DataHelper.GetLoggedOnStaffId(context);
                        // Assignment is checked for the staff ID of the logged-on user against the
                        // selected group.
                        IsStaffAssignedToGroup = DataHelper.IsStaffAssignedToGroup(context, selectedGroupID, staffID);
                        canAdministerMarkbook = CanAdministerMarkbook(context);
                        returnResult.IsSuccess = true;
                    }
                    else
                    {
                        returnResult.IsSuccess = false;
                        returnResult.ErrorMsg = dto.ErrMsg;
                        returnResult.FriendlyMsg = dto.FriendlyMsg;
                    }
                }
            }

            if (returnResult.IsSuccess)
            {
                TraceHelper.TraceNonError(context, procName, "Success: " + returnResult.SuccessMsg);

                // These property names become the JSON keys the caller reads, so renaming any of
                // them changes the response contract.
                var classItem = new
                {
                    isStaffOnGroup = IsStaffAssignedToGroup
                    , canAdminMarkbook = canAdministerMarkbook
                    , courseID = selectedCourseId
                    , courseCode = selectedCourseCode
                    , courseDisplay = selectedCourseDisplay
                };

                JsonResult jsres = Json(classItem);
                jsres.MaxJsonLength = Int32.MaxValue;
                return jsres;
            }
            else
            {
                TraceHelper.TraceError(context, procName, "Error: " + returnResult.ErrorMsg);

                // Failure uses the same key=value error payload as the unit grid read.
                List<string> errors = new List<string>();
                errors.Add("ERRORTYPE=AJAXWARNING");
                errors.Add("PROCNAME=" + procName);
                errors.Add("FriendlyMsg=" + returnResult.FriendlyMsg);
                errors.Add("ERRORMSG=" + returnResult.ErrorMsg);
                DataSourceResult dsr = new DataSourceResult { Errors = errors };
                return Json(dsr);
            }
        }

        /// <summary>
        /// Lists groups of another academic year that share the selected group's product type,
        /// optionally narrowed by typed text in "GROUP" or "COURSE" mode.
        /// </summary>
        [HttpPost]
        public ActionResult MarkbookMaint_LoadGroupsForYear_AjaxRead([DataSourceRequest] DataSourceRequest request, int selectedGroupID, string academicYearID, string mode, string filterValue = "")
        {
            String procName = this.PathGet(_ClassName);
            HttpContext context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, procName, true, "", "");
            CallType callType = CallType.INFO;
            if (!SecurityHelper.CheckUserAndPermission(context, this, procName, _StaffPermission))
            { return Json(SecurityHelper.PermissionRedirectURL(this, _StaffPermission, callType)); }

            Products product = Products.ONEGRADE_WEB;
            string name = SystemSettingsHelper.SystemSettingName.WebPlusMarkbookDisplay.ToString();
            if (!SecurityHelper.CheckLicenceProductOk(context, this, procName, product, name))
            { return Json(SecurityHelper.LicenceRedirectURL(this, Products.ONEGRADE_WEB, callType)); }

            var returnResult = new BaseViewModel();
            var resultRet = new BaseViewModel();
            string selectedAcYear = SystemCache.GetSelectedYear();
            var assessmentsList = new List<MarkbookMaintGroupElementsViewModel>();
            var sessionParams = SessionHelper.GetSessionParams(context, TimeoutTypes.STANDARD);
            var mgr = new TeachingGroupsMGR(sessionParams);
            TeachingGroupListDTO result = null;

            // Only the academicYearID argument is validated; the year picked in SystemCache is
            // read but the groups are loaded for the argument's year.
            if (string.IsNullOrEmpty(academicYearID))
            {
                returnResult.IsSuccess = false;
                returnResult.ErrorMsg = "AcademicYearID is Missing";
                returnResult.FriendlyMsg = "AcademicYearID is Missing";
            }
            else
            {
                // The selected group is looked up in the session's academic year, and its
                // upper-cased product type becomes the comparison key for the loaded groups.
                var selectedTeachingGroup = mgr.LoadGroupForID(sessionParams.AcademicYear, selectedGroupID);
                string groupType = selectedTeachingGroup.GroupTypeProduct.ToUpper();
                string filter = "Imported";

                // Groups are loaded in "ACADEMICYEAR" mode for the requested year with "Imported"
                // passed as the filter argument.
                result = mgr.LoadGroupsForMode(academicYearID, "ACADEMICYEAR", "", filter); 

                if (result.Success)
                {
                    //Only show groups of the same product type as the selected group
                    result.DTOlist = result.DTOlist.Where(g => g.GroupTypeProduct.ToUpper() == groupType).ToList();

                    //To handle Filtering of Groups based on the typed text in the DropDownList control.
                    if (!string.IsNullOrEmpty(filterValue))
                    {
                        // "GROUP" mode keeps groups whose code contains the text, ignoring case;
                        // "COURSE" mode needs an exact CourseID match, so "12" keeps course 12 but
                        // not 112; any other mode leaves the list unfiltered.
                        var upperFilterValue = filterValue.ToUpper();
                        if (mode.ToUpper() == "GROUP")
                        { result.DTOlist = result.DTOlist.Where(g => g.GroupCode.ToUpper().Contains(upperFilterValue)).ToList(); }
                        else if (mode.ToUpper() == "COURSE")
                        { result.DTOlist = result.DTOlist.Where(g => g.CourseID.ToString() == upperFilterValue).ToList(); }
                    }

                    // The success message carries the count after all filtering, for example
                    // "Loaded 4 Groups".
                    returnResult.IsSuccess = true;
                    returnResult.SuccessMsg = string.Format("Loaded {0} Groups", result.DTOlist.Count);
                }
                else
                {
                    returnResult.IsSuccess = false;
                    returnResult.ErrorMsg = result.ErrMsg;
                    returnResult.FriendlyMsg = result.FriendlyMsg;
                }
            }

            if (returnResult.IsSuccess)
            {
                TraceHelper.TraceNonError(context, procName, "Success: " + returnResult.SuccessMsg);

                // Success responses have the shape { Success, Result }, while failures carry
                // Success false with ErrorMsg and FriendlyMsg instead of a Kendo error payload.
                var selectList = new
                {
                    Success = true
                    , Result = result.DTOlist
                };

                JsonResult jsres = Json(selectList);
                jsres.MaxJsonLength = Int32.MaxValue;
                return jsres;
            }
            else
            {
                TraceHelper.TraceError(context, procName, "Error: " + returnResult.ErrorMsg);

                var selectList = new
                {
                    Success = false
                    , ErrorMsg = returnResult.ErrorMsg
                    , FriendlyMsg = returnResult.FriendlyMsg
                };
                JsonResult jsres = Json(selectList);
                jsres.MaxJsonLength = Int32.MaxValue;
                return jsres;
            }
        }

        /// <summary>
        /// Returns the groups related to one group, after first confirming that group can be loaded
        /// in the session's academic year.
        /// </summary>
        [HttpPost]
        public ActionResult MarkbookMaint_LoadRelatedGroups_AjaxRead([DataSourceRequest] DataSourceRequest request, int selectedGroupID)
        {
            String procName = this.PathGet(_ClassName);
            HttpContext context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, procName, true, "", "");
            CallType callType = CallType.INFO;
            if (!SecurityHelper.CheckUserAndPermission(context, this, procName, _StaffPermission))
            { return Json(SecurityHelper.PermissionRedirectURL(this, _StaffPermission, callType)); }

            Products product = Products.ONEGRADE_WEB;
            string name = SystemSettingsHelper.SystemSettingName.WebPlusMarkbookDisplay.ToString();
            if (!SecurityHelper.CheckLicenceProductOk(context, this, procName, product, name))
            { return Json(SecurityHelper.LicenceRedirectURL(this, Products.ONEGRADE_WEB, callType)); }

            var returnResult = new BaseViewModel();
            var resultRet = new BaseViewModel();
            var assessmentsList = new List<MarkbookMaintGroupElementsViewModel>();
            var sessionParams = SessionHelper.GetSessionParams(context, TimeoutTypes.STANDARD);
            var mgr = new TeachingGroupsMGR(sessionParams);
            TeachingGroupListDTO result = null;

            // Zero or negative group IDs are rejected with a fixed message used for both the error
            // and the friendly text.
            if (selectedGroupID <= 0)
            {
                returnResult.IsSuccess = false;
                returnResult.ErrorMsg = "GroupID is Missing";
                returnResult.FriendlyMsg = "GroupID is Missing";
            }
            else
            {
                // If the selected group cannot be loaded, its own error messages are returned and
                // the related-groups load is skipped.
                var selectedTeachingGroup = mgr.LoadGroupForID(sessionParams.AcademicYear, selectedGroupID);
                if (selectedTeachingGroup.Success)
                {
                    // The related groups are loaded in "RELATEDGROUPS" mode with the group ID as
                    // text and an empty year argument.
                    result = mgr.LoadGroupsForMode("", "RELATEDGROUPS", selectedGroupID.ToString(), "");
                    if (result.Success)
                    {
                        returnResult.IsSuccess = true;
                        returnResult.SuccessMsg = string.Format("Loaded {0} Related Groups", result.DTOlist.Count);
                    }
                    else
                    {
                        returnResult.IsSuccess = false;
                        returnResult.ErrorMsg = result.ErrMsg;
                        returnResult.FriendlyMsg = result.FriendlyMsg;
                    }
                }
                else
                {
                    returnResult.IsSuccess = false;
                    returnResult.ErrorMsg = selectedTeachingGroup.ErrMsg;
                    returnResult.FriendlyMsg = selectedTeachingGroup.FriendlyMsg;
                }
            }

            if (returnResult.IsSuccess)
            {
                TraceHelper.TraceNonError(context, procName, "Success: " + returnResult.SuccessMsg);

                // Uses the same { Success, Result } shape as the year read, so one client handler
                // can serve both responses.
                var selectList = new
                {
                    Success = true
                    , Result = result.DTOlist
                };
                JsonResult jsres = Json(selectList);
                jsres.MaxJsonLength = Int32.MaxValue;
                return jsres;
            }
            else
            {
                // Failures are traced as errors before the message fields are sent back with
                // Success false.
                TraceHelper.TraceError(context, procName, "Error: " + returnResult.ErrorMsg);

                var selectList = new
                {
                    Success = false
                    , ErrorMsg = returnResult.ErrorMsg
                    , FriendlyMsg = returnResult.FriendlyMsg
                };
                JsonResult jsres = Json(selectList);
                jsres.MaxJsonLength = Int32.MaxValue;
                return jsres;
            }
        }
    }
}
