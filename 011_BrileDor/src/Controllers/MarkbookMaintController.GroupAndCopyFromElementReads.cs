/*
 * Serves the Kendo grid reads for markbook maintenance: the elements linked to a teaching group
 * and their children, the course elements offered for copying and their children, an element
 * type's image, and the element types allowed under a parent row. The grid and copy reads follow
 * the same sequence: session start-up, a permission check, a licence check, a selected-year check,
 * a load through MarkBookMaintMGR, mapping each DTO to a view model with row filtering, and then a
 * single exit. That exit returns either the grid's DataSourceResult or an error-only result. Every
 * read shares only the session context and SessionParams; no state is kept between calls.
 */
using Kendo.Mvc.Extensions;
using Kendo.Mvc.UI;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Web;
using System.Web.Mvc;
using TC.DAL.DataMGT;
using TC.DAL.DataMGT.DTO;
using static TC.DALHelpers.MGRHelper;
using static TC.DAL.Utils.OGWPermission;
using BrileDor.Cache;
using BrileDor.BL.Extensions;
using BrileDor.Helpers;
using BrileDor.Models;
using System.ComponentModel;
using System.Data.SqlTypes;
using System.Web.UI.WebControls;

namespace BrileDor.Controllers
{
    public partial class MarkbookMaintController : Controller
    {
        #region 1] AJAX METHODS ==========================================================================================

        /// <summary>
        /// Builds the top-level rows of a group's element grid. Each row records whether the
        /// element is already linked to the group, whether it shows in the student view, and
        /// whether the logged-on staff member may edit it. Inactive elements are dropped unless
        /// they are already linked to the group.
        /// </summary>
        [HttpPost]
        public ActionResult MarkbookMaint_GroupElements_AjaxRead([DataSourceRequest] DataSourceRequest request, int selectedGroupID)
        {
            // common checks
            string procName = this.PathGet(_ClassName);
            // Grid reads pass ajaxCall true, while the image and type endpoints below pass
            // false.
            HttpContext context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, procName, ajaxCall: true);
            // CallType.ajax is passed to both redirect helpers. When a check fails, their output
            // is returned as a JavaScript action result, in place of grid data.
            CallType callType = CallType.ajax;
            // The permission check runs before the licence check. Either one failing ends the
            // request before any year, group or database work is done.
            if (!SecurityHelper.CheckUserAndPermission(context, this, procName, _StaffPermission))
            {
                return JavaScript(SecurityHelper.PermissionRedirectURL(this, _StaffPermission, callType));
            }
            // The licence is checked for the MG product together with the WebPlusMarkbookDisplay
            // system setting, which is passed by its enum name as a string.
            if (!SecurityHelper.CheckLicenceProductOk(context, this, procName, Products.MG, SystemSettingsHelper.SystemSettingName.WebPlusMarkbookDisplay.ToString()))
            {
                return JavaScript(SecurityHelper.LicenceRedirectURL(this, Products.MG, callType));
            }

            // Standard Properties
            BaseViewModel vmBase = new BaseViewModel();
            // vmReturn carries the success flag and messages through every branch to the single
            // return block at the end. vmData stays empty on every failure path.
            BaseViewModel vmReturn = new BaseViewModel();
            List<MarkbookMaintGroupElementsViewModel> vmData = new List<MarkbookMaintGroupElementsViewModel>();

            // Process
            if (String.IsNullOrEmpty(SystemCache.GetSelectedYear()))
            {
                // With no academic year in the system cache, the manager is never called. The
                // error branch below then reports _MissingAcademicYearMsg as both the error and
                // the friendly message.
                vmReturn.IsSuccess = false;
                vmReturn.ErrorMsg = vmReturn.FriendlyMsg = _MissingAcademicYearMsg;
            }
            else
            {
                // The session parameters use the markbook timeout and are the only state handed to
                // the manager.
                SessionParams sessionParams = SessionHelper.GetSessionParams(context, TimeoutTypes.markBookTimeout);

                // A zero or negative group id is rejected before the group lookup or any data
                // load.
                if (selectedGroupID <= 0)
                {
                    vmReturn.IsSuccess = false;
                    vmReturn.ErrorMsg = "GroupID is Missing";
                    vmReturn.FriendlyMsg = "GroupID is Missing";
                }
                else
                {
                    // courseId stays -1 when the group lookup does not succeed, and the element
                    // load below still runs with that -1 and the requested group id.
                    int courseId = -1;
                    TeachingGroupDTO groupDTO = SessionHelper.GetGroupDTO(context, selectedGroupID);
                    if (groupDTO.Success)
                    {
                        courseId = groupDTO.CourseID;
                    }

                    // The manager returns a list DTO whose Success flag decides between the
                    // mapping loop and copying its ErrMsg and FriendlyMsg into vmReturn.
                    MarkbookMaintCourseElementListDTO dtos = new MarkBookMaintMGR(sessionParams).LoadGroupElementData(courseId, selectedGroupID);

                    if (dtos.Success)
                    {
                        // copy set and set selected format ...
                        int loggedOnStaffId = DataHelper.GetLoggedOnStaffId(context);

                        // Group assignment and admin rights are worked out once per request and
                        // then applied to every row, so a row's DisabledText depends only on the
                        // user, never on the element.
                        bool isAssignedToGroup = DataHelper.IsStaffAssignedToGroup(context, selectedGroupID, loggedOnStaffId);

                        bool canAdministerMarkbook = false;

                        if (CanAdministerMarkbook(context))
                        {
                            canAdministerMarkbook = true;
                        }

                        // Each DTO becomes one view model. The boolean flags also get text twins
                        // ("checked", "disabled" or empty), which the client can emit directly as
                        // attribute words.
                        foreach (MarkbookMaintCourseElementDTO dto in dtos.DTOlist)
                        {
                            MarkbookMaintGroupElementsViewModel vmModel1 = new MarkbookMaintGroupElementsViewModel();
                            vmModel1.ID = dto.ID;
                            // Top-level rows get ParentID -1, whereas the child read stamps the
                            // real parent id, so the two kinds of row can be told apart.
                            vmModel1.ParentID = -1;
                            vmModel1.GroupElementID = dto.GroupElementID;
                            vmModel1.ElementTypeID = dto.ElementTypeID;
                            vmModel1.ElementTypeName = dto.ElementTypeName;
                            // The display name falls back to the type name when the alternative
                            // name is null or empty. For example, type "Assignment" with
                            // alternative "Coursework" displays "Coursework", and with no
                            // alternative it displays "Assignment".
                            if (String.IsNullOrEmpty(dto.ElementAlternativeName))
                            {
                                vmModel1.ElementTypeDisplayName = dto.ElementTypeName;
                            }
                            else
                            {
                                vmModel1.ElementTypeDisplayName = dto.ElementAlternativeName;
                            }
                            vmModel1.ElementCode = dto.ElementCode;
                            vmModel1.Description = dto.Description;
                            vmModel1.OrderBy = dto.OrderBy;
                            vmModel1.IsActive = dto.IsActive;
                            vmModel1.HasChildren = dto.HasChildren;
                            vmModel1.HasActiveChildren = dto.HasActiveChildren;
                            vmModel1.DateSet = dto.DateSet;
                            vmModel1.DateExpected = dto.DateExpected;

                            vmModel1.ResubmissionLaunch = dto.ResubmissionLaunch;
                            vmModel1.ResubmissionHandIn = dto.ResubmissionHandIn;
                            vmModel1.RetakeLaunch = dto.RetakeLaunch;
                            vmModel1.RetakeHandIn = dto.RetakeHandIn;

                            vmModel1.StaffID = dto.StaffID;
                            vmModel1.StaffFullName = dto.StaffFullName;

                            // A GroupElementID above zero means the element is already linked to
                            // this group, so it starts selected. For example, GroupElementID 0
                            // leaves the row unselected, forces the student-view flag off and
                            // marks that checkbox disabled.
                            vmModel1.IsSelected = false;
                            if (dto.GroupElementID > 0)
                            {
                                vmModel1.IsSelected = true;
                                vmModel1.IsSelectedChecked = "checked";
                                // The student-view setting is read from the DTO only for linked
                                // elements. An unlinked element cannot be shown to students, so it
                                // is not consulted.
                                vmModel1.DisplayInStudentView = dto.DisplayInStudentView;
                                if (vmModel1.DisplayInStudentView)
                                {
                                    vmModel1.DisplayInStudentViewChecked = "checked";
                                }
                                else
                                {
                                    vmModel1.DisplayInStudentViewChecked = "";
                                }

                                vmModel1.DisplayInStudentViewDisabledText = "";
                            }
                            else
                            {
                                vmModel1.IsSelectedChecked = "";
                                vmModel1.DisplayInStudentView = false;
                                vmModel1.DisplayInStudentViewChecked = "";
                                vmModel1.DisplayInStudentViewDisabledText = "disabled";
                            }

                            // Editing is allowed when the logged-on staff member is assigned to
                            // the group or holds markbook admin rights. Otherwise every row is
                            // sent disabled.
                            if (isAssignedToGroup || canAdministerMarkbook)
                            {
                                vmModel1.DisabledText = "";
                            }
                            else
                            {
                                vmModel1.DisabledText = "disabled";
                            }

                            // add to return list ...
                            if (vmModel1.IsActive)
                            {
                                // Active elements are always listed, but an inactive element
                                // survives only when it is already linked. For example, inactive
                                // with GroupElementID 12 is kept, while inactive with
                                // GroupElementID 0 is dropped.
                                vmData.Add(vmModel1);
                            }
                            else if (vmModel1.IsSelected)
                            {
                                vmData.Add(vmModel1);
                            }
                        }

                        vmReturn.IsSuccess = true;
                        // The reported count is taken after filtering, so it can be lower than the
                        // number of DTOs the manager returned.
                        vmReturn.SuccessMsg = String.Format("Loaded {0} GroupElement records", vmData.Count);
                    }
                    else
                    {
                        vmReturn.IsSuccess = false;
                        vmReturn.ErrorMsg = dtos.ErrMsg;
                        vmReturn.FriendlyMsg = dtos.FriendlyMsg;
                    }
                }
            }

            // return result
            if (vmReturn.IsSuccess)
            {
                TraceHelper.TraceNonError(context, procName, "Success: " + vmReturn.SuccessMsg);
                // ToDataSourceResult applies the grid request's paging, sorting and filtering to
                // the already filtered in-memory list.
                var resultSet = vmData.ToDataSourceResult(request);
                var resultJson = Json(resultSet);
                // Raising MaxJsonLength stops JsonResult from throwing when a large element list
                // serialises past the default length limit.
                resultJson.MaxJsonLength = Int32.MaxValue;
                return resultJson;
            }
            else
            {
                TraceHelper.TraceError(context, procName, "Error: " + vmReturn.ErrorMsg, null);
                // The error details are sent as prefixed key=value strings in the result's Errors
                // collection. The grid then gets an error instead of data, and the friendly and
                // technical messages travel separately.
                List<string> errorMessage = new List<string>()
                {
                    "ERRORTYPE=AJAXWARNING",
                    "PROCNAME=" + procName,
                    "FriendlyMsg=" + vmReturn.FriendlyMsg,
                    "ERRORMSG=" + vmReturn.ErrorMsg
                };

                // This result carries only Errors and no Data, so the client gets no rows on
                // failure.
                DataSourceResult dsResult = new DataSourceResult
                {
                    Errors = errorMessage
                };

                return Json(dsResult);
            }
        }

        /// <summary>
        /// Builds the child rows under one group element, using the same selection, student-view,
        /// edit-rights and active-or-linked rules as the top-level read. The parent id arrives from
        /// the client and is stamped onto every row.
        /// </summary>
        [HttpPost]
        public ActionResult MarkbookMaint_ChildGroupElements_AjaxRead([DataSourceRequest] DataSourceRequest request, int parentID, int selectedGroupID)
        {
            // common checks
            string procName = this.PathGet(_ClassName);
            HttpContext context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, procName, ajaxCall: true);
            CallType callType = CallType.ajax;
            if (!SecurityHelper.CheckUserAndPermission(context, this, procName, _StaffPermission))
            {
                return JavaScript(SecurityHelper.PermissionRedirectURL(this, _StaffPermission, callType));
            }
            if (!SecurityHelper.CheckLicenceProductOk(context, this, procName, Products.MG, SystemSettingsHelper.SystemSettingName.WebPlusMarkbookDisplay.ToString()))
            {
                return JavaScript(SecurityHelper.LicenceRedirectURL(this, Products.MG, callType));
            }

            // Standard Properties
            BaseViewModel vmBase = new BaseViewModel();
            BaseViewModel vmReturn = new BaseViewModel();
            List<MarkbookMaintGroupElementsViewModel> vmData = new List<MarkbookMaintGroupElementsViewModel>();

            // Process
            if (String.IsNullOrEmpty(SystemCache.GetSelectedYear()))
            {
                vmReturn.IsSuccess = false;
                vmReturn.ErrorMsg = vmReturn.FriendlyMsg = _MissingAcademicYearMsg;
            }
            else
            {
                SessionParams sessionParams = SessionHelper.GetSessionParams(context, TimeoutTypes.markBookTimeout);

                // Unlike the top-level read, there is no group id check and no course lookup. The
                // parent id and group id go straight to the manager.
                MarkbookMaintCourseElementListDTO dtos = new MarkBookMaintMGR(sessionParams).LoadGroupChildElementData(parentID, selectedGroupID);

                if (dtos.Success)
                {
                    // copy set and set selected format ...
                    int loggedOnStaffId = DataHelper.GetLoggedOnStaffId(context);

                    // As in the top-level read, the assignment and admin checks are done once and
                    // apply to every child row.
                    bool isAssignedToGroup = DataHelper.IsStaffAssignedToGroup(context, selectedGroupID, loggedOnStaffId);

                    bool canAdministerMarkbook = false;
                    if (CanAdministerMarkbook(context))
                    {
                        canAdministerMarkbook = true;
                    }

                    foreach (MarkbookMaintCourseElementDTO dto in dtos.DTOlist)
                    {
                        MarkbookMaintGroupElementsViewModel vmModel1 = new MarkbookMaintGroupElementsViewModel();
                        // ParentID is taken from the request argument, not the DTO, so each
                        // returned row points at the row the client asked about.
                        vmModel1.ParentID = parentID;
                        vmModel1.ID = dto.ID;
                        vmModel1.GroupElementID = dto.GroupElementID;
                        vmModel1.ElementTypeID = dto.ElementTypeID;
                        vmModel1.ElementTypeName = dto.ElementTypeName;
                        if (String.IsNullOrEmpty(dto.ElementAlternativeName))
                        {
                            vmModel1.ElementTypeDisplayName = dto.ElementTypeName;
                        }
                        else
                        {
                            vmModel1.ElementTypeDisplayName = dto.ElementAlternativeName;
                        }
                        vmModel1.ElementCode = dto.ElementCode;
                        vmModel1.Description = dto.Description;
                        vmModel1.OrderBy = dto.OrderBy;
                        vmModel1.IsActive = dto.IsActive;
                        vmModel1.HasChildren = dto.HasChildren;
                        vmModel1.HasActiveChildren = dto.HasActiveChildren;
                        vmModel1.DateSet = dto.DateSet;
                        vmModel1.DateExpected = dto.DateExpected;

                        vmModel1.ResubmissionLaunch = dto.ResubmissionLaunch;
                        vmModel1.ResubmissionHandIn = dto.ResubmissionHandIn;
                        vmModel1.RetakeLaunch = dto.RetakeLaunch;
                        vmModel1.RetakeHandIn = dto.RetakeHandIn;

                        vmModel1.StaffID = dto.StaffID; 
                        vmModel1.IsSelected = false;

                        // The same linked-element rule applies here: a GroupElementID above zero
                        // selects the row and enables its student-view checkbox, while zero clears
                        // and disables it.
                        if (dto.GroupElementID > 0)
                        {
                            vmModel1.IsSelected = true;
                            vmModel1.IsSelectedChecked = "checked";
                            vmModel1.DisplayInStudentView = dto.DisplayInStudentView;
                            if (vmModel1.DisplayInStudentView)
                            {
                                vmModel1.DisplayInStudentViewChecked = "checked";
                            }
                            else
                            {
                                vmModel1.DisplayInStudentViewChecked = "";
                            }

                            vmModel1.DisplayInStudentViewDisabledText = "";
                        }
                        else
                        {
                            vmModel1.IsSelectedChecked = "";
                            vmModel1.DisplayInStudentView = false;
                            vmModel1.DisplayInStudentViewDisabledText = "disabled";
                            vmModel1.DisplayInStudentViewChecked = "";
                        }

                        // DisabledText follows the same rule as the top level, so a child row is
                        // editable exactly when its parent rows are.
                        if (isAssignedToGroup || canAdministerMarkbook)
                        {
                            vmModel1.DisabledText = "";
                        }
                        else
                        {
                            vmModel1.DisabledText = "disabled";
                        }

                        // add to return list ...
                        if (vmModel1.IsActive)
                        {
                            // Inactive children are kept only when already linked to the group,
                            // which matches the top-level filter.
                            vmData.Add(vmModel1);
                        }
                        else if (vmModel1.IsSelected)
                        {
                            vmData.Add(vmModel1);
                        }
                    }
                    vmReturn.IsSuccess = true;
                    vmReturn.SuccessMsg = String.Format("Loaded {0} GroupElement records", vmData.Count);
                }
                else
                {
                    vmReturn.IsSuccess = false;
                    vmReturn.ErrorMsg = dtos.ErrMsg;
                    vmReturn.FriendlyMsg = dtos.FriendlyMsg;
                }
            }

            // return result
            if (vmReturn.IsSuccess)
            {
                TraceHelper.TraceNonError(context, procName, "Success: " + vmReturn.SuccessMsg);
                // Paging, sorting and filtering from the grid request are applied after the
                // active-or-linked filter.
                var resultSet = vmData.ToDataSourceResult(request);
                var resultJson = Json(resultSet);
                resultJson.MaxJsonLength = Int32.MaxValue;
                return resultJson;
            }
            else
            {
                TraceHelper.TraceError(context, procName, "Error: " + vmReturn.ErrorMsg, null);
                List<string> errorMessage = new List<string>()
                {
                    "ERRORTYPE=AJAXWARNING",
                    "PROCNAME=" + procName,
                    "FriendlyMsg=" + vmReturn.FriendlyMsg,
                    "ERRORMSG=" + vmReturn.ErrorMsg
                };

                DataSourceResult dsResult = new DataSourceResult
                {
                    Errors = errorMessage
                };

                return Json(dsResult);
            }
        }

        /// <summary>
        /// Lists a course's elements as candidates for copying. Every active row arrives
        /// pre-selected and enabled, and inactive elements are never offered.
        /// </summary>
        [HttpPost]
        public ActionResult MarkbookMaint_CopyFromElements_AjaxRead([DataSourceRequest] DataSourceRequest request, int courseID)
        {
            // common checks
            string procName = this.PathGet(_ClassName);
            HttpContext context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, procName, ajaxCall: true);
            CallType callType = CallType.ajax;
            if (!SecurityHelper.CheckUserAndPermission(context, this, procName, _StaffPermission))
            {
                return JavaScript(SecurityHelper.PermissionRedirectURL(this, _StaffPermission, callType));
            }
            if (!SecurityHelper.CheckLicenceProductOk(context, this, procName, Products.MG, SystemSettingsHelper.SystemSettingName.WebPlusMarkbookDisplay.ToString()))
            {
                return JavaScript(SecurityHelper.LicenceRedirectURL(this, Products.MG, callType));
            }

            // Standard Properties
            BaseViewModel vmBase = new BaseViewModel();
            BaseViewModel vmReturn = new BaseViewModel();
            List<MarkbookMaintCourseElementsViewModel> vmData = new List<MarkbookMaintCourseElementsViewModel>();

            // Process
            if (String.IsNullOrEmpty(SystemCache.GetSelectedYear()))
            {
                vmReturn.IsSuccess = false;
                vmReturn.ErrorMsg = vmReturn.FriendlyMsg = _MissingAcademicYearMsg;
            }
            else
            {
                SessionParams sessionParams = SessionHelper.GetSessionParams(context, TimeoutTypes.markBookTimeout);

                // A zero or negative course id stops the request with a fixed message before any
                // load.
                if (courseID <= 0)
                {
                    vmReturn.IsSuccess = false;
                    vmReturn.ErrorMsg = "CourseID is Missing";
                    vmReturn.FriendlyMsg = "CourseID is Missing";
                }
                else
                {
                    // The load is keyed by course only, so no group link or student-view state is
                    // involved in these rows.
                    MarkbookMaintCourseElementListDTO dtos = new MarkBookMaintMGR(sessionParams).LoadCourseElementData(courseID);

                    if (dtos.Success)
                    {
                        // copy set and set selected format ...
                        foreach (MarkbookMaintCourseElementDTO dto in dtos.DTOlist)
                        {

                            // Every copy candidate starts enabled and checked, so by default
                            // everything listed will be copied.
                            MarkbookMaintCourseElementsViewModel vmModel1 = new MarkbookMaintCourseElementsViewModel();
                            vmModel1.ID = dto.ID;
                            vmModel1.DisabledText = "";
                            vmModel1.IsSelected = true;
                            vmModel1.IsSelectedChecked = "checked";
                            vmModel1.ElementTypeID = dto.ElementTypeID;
                            vmModel1.ElementTypeName = dto.ElementTypeName;
                            // Same name fallback as the group reads: the alternative name wins
                            // only when it is non-empty.
                            if (String.IsNullOrEmpty(dto.ElementAlternativeName))
                            {
                                vmModel1.ElementTypeDisplayName = dto.ElementTypeName;
                            }
                            else
                            {
                                vmModel1.ElementTypeDisplayName = dto.ElementAlternativeName;
                            }
                            vmModel1.ParentElementTypeName = dto.ParentElementTypeName;
                            vmModel1.ElementLevelID = dto.ElementLevelID;
                            vmModel1.ElementLevelName = dto.ElementLevelName;
                            vmModel1.CourseID = dto.CourseID;
                            vmModel1.CourseCode = dto.CourseCode;
                            vmModel1.ElementCode = dto.ElementCode;
                            vmModel1.Description = dto.Description;
                            vmModel1.ExternalCode = dto.ElementCode;
                            vmModel1.Size = dto.Size;
                            vmModel1.OutOfPoints = dto.OutOfPoints;
                            vmModel1.OrderBy = dto.OrderBy;
                            vmModel1.ReportToParents = dto.ReportToParents;
                            vmModel1.InUse = dto.InUse;
                            vmModel1.IsActive = dto.IsActive;
                            vmModel1.HasChildren = dto.HasChildren;

                            // add to return list ...
                            if (vmModel1.IsActive)
                            {
                                // Only active elements are added. Unlike the group reads, there is
                                // no exception for selected rows, because every row here is
                                // selected.
                                vmData.Add(vmModel1);
                            }
                        }
                        vmReturn.IsSuccess = true;
                        // The count is that of the active rows actually returned.
                        vmReturn.SuccessMsg = String.Format("Loaded {0} CourseElement records", vmData.Count);
                    }
                    else
                    {
                        vmReturn.IsSuccess = false;
                        vmReturn.ErrorMsg = dtos.ErrMsg;
                        vmReturn.FriendlyMsg = dtos.FriendlyMsg;
                    }
                }
            }

            // return result
            if (vmReturn.IsSuccess)
            {
                TraceHelper.TraceNonError(context, procName, "Success: " + vmReturn.SuccessMsg);
                // The grid request's paging, sorting and filtering are applied to the active rows
                // only.
                var resultSet = vmData.ToDataSourceResult(request);
                var resultJson = Json(resultSet);
                resultJson.MaxJsonLength = Int32.MaxValue;
                return resultJson;
            }
            else
            {
                TraceHelper.TraceError(context, procName, "Error: " + vmReturn.ErrorMsg, null);
                // The error shape matches the group reads, so one client handler can deal with
                // failures from all four grid reads.
                List<string> errorMessage = new List<string>()
                {
                    "ERRORTYPE=AJAXWARNING",
                    "PROCNAME=" + procName,
                    "FriendlyMsg=" + vmReturn.FriendlyMsg,
                    "ERRORMSG=" + vmReturn.ErrorMsg
                };

                DataSourceResult dsResult = new DataSourceResult
                {
                    Errors = errorMessage
                };

                return Json(dsResult);
            }
        }

        /// <summary>
        /// Lists the children of one copy-from element. Their initial selection mirrors the parent
        /// row's checkbox state, which the caller supplies.
        /// </summary>
        [HttpPost]
        public ActionResult MarkbookMaint_CopyFromChildElements_AjaxRead([DataSourceRequest] DataSourceRequest request, int parentID, bool isParentSelected)
        {

            // common checks
            string procName = this.PathGet(_ClassName);
            HttpContext context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, procName, ajaxCall: true);
            CallType callType = CallType.ajax;
            if (!SecurityHelper.CheckUserAndPermission(context, this, procName, _StaffPermission))
            {
                return JavaScript(SecurityHelper.PermissionRedirectURL(this, _StaffPermission, callType));
            }
            if (!SecurityHelper.CheckLicenceProductOk(context, this, procName, Products.MG, SystemSettingsHelper.SystemSettingName.WebPlusMarkbookDisplay.ToString()))
            {
                return JavaScript(SecurityHelper.LicenceRedirectURL(this, Products.MG, callType));
            }

            // Standard Properties
            BaseViewModel vmBase = new BaseViewModel();
            BaseViewModel vmReturn = new BaseViewModel();
            List<MarkbookMaintCourseElementsViewModel> vmData = new List<MarkbookMaintCourseElementsViewModel>();

            // Process
            if (String.IsNullOrEmpty(SystemCache.GetSelectedYear()))
            {
                vmReturn.IsSuccess = false;
                vmReturn.ErrorMsg = vmReturn.FriendlyMsg = _MissingAcademicYearMsg;
            }
            else
            {
                SessionParams sessionParams = SessionHelper.GetSessionParams(context, TimeoutTypes.markBookTimeout);

                // Children are loaded by parent id alone, with no course or group argument and no
                // range check on the id.
                MarkbookMaintCourseElementListDTO dtos = new MarkBookMaintMGR(sessionParams).LoadChildElementData(parentID);

                if (dtos.Success)
                {
                    foreach (MarkbookMaintCourseElementDTO dto in dtos.DTOlist)
                    {
                        MarkbookMaintCourseElementsViewModel vmModel1 = new MarkbookMaintCourseElementsViewModel();
                        vmModel1.ID = dto.ID;
                        vmModel1.ParentID = parentID;
                        vmModel1.DisabledText = "";
                        // isParentSelected decides the starting checkbox state. For example, an
                        // unticked parent yields children that arrive unticked, and a ticked
                        // parent yields children that arrive ticked.
                        if (isParentSelected)
                        {
                            vmModel1.IsSelected = true;
                            vmModel1.IsSelectedChecked = "checked";
                        }
                        else
                        {
                            vmModel1.IsSelected = false;
                            vmModel1.IsSelectedChecked = "";
                        }
                        vmModel1.ElementTypeID = dto.ElementTypeID;
                        vmModel1.ElementTypeName = dto.ElementTypeName;
                        if (String.IsNullOrEmpty(dto.ElementAlternativeName))
                        {
                            vmModel1.ElementTypeDisplayName = dto.ElementTypeName;
                        }
                        else
                        {
                            vmModel1.ElementTypeDisplayName = dto.ElementAlternativeName;
                        }
                        // The parent type and level fields let the client show where each child
                        // sits in the structure.
                        vmModel1.ParentElementTypeName = dto.ParentElementTypeName;
                        vmModel1.ElementLevelID = dto.ElementLevelID;
                        vmModel1.ElementLevelName = dto.ElementLevelName;
                        vmModel1.CourseID = dto.CourseID;
                        vmModel1.CourseCode = dto.CourseCode;
                        vmModel1.ElementCode = dto.ElementCode;
                        vmModel1.Description = dto.Description;
                        vmModel1.ExternalCode = dto.ExternalCode;
                        vmModel1.Size = dto.Size;
                        vmModel1.OutOfPoints = dto.OutOfPoints;
                        vmModel1.OrderBy = dto.OrderBy;
                        vmModel1.InUse = dto.InUse;
                        vmModel1.IsActive = dto.IsActive;
                        vmModel1.HasChildren = dto.HasChildren;

                        // add to return list ...
                        if (vmModel1.IsActive)
                        {
                            // Inactive children are dropped whatever the parent's selection state.
                            vmData.Add(vmModel1);
                        }
                    }
                    vmReturn.IsSuccess = true;
                    vmReturn.SuccessMsg = String.Format("Loaded {0} CourseElement records", vmData.Count);
                }
                else
                {
                    vmReturn.IsSuccess = false;
                    vmReturn.ErrorMsg = dtos.ErrMsg;
                    vmReturn.FriendlyMsg = dtos.FriendlyMsg;
                }
            }

            // return result
            if (vmReturn.IsSuccess)
            {
                TraceHelper.TraceNonError(context, procName, "Success: " + vmReturn.SuccessMsg);
                // As in the other reads, grid paging and sorting are applied after the active
                // filter.
                var resultSet = vmData.ToDataSourceResult(request);
                var resultJson = Json(resultSet);
                resultJson.MaxJsonLength = Int32.MaxValue;
                return resultJson;
            }
            else
            {
                TraceHelper.TraceError(context, procName, "Error: " + vmReturn.ErrorMsg, null);
                // Same error-string format as the other reads.
                List<string> errorMessage = new List<string>()
                {
                    "ERRORTYPE=AJAXWARNING",
                    "PROCNAME=" + procName,
                    "FriendlyMsg=" + vmReturn.FriendlyMsg,
                    "ERRORMSG=" + vmReturn.ErrorMsg
                };

                DataSourceResult dsResult = new DataSourceResult
                {
                    Errors = errorMessage
                };

                return Json(dsResult);
            }


        }

        /// <summary>
        /// Returns the icon bytes for an element type. A missing type name yields a fixed image
        /// from the site's image folder, and the type's stored image is used otherwise.
        /// </summary>
        [HttpGet]
        public ActionResult MarkbookMaint_ElementTypesImage_AjaxRead(string elementtype)
        {
            // common checks
            string procName = this.PathGet(_ClassName);
            HttpContext context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, procName, ajaxCall: false);
            // A failing check returns a JavaScript result here too, not an image.
            CallType callType = CallType.ajax;
            if (!SecurityHelper.CheckUserAndPermission(context, this, procName, _StaffPermission))
            {
                return JavaScript(SecurityHelper.PermissionRedirectURL(this, _StaffPermission, callType));
            }
            if (!SecurityHelper.CheckLicenceProductOk(context, this, procName, Products.MG, SystemSettingsHelper.SystemSettingName.WebPlusMarkbookDisplay.ToString()))
            {
                return JavaScript(SecurityHelper.LicenceRedirectURL(this, Products.MG, callType));
            }

            // Starting with an empty array means any path that finds no image (missing file, read
            // failure, unknown type or null image) returns a zero-length body.
            byte[] defaultImage = new byte[] { };
            if (String.IsNullOrEmpty(elementtype))
            {
                // load deafult ...
                try
                {
                    // The path is built from the mapped images folder plus a fixed file name, and
                    // the file is loaded only if it exists on disk.
                    string filePath = Server.MapPath(@"~/Content/images") + "\\pending-changes-clock-24.png";
                    if (System.IO.File.Exists(filePath))
                    {
                        // The file is loaded and re-encoded as PNG into a memory stream, whose
                        // bytes become the response body.
                        System.Drawing.Image image = System.Drawing.Image.FromFile(filePath);
                        System.IO.MemoryStream ms = new System.IO.MemoryStream();

                        image.Save(ms, System.Drawing.Imaging.ImageFormat.Png);
                        defaultImage = ms.ToArray();
                    }
                }
                catch (Exception ex)
                {
                    // The exception message is kept only in a local and is not returned, so after
                    // a failure the empty array from above is sent.
                    string ms = ex.Message;
                }
            }
            else
            {
                // The named type is searched for among the markbook structure levels.
                MarkBookMaintElementTypeListDTO dtos = DataHelper.RetrieveMarkbookStructureLevels(context);

                foreach (MarkbookMaintElementTypeDTO dto in dtos.DTOlist)
                {
                    // Matching is case-insensitive because both sides are upper-cased. For
                    // example, "homework" matches a description of "Homework", and only the first
                    // match is used.
                    if (dto.Description.ToUpper() == elementtype.ToUpper())
                    {
                        // load chosen ...
                        if (dto.Image == null)
                        {
                            // A matching type with no stored image stops the search and leaves the
                            // empty array in place.
                            break;
                        }
                        defaultImage = dto.Image;
                        break;
                    }
                }
            }
            // The bytes, empty or not, go back as a file result with a fixed content type.
            return File(defaultImage, "image/jpg");
        }

        /// <summary>
        /// Returns the element types that may sit under a grid row. The parent's type name is
        /// looked up from its row id, or left empty for a top-level row.
        /// </summary>
        [HttpGet]
        public ActionResult MarkbookMaint_ParentElementTypes_AjaxRead([DataSourceRequest] DataSourceRequest request, string levelType, int parentGridRowID)
        {
            // common checks
            string procName = this.PathGet(_ClassName);
            // The parent-type lookup runs only after both checks pass, just like the data reads.
            HttpContext context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, procName, ajaxCall: false);
            CallType callType = CallType.ajax;
            if (!SecurityHelper.CheckUserAndPermission(context, this, procName, _StaffPermission))
            {
                return JavaScript(SecurityHelper.PermissionRedirectURL(this, _StaffPermission, callType));
            }
            if (!SecurityHelper.CheckLicenceProductOk(context, this, procName, Products.MG, SystemSettingsHelper.SystemSettingName.WebPlusMarkbookDisplay.ToString()))
            {
                return JavaScript(SecurityHelper.LicenceRedirectURL(this, Products.MG, callType));
            }

            // Standard Properties
            List<MarkbookMaintTypeViewModel> vmData = new List<MarkbookMaintTypeViewModel>();

            // Process variables
            string parentElementType = "";

            // main Process
            if (parentGridRowID > 0)
            {
                // Session parameters are fetched only when there is a parent row to look up.
                SessionParams sessionParams = SessionHelper.GetSessionParams(context, TimeoutTypes.markBookTimeout);
                // The parent element is loaded by its id to find its type name.
                MarkbookMaintCourseElementDTO dto = new MarkBookMaintMGR(sessionParams).LoadElementData(parentGridRowID);
                if (dto.Success)
                {
                    // If that load fails, parentElementType stays empty, so the result is the same
                    // as for a top-level row.
                    parentElementType = dto.ElementTypeName;
                }
            }
            else
            {
                // A row id of zero or less marks a top-level row, which has no parent type.
                parentElementType = "";
            }
            // The result is passed through as a plain list. The DataSourceRequest is not applied,
            // so the client receives every type returned.
            vmData = GetElementTypesForParent(parentElementType);
            // AllowGet is needed because this action answers GET requests, and MVC refuses to
            // return JSON to a GET without it.
            return Json(vmData, JsonRequestBehavior.AllowGet);
        }


        #endregion Ajax Methods
    }
}
