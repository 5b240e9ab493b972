/*
 * These are the AJAX endpoints behind the ILP maintenance grids. They read fixed pages and
 * categories, and they save pages, fixed pages and categories. Every action first initialises the
 * session context, then runs a staff permission check, an admin permission check and a OneGradeILP
 * licence check, in that order. The first check that fails returns a JavaScript result and the
 * action stops. Read actions need a selected academic year; they load through ILPMaintMGR, project
 * the rows into view models and pass them through Kendo's ToDataSourceResult. Update actions check
 * ModelState, the caller's staff ID and some field rules before calling a manager save method with
 * an "INSERT" or "UPDATE" verb. A BaseViewModel carries IsSuccess and the messages from step to
 * step, and a failure ends as a traced DataSourceResult whose Errors hold KEY=VALUE strings.
 */
namespace BrileDor.Controllers {
    using Kendo.Mvc.Extensions;
    using Kendo.Mvc.UI;
    using Newtonsoft.Json;
    using BrileDor.BL.Extensions;
    using BrileDor.Cache;
    using BrileDor.Helpers;
    using BrileDor.Models;
    using System;
    using System.Collections.Generic;
    using System.Data.SqlClient;
    using System.Linq;
    using System.Web;
    using System.Web.Mvc;
    using TC.DAL.DataMGT;
    using TC.DAL.DataMGT.DTO;
    using static TC.DAL.Utils.OGWPermission;
    using TC.DALHelpers;

    public partial class AdminILPController : Controller {

        /// <summary>
        /// Read the list of FixedPages
        /// This list is fheld in the syste in the legacy ILPMaint table, and can no longer be added to
        /// </summary>
        /// <param name="request"></param>
        /// <param name="categoryID"></param>
        /// <param name="includeInactive"></param>
        /// <returns></returns>
        [HttpPost]
        [ValidateAntiForgeryToken]
        public ActionResult ILPMaint_FixedPages_AjaxRead([DataSourceRequest] DataSourceRequest request,
                int categoryID = 0,
                bool includeInactive = true) {

            // The process name is the label passed to session init, to every security check and to
            // every trace call, so the logs for one request can be grouped together.
            string _processName = this.PathGet(_ClassName);
            // PerformInitFunctions returns the HttpContext that every later helper in this action
            // takes. It must run before the security checks, because they read the user from this
            // context.
            HttpContext context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, _processName);

            // Passing CallType.AJAX to the redirect helpers asks for output meant for an AJAX
            // caller. The action returns that output wrapped in JavaScript() rather than as a
            // plain redirect.
            CallType callType = CallType.AJAX;
            // The staff check runs first and returns early, so the admin and licence checks only
            // run for a user who already holds the staff permission.
            if (!SecurityHelper.CheckUserAndPermission(context, this, _processName, _StaffPermission)) {
                return JavaScript(SecurityHelper.PermissionRedirectURL(this, _StaffPermission, callType));
            }
            if (!SecurityHelper.CheckUserAndPermission(context, this, _processName, _AdminPermission)) {
                return JavaScript(SecurityHelper.PermissionRedirectURL(this, _AdminPermission, callType));
            }
            // Even users with both permissions are turned away here when the OneGradeILP product
            // licence check fails.
            if (!SecurityHelper.CheckLicenceProductOk(context, this, _processName, Products.OneGradeILP)) {
                return JavaScript(SecurityHelper.LicenceRedirectURL(this, Products.OneGradeILP, callType));
            }

            // vm is never sent to the client. It only records success or failure and the messages
            // used for tracing and for the error list.
            BaseViewModel vm = new BaseViewModel();


            //========================
            //Prepare data for UI
            //========================
            List<ILPMaintPageViewModel> Results =  new List<ILPMaintPageViewModel>();
            // Without a selected academic year in SystemCache, the read fails before any manager
            // is created, and the grid gets _MissingAcademicYearMsg.
            if (string.IsNullOrEmpty(SystemCache.GetSelectedYear())) {
                vm.IsSuccess = false;
                vm.ErrorMsg = vm.FriendlyMsg = _MissingAcademicYearMsg;
            } else {
                // The manager uses session parameters with the default timeout; the update actions
                // ask for INFINITE instead.
                ILPMaintMGR mgr = new ILPMaintMGR(SessionHelper.GetSessionParams(context));
                //Get the list of valid pages
                ILPMaintPageListDTO dto = mgr.LoadFixedPagesData();
                // If the manager reports a failure, its ErrMsg and FriendlyMsg are copied as they
                // are, and no rows are returned.
                if (dto.Success) {
                    foreach (ILPMaintPageDTO dtoP in dto.DTOlist) {
                        // A categoryID of 0 means no category filter. For example, categoryID=3
                        // with includeInactive=false keeps only the active pages whose CategoryID
                        // is 3, while the defaults (0, true) keep every page.
                        if (categoryID == 0 || dtoP.CategoryID == categoryID) {
                            //Check that active only is flagged
                            if (includeInactive || dtoP.IsActive) {
                                // Each kept DTO is copied field by field into a new view model.
                                // PageTypeDisplay is always set to "Live" here and is not read
                                // from the DTO.
                                ILPMaintPageViewModel pageVM = new ILPMaintPageViewModel();
                                pageVM.LiveID = dtoP.LiveID;
                                pageVM.PageType = dtoP.PageType;
                                pageVM.PageTypeDisplay = "Live";
                                pageVM.CategoryID = dtoP.CategoryID;
                                pageVM.CategoryName = dtoP.CategoryName;
                                pageVM.SystemTitle = dtoP.SystemTitle;
                                pageVM.Title = dtoP.Title;
                                pageVM.Description = dtoP.Description;
                                pageVM.IsActive = dtoP.IsActive;
                                pageVM.OrderBy = dtoP.OrderBy;
                                Results.Add(pageVM);
                            }
                        }
                    }
                    vm.IsSuccess = true;
                    // The count in this message is taken after the category and active filters but
                    // before Kendo paging. For example, it can read 40 even when the grid shows
                    // only 10 rows per page.
                    vm.SuccessMsg = $"Loaded {Results.Count} ILP FixedPage records";
                } else {
                    vm.IsSuccess = false;
                    vm.ErrorMsg = dto.ErrMsg;
                    vm.FriendlyMsg = dto.FriendlyMsg;
                }
            }

            // On the failure path the client gets an error payload and no rows.
            if (!vm.IsSuccess) {
                //We failed
                string LogMsg = vm.FriendlyMsg + " Error=" + vm.ErrorMsg;
                // The same text goes to both the non-error trace and the error trace, so the
                // failure shows up in either log.
                TraceHelper.TraceNonError(context, _processName, LogMsg);
                TraceHelper.TraceError(context, _processName, LogMsg);

                // The Errors list holds KEY=VALUE strings: the error type, the process name and
                // both messages. Kendo's data source reads the Errors field of the response as a
                // failure.
                List<string> ErrList = new List<string>();
                ErrList.Add("ERRORTYPE=AJAX");
                ErrList.Add("PROCNAME=" + _processName);
                ErrList.Add("FriendlyMsg=" + vm.FriendlyMsg);
                ErrList.Add("ERRORMSG=" + vm.ErrorMsg);
                DataSourceResult dsr = new DataSourceResult { Errors = ErrList };

                // This goes out as an ordinary JSON response. The client tells failure from
                // success by the Errors field, not by the HTTP status.
                return Json(dsr);
            }

            //Return successful results, which simply returns the list as an array
            TraceHelper.TraceNonError(context, _processName, $"Success: {vm.SuccessMsg}");
            // ToDataSourceResult applies the grid's paging, sorting, filtering and grouping from
            // the request to the list already loaded in memory, so the whole filtered list is
            // loaded on each call.
            JsonResult JSrslt = Json(Results.ToDataSourceResult(request));
            // Lifting MaxJsonLength stops JsonResult from failing on its default serializer length
            // limit when a large result set is sent back.
            JSrslt.MaxJsonLength = int.MaxValue;
            return JSrslt;
        }
        /// <summary>
        /// Update list of Pages
        /// </summary>
        /// <param name="request"></param>
        /// <param name="vm"></param>
        /// <returns></returns>
        [HttpPost]
        [ValidateAntiForgeryToken]
        public ActionResult ILPMaint_Pages_AjaxUpdate(
                [DataSourceRequest] DataSourceRequest request,
                ILPMaintPageViewModel vm) {
            // Update actions build their process name with PathPost, so their traces are labelled
            // differently from the reads, which use PathGet.
            string _processName = this.PathPost(_ClassName);
            HttpContext context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, _processName);

            CallType callType = CallType.AJAX;
            if (!SecurityHelper.CheckUserAndPermission(context, this, _processName, _StaffPermission)) {
                return JavaScript(SecurityHelper.PermissionRedirectURL(this, _StaffPermission, callType));
            }
            if (!SecurityHelper.CheckUserAndPermission(context, this, _processName, _AdminPermission)) {
                return JavaScript(SecurityHelper.PermissionRedirectURL(this, _AdminPermission, callType));
            }
            if (!SecurityHelper.CheckLicenceProductOk(context, this, _processName, Products.OneGradeILP)) {
                return JavaScript(SecurityHelper.LicenceRedirectURL(this, Products.OneGradeILP, callType));
            }

            // vmResult starts as successful. Each later stage runs only while IsSuccess is still
            // true, so the first failure decides the message that is sent back.
            BaseViewModel vmResult = new BaseViewModel();
            vmResult.IsSuccess = true;

            //We have already validated the model
            if (ModelState.IsValid) {

                //Get required information
                MGRHelper.SessionParams sp = SessionHelper.GetSessionParams(context, MGRHelper.TimeoutTypes.INFINITE);
                // The login details supply the StaffID and UserId that are checked below; the
                // UserId is then passed to the save call.
                UserDetsDTO userDets = SecurityHelper.GetUserLoginDetails(context);
                // The manager for a save uses session parameters with an INFINITE timeout, unlike
                // the default timeout used by the read actions.
                ILPMaintMGR mgr = new ILPMaintMGR(sp);

                string UserStaffId;
                // UserId keeps -1 only when the staff ID is missing, and in that case the save is
                // never reached.
                int UserId = -1;
                int StaffId = 0;
                string UserName = "";
                if (vmResult.IsSuccess) {
                    //Staff ID
                    UserStaffId = userDets.StaffID;
                    // A user with no StaffID can pass every permission gate and still be blocked
                    // here with _MissingStaffIdMsg.
                    if (string.IsNullOrEmpty(UserStaffId)) {
                        vmResult.IsSuccess = false;
                        vmResult.FriendlyMsg = vmResult.ErrorMsg = _MissingStaffIdMsg;
                    } else {
                        UserId = userDets.UserId;
                        // StaffID is held as a string and is converted here, so it has to contain
                        // an integer.
                        StaffId = Convert.ToInt32(UserStaffId);
                        UserName = userDets.UserName;
                    }
                }

                //=========================================
                //Validate correct entry
                //=========================================
                if (vmResult.IsSuccess) {
                    // A Title of exactly "TEST_ERROR" forces a failure with a fixed message. This
                    // lets the grid's error path be exercised without touching the database.
                    if (vm.Title == "TEST_ERROR") {
                        vmResult.IsSuccess = false;
                        vmResult.ErrorMsg = "Test Error from ILPMaint_Pages_AjaxUpdate";
                        vmResult.FriendlyMsg = "Test Error from ILPMaint_Pages_AjaxUpdate";
                    } else if (vm.CategoryID <= 0) {
                        vmResult.IsSuccess = false;
                        vmResult.ErrorMsg = vmResult.FriendlyMsg = "Please select a Category";
                    }
                }

                if (vmResult.IsSuccess) {
                    try {
                        //Save the data as an insert or update
                        int liveID = vm.LiveID;
                        // The verb is chosen from LiveID: a value of 0 or less means a new row
                        // ("INSERT"), and any positive value means "UPDATE". For example, LiveID=0
                        // with a returned ResultID of 57 gives "Page Created".
                        string insUpdDel = "UPDATE";
                        if (liveID <= 0) {
                            insUpdDel = "INSERT";
                        }

                        // The manager receives the verb, the acting UserId and every editable page
                        // field, including the sign-off flag and the frequency, in this fixed
                        // positional order.
                        BaseDTO dto = mgr.SavePageData(insUpdDel, UserId, vm.PageType, liveID, vm.CategoryID, vm.Title, vm.Description, vm.IsActive, vm.OrderBy, vm.IsSignOffReqd, vm.FrequencyID);

                        if (dto.Success) {
                            // A successful save with a ResultID of 0 or less counts as nothing
                            // changed. It is still a success, but no ResultID is recorded.
                            if (dto.ResultID <= 0) {
                                vmResult.SuccessMsg = "There are No changes to Save";
                            } else if (dto.ResultID > 0) {
                                // ResultID is stored on vmResult, but only SuccessMsg is
                                // serialised back to the client.
                                vmResult.ResultID = dto.ResultID;

                                if (liveID <= 0) {
                                    vmResult.SuccessMsg = "Page Created";
                                } else {
                                    vmResult.SuccessMsg = "Page Updated";
                                }
                            }
                        } else {
                            vmResult.IsSuccess = false;
                            vmResult.FriendlyMsg = dto.FriendlyMsg;
                            vmResult.ErrorMsg = dto.ErrMsg;
                        }
                    } catch (SqlException ex) {
                        vmResult.IsSuccess = false;
                        vmResult.FriendlyMsg = "A SQL error occured Updating the ILP Page";
                        vmResult.ErrorMsg = ex.Message;
                    }
                }
            } else {
                // When model binding fails, every ModelState error is added to one message. For
                // example, two errors "A" and "B" give "Invalid Data: A B", which is used as both
                // ErrorMsg and FriendlyMsg.
                vmResult.IsSuccess = false;
                //Return Error Messages
                vmResult.ErrorMsg = "Invalid Data:";
                foreach (var v in ModelState.Values.SelectMany(v => v.Errors)) {
                    vmResult.ErrorMsg += " ";
                    vmResult.ErrorMsg += v.ErrorMessage;
                }
                vmResult.FriendlyMsg = vmResult.ErrorMsg;
            }

            if (vmResult.IsSuccess) {
                //Return the Success message
                TraceHelper.TraceNonError(context, _processName, "Success: " + vmResult.SuccessMsg);
                // On success the client receives a bare JSON string holding the message, not a
                // DataSourceResult.
                return Json(vmResult.SuccessMsg);
            }

            //We had a failure, return the JSON for the failure
            string LogMsg = vmResult.FriendlyMsg + " Error=" + vmResult.ErrorMsg;
            TraceHelper.TraceNonError(context, _processName, LogMsg);
            TraceHelper.TraceError(context, _processName, LogMsg);

            // Update failures are marked ERRORTYPE=UPDATE, so the client can tell them apart from
            // read failures, which are marked AJAX.
            List<string> ErrList = new List<string>();
            ErrList.Add("ERRORTYPE=UPDATE");
            ErrList.Add("PROCNAME=" + _processName);
            ErrList.Add("FRIENDLYMSG=" + vmResult.FriendlyMsg);
            ErrList.Add("ERRORMSG=" + vmResult.ErrorMsg);
            DataSourceResult DSR = new DataSourceResult { Errors = ErrList };

            return Json(DSR);
        }

        /// <summary>
        /// Update a FixedPage
        /// </summary>
        /// <param name="request"></param>
        /// <param name="vm"></param>
        /// <returns></returns>
        [HttpPost]
        [ValidateAntiForgeryToken]
        public ActionResult ILPMaint_FixedPages_AjaxUpdate(
                [DataSourceRequest] DataSourceRequest request,
                ILPMaintPageViewModel vm) {

            // This action follows the same steps as the page update, but it only edits existing
            // fixed pages and saves through SaveFixedPageData.
            string _processName = this.PathPost(_ClassName);
            HttpContext context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, _processName);

            CallType callType = CallType.AJAX;
            if (!SecurityHelper.CheckUserAndPermission(context, this, _processName, _StaffPermission)) {
                return JavaScript(SecurityHelper.PermissionRedirectURL(this, _StaffPermission, callType));
            }
            if (!SecurityHelper.CheckUserAndPermission(context, this, _processName, _AdminPermission)) {
                return JavaScript(SecurityHelper.PermissionRedirectURL(this, _AdminPermission, callType));
            }
            if (!SecurityHelper.CheckLicenceProductOk(context, this, _processName, Products.OneGradeILP)) {
                return JavaScript(SecurityHelper.LicenceRedirectURL(this, Products.OneGradeILP, callType));
            }

            BaseViewModel vmResult = new BaseViewModel();
            vmResult.IsSuccess = true;

            //We have already validated the model
            if (ModelState.IsValid) {

                //Get required information
                MGRHelper.SessionParams sp = SessionHelper.GetSessionParams(context, MGRHelper.TimeoutTypes.INFINITE);
                UserDetsDTO userDets = SecurityHelper.GetUserLoginDetails(context);
                ILPMaintMGR mgr = new ILPMaintMGR(sp);

                string UserStaffId;
                int UserId = -1;
                int StaffId = 0;
                string UserName = "";
                if (vmResult.IsSuccess) {
                    //Staff ID
                    UserStaffId = userDets.StaffID;
                    if (string.IsNullOrEmpty(UserStaffId)) {
                        vmResult.IsSuccess = false;
                        vmResult.FriendlyMsg = vmResult.ErrorMsg = _MissingStaffIdMsg;
                    } else {
                        UserId = userDets.UserId;
                        StaffId = Convert.ToInt32(UserStaffId);
                        UserName = userDets.UserName;
                    }
                }

                //=========================================
                //Validate correct entry
                //=========================================
                if (vmResult.IsSuccess) {
                    // The "TEST_ERROR" check comes first, so that title is caught before the
                    // category and empty-title rules are applied.
                    if (vm.Title == "TEST_ERROR") {
                        vmResult.IsSuccess = false;
                        vmResult.ErrorMsg = "Test Error from ILPMaint_FixedPages_AjaxUpdate";
                        vmResult.FriendlyMsg = "Test Error from ILPMaint_FixedPages_AjaxUpdate";
                    } else if (vm.CategoryID <= 0) {
                        vmResult.IsSuccess = false;
                        vmResult.ErrorMsg = vmResult.FriendlyMsg = "Please select a Category";
                    } else if (string.IsNullOrEmpty(vm.Title)) {
                        vmResult.IsSuccess = false;
                        vmResult.ErrorMsg = vmResult.FriendlyMsg = "Please enter a Title";
                    }
                }

                if (vmResult.IsSuccess) {
                    try {
                        //Save the data as an update
                        int liveID = vm.LiveID;
                        // The verb is always "UPDATE" here, whatever LiveID holds.
                        string insUpdDel = "UPDATE";
                        // Fewer fields are saved than for ordinary pages: there is no page type,
                        // sign-off flag or frequency.
                        BaseDTO dto = mgr.SaveFixedPageData(insUpdDel, UserId, liveID, vm.CategoryID, vm.Title, vm.Description, vm.IsActive, vm.OrderBy);

                        if (dto.Success) {
                            if (dto.ResultID <= 0) {
                                vmResult.SuccessMsg = "There are No changes to Save";
                            } else if (dto.ResultID > 0) {
                                vmResult.ResultID = dto.ResultID;

                                if (liveID <= 0) {
                                    vmResult.SuccessMsg = "Page Created";
                                } else {
                                    vmResult.SuccessMsg = "Page Updated";
                                }
                            }
                        } else {
                            vmResult.IsSuccess = false;
                            vmResult.FriendlyMsg = dto.FriendlyMsg;
                            vmResult.ErrorMsg = dto.ErrMsg;
                        }
                    } catch (SqlException ex) {
                        vmResult.IsSuccess = false;
                        vmResult.FriendlyMsg = "A SQL error occured Updating the ILP Page";
                        vmResult.ErrorMsg = ex.Message;
                    }
                }
            } else {
                vmResult.IsSuccess = false;
                //Return Error Messages
                vmResult.ErrorMsg = "Invalid Data:";
                foreach (var v in ModelState.Values.SelectMany(v => v.Errors)) {
                    vmResult.ErrorMsg += " ";
                    vmResult.ErrorMsg += v.ErrorMessage;
                }
                vmResult.FriendlyMsg = vmResult.ErrorMsg;
            }

            if (vmResult.IsSuccess) {
                //Return the Success message
                TraceHelper.TraceNonError(context, _processName, "Success: " + vmResult.SuccessMsg);
                return Json(vmResult.SuccessMsg);
            }

            //We had a failure, return the JSON for the failure
            string LogMsg = vmResult.FriendlyMsg + " Error=" + vmResult.ErrorMsg;
            TraceHelper.TraceNonError(context, _processName, LogMsg);
            TraceHelper.TraceError(context, _processName, LogMsg);

            List<string> ErrList = new List<string>();
            ErrList.Add("ERRORTYPE=UPDATE");
            ErrList.Add("PROCNAME=" + _processName);
            ErrList.Add("FRIENDLYMSG=" + vmResult.FriendlyMsg);
            ErrList.Add("ERRORMSG=" + vmResult.ErrorMsg);
            DataSourceResult DSR = new DataSourceResult { Errors = ErrList };

            return Json(DSR);
        }

        /// <summary>
        /// Read the list of Categories
        /// </summary>
        /// <param name="request"></param>
        /// <param name="includeInactive"></param>
        /// <returns></returns>
        [HttpPost]
        [ValidateAntiForgeryToken]
        public ActionResult ILPMaint_Categories_AjaxRead([DataSourceRequest] DataSourceRequest request,
                bool includeInactive = true) {
            // Category reads share the same gates and academic-year rule as the fixed-page read.
            string _processName = this.PathGet(_ClassName);
            HttpContext context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, _processName);

            CallType callType = CallType.AJAX;
            if (!SecurityHelper.CheckUserAndPermission(context, this, _processName, _StaffPermission)) {
                return JavaScript(SecurityHelper.PermissionRedirectURL(this, _StaffPermission, callType));
            }
            if (!SecurityHelper.CheckUserAndPermission(context, this, _processName, _AdminPermission)) {
                return JavaScript(SecurityHelper.PermissionRedirectURL(this, _AdminPermission, callType));
            }
            if (!SecurityHelper.CheckLicenceProductOk(context, this, _processName, Products.OneGradeILP)) {
                return JavaScript(SecurityHelper.LicenceRedirectURL(this, Products.OneGradeILP, callType));
            }

            BaseViewModel vm = new BaseViewModel();

            //========================
            //Prepare data for UI
            //========================
            List<ILPMaintCategoryViewModel> Results =  new List<ILPMaintCategoryViewModel>();
            // With no academic year selected, categories are not loaded and the grid gets
            // _MissingAcademicYearMsg.
            if (string.IsNullOrEmpty(SystemCache.GetSelectedYear())) {
                vm.IsSuccess = false;
                vm.ErrorMsg = vm.FriendlyMsg = _MissingAcademicYearMsg;
            } else {
                // LoadCategoriesList is passed the manager and the includeInactive flag and
                // returns the rows already converted to view models.
                ILPMaintMGR mgr = new ILPMaintMGR(SessionHelper.GetSessionParams(context));
                //Get the list of valid categories
                Results = LoadCategoriesList(mgr, includeInactive);

                // LoadCategoriesList reports a failure as a one-item list whose item has IsSuccess
                // false. A single real category with IsSuccess true is still treated as success.
                if (Results.Count == 1 && !Results[0].IsSuccess) {
                    vm.IsSuccess = false;
                    vm.ErrorMsg = Results[0].ErrorMsg;
                    vm.FriendlyMsg = Results[0].FriendlyMsg;
                } else {
                    vm.IsSuccess = true;
                }
            }

            // On this failure path only the non-error trace is written before the Errors payload
            // is returned.
            if (!vm.IsSuccess) {
                //We failed
                TraceHelper.TraceNonError(context, _processName, $"Error: {vm.ErrorMsg}");

                List<string> ErrList = new List<string>();
                ErrList.Add("ERRORTYPE=AJAX");
                ErrList.Add("PROCNAME=" + _processName);
                ErrList.Add("FriendlyMsg=" + vm.FriendlyMsg);
                ErrList.Add("ERRORMSG=" + vm.ErrorMsg);
                DataSourceResult DSR = new DataSourceResult { Errors = ErrList };

                return Json(DSR);
            }

            //Return successful results, which simply returns the list as an array
            TraceHelper.TraceNonError(context, _processName, $"Success: {vm.SuccessMsg}");
            // As with the fixed pages, Kendo applies the request's paging and sorting to the
            // in-memory list, and the JSON length limit is lifted.
            JsonResult JSrslt = Json(Results.ToDataSourceResult(request));
            JSrslt.MaxJsonLength = int.MaxValue;
            return JSrslt;
        }

        /// <summary>
        /// This action saves one category row from the grid, either as a new row or as an edit,
        /// using the same gates, staff-ID rule and response format as the page updates.
        /// </summary>
        [HttpPost]
        [ValidateAntiForgeryToken]
        public ActionResult ILPMaint_Categories_AjaxUpdate(
                [DataSourceRequest] DataSourceRequest request,
                ILPMaintCategoryViewModel vm) {
            string _processName = this.PathPost(_ClassName);
            HttpContext context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, _processName);

            CallType callType = CallType.AJAX;
            if (!SecurityHelper.CheckUserAndPermission(context, this, _processName, _StaffPermission)) {
                return JavaScript(SecurityHelper.PermissionRedirectURL(this, _StaffPermission, callType));
            }
            if (!SecurityHelper.CheckUserAndPermission(context, this, _processName, _AdminPermission)) {
                return JavaScript(SecurityHelper.PermissionRedirectURL(this, _AdminPermission, callType));
            }
            if (!SecurityHelper.CheckLicenceProductOk(context, this, _processName, Products.OneGradeILP)) {
                return JavaScript(SecurityHelper.LicenceRedirectURL(this, Products.OneGradeILP, callType));
            }

            BaseViewModel vmResult = new BaseViewModel();
            vmResult.IsSuccess = true;

            //We have already validated the model
            if (ModelState.IsValid) {

                //Get required information
                MGRHelper.SessionParams sp = SessionHelper.GetSessionParams(context, MGRHelper.TimeoutTypes.INFINITE);
                UserDetsDTO userDets = SecurityHelper.GetUserLoginDetails(context);
                ILPMaintMGR mgr = new ILPMaintMGR(sp);

                string UserStaffId;
                int UserId = -1;
                int StaffId = 0;
                string UserName = "";
                if (vmResult.IsSuccess) {
                    //Staff ID
                    UserStaffId = userDets.StaffID;
                    if (string.IsNullOrEmpty(UserStaffId)) {
                        vmResult.IsSuccess = false;
                        vmResult.FriendlyMsg = vmResult.ErrorMsg = _MissingStaffIdMsg;
                    } else {
                        UserId = userDets.UserId;
                        StaffId = Convert.ToInt32(UserStaffId);
                        UserName = userDets.UserName;
                    }
                }

                //=========================================
                //Validate correct entry
                //=========================================
                if (vmResult.IsSuccess) {
                    // A Name of "TEST_ERROR" forces the test failure. This check runs before the
                    // empty-name check.
                    if (vm.Name == "TEST_ERROR") {
                        vmResult.IsSuccess = false;
                        vmResult.ErrorMsg = "Test Error from ILPMaint_Categories_AjaxUpdate";
                        vmResult.FriendlyMsg = "Test Error from ILPMaint_Categories_AjaxUpdate";
                    } else if (string.IsNullOrEmpty(vm.Name)) {
                        vmResult.IsSuccess = false;
                        vmResult.ErrorMsg = vmResult.FriendlyMsg = "Please enter a 'Name'";
                    }
                }

                if (vmResult.IsSuccess) {
                    try {
                        //Save the data as an insert or update
                        int ID = vm.ID;
                        string insUpdDel = "UPDATE";
                        // A category ID of 0 or less selects "INSERT". For example, ID=0 with a
                        // returned ResultID of 12 gives "ILP Category Created".
                        if (ID <= 0) {
                            insUpdDel = "INSERT";
                        }

                        // The category save passes the verb, the UserId, the ID and the editable
                        // fields, including HeadingColour, to SaveCategoryData.
                        BaseDTO dto = mgr.SaveCategoryData(insUpdDel, UserId, ID,
                                 vm.Name, vm.Description, vm.HeadingColour, vm.IsActive, vm.OrderBy);

                        if (dto.Success) {
                            if (dto.ResultID <= 0) {
                                vmResult.SuccessMsg = "There are No changes to Save";
                            } else if (dto.ResultID > 0) {
                                vmResult.ResultID = dto.ResultID;

                                // This reads vm.ID again; it holds the same value as the local ID
                                // that chose the verb, so the message always matches the
                                // operation.
                                if (vm.ID <= 0) {
                                    vmResult.SuccessMsg = "ILP Category Created";
                                } else {
                                    vmResult.SuccessMsg = "ILP Category Updated";
                                }
                            }
                        } else {
                            vmResult.IsSuccess = false;
                            vmResult.FriendlyMsg = dto.FriendlyMsg;
                            vmResult.ErrorMsg = dto.ErrMsg;
                        }
                    } catch (SqlException ex) {
                        vmResult.IsSuccess = false;
                        vmResult.FriendlyMsg = "A SQL error occured Updating the ILP Category";
                        vmResult.ErrorMsg = ex.Message;
                    }
                }
            } else {
                vmResult.IsSuccess = false;
                //Return Error Messages
                vmResult.ErrorMsg = "Invalid Data:";
                foreach (var v in ModelState.Values.SelectMany(v => v.Errors)) {
                    vmResult.ErrorMsg += " ";
                    vmResult.ErrorMsg += v.ErrorMessage;
                }
                vmResult.FriendlyMsg = vmResult.ErrorMsg;
            }

            if (vmResult.IsSuccess) {
                //Return the Success message
                TraceHelper.TraceNonError(context, _processName, $"Success: {vmResult.SuccessMsg}");
                return Json(vmResult.SuccessMsg);
            }

            //We had a failure, return the JSON for the failure
            string LogMsg = vmResult.FriendlyMsg + " Error=" + vmResult.ErrorMsg;
            TraceHelper.TraceNonError(context, _processName, LogMsg);
            TraceHelper.TraceError(context, _processName, LogMsg);

            List<string> ErrList = new List<string>();
            ErrList.Add("ERRORTYPE=UPDATE");
            ErrList.Add("PROCNAME=" + _processName);
            ErrList.Add("FRIENDLYMSG=" + vmResult.FriendlyMsg);
            ErrList.Add("ERRORMSG=" + vmResult.ErrorMsg);
            DataSourceResult DSR = new DataSourceResult { Errors = ErrList };

            return Json(DSR);
        }
    }
}
