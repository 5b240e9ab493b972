/*
 * Handles three Kendo grid AJAX posts for the ILP maintenance admin screen. Two of them save
 * edited permission grids, one for a fixed page (livePageID) and one for a control
 * (draftControlID), and the third reads the controls of a fixed page. Every action first passes
 * the same gate of staff permission, admin permission and product licence checks, and returns a
 * redirect script if any check fails. The update actions load the current permissions, compare
 * each submitted row with them slot by slot, and send an INSERT or DELETE to ILPMaintMGR for each
 * changed slot, stopping at the first failed save. Success returns a plain JSON message; failure
 * returns a DataSourceResult whose Errors list holds KEY=value strings.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Web;
using System.Web.Mvc;
using System.Data.SqlClient;
using Kendo.Mvc.UI;
using Kendo.Mvc.Extensions;
using TC.DAL.DataMGT;
using TC.DAL.DataMGT.DTO;
using static TC.DAL.Utils.OGWPermission;
using static TC.DALHelpers.MGRHelper;
using BrileDor.BL.Extensions;
using BrileDor.Models;
using BrileDor.Helpers;
using BrileDor.Cache;
using System.Net.Http.Headers;
using System.Web.UI;

namespace BrileDor.Controllers
{
    public partial class AdminILPController : System.Web.Mvc.Controller
    {
        #region ILP Maint Fixed Page Permissions

        //
        // POST: /AdminILP/ILPMaint_FixedPagePermissions_AjaxUpdate
        //
        [HttpPost]
        [ValidateAntiForgeryToken]
        public ActionResult ILPMaint_FixedPagePermissions_AjaxUpdate([DataSourceRequest] DataSourceRequest request, [Bind(Prefix = "models")] IEnumerable<ILPPagePermissionViewModel> vmList, int livePageID )
        {
            //Local Constants
            const string NO_CHANGES_TO_SAVE                    = "There are No changes to Save";
            // Unlike the control version below, neither message includes the number of rows saved,
            // so one change and five changes differ only in singular versus plural.
            const string ONE_RECORD_SAVED                      = "Permission Group Updated";
            const string MANY_RECORDS_SAVED                    = "Permission Groups Updated";


            // callerPath identifies this action in the trace output and in the PROCNAME error
            // entry, so every log line from one request can be matched to it.
            string callerPath = this.PathPost(_ClassName);
            // The returned context is the one passed to every later security, session and trace
            // helper, so this call must come first.
            var httpContext = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, callerPath, ajaxCall: true, extraInfo1: "", extraInfo2: "");
            CallType viewNew = CallType.AddNew;

            // The order of the gate is staff permission, then admin permission, then licence, and
            // the first failure wins; the caller then receives a JavaScript result carrying a
            // redirect URL rather than the JSON the grid expects.
            if (!SecurityHelper.CheckUserAndPermission(httpContext, this, callerPath, _StaffPermission))
                return JavaScript(SecurityHelper.PermissionRedirectURL(this, _StaffPermission, viewNew));
            //LOGIN - REPORT WRITER Permission check
            if (!SecurityHelper.CheckUserAndPermission(httpContext, this, callerPath, _AdminPermission))
                return JavaScript(SecurityHelper.PermissionRedirectURL(this, _AdminPermission, viewNew));

            // The licence check runs only after both permission checks have passed, so an
            // unlicensed user who lacks permission is sent to the permission redirect, not the
            // licence one.
            if (!SecurityHelper.CheckLicenceProductOk(httpContext, this, callerPath, Products.OneGradeWeb))
                return JavaScript(SecurityHelper.LicenceRedirectURL(this, Products.OneGradeWeb, viewNew));


            // model collects the outcome of every later step; it starts as success, and each step
            // below runs only while IsSuccess is still true.
            BaseViewModel model = new BaseViewModel();
            model.IsSuccess = true;

            // When binding fails, none of the database work runs and the errors are reported
            // through the else branch at the end.
            if (ModelState.IsValid)
            {
                // Uses the update timeout rather than the read-only timeout used by the read
                // action, because this request writes to the database.
                var sessPars = SessionHelper.GetSessionParams(httpContext, TimeoutTypes.UpdateTimeout);
                UserDetsDTO usrDTO = SecurityHelper.GetUserLoginDetails(httpContext);
                var _ILPMaintMGR = new ILPMaintMGR(sessPars);

                String __staffId;
                // -1 remains the user id only when the staff id check fails, and in that case no
                // save is attempted, so -1 is never sent to the manager.
                int __UserId = -1;

                #region LOGIN - Check User Login Details are OK
                // IsSuccess is still true from its initial setting, so this block always runs; a
                // null or empty StaffID stops the request with the missing staff id message.
                if (model.IsSuccess)
                {
                    __staffId = usrDTO.StaffID;
                    if (String.IsNullOrEmpty(__staffId))
                    {
                        model.IsSuccess = false;
                        model.FriendlyMsg = model.ErrorMsg = _MissingStaffIdMsg;
                    }
                    else
                    {
                        __UserId = usrDTO.UserId;
                        Int32 __staffIdInt = Convert.ToInt32(__staffId);
                        string __username = usrDTO.UserName;
                    }
                }
                #endregion LOGIN - Check User Login Details are OK


                // Save only after the login details are known to be good, because every save call
                // below passes __UserId.
                if (model.IsSuccess)
                {
                    // Only SqlException is caught here; any other exception raised inside this
                    // block is not handled by this method.
                    try
                    {
                        // The current state is read once, before any save, so every submitted row
                        // is compared against the permissions as they stood when the request
                        // arrived, not against changes made earlier in this loop.
                        List<ILPPagePermissionViewModel> currentPermList = this.LoadFixedPagePermissionsAsColumns(_ILPMaintMGR, livePageID);

                        // savedPerms counts successful saves across all rows and slots and picks
                        // the message at the end; ret keeps the result of the last save attempted,
                        // whichever row it came from.
                        int savedPerms = 0;
                        BaseDTO ret = null;

                        // Each submitted row is one permission group with ten permission slots; a
                        // row whose group does not appear in currentPermList matches nothing and
                        // is skipped without any message.
                        foreach (ILPPagePermissionViewModel vm in vmList)
                        {
                            string action = "";

                            foreach (ILPPagePermissionViewModel permVM in currentPermList)
                            {
                                // Rows are paired by PermissionGroupID, so the order of the
                                // submitted rows need not match the order of the loaded rows.
                                if (permVM.PermissionGroupID == vm.PermissionGroupID)
                                {
                                    // A slot is written only when its submitted value differs from
                                    // the current one, so unchanged slots and unchanged rows cause
                                    // no database call.
                                    if (permVM.PermissionTypeValue1 != vm.PermissionTypeValue1)
                                    {
                                        // A slot with an existing record (PermissionID1 > 0) that
                                        // is now unchecked is deleted; every other change is an
                                        // insert. Example: ID 42 going from true to false gives
                                        // DELETE for 42, and ID 0 going from false to true gives
                                        // INSERT.
                                        action = (vm.PermissionID1 > 0 && vm.PermissionTypeValue1 == false ? "DELETE" : "INSERT");
                                        // The record id, the group and the permission type of this
                                        // slot are all taken from the submitted row; livePageID
                                        // ties the record to the page being edited.
                                        ret = _ILPMaintMGR.SaveFixedPagePermission(action, __UserId, livePageID, vm.PermissionID1, vm.PermissionGroupID, vm.PermissionTypeID1);

                                        // This break leaves the loop over currentPermList at once,
                                        // so the remaining slots of this group are not tried; the
                                        // check after that loop then stops the outer loop as well.
                                        if (!ret.Success)
                                            break;

                                        // Counted only after a successful save, so a failed save
                                        // never adds to savedPerms.
                                        savedPerms++;
                                    }
                                    // Slots 2 to 10 repeat the same compare, choose and save steps
                                    // as slot 1, each using its own PermissionID,
                                    // PermissionTypeValue and PermissionTypeID fields.
                                    if (permVM.PermissionTypeValue2 != vm.PermissionTypeValue2)
                                    {
                                        action = (vm.PermissionID2 > 0 && vm.PermissionTypeValue2 == false ? "DELETE" : "INSERT");
                                        ret = _ILPMaintMGR.SaveFixedPagePermission(action, __UserId, livePageID, vm.PermissionID2, vm.PermissionGroupID, vm.PermissionTypeID2);

                                        if (!ret.Success)
                                            break;

                                        savedPerms++;
                                    }
                                    if (permVM.PermissionTypeValue3 != vm.PermissionTypeValue3)
                                    {
                                        action = (vm.PermissionID3 > 0 && vm.PermissionTypeValue3 == false ? "DELETE" : "INSERT");
                                        ret = _ILPMaintMGR.SaveFixedPagePermission(action, __UserId, livePageID, vm.PermissionID3, vm.PermissionGroupID, vm.PermissionTypeID3);

                                        if (!ret.Success)
                                            break;

                                        savedPerms++;
                                    }
                                    if (permVM.PermissionTypeValue4 != vm.PermissionTypeValue4)
                                    {
                                        action = (vm.PermissionID4 > 0 && vm.PermissionTypeValue4 == false ? "DELETE" : "INSERT");
                                        ret = _ILPMaintMGR.SaveFixedPagePermission(action, __UserId, livePageID, vm.PermissionID4, vm.PermissionGroupID, vm.PermissionTypeID4);

                                        if (!ret.Success)
                                            break;

                                        savedPerms++;
                                    }
                                    if (permVM.PermissionTypeValue5 != vm.PermissionTypeValue5)
                                    {
                                        action = (vm.PermissionID5 > 0 && vm.PermissionTypeValue5 == false ? "DELETE" : "INSERT");
                                        ret = _ILPMaintMGR.SaveFixedPagePermission(action, __UserId, livePageID, vm.PermissionID5, vm.PermissionGroupID, vm.PermissionTypeID5);

                                        if (!ret.Success)
                                            break;

                                        savedPerms++;
                                    }
                                    if (permVM.PermissionTypeValue6 != vm.PermissionTypeValue6)
                                    {
                                        action = (vm.PermissionID6 > 0 && vm.PermissionTypeValue6 == false ? "DELETE" : "INSERT");
                                        ret = _ILPMaintMGR.SaveFixedPagePermission(action, __UserId, livePageID, vm.PermissionID6, vm.PermissionGroupID, vm.PermissionTypeID6);

                                        if (!ret.Success)
                                            break;

                                        savedPerms++;
                                    }
                                    if (permVM.PermissionTypeValue7 != vm.PermissionTypeValue7)
                                    {
                                        action = (vm.PermissionID7 > 0 && vm.PermissionTypeValue7 == false ? "DELETE" : "INSERT");
                                        ret = _ILPMaintMGR.SaveFixedPagePermission(action, __UserId, livePageID, vm.PermissionID7, vm.PermissionGroupID, vm.PermissionTypeID7);

                                        if (!ret.Success)
                                            break;

                                        savedPerms++;
                                    }
                                    if (permVM.PermissionTypeValue8 != vm.PermissionTypeValue8)
                                    {
                                        action = (vm.PermissionID8 > 0 && vm.PermissionTypeValue8 == false ? "DELETE" : "INSERT");
                                        ret = _ILPMaintMGR.SaveFixedPagePermission(action, __UserId, livePageID, vm.PermissionID8, vm.PermissionGroupID, vm.PermissionTypeID8);

                                        if (!ret.Success)
                                            break;

                                        savedPerms++;
                                    }
                                    if (permVM.PermissionTypeValue9 != vm.PermissionTypeValue9)
                                    {
                                        action = (vm.PermissionID9 > 0 && vm.PermissionTypeValue9 == false ? "DELETE" : "INSERT");
                                        ret = _ILPMaintMGR.SaveFixedPagePermission(action, __UserId, livePageID, vm.PermissionID9, vm.PermissionGroupID, vm.PermissionTypeID9);

                                        if (!ret.Success)
                                            break;

                                        savedPerms++;
                                    }
                                    if (permVM.PermissionTypeValue10 != vm.PermissionTypeValue10)
                                    {
                                        action = (vm.PermissionID10 > 0 && vm.PermissionTypeValue10 == false ? "DELETE" : "INSERT");
                                        ret = _ILPMaintMGR.SaveFixedPagePermission(action, __UserId, livePageID, vm.PermissionID10, vm.PermissionGroupID, vm.PermissionTypeID10);

                                        if (!ret.Success)
                                            break;

                                        savedPerms++;
                                    }
                                    // Each group is expected to appear once in the current list,
                                    // so the search stops at the first match once all ten slots
                                    // have been handled.
                                    break;
                                }
                            }

                            // ret can be left over from an earlier row, but a failed ret always
                            // ends the loop at once, so a false value here can only come from the
                            // row just processed.
                            if (ret != null && !ret.Success)
                                break;
                        }
                        // No saves and no failure, which includes an empty vmList where ret is
                        // still null, gives a success that reports nothing to save.
                        if (savedPerms <= 0 && (ret == null || ret.Success))
                        {
                            model.IsSuccess = true;
                            model.SuccessMsg = NO_CHANGES_TO_SAVE;
                        }
                        else if (ret.Success)
                        {
                            // Reaching this branch means savedPerms is above zero, because the
                            // first branch took every case with no saves and a successful or null
                            // ret; ret is therefore not null here.
                            model.IsSuccess = true;

                            // Picks singular or plural wording from the count, e.g. 1 save gives
                            // the singular message and 3 saves give the plural one.
                            if (savedPerms == 1)
                                model.SuccessMsg = ONE_RECORD_SAVED;
                            else if (savedPerms > 1)
                                model.SuccessMsg = MANY_RECORDS_SAVED;
                        }
                        else
                        {
                            // A failed save ends here even when earlier slots or rows were saved
                            // before it; those earlier writes are not reversed by this method, and
                            // the message carries only the failing call's text.
                            model.IsSuccess = false;
                            model.FriendlyMsg = ret.FriendlyMsg;
                            model.ErrorMsg = ret.ErrMsg;
                        }
                    }                    
                    catch (SqlException ex)
                    {
                        // The fixed friendly text is shown to the user, and the database's own
                        // message goes only to ErrorMsg for the trace and the ERRORMSG entry.
                        model.IsSuccess = false;
                        model.FriendlyMsg = @String.Format("A SQL error occured Updating the ILP Page Permission");
                        model.ErrorMsg = ex.Message;
                    }
                }
            }
            else
            {
                // Each binding error is appended after a space, e.g. errors "A" and "B" give
                // "Invalid Data: A B", and the same text is used as both friendly and technical
                // message.
                model.IsSuccess = false;
                model.ErrorMsg = "Invalid Data:";
                foreach (ModelError ms in ModelState.Values.SelectMany(v => v.Errors))
                {
                    model.ErrorMsg += " ";
                    model.ErrorMsg += ms.ErrorMessage;
                }
                model.FriendlyMsg = model.ErrorMsg;
            }
            // Both outcomes are traced, so the log records successful saves as well as failed
            // ones.
            if (model.IsSuccess)
            {
                TraceHelper.TraceNonError(httpContext, callerPath, "Success: " + model.SuccessMsg);
                // On success the client receives only the message string as JSON, not the saved
                // rows.
                return Json(model.SuccessMsg);
            }
            else
            {
                // The combined text is written through both the non-error and the error trace, so
                // a failure appears in both logs.
                string errMess = model.FriendlyMsg + " Error=" + model.ErrorMsg;
                TraceHelper.TraceNonError(httpContext, callerPath, errMess);
                TraceHelper.TraceError(httpContext, callerPath, errMess);

                // The Errors list holds four KEY=value strings in a fixed order: type, procedure,
                // friendly message and technical message.
                var errors = new List<string>();
                errors.Add("ERRORTYPE=UPDATE");
                errors.Add("PROCNAME=" + callerPath);
                errors.Add("FRIENDLYMSG=" + model.FriendlyMsg);
                errors.Add("ERRORMSG=" + model.ErrorMsg);
                var result = new DataSourceResult()
                {
                    Errors = errors
                };
                // Returned as a DataSourceResult so the Kendo grid treats the reply as a failed
                // request and exposes the Errors list to its error handler.
                return Json(result);
            }
        }

        #endregion ILP Maint Fixed Page Permissions

        #region ILP Maint Control Permissions

        //
        // POST: /AdminILP/ILPMaint_ControlPermissions_AjaxUpdate
        //
        [HttpPost]
        [ValidateAntiForgeryToken]
        public ActionResult ILPMaint_ControlPermissions_AjaxUpdate([DataSourceRequest] DataSourceRequest request, [Bind(Prefix = "models")] IEnumerable<ILPControlPermissionViewModel> vmList, int draftControlID, string editStatusValue)
        {
            //Local Constants
            const string NO_CHANGES_TO_SAVE                    = "There are No changes to Save";
            const string ONE_RECORD_SAVED                      = "Grid Permission Updated";
            // {0} is filled with the number of saved slots, e.g. 4 saves give "4 Grid Permissions
            // Updated".
            const string MANY_RECORDS_SAVED                    = "{0} Grid Permissions Updated";


            // The gate and login steps below match the fixed page action above; only the target
            // id, the loader and the save call differ.
            string callerPath = this.PathPost(_ClassName);
            var httpContext = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, callerPath, ajaxCall: true, extraInfo1: "", extraInfo2: "");
            CallType viewNew = CallType.AddNew;

            if (!SecurityHelper.CheckUserAndPermission(httpContext, this, callerPath, _StaffPermission))
                return JavaScript(SecurityHelper.PermissionRedirectURL(this, _StaffPermission, viewNew));
            //LOGIN - REPORT WRITER Permission check
            if (!SecurityHelper.CheckUserAndPermission(httpContext, this, callerPath, _AdminPermission))
                return JavaScript(SecurityHelper.PermissionRedirectURL(this, _AdminPermission, viewNew));

            if (!SecurityHelper.CheckLicenceProductOk(httpContext, this, callerPath, Products.OneGradeWeb))
                return JavaScript(SecurityHelper.LicenceRedirectURL(this, Products.OneGradeWeb, viewNew));


            BaseViewModel model = new BaseViewModel();
            model.IsSuccess = true;

            if (ModelState.IsValid)
            {
                // The update timeout applies here as well, since this action also writes
                // permission records.
                var sessPars = SessionHelper.GetSessionParams(httpContext, TimeoutTypes.UpdateTimeout);
                UserDetsDTO usrDTO = SecurityHelper.GetUserLoginDetails(httpContext);
                var _ILPMaintMGR = new ILPMaintMGR(sessPars);

                String __staffId;
                int __UserId = -1;

                #region LOGIN - Check User Login Details are OK
                if (model.IsSuccess)
                {
                    __staffId = usrDTO.StaffID;
                    if (String.IsNullOrEmpty(__staffId))
                    {
                        model.IsSuccess = false;
                        model.FriendlyMsg = model.ErrorMsg = _MissingStaffIdMsg;
                    }
                    else
                    {
                        __UserId = usrDTO.UserId;
                        Int32 __staffIdInt = Convert.ToInt32(__staffId);
                        string __username = usrDTO.UserName;
                    }
                }
                #endregion LOGIN - Check User Login Details are OK


                if (model.IsSuccess)
                {
                    try
                    {
                        // Loaded once before any save, by draftControlID, so each comparison is
                        // against the control's permissions as they were when the request arrived.
                        List<ILPControlPermissionViewModel> currentPermList = this.LoadControlPermissionsAsColumns(_ILPMaintMGR, draftControlID);

                        int savedPerms = 0;
                        BaseDTO ret = null;

                        // Rows whose PermissionGroupID has no match in the loaded list are skipped
                        // without any message, the same as in the fixed page action.
                        foreach (ILPControlPermissionViewModel vm in vmList)
                        {
                            string action = "";

                            foreach (ILPControlPermissionViewModel permVM in currentPermList)
                            {
                                if (permVM.PermissionGroupID == vm.PermissionGroupID)
                                {
                                    if (permVM.PermissionTypeValue1 != vm.PermissionTypeValue1)
                                    {
                                        // Same rule as for pages: an existing record that is now
                                        // unchecked is deleted, and any other change is inserted,
                                        // here against draftControlID through
                                        // SaveControlPermission.
                                        action = (vm.PermissionID1 > 0 && vm.PermissionTypeValue1 == false ? "DELETE" : "INSERT");
                                        ret = _ILPMaintMGR.SaveControlPermission(action, __UserId, draftControlID, vm.PermissionID1, vm.PermissionGroupID, vm.PermissionTypeID1);

                                        if (!ret.Success)
                                            break;

                                        savedPerms++;
                                    }
                                    if (permVM.PermissionTypeValue2 != vm.PermissionTypeValue2)
                                    {
                                        action = (vm.PermissionID2 > 0 && vm.PermissionTypeValue2 == false ? "DELETE" : "INSERT");
                                        ret = _ILPMaintMGR.SaveControlPermission(action, __UserId, draftControlID, vm.PermissionID2, vm.PermissionGroupID, vm.PermissionTypeID2);

                                        if (!ret.Success)
                                            break;

                                        savedPerms++;
                                    }
                                    if (permVM.PermissionTypeValue3 != vm.PermissionTypeValue3)
                                    {
                                        action = (vm.PermissionID3 > 0 && vm.PermissionTypeValue3 == false ? "DELETE" : "INSERT");
                                        ret = _ILPMaintMGR.SaveControlPermission(action, __UserId, draftControlID, vm.PermissionID3, vm.PermissionGroupID, vm.PermissionTypeID3);

                                        if (!ret.Success)
                                            break;

                                        savedPerms++;
                                    }
                                    if (permVM.PermissionTypeValue4 != vm.PermissionTypeValue4)
                                    {
                                        action = (vm.PermissionID4 > 0 && vm.PermissionTypeValue4 == false ? "DELETE" : "INSERT");
                                        ret = _ILPMaintMGR.SaveControlPermission(action, __UserId, draftControlID, vm.PermissionID4, vm.PermissionGroupID, vm.PermissionTypeID4);

                                        if (!ret.Success)
                                            break;

                                        savedPerms++;
                                    }
                                    if (permVM.PermissionTypeValue5 != vm.PermissionTypeValue5)
                                    {
                                        action = (vm.PermissionID5 > 0 && vm.PermissionTypeValue5 == false ? "DELETE" : "INSERT");
                                        ret = _ILPMaintMGR.SaveControlPermission(action, __UserId, draftControlID, vm.PermissionID5, vm.PermissionGroupID, vm.PermissionTypeID5);

                                        if (!ret.Success)
                                            break;

                                        savedPerms++;
                                    }
                                    if (permVM.PermissionTypeValue6 != vm.PermissionTypeValue6)
                                    {
                                        action = (vm.PermissionID6 > 0 && vm.PermissionTypeValue6 == false ? "DELETE" : "INSERT");
                                        ret = _ILPMaintMGR.SaveControlPermission(action, __UserId, draftControlID, vm.PermissionID6, vm.PermissionGroupID, vm.PermissionTypeID6);

                                        if (!ret.Success)
                                            break;

                                        savedPerms++;
                                    }
                                    if (permVM.PermissionTypeValue7 != vm.PermissionTypeValue7)
                                    {
                                        action = (vm.PermissionID7 > 0 && vm.PermissionTypeValue7 == false ? "DELETE" : "INSERT");
                                        ret = _ILPMaintMGR.SaveControlPermission(action, __UserId, draftControlID, vm.PermissionID7, vm.PermissionGroupID, vm.PermissionTypeID7);

                                        if (!ret.Success)
                                            break;

                                        savedPerms++;
                                    }
                                    if (permVM.PermissionTypeValue8 != vm.PermissionTypeValue8)
                                    {
                                        action = (vm.PermissionID8 > 0 && vm.PermissionTypeValue8 == false ? "DELETE" : "INSERT");
                                        ret = _ILPMaintMGR.SaveControlPermission(action, __UserId, draftControlID, vm.PermissionID8, vm.PermissionGroupID, vm.PermissionTypeID8);

                                        if (!ret.Success)
                                            break;

                                        savedPerms++;
                                    }
                                    if (permVM.PermissionTypeValue9 != vm.PermissionTypeValue9)
                                    {
                                        action = (vm.PermissionID9 > 0 && vm.PermissionTypeValue9 == false ? "DELETE" : "INSERT");
                                        ret = _ILPMaintMGR.SaveControlPermission(action, __UserId, draftControlID, vm.PermissionID9, vm.PermissionGroupID, vm.PermissionTypeID9);

                                        if (!ret.Success)
                                            break;

                                        savedPerms++;
                                    }
                                    if (permVM.PermissionTypeValue10 != vm.PermissionTypeValue10)
                                    {
                                        action = (vm.PermissionID10 > 0 && vm.PermissionTypeValue10 == false ? "DELETE" : "INSERT");
                                        ret = _ILPMaintMGR.SaveControlPermission(action, __UserId, draftControlID, vm.PermissionID10, vm.PermissionGroupID, vm.PermissionTypeID10);

                                        if (!ret.Success)
                                            break;

                                        savedPerms++;
                                    }
                                    // Stops the search at the first matching group once its ten
                                    // slots have been processed.
                                    break;
                                }
                            }

                            // A failed save ends the whole update, so rows after the failing one
                            // are never compared or saved.
                            if (ret != null && !ret.Success)
                                break;
                        }
                        // An empty submission or a submission with no changed slots lands here and
                        // counts as success.
                        if (savedPerms <= 0 && (ret == null || ret.Success))
                        {
                            model.IsSuccess = true;
                            model.SuccessMsg = NO_CHANGES_TO_SAVE;
                        }
                        else if (ret.Success)
                        {
                            model.IsSuccess = true;

                            // One save uses the fixed wording; two or more put the count into the
                            // message.
                            if (savedPerms == 1)
                                model.SuccessMsg = ONE_RECORD_SAVED;
                            else if (savedPerms > 1)
                                model.SuccessMsg = String.Format(MANY_RECORDS_SAVED, savedPerms);
                        }
                        else
                        {
                            // Earlier successful saves in this request are left in place; only the
                            // failing call's messages are returned.
                            model.IsSuccess = false;
                            model.FriendlyMsg = ret.FriendlyMsg;
                            model.ErrorMsg = ret.ErrMsg;
                        }
                    }
                    catch (SqlException ex)
                    {
                        // The SQL text stays in ErrorMsg while the user sees the fixed friendly
                        // message.
                        model.IsSuccess = false;
                        model.FriendlyMsg = @String.Format("A SQL error occured Updating the ILP Control Permission");
                        model.ErrorMsg = ex.Message;
                    }
                }
            }
            else
            {
                // Binding errors are joined with spaces after "Invalid Data:" and reported as both
                // friendly and technical text.
                model.IsSuccess = false;
                model.ErrorMsg = "Invalid Data:";
                foreach (ModelError ms in ModelState.Values.SelectMany(v => v.Errors))
                {
                    model.ErrorMsg += " ";
                    model.ErrorMsg += ms.ErrorMessage;
                }
                model.FriendlyMsg = model.ErrorMsg;
            }
            if (model.IsSuccess)
            {
                TraceHelper.TraceNonError(httpContext, callerPath, "Success: " + model.SuccessMsg);
                // The client receives only the success message string.
                return Json(model.SuccessMsg);
            }
            else
            {
                string errMess = model.FriendlyMsg + " Error=" + model.ErrorMsg;
                TraceHelper.TraceNonError(httpContext, callerPath, errMess);
                TraceHelper.TraceError(httpContext, callerPath, errMess);

                // Same four KEY=value error entries as the page permission action, with
                // ERRORTYPE=UPDATE.
                var errors = new List<string>();
                errors.Add("ERRORTYPE=UPDATE");
                errors.Add("PROCNAME=" + callerPath);
                errors.Add("FRIENDLYMSG=" + model.FriendlyMsg);
                errors.Add("ERRORMSG=" + model.ErrorMsg);
                var result = new DataSourceResult()
                {
                    Errors = errors
                };
                return Json(result);
            }
        }
        #endregion ILP Maint Control Permissions

        #region ILP Maint Page Controls GRID

        //
        // POST: /AdminILP/ILPMaint_LoadFixedPageControls_AjaxRead
        //
        [HttpPost]
        [ValidateAntiForgeryToken]
        public ActionResult ILPMaint_LoadFixedPageControls_AjaxRead([DataSourceRequest] DataSourceRequest request, int pageID)
        {
            // PathGet builds the trace path here, while the two update actions use PathPost.
            string callerPath = this.PathGet(_ClassName);
            var httpContext = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, callerPath, ajaxCall: true, extraInfo1: "", extraInfo2: "");
            CallType viewAll = CallType.AddNew;

            if (!SecurityHelper.CheckUserAndPermission(httpContext, this, callerPath, _StaffPermission))
                return JavaScript(SecurityHelper.PermissionRedirectURL(this, _StaffPermission, viewAll));
            //LOGIN - REPORT WRITER Permission check
            if (!SecurityHelper.CheckUserAndPermission(httpContext, this, callerPath, _AdminPermission))
                return JavaScript(SecurityHelper.PermissionRedirectURL(this, _AdminPermission, viewAll));

            if (!SecurityHelper.CheckLicenceProductOk(httpContext, this, callerPath, Products.OneGradeWeb))
                return JavaScript(SecurityHelper.LicenceRedirectURL(this, Products.OneGradeWeb, viewAll));


            // Starts as success; the year check and the manager call below can turn it to failure.
            BaseViewModel model = new BaseViewModel();
            model.IsSuccess = true;

            // Stays empty unless the load succeeds, so the early return below and any failure path
            // never include rows.
            List<ILPMaintPageControlViewModel> vmList = new List<ILPMaintPageControlViewModel>();

            //Get the connection from the list loaded with the page (this wll get the picklist data)
            string connStr = this.GetConnectionString();

            // A page id of zero or less returns an empty grid result at once, before the academic
            // year check and before any database call.
            if (pageID <= 0)
            {
                JsonResult jsonResult1 = Json(vmList.ToDataSourceResult(request));
                // Raised to the largest value so a big control list is not cut off by the JSON
                // serializer's length limit.
                jsonResult1.MaxJsonLength = int.MaxValue;    //Override the setting in the web.config
                return jsonResult1;
            }

            #region LOGIN - Check User Login Details are OK
            if (model.IsSuccess)
            {
                // An unset selected year stops the load with the missing academic year message.
                if (String.IsNullOrEmpty(SystemCache.GetSelectedYear()))   //If the Selected Year is not set it must be OK to make external calls later
                {
                    model.IsSuccess = false;
                    model.ErrorMsg = model.FriendlyMsg = _MissingAcademicYearMsg;
                }
            }
            if (model.IsSuccess)
            {
                // Runs only when the year check passed.
                UserDetsDTO usrDTO = SecurityHelper.GetUserLoginDetails(httpContext);

                String __staffId;
                int __UserId = -1;
                __staffId = usrDTO.StaffID;
                __UserId = usrDTO.UserId;
            }
            #endregion LOGIN - Check User Login Details are OK



            // A read uses the read-only timeout, unlike the two update actions.
            var sessionParams = SessionHelper.GetSessionParams(httpContext, TimeoutTypes.ReadOnlyTimeout);
            ILPMaintMGR _ILPMaintMGR = new ILPMaintMGR(sessionParams);


            if (model.IsSuccess)
            {
                // The controls of the fixed page for this grid (the DAL ignores the isLive flag).
                var ret = _ILPMaintMGR.LoadFixedPageControls(true, pageID);

                if (ret.Success)
                {
                    // The row count goes into the success trace, e.g. 12 DTOs give "Page Controls
                    // Loaded (12 rows)".
                    model.SuccessMsg = String.Format("Page Controls Loaded ({0} rows)", ret.DTOlist.Count);

                    // Each DTO becomes one grid row; the DTO's PageControlId becomes the grid's ID
                    // field.
                    foreach (ILPMaintPageControlDTO nv in ret.DTOlist)
                    {
                        ILPMaintPageControlViewModel vm = new ILPMaintPageControlViewModel();
                        vm.ID = nv.PageControlId;
                        // PageId is taken from the request rather than from the DTO, so every row
                        // carries the page id the grid asked for.
                        vm.PageId = pageID;
                        vm.ControlKindId = nv.ControlKindId;
                        vm.ControlKindName = nv.ControlKindName;
                        vm.Label = nv.Label;
                        vm.SystemName = nv.SystemName;
                        vm.IsRequired = nv.IsRequired;
                        vm.IsVisible = nv.IsVisible;
                        vm.IsSystemVisibleLock = nv.IsSystemVisibleLock;

                        vmList.Add(vm);
                    }
                }
                else
                {
                    //Failed
                    model.IsSuccess = false;
                    model.ErrorMsg = ret.ErrMsg;
                    model.FriendlyMsg = ret.FriendlyMsg;
                }
            }
            // Reached on a missing academic year or on a failed load; either way the client gets
            // only the error result and no rows.
            if (!model.IsSuccess)
            {
                //Failed - Just return an error message
                string errMess = model.FriendlyMsg + " Error=" + model.ErrorMsg;
                TraceHelper.TraceNonError(httpContext, callerPath, errMess);
                TraceHelper.TraceError(httpContext, callerPath, errMess);

                var errors = new List<string>();
                // ERRORTYPE=AJAX marks a read failure, where the update actions send
                // ERRORTYPE=UPDATE.
                errors.Add("ERRORTYPE=AJAX");
                errors.Add("PROCNAME=" + callerPath);
                errors.Add("FriendlyMsg=" + model.FriendlyMsg);
                errors.Add("ERRORMSG=" + model.ErrorMsg);
                var result = new DataSourceResult()
                {
                    Errors = errors
                };
                return Json(result);
            }
            else
            {
                TraceHelper.TraceNonError(httpContext, callerPath, "Success: " + model.SuccessMsg);
                // ToDataSourceResult applies the grid's paging, sorting and filtering from request
                // to the full list before it is serialized.
                JsonResult jsonResult = Json(vmList.ToDataSourceResult(request));
                jsonResult.MaxJsonLength = int.MaxValue;    //Override the setting in the web.config
                return jsonResult;
            }
        }

        #endregion
    }
}
