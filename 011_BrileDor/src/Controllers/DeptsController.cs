/*
 * Serves a departments page plus three AJAX endpoints behind one staff permission: a department
 * grid for the selected academic year, the teaching groups of one chosen department, and the
 * current staff member joining or leaving a department. Every action first builds a path name and
 * runs session initialisation, then checks permission. After that it reads the logged-in user's
 * details from session, checks the staff ID and academic year, calls DepartmentMGR and maps the
 * DTOs into grid view models. It traces the outcome before returning. The page action stores the
 * selected department name in session under SESSION_SELECTED_DEPTNAME, and the department grid
 * read uses that value to narrow its list, so the page load must come before its grid read. Grid
 * failures go back as normal JSON, with KEY=value strings in the Errors of a DataSourceResult, not
 * as an HTTP error status.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Web;
using System.Web.Mvc;
using TC.DAL.DataMGT;
using TC.DAL.DataMGT.DTO;
using TC.DAL.Utils;
using static TC.DALHelpers.MGRHelper;
using TC.DALHelpers;
using BrileDor.Cache;
using BrileDor.BL.Extensions;
using BrileDor.Models;
using BrileDor.Helpers;
using Kendo.Mvc.Extensions;
using Kendo.Mvc.UI;

namespace BrileDor.Controllers
{
    public class DeptsController : Controller
    {
        /// <summary>
        /// Computed once for the type from a stack frame taken while the static field initialisers
        /// run, so the frame's method belongs to this controller and DeclaringType gives its full
        /// name. PathGet later combines this shortened name into the pathName used for tracing and
        /// for the security checks.
        /// </summary>
        private static string _ClassName = new System.Diagnostics.StackFrame().GetMethod().DeclaringType.FullName.ShortenFullNamespace();
        /// <summary>
        /// The single permission checked by every action in this controller.
        /// </summary>
        private static OGWPermission.Permission _StaffPermission = OGWPermission.Permission.Depts_Staff;
        /// <summary>
        /// Each missing-value message is assigned to both ErrorMsg and FriendlyMsg, so the user and
        /// the trace log see the same text.
        /// </summary>
        private string _MissingAcademicYearMsg = "Academic Year is missing";
        private string _MissingStaffIdMsg = "Staff ID is missing";

        /// <summary>
        /// This redirects to the AllDepartments action of this controller, whatever the request
        /// path looks like.
        /// </summary>
        public ActionResult Index()
        {
            return RedirectToAction("AllDepartments");
        }

        //
        // GET: /Depts/AllDepartments
        [HttpGet]
        public ActionResult AllDepartments(string deptName = "")
        {
            string pathName = this.PathGet(_ClassName);
            // The page request passes false plus two extra string arguments here, while the AJAX
            // actions pass only true.
            HttpContext context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, pathName, false, "VAStaffGroups", "");

            // The permission check runs before the licence check, and failing either one sends the
            // browser to the Login controller's Index.
            if (!SecurityHelper.CheckUserAndPermission(context, this, pathName, _StaffPermission))
                return RedirectToAction("Index", "Login");

            if (!SecurityHelper.CheckLicenceProductOk(context, this, pathName, OGWPermission.Products.OGW_Classroom))
                return RedirectToAction("Index", "Login");

            BaseViewModel vm = new BaseViewModel();

            //Users details stored in session variable on login
            UserDetsDTO userDets = SecurityHelper.GetUserLoginDetails(context);
            string staffID = userDets.StaffID;
            bool isAdmin = userDets.IsAdmin;
            if (!string.IsNullOrEmpty(staffID))
                Convert.ToInt32(staffID);

            vm.IsSuccess = true;

            if (vm.IsSuccess)
            {
                // Both department terms come from the script cache. For example, with plural
                // "Departments" and no deptName the title is "All Departments"; with singular
                // "Department" and deptName "Science" it is "Department: Science".
                string deptName_Singular = ScriptCache.GetDepartmentName();
                string deptName_Plural = ScriptCache.GetDepartmentNamePlural();

                if (string.IsNullOrEmpty(deptName))
                    ViewBag.Title = "All " + deptName_Plural;
                else
                    ViewBag.Title = deptName_Singular + ": " + deptName;

                // Always written, even when empty, so a page load without deptName clears an
                // earlier filter and the next grid read shows every department.
                context.Session["SESSION_SELECTED_DEPTNAME"] = deptName;

                TraceHelper.TraceNonError(context, pathName, "Successfully Loaded View");
                return View(vm);
            }

            context.Session["SESSION_SELECTED_DEPTNAME"] = "";

            //Log Result
            string res2 = vm.FriendlyMsg + " Error=" + vm.ErrorMsg;
            TraceHelper.TraceNonError(context, pathName, res2);

            var erm = new { pathName, vm.FriendlyMsg, vm.ErrorMsg };
            return RedirectToAction("MissingDataError", "Error", erm);
        }
        //
        // AJAX (GET)
        public ActionResult AllDepartments_AjaxRead([DataSourceRequest]DataSourceRequest request)
        {
            string pathName = this.PathGet(_ClassName);

            HttpContext context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, pathName, true);

            if (!SecurityHelper.CheckUserAndPermission(context, this, pathName, _StaffPermission))
                return JavaScript(SecurityHelper.PermissionRedirectURL(this, _StaffPermission, OGWPermission.CallType.AJAX));

            BaseViewModel vm = new BaseViewModel();
            List<DeptsGridViewModel> gridViewModel = new List<DeptsGridViewModel>();

            var controllerConnectionString = BrileDor.BL.Extensions.ControllerExtensions.GetConnectionString(this);

            //Users details stored in session variable on login
            UserDetsDTO userDets = SecurityHelper.GetUserLoginDetails(context);
            // Stays -1 when the staff ID string is missing; in that case the manager is never
            // called.
            int staffID = -1;
            string staffIdString = userDets.StaffID;
            bool isAdmin = userDets.IsAdmin;
            if (string.IsNullOrEmpty(staffIdString))
            {
                vm.IsSuccess = false;
                vm.ErrorMsg = _MissingStaffIdMsg;
                vm.FriendlyMsg = _MissingStaffIdMsg;
            }
            else
            {
                // Convert.ToInt32 throws on a non-numeric string; the branch above handles only
                // null or empty.
                staffID = Convert.ToInt32(staffIdString);

                //Logon determines selected Academic Year
                string selAcademicYear = SystemCache.GetSelectedYear();
                if (string.IsNullOrEmpty(selAcademicYear))
                {
                    vm.IsSuccess = false;
                    vm.ErrorMsg = vm.FriendlyMsg = _MissingAcademicYearMsg;
                }
                else
                {
                    // The visualisation command timeout is chosen for this read, while the
                    // join/leave write below uses the normal timeout.
                    SessionParams sessionParams = SessionHelper.GetSessionParams(context, MGRHelper.TimeoutTypes.CommandTimeout_Visualisation);

                    DepartmentListDTO gridDTO = new DepartmentMGR(sessionParams).LoadAllDepartments(selAcademicYear, staffID);
                    // On success, the department list may be narrowed to one entry before it is
                    // mapped to grid rows with the staff ID.
                    if (gridDTO.Success)
                    {
                        //========================================================
                        //Filter if switched dropdown to specific department
                        object selDeptObj = context.Session["SESSION_SELECTED_DEPTNAME"];
                        if (selDeptObj != null)
                        {
                            string deptName = selDeptObj.ToString();
                            if (!string.IsNullOrEmpty(deptName))
                            {
                                // Names are compared after ToUpper on both sides, so a session
                                // value "maths" matches "Maths", and the first match wins. If
                                // nothing matches, the full list is kept unfiltered.
                                DepartmentDTO specDeptDTO = gridDTO.DTOlist.Where(d => d.DepartmentName.ToUpper() == deptName.ToUpper()).FirstOrDefault();
                                if (specDeptDTO != null)
                                {
                                    // A new single-item list replaces the original, so the grid
                                    // shows only the selected department.
                                    gridDTO.DTOlist = new List<DepartmentDTO>();
                                    gridDTO.DTOlist.Add(specDeptDTO);
                                }
                            }
                        }
                        //========================================================

                        gridViewModel = DeptsGridViewModel.CopyDatabaseToViewModel(gridDTO.DTOlist, staffID);

                        vm.IsSuccess = true;
                        // The count is taken after filtering, so it reads 1 when the session
                        // filter matched.
                        vm.SuccessMsg = string.Format("{0} Departments Loaded (Year={1})", gridViewModel.Count(), selAcademicYear);
                    }
                    else
                    {
                        vm.IsSuccess = false;
                        vm.ErrorMsg = gridDTO.ErrMsg;
                        vm.FriendlyMsg = gridDTO.FriendlyMsg;
                    }
                }
            }

            if (vm.IsSuccess)
            {
                TraceHelper.TraceNonError(context, pathName, "Success: " + vm.SuccessMsg);
                // ToDataSourceResult applies the grid request's paging, sorting and filtering on
                // the server to the mapped rows.
                return Json(gridViewModel.ToDataSourceResult(request));
            }
            else
            {
                TraceHelper.TraceNonError(context, pathName, "Error: " + vm.ErrorMsg);
                // Failures are sent as a normal JSON DataSourceResult whose Errors list holds
                // tagged strings for the error type, procedure path, friendly message and error
                // message.
                List<string> errors = new List<string> { "ERRORTYPE=AJAX", "PROCNAME=" + pathName, "FriendlyMsg=" + vm.FriendlyMsg, "ERRORMSG=" + vm.ErrorMsg };
                var result1 = new DataSourceResult { Errors = errors };

                return Json(result1);
            }
        }

        //
        // AJAX (POST)
        // Groups in a department list
        [ValidateAntiForgeryToken]
        [HttpPost]
        public ActionResult GroupsList_AjaxRead([DataSourceRequest]DataSourceRequest request, string groupsListMode, string selectedItem)
        {
            string pathName = this.PathGet(_ClassName);
            HttpContext context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, pathName, true);

            if (!SecurityHelper.CheckUserAndPermission(context, this, pathName, _StaffPermission))
                return JavaScript(SecurityHelper.PermissionRedirectURL(this, _StaffPermission, OGWPermission.CallType.AJAX));

            BaseViewModel vm = new BaseViewModel();
            // Returned empty when no item is selected, which gives the grid an empty result after
            // the permission check but before any session or database work.
            List<GroupGridViewModel> gridViewModel = new List<GroupGridViewModel>();

            //==========================================
            //Check SelectedItem - if empty don't bother returning results
            if (string.IsNullOrEmpty(selectedItem))
                return Json(gridViewModel.ToDataSourceResult(request));
            //==========================================

            var controllerConnectionString = BrileDor.BL.Extensions.ControllerExtensions.GetConnectionString(this);

            //Users details stored in session variable on login
            UserDetsDTO userDets = SecurityHelper.GetUserLoginDetails(context);
            int staffID = -1;
            string staffIdString = userDets.StaffID;
            bool isAdmin = userDets.IsAdmin;
            if (string.IsNullOrEmpty(staffIdString))
            {
                vm.IsSuccess = false;
                vm.ErrorMsg = _MissingStaffIdMsg;
                vm.FriendlyMsg = _MissingStaffIdMsg;
            }
            else
            {
                staffID = Convert.ToInt32(staffIdString);

                //Logon determines selected Academic Year
                string selAcademicYear = SystemCache.GetSelectedYear();
                if (string.IsNullOrEmpty(selAcademicYear))
                {
                    vm.IsSuccess = false;
                    vm.ErrorMsg = vm.FriendlyMsg = _MissingAcademicYearMsg;
                }
                else
                {
                    //Always prefill staff cache - once per session
                    BrileDor.Cache.DataCache.Staff.LoadAllStaff(context, selAcademicYear, true, "Please Select Staff...");

                    //========================================================
                    SessionParams sessionParams = SessionHelper.GetSessionParams(context, MGRHelper.TimeoutTypes.CommandTimeout_Visualisation);
                    DepartmentMGR mgr = new DepartmentMGR(sessionParams);
                    TeachingGroupListDTO dto = new TeachingGroupListDTO();

                    // Matching is case-insensitive, and "DEPTGROUPS" is the only accepted mode;
                    // any other value becomes a failed DTO with an "Invalid Mode (...)" message,
                    // which flows into the shared error path.
                    if (groupsListMode.ToUpper() == "DEPTGROUPS")
                        dto = mgr.LoadGroupsForDepartment(selAcademicYear, selectedItem);
                    else
                    {
                        dto.Success = false;
                        dto.ErrMsg = dto.FriendlyMsg = "Invalid Mode (" + groupsListMode + ")";
                    }

                    if (dto.Success)
                    {
                        // Unlike the department grid, group rows are mapped with both the staff ID
                        // and the admin flag.
                        gridViewModel = GroupGridViewModel.CopyDatabaseToViewModel(dto.DTOlist, staffID, isAdmin);

                        vm.IsSuccess = true;
                        vm.SuccessMsg = string.Format("{0} Groups Loaded (Year={1})", gridViewModel.Count(), selAcademicYear);
                    }
                    else
                    {
                        vm.IsSuccess = false;
                        vm.ErrorMsg = dto.ErrMsg;
                        vm.FriendlyMsg = dto.FriendlyMsg;
                    }
                }
            }

            if (vm.IsSuccess)
            {
                //Log Result
                TraceHelper.TraceNonError(context, pathName, "Success: " + vm.SuccessMsg);
                return Json(gridViewModel.ToDataSourceResult(request));
            }
            else
            {
                //Log Result
                TraceHelper.TraceNonError(context, pathName, "Error: " + vm.ErrorMsg);
                // Uses the same tagged error-string format as the department grid read.
                List<string> errors = new List<string> { "ERRORTYPE=AJAX", "PROCNAME=" + pathName, "FriendlyMsg=" + vm.FriendlyMsg, "ERRORMSG=" + vm.ErrorMsg };
                var result1 = new DataSourceResult { Errors = errors };

                return Json(result1);
            }
        }

        //
        // AJAX (POST)
        // Current staff member joins or leaves a department
        [ValidateAntiForgeryToken]
        [HttpPost]
        public ActionResult JoinLeaveDept_AjaxPost(int deptIDToJoinLeave)
        {
            string pathName = this.PathGet(_ClassName);
            HttpContext context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, pathName, true);

            if (!SecurityHelper.CheckUserAndPermission(context, this, pathName, _StaffPermission))
                return JavaScript(SecurityHelper.PermissionRedirectURL(this, _StaffPermission, OGWPermission.CallType.AJAX));

            BaseViewModel vm = new BaseViewModel();
            StaffAllocationViewModel sdvm = new StaffAllocationViewModel();

            var controllerConnectionString = BrileDor.BL.Extensions.ControllerExtensions.GetConnectionString(this);

            // A department ID of zero or less is rejected before the user details are read.
            if (deptIDToJoinLeave <= 0)
            {
                vm.IsSuccess = false;
                vm.ErrorMsg = vm.FriendlyMsg = "Department ID is Missing";
            }
            else
                vm.IsSuccess = true;

            // These keep their defaults when validation fails earlier, so the manager call below
            // is skipped.
            string staffId = "";
            int staffId_Int = -1;
            if (vm.IsSuccess)
            {
                //Users details stored in session variable on login
                UserDetsDTO userDets = SecurityHelper.GetUserLoginDetails(context);
                staffId = userDets.StaffID;
                if (string.IsNullOrEmpty(staffId))
                {
                    vm.IsSuccess = false;
                    vm.FriendlyMsg = vm.ErrorMsg = _MissingStaffIdMsg;
                }
                else
                    staffId_Int = Convert.ToInt32(staffId);
            }

            // The year check runs even after an earlier failure, and its message overwrites the
            // earlier one. For example, department ID 0 with no selected year reports "Academic
            // Year is missing".
            string selYear = SystemCache.GetSelectedYear();
            if (string.IsNullOrEmpty(selYear))
            {
                vm.IsSuccess = false;
                vm.FriendlyMsg = vm.ErrorMsg = _MissingAcademicYearMsg;
            }

            if (vm.IsSuccess)
            {
                // The normal command timeout is used for this write, unlike the visualisation
                // timeout used by the grid reads.
                SessionParams sesParams = SessionHelper.GetSessionParams(context, MGRHelper.TimeoutTypes.CommandTimeout_Normal);
                DepartmentMGR mgr = new DepartmentMGR(sesParams);

                // The same manager call is made whether the staff member is joining or leaving;
                // the action passes no direction argument, only year, staff ID and department ID.
                BaseDTO dto = mgr.JoinLeaveStaffDept(selYear, staffId_Int, deptIDToJoinLeave);
                if (dto.Success)
                {
                    vm.IsSuccess = true;
                }
                else
                {
                    vm.IsSuccess = false;
                    vm.FriendlyMsg = dto.FriendlyMsg;
                    vm.ErrorMsg = dto.ErrMsg;
                }
            }

            if (vm.IsSuccess)
            {
                //Log Result
                TraceHelper.TraceNonError(context, pathName, "Success: " + vm.SuccessMsg);
                // The whole view model is returned as JSON on both success and failure, so the
                // caller tells them apart by IsSuccess and the message fields.
                return Json(vm, JsonRequestBehavior.AllowGet);
            }
            else
            {
                //Log Result
                string res2 = vm.FriendlyMsg + " Error=" + vm.ErrorMsg;
                TraceHelper.TraceNonError(context, pathName, res2);
                // A failure is traced twice, once through the non-error trace and once through the
                // error trace, with the same combined friendly and error text.
                TraceHelper.TraceError(context, pathName, res2);

                return Json(vm, JsonRequestBehavior.AllowGet);
            }
        }
    }
}
