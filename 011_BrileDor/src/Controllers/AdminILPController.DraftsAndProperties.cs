/*
 * Serves the Ajax POST actions that edit draft page layouts in the ILP maintenance admin area:
 * deleting a page control and reordering the rest, discarding a draft, copying a draft to live,
 * and loading the option lists and column grids shown in the properties panel. Each action repeats
 * one pipeline: set up the request context, check permissions (a failure returns a JavaScript
 * redirect), then run validation and manager calls gated by viewModel.IsSuccess, so the first
 * failure keeps its message and skips every later step. ILPMaintMGR makes all the data calls and
 * reports results through Success/ResultID plus ErrMsg/FriendlyMsg, which are copied onto the view
 * model. Every outcome is traced through TraceHelper under procName and returned as JSON with a
 * success flag.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Web;
using System.Web.Mvc;
using TC.DAL.DataMGT;
using TC.DAL.DataMGT.DTO;
using static TC.DAL.Utils.OGWPermission;
using TC.DALHelpers;
using Kendo.Mvc.UI;
using BrileDor.BL.Extensions;
using BrileDor.Helpers;
using BrileDor.Models;
using BrileDor.Cache;

namespace BrileDor.Controllers
{
    public partial class AdminILPController : Controller
    {
        /// <summary>
        /// Deletes one control from a page's draft layout. It first resolves the draft through
        /// GetDraftPageId, then asks the manager whether the control may be deleted, deletes it,
        /// and finally reorders the remaining controls when the client sent a new order. The
        /// success payload returns both the incoming page id and the resolved draft id.
        /// </summary>
        [ValidateAntiForgeryToken]
        [HttpPost]
        public ActionResult ILPMaint_DeletePageControls_AjaxPost(int pageId, int pageControlId, string controlIdList)
        {
            // procName is the key used for the permission check and for every trace line this
            // request writes.
            string procName = this.PathGet(_ClassName);
            HttpContext context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, procName, true, "", "");

            // A permission failure returns script rather than JSON, so the calling page runs the
            // redirect instead of parsing a result.
            if (!SecurityHelper.CheckUserAndPermission(context, this, procName, _StaffPermission))
            {
                return JavaScript(SecurityHelper.PermissionRedirectURL(this, _StaffPermission, CallType.AjaxCall));
            }
            var viewModel = new BaseViewModel();
            viewModel.IsSuccess = true;

            StaffAllocationViewModel viewModel2;
            // Stays 0 unless the draft lookup succeeds; on success it is sent back as outPageId.
            int flatPageDraftID = 0;
            // Marks the "control in use" case so it reaches the client as a warning and is kept
            // out of the error trace.
            bool isWarning = false;
            viewModel2 = new StaffAllocationViewModel();

            string connectString = this.GetConnectionString();
            // Each check after this one is guarded by IsSuccess, so a missing pageId (0 or
            // negative) keeps its own message instead of being overwritten by the year check.
            if (pageId <= 0)
            {
                viewModel.IsSuccess = false;
                viewModel.ErrorMsg = viewModel.FriendlyMsg = "PageId is Missing";
            }
            // A null or empty selected year in SystemCache stops the request before any data call.
            if (viewModel.IsSuccess && string.IsNullOrEmpty(SystemCache.GetSelectedYear()))
            {
                viewModel.IsSuccess = false;
                viewModel.ErrorMsg = viewModel.FriendlyMsg = _MissingAcademicYearMsg;
            }
            // Holds the logged-in user's UserId, which the manager calls receive as the acting
            // user; it stays -1 when validation has already failed.
            int currentSession = -1;
            if (viewModel.IsSuccess)
            {
                UserDetsDTO userDetsDTO = SecurityHelper.GetUserLoginDetails(context);
                string staffDTOUsername = userDetsDTO.StaffID;
                currentSession = userDetsDTO.UserId;
            }
            // The manager is built even after a failed validation, but it is only used inside the
            // IsSuccess branches below.
            ILPMaintMGR mgr = new ILPMaintMGR(SessionHelper.GetSessionParams(context, MGRHelper.TimeoutTypes.Short));
            if (viewModel.IsSuccess)
            {   //Confirm pageId is a draft page and does not break any Live data links
                // A result above 0 means a draft exists for pageId; 0 or less falls through to
                // "Draft page not found".
                flatPageDraftID = GetDraftPageId(mgr, pageId);
                if (flatPageDraftID > 0)
                {
                    // The table name plus the control id select what is checked; a ResultID of 0
                    // or less means the control is still referenced, so the delete is refused and
                    // flagged as a warning rather than an error.
                    BaseDTO checkDTO = mgr.IsDeleteAllowed("ILP_DRAFTPAGECONTROL", pageControlId);
                    if (checkDTO.ResultID <= 0)
                    {
                        viewModel.IsSuccess = false;
                        viewModel.ErrorMsg = viewModel.FriendlyMsg = "PageControl is being used and cannot be deleted";
                        isWarning = true;
                    }
                    if (viewModel.IsSuccess)
                    {
                        // The delete receives both the page id and the resolved draft id.
                        var dto = mgr.DeletePageControlData(currentSession, pageId, flatPageDraftID, pageControlId);
                        if (dto.Success)
                        {
                            viewModel.IsSuccess = true;
                            // On success both message fields carry the confirmation text, and the
                            // manager's ResultID is passed back as outResultId.
                            viewModel.ErrorMsg = viewModel.FriendlyMsg = "Page Control Deleted";
                            viewModel.ResultID = dto.ResultID;
                            // The reorder runs only when the client sent a non-empty list. If it
                            // fails, the response becomes an error even though the delete call
                            // above has already returned success.
                            if (!string.IsNullOrEmpty(controlIdList))
                            {
                                var dtoReorder = mgr.ReOrderPageControlData(currentSession, pageId, flatPageDraftID, controlIdList);
                                if (!dtoReorder.Success)
                                {
                                    viewModel.IsSuccess = false;
                                    viewModel.ErrorMsg = dtoReorder.ErrMsg;
                                    viewModel.FriendlyMsg = dtoReorder.FriendlyMsg;
                                }
                            }
                        }
                        else
                        {
                            viewModel.IsSuccess = false;
                            viewModel.ErrorMsg = dto.ErrMsg;
                            viewModel.FriendlyMsg = dto.FriendlyMsg;
                        }
                    }
                }
                else
                {
                    viewModel.IsSuccess = false;
                    viewModel.ErrorMsg = viewModel.FriendlyMsg = "Draft page not found";
                }
            }

            // The anonymous payload is wrapped in a JsonResult and passed to Json(), so the
            // serialized response carries it under that object's Data property.
            if (viewModel.IsSuccess)
            {
                viewModel.SuccessMsg = "Control Deleted";
                var successJsonResult = new JsonResult
                {
                    Data = new { success = true, inPageId = pageId, outPageId = flatPageDraftID, outResultId = viewModel.ResultID },
                    JsonRequestBehavior = JsonRequestBehavior.AllowGet,
                    MaxJsonLength = Int32.MaxValue
                };
                TraceHelper.TraceNonError(context, procName, "Success: " + viewModel.SuccessMsg);

                return Json(successJsonResult, JsonRequestBehavior.AllowGet);
            }
            else
            {
                // Warnings skip both trace calls, so only real failures are logged as errors.
                if (!isWarning)
                {
                    TraceHelper.TraceNonError(context, procName, "Error: " + viewModel.ErrorMsg);
                    TraceHelper.TraceError(context, procName, viewModel.ErrorMsg, null);
                }

                // The warning flag lets the client tell an in-use control apart from a failed
                // call, since both arrive with success = false.
                var errorJsonData = new JsonResult
                {
                    Data = new { success = false, warning = isWarning, error = viewModel.ErrorMsg, friendlymsg = viewModel.FriendlyMsg },
                    JsonRequestBehavior = JsonRequestBehavior.AllowGet,
                    MaxJsonLength = Int32.MaxValue
                };
                return Json(errorJsonData, JsonRequestBehavior.AllowGet);
            }
        }

        /// <summary>
        /// Discards the draft of a page after validating the page id and the selected year. Success
        /// returns an empty JSON string, and failure returns a Kendo DataSourceResult whose Errors
        /// list a grid or data source can surface.
        /// </summary>
        [ValidateAntiForgeryToken]
        [HttpPost]
        public ActionResult ILPMaint_DiscardPageDraft_AjaxPost(int pageID)
        {
            string procName = this.PathGet(_ClassName);
            HttpContext context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, procName, true, "", "");

            if (!SecurityHelper.CheckUserAndPermission(context, this, procName, _StaffPermission))
            {
                return JavaScript(SecurityHelper.PermissionRedirectURL(this, _StaffPermission, CallType.AjaxCall));
            }
            var viewModel = new BaseViewModel();
            viewModel.IsSuccess = true;

            StaffAllocationViewModel viewModel2;
            viewModel2 = new StaffAllocationViewModel();

            string connectString = this.GetConnectionString();
            // A page id of 0 or less fails here, and IsSuccess then skips the year check and the
            // session lookup.
            if (pageID <= 0)
            {
                viewModel.IsSuccess = false;
                viewModel.ErrorMsg = viewModel.FriendlyMsg = "Page ID is Missing";
            }
            if (viewModel.IsSuccess && string.IsNullOrEmpty(SystemCache.GetSelectedYear()))
            {
                viewModel.IsSuccess = false;
                viewModel.ErrorMsg = viewModel.FriendlyMsg = _MissingAcademicYearMsg;
            }
            int currentSession = -1;
            if (viewModel.IsSuccess)
            {
                UserDetsDTO userDetsDTO1 = SecurityHelper.GetUserLoginDetails(context);
                string staffDTOUsername = userDetsDTO1.StaffID;
                currentSession = userDetsDTO1.UserId;
            }
            // Short timeout, matching the other write actions in this file.
            ILPMaintMGR mgr = new ILPMaintMGR(SessionHelper.GetSessionParams(context, MGRHelper.TimeoutTypes.Short));
            if (viewModel.IsSuccess)
            {
                // The helper's outcome is not read, so the response below depends only on the
                // validation steps above.
                DiscardDraftPage(mgr, currentSession, pageID);
            }

            if (viewModel.IsSuccess)
            {
                viewModel.SuccessMsg = "";

                // The success response is an empty string, so the client has no result id to read.
                return Json(viewModel.SuccessMsg, JsonRequestBehavior.AllowGet);
            }
            else
            {
                // The log line joins the friendly and the raw message, e.g. "Page ID is Missing
                // Error=Page ID is Missing".
                string error = viewModel.FriendlyMsg + " Error=" + viewModel.ErrorMsg;
                TraceHelper.TraceNonError(context, procName, error);
                TraceHelper.TraceError(context, procName, error, null);

                // Each error is sent as a KEY=value string (ERRORTYPE, PROCNAME, FriendlyMsg,
                // ERRORMSG) inside DataSourceResult.Errors, which a Kendo client error handler
                // receives instead of the usual success/error object.
                List<string> errorMessages = new List<string>();
                errorMessages.Add("ERRORTYPE=AJAX");
                errorMessages.Add("PROCNAME=" + procName);
                errorMessages.Add("FriendlyMsg=" + viewModel.FriendlyMsg);
                errorMessages.Add("ERRORMSG=" + viewModel.ErrorMsg);
                var dsResult = new DataSourceResult();
                dsResult.Errors = errorMessages;
                return Json(dsResult);
            }
        }

        /// <summary>
        /// Copies a draft page layout to live. The pageType value decides whether pageID must first
        /// be mapped to its draft, and the manager's string result is decoded into a success id or
        /// an error message, with unique-key violations reworded for the user.
        /// </summary>
        [ValidateAntiForgeryToken]
        [HttpPost]
        public ActionResult ILPMaint_MakeDraftPageLive_AjaxPost(string pageType, int pageID)
        {
            string procName = this.PathGet(_ClassName);
            HttpContext context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, procName, true, "", "");

            if (!SecurityHelper.CheckUserAndPermission(context, this, procName, _StaffPermission))
            {
                return JavaScript(SecurityHelper.PermissionRedirectURL(this, _StaffPermission, CallType.AjaxCall));
            }
            var viewModel = new BaseViewModel();
            viewModel.IsSuccess = true;

            StaffAllocationViewModel viewModel2;

            viewModel2 = new StaffAllocationViewModel();

            string connectString = this.GetConnectionString();
            if (pageID <= 0)
            {
                viewModel.IsSuccess = false;
                viewModel.ErrorMsg = viewModel.FriendlyMsg = "PageId is Missing";
            }
            if (viewModel.IsSuccess && string.IsNullOrEmpty(SystemCache.GetSelectedYear()))
            {
                viewModel.IsSuccess = false;
                viewModel.ErrorMsg = viewModel.FriendlyMsg = _MissingAcademicYearMsg;
            }
            int currentSession = -1;
            if (viewModel.IsSuccess)
            {
                UserDetsDTO userDetsDTO1 = SecurityHelper.GetUserLoginDetails(context);
                string staffDTOUsername = userDetsDTO1.StaffID;
                currentSession = userDetsDTO1.UserId;
            }
            ILPMaintMGR mgr = new ILPMaintMGR(SessionHelper.GetSessionParams(context, MGRHelper.TimeoutTypes.Short));
            // Stays -1 when validation fails, so the branch below reports "Draft page not found"
            // only after validation has passed.
            int flatPageID = -1;
            if (viewModel.IsSuccess)
            {
                // The comparison is exact and case-sensitive: "LIVE" or "LIVEDRAFT" means pageID
                // names a live page whose draft must be looked up, and any other value, "live"
                // included, is taken as already being the draft id.
                if (pageType == "LIVE" || pageType == "LIVEDRAFT")
                {
                    flatPageID = GetDraftPageId(mgr, pageID);
                }
                else
                {
                    flatPageID = pageID;
                }

                // flatPageID acts only as an existence check here; the call below is passed the
                // original pageID.
                if (flatPageID > 0)
                {
                    string resultID = mgr.MakeDraftPageLive(currentSession, pageID);
                    // The result is text. A leading "-" means failure, and the message is whatever
                    // follows the first colon, e.g. "-1:Some text" gives "Some text". A failure
                    // with no colon leaves IsSuccess false without setting either message here.
                    if (resultID.StartsWith("-"))
                    {
                        //negative result means an error (success is positive result)
                        viewModel.IsSuccess = false;
                        int count = resultID.IndexOf(":");
                        if (count >= 0)
                        {
                            viewModel.ErrorMsg = viewModel.FriendlyMsg = resultID.Substring(count + 1);
                            // Matching is done on an upper-cased copy, so the phrase is found in
                            // any letter case, while the text shown to the user is cut from the
                            // original string and keeps its case.
                            if (viewModel.FriendlyMsg.ToUpper().Contains("VIOLATION OF UNIQUE KEY CONSTRAINT"))
                            {
                                int posdup = viewModel.FriendlyMsg.ToUpper().IndexOf("THE DUPLICATE KEY VALUE IS");
                                // The test is posdup > 0, so a message that begins with the
                                // duplicate-value phrase at index 0 gets the generic wording
                                // instead of the quoted value.
                                if (posdup > 0)
                                {
                                    // Takes everything from the phrase to the end, e.g. "...The
                                    // duplicate key value is (5, 7)." yields "The duplicate key
                                    // value is (5, 7).", appended after the prefix below.
                                    string dupvalue = viewModel.FriendlyMsg.Substring(posdup);
                                    viewModel.FriendlyMsg = "Draft Not copied to Live due to duplicate PageControl - " + dupvalue;
                                }
                                else
                                {
                                    viewModel.FriendlyMsg = "SQL produced duplicate data error - Draft Not copied to Live";
                                }
                            }
                        }
                    }
                    else
                    {  //not negative result means success
                        // Any result not starting with "-" counts as success, and the string must
                        // parse as an integer to fill ResultID.
                        viewModel.IsSuccess = true;
                        viewModel.ErrorMsg = viewModel.FriendlyMsg = "Page Layout copied to Live";
                        viewModel.ResultID = Convert.ToInt32(resultID);
                    }
                }
                else
                {
                    viewModel.IsSuccess = false;
                    viewModel.ErrorMsg = viewModel.FriendlyMsg = "Draft page not found";
                }
            }

            if (viewModel.IsSuccess)
            {
                // friendlymsg carries "Page Layout copied to Live" back so the client can show it
                // directly.
                var successJsonResult = new JsonResult
                {
                    Data = new { success = true, outResultID = viewModel.ResultID, friendlymsg = viewModel.FriendlyMsg },
                    JsonRequestBehavior = JsonRequestBehavior.AllowGet,
                    MaxJsonLength = Int32.MaxValue
                };
                TraceHelper.TraceNonError(context, procName, "Success: " + viewModel.SuccessMsg);

                return Json(successJsonResult, JsonRequestBehavior.AllowGet);
            }
            else
            {
                // As in the other loaders, the trace line joins the friendly and raw messages
                // before both trace calls.
                string error = viewModel.FriendlyMsg + " Error=" + viewModel.ErrorMsg;
                TraceHelper.TraceNonError(context, procName, error);
                TraceHelper.TraceError(context, procName, error, null);

                var errorJsonData = new JsonResult
                {
                    Data = new { success = false, error = viewModel.ErrorMsg, friendlymsg = viewModel.FriendlyMsg },
                    JsonRequestBehavior = JsonRequestBehavior.AllowGet,
                    MaxJsonLength = Int32.MaxValue
                };
                return Json(errorJsonData, JsonRequestBehavior.AllowGet);
            }
        }

        /// <summary>
        /// Returns the option list of one draft page control for a dropdown in the properties
        /// panel. pageID is only checked to be positive; the lookup itself uses controlID and
        /// includeInactive.
        /// </summary>
        [ValidateAntiForgeryToken]
        [HttpPost]
        public ActionResult ILPMaint_LoadPropertiesDDL_AjaxPost(string pageType, int pageID, int controlID, bool includeInactive)
        {
            string procName = this.PathGet(_ClassName);
            HttpContext context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, procName, true, "", "");

            // Staff permission is checked before admin permission, and each failure redirects
            // using the permission that failed.
            if (!SecurityHelper.CheckUserAndPermission(context, this, procName, _StaffPermission))
            {
                return JavaScript(SecurityHelper.PermissionRedirectURL(this, _StaffPermission, CallType.AjaxCall));
            }
            if (!SecurityHelper.CheckUserAndPermission(context, this, procName, _AdminPermission))
            {
                return JavaScript(SecurityHelper.PermissionRedirectURL(this, _AdminPermission, CallType.AjaxCall));
            }
            var viewModel = new BaseViewModel();
            viewModel.IsSuccess = true;

            StaffAllocationViewModel viewModel2;
            viewModel2 = new StaffAllocationViewModel();

            ILPMaintPageControlOptionListDTO listDTO = new ILPMaintPageControlOptionListDTO();

            string connectString = this.GetConnectionString();
            if (pageID <= 0)
            {
                viewModel.IsSuccess = false;
                viewModel.ErrorMsg = viewModel.FriendlyMsg = "Page ID is Missing";
            }
            if (viewModel.IsSuccess && string.IsNullOrEmpty(SystemCache.GetSelectedYear()))
            {
                viewModel.IsSuccess = false;
                viewModel.ErrorMsg = viewModel.FriendlyMsg = _MissingAcademicYearMsg;
            }
            if (viewModel.IsSuccess)
            {
                UserDetsDTO userDetsDTO1 = SecurityHelper.GetUserLoginDetails(context);
                string staffDTOUsername = userDetsDTO1.StaffID;
                int currentSession = userDetsDTO1.UserId;
            }
            // Long timeout is used for the read-only property loads, unlike the Short timeout of
            // the write actions.
            ILPMaintMGR mgr = new ILPMaintMGR(SessionHelper.GetSessionParams(context, MGRHelper.TimeoutTypes.Long));
            if (viewModel.IsSuccess)
            {
                // Replaces the empty list built above with the manager's result; on failure its
                // messages move onto the view model.
                listDTO = mgr.LoadDraftPageControlOptions(controlID, includeInactive);
                if (!listDTO.Success)
                {
                    viewModel.IsSuccess = false;
                    viewModel.ErrorMsg = listDTO.ErrMsg;
                    viewModel.FriendlyMsg = listDTO.FriendlyMsg;
                }
            }

            if (viewModel.IsSuccess)
            {
                // The row count goes only into the trace message, not into the response.
                viewModel.SuccessMsg = string.Format("Page Control DDL Items Loaded ({0} rows)", listDTO.DTOlist.Count);
                var successJsonResult = new JsonResult
                {
                    Data = new { success = true, datalist = listDTO.DTOlist },
                    JsonRequestBehavior = JsonRequestBehavior.AllowGet,
                    MaxJsonLength = Int32.MaxValue
                };
                TraceHelper.TraceNonError(context, procName, "Success: " + viewModel.SuccessMsg);

                return Json(successJsonResult, JsonRequestBehavior.AllowGet);
            }
            else
            {
                string error = viewModel.FriendlyMsg + " Error=" + viewModel.ErrorMsg;
                TraceHelper.TraceNonError(context, procName, error);
                TraceHelper.TraceError(context, procName, error, null);

                var errorJsonData = new JsonResult
                {
                    Data = new { success = false, error = viewModel.ErrorMsg, friendlymsg = viewModel.FriendlyMsg },
                    JsonRequestBehavior = JsonRequestBehavior.AllowGet,
                    MaxJsonLength = Int32.MaxValue
                };
                return Json(errorJsonData, JsonRequestBehavior.AllowGet);
            }
        }

        /// <summary>
        /// Loads a draft control's grid columns for the properties panel. For each column tied to a
        /// data source, it also loads that source's filters and flattens them into one display
        /// string on the column before the list is returned.
        /// </summary>
        [ValidateAntiForgeryToken]
        [HttpPost]
        public ActionResult ILPMaint_LoadPropertiesGrid_AjaxPost(string pageType, int pageID, int controlID, bool includeInactive)
        {
            string procName = this.PathGet(_ClassName);
            HttpContext context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, procName, true, "", "");

            if (!SecurityHelper.CheckUserAndPermission(context, this, procName, _StaffPermission))
            {
                return JavaScript(SecurityHelper.PermissionRedirectURL(this, _StaffPermission, CallType.AjaxCall));
            }
            if (!SecurityHelper.CheckUserAndPermission(context, this, procName, _AdminPermission))
            {
                return JavaScript(SecurityHelper.PermissionRedirectURL(this, _AdminPermission, CallType.AjaxCall));
            }
            var viewModel = new BaseViewModel();
            viewModel.IsSuccess = true;

            StaffAllocationViewModel viewModel2;
            viewModel2 = new StaffAllocationViewModel();
            ILPMaintPageControlColumnListDTO listDTO = new ILPMaintPageControlColumnListDTO();
            // Reassigned for each column that has a data source; it is never read outside the
            // loop.
            ILPMaintPageControlDataSourceFilterListDTO filterListDTO;

            string connectString = this.GetConnectionString();
            if (pageID <= 0)
            {
                viewModel.IsSuccess = false;
                viewModel.ErrorMsg = viewModel.FriendlyMsg = "Page ID is Missing";
            }
            if (viewModel.IsSuccess && string.IsNullOrEmpty(SystemCache.GetSelectedYear()))
            {
                viewModel.IsSuccess = false;
                viewModel.ErrorMsg = viewModel.FriendlyMsg = _MissingAcademicYearMsg;
            }
            if (viewModel.IsSuccess)
            {
                UserDetsDTO userDetsDTO1 = SecurityHelper.GetUserLoginDetails(context);
                string staffDTOUsername = userDetsDTO1.StaffID;
                int currentSession = userDetsDTO1.UserId;
            }
            ILPMaintMGR mgr = new ILPMaintMGR(SessionHelper.GetSessionParams(context, MGRHelper.TimeoutTypes.Long));
            if (viewModel.IsSuccess)
            {
                listDTO = mgr.LoadDraftPageControlColumns(controlID, includeInactive);
                if (listDTO.Success)
                {
                    foreach (var columnDTO in listDTO.DTOlist)  //load datasource filters (combined as a single string for display )
                    {
                        // Columns with a ControlDataSourceId of 0 or less make no filter call, so
                        // their DataSourceFilters value is left as loaded.
                        if (columnDTO.ControlDataSourceId > 0)
                        {
                            filterListDTO = mgr.LoadPageControlDataSourceFilters(columnDTO.ControlDataSourceId);

                            // If a filter load fails, that column keeps its loaded
                            // DataSourceFilters value and the failure is neither reported nor
                            // traced.
                            if (filterListDTO.Success)
                            {
                                // Each filter becomes "ColumnName,OperatorCode,ValueText,JoinCode"
                                // and filters are joined by ";", e.g. filters (A,op1,1,J1) and
                                // (B,op2,2,J2) give "A,op1,1,J1;B,op2,2,J2". Commas or semicolons
                                // inside a value are not escaped.
                                columnDTO.DataSourceFilters = string.Join(";", filterListDTO.DTOlist.Select((dtoFilter) => dtoFilter.ColumnName + "," + dtoFilter.OperatorCode + "," + dtoFilter.ValueText + "," + dtoFilter.JoinCode));
                            }
                        }
                    }
                }
                else
                {
                    viewModel.IsSuccess = false;
                    viewModel.ErrorMsg = listDTO.ErrMsg;
                    viewModel.FriendlyMsg = listDTO.FriendlyMsg;
                }
            }

            if (viewModel.IsSuccess)
            {
                // Counts columns, not filters.
                viewModel.SuccessMsg = string.Format("Page Control Grid Items Loaded ({0} rows)", listDTO.DTOlist.Count);
                var successJsonResult = new JsonResult
                {
                    Data = new { success = true, datalist = listDTO.DTOlist },
                    JsonRequestBehavior = JsonRequestBehavior.AllowGet,
                    MaxJsonLength = Int32.MaxValue
                };
                TraceHelper.TraceNonError(context, procName, "Success: " + viewModel.SuccessMsg);

                return Json(successJsonResult, JsonRequestBehavior.AllowGet);
            }
            else
            {
                string error = viewModel.FriendlyMsg + " Error=" + viewModel.ErrorMsg;
                TraceHelper.TraceNonError(context, procName, error);
                TraceHelper.TraceError(context, procName, error, null);

                var errorJsonData = new JsonResult
                {
                    Data = new { success = false, error = viewModel.ErrorMsg, friendlymsg = viewModel.FriendlyMsg },
                    JsonRequestBehavior = JsonRequestBehavior.AllowGet,
                    MaxJsonLength = Int32.MaxValue
                };
                return Json(errorJsonData, JsonRequestBehavior.AllowGet);
            }
        }

        /// <summary>
        /// Returns the option list of one column inside a draft control's grid. There is no year or
        /// session lookup, and an id of 0 or less counts as success rather than an error.
        /// </summary>
        [ValidateAntiForgeryToken]
        [HttpPost]
        public ActionResult ILPMaint_LoadPropertiesGridDDL_AjaxPost(int pageControlID, int columnID, bool includeInactive)
        {
            string procName = this.PathGet(_ClassName);
            HttpContext context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, procName, true, "", "");

            if (!SecurityHelper.CheckUserAndPermission(context, this, procName, _StaffPermission))
            {
                return JavaScript(SecurityHelper.PermissionRedirectURL(this, _StaffPermission, CallType.AjaxCall));
            }
            if (!SecurityHelper.CheckUserAndPermission(context, this, procName, _AdminPermission))
            {
                return JavaScript(SecurityHelper.PermissionRedirectURL(this, _AdminPermission, CallType.AjaxCall));
            }

            var viewModel = new BaseViewModel();
            viewModel.IsSuccess = true;

            StaffAllocationViewModel viewModel2;
            viewModel2 = new StaffAllocationViewModel();

            ILPMaintPageControlOptionListDTO listDTO = new ILPMaintPageControlOptionListDTO();

            string connectString = this.GetConnectionString();
            // When either id is 0 or less, no manager is created and the freshly constructed
            // listDTO is returned as a successful result.
            if (pageControlID <= 0 || columnID <= 0)
            {
                viewModel.IsSuccess = true;
            }
            else
            {
                // The manager is only created on this branch, with the Long timeout used by the
                // other loaders.
                ILPMaintMGR mgr = new ILPMaintMGR(SessionHelper.GetSessionParams(context, MGRHelper.TimeoutTypes.Long));
                listDTO = mgr.LoadDraftPageControlColumnOptions(pageControlID, columnID, includeInactive);
                if (!listDTO.Success)
                {
                    viewModel.IsSuccess = false;
                    viewModel.ErrorMsg = listDTO.ErrMsg;
                    viewModel.FriendlyMsg = listDTO.FriendlyMsg;
                }
            }

            if (viewModel.IsSuccess)
            {
                // The count is read from whichever listDTO reached this point: the manager's
                // result, or the constructed one from the early-success branch.
                viewModel.SuccessMsg = string.Format("Column DDL Items Loaded ({0} rows)", listDTO.DTOlist.Count);
                var successJsonResult = new JsonResult
                {
                    Data = new { success = true, datalist = listDTO.DTOlist },
                    JsonRequestBehavior = JsonRequestBehavior.AllowGet,
                    MaxJsonLength = Int32.MaxValue
                };
                TraceHelper.TraceNonError(context, procName, "Success: " + viewModel.SuccessMsg);

                return Json(successJsonResult, JsonRequestBehavior.AllowGet);
            }
            else
            {
                // Reached only when the manager call fails, since the id check above never sets
                // IsSuccess to false.
                string error = viewModel.FriendlyMsg + " Error=" + viewModel.ErrorMsg;
                TraceHelper.TraceNonError(context, procName, error);
                TraceHelper.TraceError(context, procName, error, null);

                var errorJsonData = new JsonResult
                {
                    Data = new { success = false, error = viewModel.ErrorMsg, friendlymsg = viewModel.FriendlyMsg },
                    JsonRequestBehavior = JsonRequestBehavior.AllowGet,
                    MaxJsonLength = Int32.MaxValue
                };
                return Json(errorJsonData, JsonRequestBehavior.AllowGet);
            }
        }

    }
}
