/*
 * Serves the AJAX calls behind an admin screen for fixed ILP pages: saving a fixed page control,
 * reading, saving and deleting a control's lookup items, and loading a page's controls while it
 * handles drafts. Each action begins with the same steps: it sets up the request context, runs
 * permission and licence checks that return a JavaScript redirect when they fail, and creates a
 * BaseViewModel whose IsSuccess flag decides whether each later step runs. Data access goes
 * through an ILPMaintMGR built from session parameters, using the DATA_UPDATE timeout type for
 * writes and DATA_LOOKUP for reads. Failures are traced twice. They go back to the client either
 * as KEY=value strings in a Kendo DataSourceResult's Errors list or as a JSON object carrying the
 * messages. The page-control loader can discard a draft and copy a live page into a new draft
 * before it reads controls, using the class's draft helpers.
 */
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Linq;
using System.Web.Mvc;
using BrileDor.BL.Extensions;
using BrileDor.Cache;
using BrileDor.Helpers;
using BrileDor.Models;
using Kendo.Mvc.UI;
using Kendo.Mvc.Extensions;
using static TC.DAL.Utils.OGWPermission;
using TC.DAL.DataMGT.DTO;
using TC.DAL.DataMGT;
using static TC.DALHelpers.MGRHelper;
using Newtonsoft.Json;
using System.Web;
using System.Data;
 
namespace BrileDor.Controllers
{
    public partial class AdminILPController : Controller
    {

        #region Maintain FIXED ILP Page functions

        // =============================================================
        //                 ILPMaint_FixedPageControls_AjaxUpdate
        // =============================================================

        /// ---------------------------------------------------------------------------------------
		/// <summary>
		///  This function Updates a Fixed Control in the database
		/// </summary> 
		/// <param name="request"></param>
		/// <param name="vm"></param>
		/// <param name="pageID"></param>
		/// <returns>A JSON string indielating the outcome </returns>
    	/// ---------------------------------------------------------------------------------------
		[ValidateAntiForgeryToken]
		[HttpPost]

		public ActionResult ILPMaint_FixedPageControls_AjaxUpdate(
                [DataSourceRequest] DataSourceRequest request, ILPMaintPageControlViewModel vm, int pageID)
        {
            // Builds the function name that is passed to every SessionHelper, SecurityHelper and
            // TraceHelper call below and that appears as PROCNAME in the error result, so all
            // entries for this request carry the same key.
            string theFuncName = this.PathPost(_ClassName);
            // Request setup must come before the security checks, because each check takes the
            // context returned here.
            var theHttpContext = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, theFuncName, true, "", "");

			// Security checks
			CallType theCallType = CallType.POST;
			// The checks run in a fixed order: staff permission, then admin permission, then the
			// ILP licence. The first failure returns a JavaScript redirect, so a user without
			// staff permission gets the staff redirect and never reaches the admin check.
			if (!SecurityHelper.CheckUserAndPermission(theHttpContext, this, theFuncName, _StaffPermission))
				return JavaScript(SecurityHelper.PermissionRedirectURL(this, _StaffPermission, theCallType));
			if (!SecurityHelper.CheckUserAndPermission(theHttpContext, this, theFuncName, _AdminPermission))
				return JavaScript(SecurityHelper.PermissionRedirectURL(this, _AdminPermission, theCallType));
			if (!SecurityHelper.CheckLicenceProductOk(theHttpContext, this, theFuncName, Products.ILP))
				return JavaScript(SecurityHelper.LicenceRedirectURL(this, Products.ILP, theCallType));


			// IsSuccess starts true and is cleared by the first failure. Most later steps test it
			// before running, so a failed step stops the data work that follows it.
			BaseViewModel baseVM = new BaseViewModel
            {
                IsSuccess = true
            };

			// --------------------------------------------------------------
			if (ModelState.IsValid)
			// --------------------------------------------------------------
			{
                // The manager and user details are only fetched inside the valid-model branch, so
                // an invalid model never reaches the data layer.
                SessionParams theSessionParams = SessionHelper.GetSessionParams(theHttpContext, TimeoutTypes.DATA_UPDATE);
    			UserDetsDTO theUserDetails = SecurityHelper.GetUserLoginDetails(theHttpContext);
                ILPMaintMGR myILPMaintMGR = new ILPMaintMGR(theSessionParams);
                // Get Updater information
                var updaterStaffID = "";
                // The value -1 survives only when StaffID is missing, and in that case IsSuccess
                // is already false, so the save below never runs with it.
                int updaterUserID = -1;
                if (baseVM.IsSuccess)
                {
                    updaterStaffID = theUserDetails.StaffID;
                    // A null or empty StaffID fails the request and puts _MissingStaffIdMsg in
                    // both the error and friendly fields. The user ID is then not read.
                    if (string.IsNullOrEmpty(updaterStaffID))
                    {
                        baseVM.IsSuccess = false;
                        baseVM.ErrorMsg = _MissingStaffIdMsg;
                        baseVM.FriendlyMsg = _MissingStaffIdMsg;
                    }
                    else
                    {
                        updaterUserID = theUserDetails.UserId;
                        // Convert.ToInt32 throws FormatException when StaffID is not numeric text,
                        // and only SqlException is caught further down.
                        var updaterStaffCode = Convert.ToInt32(updaterStaffID);
                        var updaterName = theUserDetails.UserName;
                    }
                }

				// TEST 
                if (vm.Label == "TEST_ERROR")
                {
                    // A Label of exactly "TEST_ERROR" forces the failure path with a fixed message
                    // and no save. This check does not look at IsSuccess, so it replaces any
                    // missing-staff messages set above.
                    baseVM.IsSuccess = false;
                    baseVM.FriendlyMsg = baseVM.ErrorMsg =  "Test Error from ILPMaint_FixedPageControls_AjaxUpdate";
                }


                if (baseVM.IsSuccess)
                {
                    // Only SqlException is caught here. Any other exception from the manager
                    // leaves this action unhandled.
                    try
                    {
                        var updatedCount = 0;
						// Save Page Control details

						#region       Save Page Control details
						BaseDTO myResDTO = null;
                        // This action always passes "UPDATE". Unlike the lookup save further down,
                        // it has no insert path for controls.
                        string strUpdateType = "UPDATE";
                        // pageID comes in as a separate action parameter, next to the control's
                        // ID, label, visibility and required flag. updaterUserID records who made
                        // the change.
                        myResDTO = myILPMaintMGR.SaveFixedPageControlData(strUpdateType, updaterUserID, pageID, vm.ID, vm.Label, vm.IsVisible,
                                                                          vm.IsRequired);
                        // The manager reports failure through Success and its message fields
                        // instead of throwing, so a rejected save still ends in the normal error
                        // response below.
                        if (myResDTO.Success)
                            updatedCount++;
                        else
                        {
                            baseVM.IsSuccess = false;
                            baseVM.FriendlyMsg = myResDTO.FriendlyMsg;
                            baseVM.ErrorMsg = myResDTO.ErrMsg;
                        }
						#endregion
                        
                        // Sets IsSuccess from the save result once more. After the branch above,
                        // this gives the same value that branch already left.
                        baseVM.IsSuccess = myResDTO.Success;
                        // One save happens per call, so updatedCount is 1 on success and 0 on
                        // failure. The success message is therefore the singular form. The plural
                        // format would only produce text such as "0 Fixed Page Controls updated",
                        // and SuccessMsg is not sent when IsSuccess is false.
                        if (updatedCount == 1)
                        {
                            baseVM.SuccessMsg = "Fixed Page Control updated";
                        }
                        else
                        {
                            baseVM.SuccessMsg = string.Format("{0} Fixed Page Control{1} updated", updatedCount,
                                                    (updatedCount == 1 ? "" : "s"));
                        }
                    }
                    catch (SqlException sqlex)
                    {
                        // The fixed friendly text goes in FriendlyMsg and the raw SQL Server
                        // message goes in ErrorMsg.
                        baseVM.IsSuccess = false;
                        baseVM.FriendlyMsg = "A SQL error occured Updating the ILP Fixed Page Control";
                        baseVM.ErrorMsg = sqlex.Message;
                    }
                }
            }
            else
            {
                // Joins every model-binding error after "Invalid Data:", each preceded by a space.
                // For example, errors "Label required" and "Bad ID" give "Invalid Data: Label
                // required Bad ID". That same text is then used as the friendly message.
                baseVM.IsSuccess = false;
                baseVM.ErrorMsg = "Invalid Data:";
                foreach (ModelError myError in ModelState.Values.SelectMany(v => v.Errors))
                {
                    baseVM.ErrorMsg += " ";
                    baseVM.ErrorMsg += myError.ErrorMessage;
                }
                baseVM.FriendlyMsg = baseVM.ErrorMsg;
            }
            // On success the JSON body is only the success message string, not a DataSourceResult.
            if (baseVM.IsSuccess)
            {
                TraceHelper.TraceNonError(theHttpContext, theFuncName, "Success: " + baseVM.SuccessMsg);
                return Json(baseVM.SuccessMsg);
            }
            else
            {
                // The combined "friendly Error=raw" text is written both as a non-error trace and
                // as an error trace.
                var combErrMsg = baseVM.FriendlyMsg + " Error=" + baseVM.ErrorMsg;
                TraceHelper.TraceNonError(theHttpContext, theFuncName, combErrMsg);
                TraceHelper.TraceError(theHttpContext, theFuncName, combErrMsg);
                // Errors are returned as KEY=value strings in the Errors field of a Kendo
                // DataSourceResult, which the client data source treats as a failed request.
                // ERRORTYPE=UPDATE marks this as a save failure.
                var myResultArray = new List<string> { "ERRORTYPE=UPDATE", "PROCNAME=" + theFuncName, "FRIENDLYMSG=" + baseVM.FriendlyMsg, "ERRORMSG=" + baseVM.ErrorMsg };
                var ex = new DataSourceResult { Errors = myResultArray };
                return Json(ex);
            }
        }

        // =============================================================
        //                 ILPMaint_LoadFixedPageControlLookups_AjaxRead
        // =============================================================

        ///----------------------------------------------------------------------------
        /// <summary>
        ///  Loads a the lookup data for a Fixed Page
        /// </summary> 
        /// <param name="request"></param>
        /// <param name="controlID"></param>
        /// <returns>A JSON result holding required fields</returns>
        ///----------------------------------------------------------------------------
        [ValidateAntiForgeryToken]
        [HttpPost]

        public ActionResult ILPMaint_LoadFixedPageControlLookups_AjaxRead([DataSourceRequest] DataSourceRequest request, int controlID)
        {

            // The trace name comes from PathGet here. The security checks that follow are the same
            // ordered staff, admin and licence sequence used by the save actions.
            string theFuncName = this.PathGet(_ClassName);
            var theHttpContext = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, theFuncName, true, "", "");

				// Security checks
				CallType theCallType = CallType.POST;
				if (!SecurityHelper.CheckUserAndPermission(theHttpContext, this, theFuncName, _StaffPermission))
					return JavaScript(SecurityHelper.PermissionRedirectURL(this, _StaffPermission, theCallType));
				if (!SecurityHelper.CheckUserAndPermission(theHttpContext, this, theFuncName, _AdminPermission))
					return JavaScript(SecurityHelper.PermissionRedirectURL(this, _AdminPermission, theCallType));
				if (!SecurityHelper.CheckLicenceProductOk(theHttpContext, this, theFuncName, Products.ILP))
					return JavaScript(SecurityHelper.LicenceRedirectURL(this, Products.ILP, theCallType));


			BaseViewModel baseVM = new BaseViewModel
            {
                IsSuccess = true
            };
            // The list stays empty unless the lookup load succeeds. The grid receives this list,
            // paged and sorted by the request.
            var modelList = new List<ILPMaintPageControlLookupViewModel>();

            string connStr = this.GetConnectionString();

            // A controlID of 0 or less returns an empty grid result at once, before the
            // academic-year check and before any data access. For example, controlID 0 gives a
            // result with no data rows and a total of 0, not an error.
            if (controlID <= 0)
            {
                JsonResult jsonRes1 = Json(modelList.ToDataSourceResult(request));
                // The length limit is raised to int.MaxValue so that a large result is not
                // rejected by the serializer's default maximum JSON length.
                jsonRes1.MaxJsonLength = int.MaxValue;
                return jsonRes1;
            }


            // A missing selected academic year in SystemCache fails the read with
            // _MissingAcademicYearMsg, even though the lookup query below takes only controlID.
            if (baseVM.IsSuccess && (string.IsNullOrEmpty(SystemCache.GetSelectedYear()) == true))
            {
                baseVM.IsSuccess = false;
                baseVM.ErrorMsg = baseVM.FriendlyMsg = _MissingAcademicYearMsg;
            }

            if (baseVM.IsSuccess)
            {
                UserDetsDTO theUserDetails = SecurityHelper.GetUserLoginDetails(theHttpContext);
                var myStaffID = theUserDetails.StaffID;
                var myUserID = theUserDetails.UserId;
            }

            // Reads use the DATA_LOOKUP timeout type, unlike the DATA_UPDATE type used by the save
            // and delete actions. The manager is created even after a failure, but it is only
            // called inside the gated block.
            SessionParams theSessionParams = SessionHelper.GetSessionParams(theHttpContext, TimeoutTypes.DATA_LOOKUP);
            var myILPMaintMGR = new ILPMaintMGR(theSessionParams);


            // --------------------------------------------------------------
            if (baseVM.IsSuccess)
            // --------------------------------------------------------------
            {
                // Loads every lookup item for the control. The request's paging, sorting and
                // filtering are applied later by ToDataSourceResult, not by the manager.
                ILPMaintPageControlLookupListDTO myDTOs = myILPMaintMGR.LoadFixedPageControlLookupData(controlID);
                if (myDTOs.Success)
                {
                    // Load recs into model
                    baseVM.SuccessMsg = string.Format("Control Lookups Loaded ({0} rows)", myDTOs.DTOlist.Count);
                    // Each DTO is copied field by field into a grid view model, keeping the order
                    // the manager returned.
                    foreach (ILPMaintPageControlLookupDTO myDTO in myDTOs.DTOlist)
                    {
                        ILPMaintPageControlLookupViewModel vm = new ILPMaintPageControlLookupViewModel();
                        vm.ID = myDTO.Id;
                        vm.PageControlId = myDTO.PageControlId;
                        vm.Name = myDTO.Name;
                        vm.OrderBy = myDTO.OrderBy;
                        vm.IsVisible = myDTO.IsVisible;
                        modelList.Add(vm);
                    }
                }
                else
                {
                    baseVM.IsSuccess = false;
                    baseVM.ErrorMsg = myDTOs.ErrMsg;
                    baseVM.FriendlyMsg = myDTOs.FriendlyMsg;
                }
            }

            if (!baseVM.IsSuccess)
            {
                // Error
                var combErrMsg = baseVM.FriendlyMsg + " Error=" + baseVM.ErrorMsg;
                TraceHelper.TraceNonError(theHttpContext, theFuncName, combErrMsg);
                TraceHelper.TraceError(theHttpContext, theFuncName, combErrMsg);
                // ERRORTYPE=AJAX marks a read failure. The friendly key is written as
                // "FriendlyMsg=" here, while the save actions write "FRIENDLYMSG=", so client code
                // that matches keys sees both spellings.
                var myResultArray = new List<string> { "ERRORTYPE=AJAX", "PROCNAME=" + theFuncName, "FriendlyMsg=" + baseVM.FriendlyMsg, "ERRORMSG=" + baseVM.ErrorMsg };
                var ex = new DataSourceResult { Errors = myResultArray };
                return Json(ex);
            }
            else
            {
                // Success
                TraceHelper.TraceNonError(theHttpContext, theFuncName, "Success: " + baseVM.SuccessMsg);
                // On success the rows go through ToDataSourceResult(request), so the grid's own
                // paging and sorting are applied to the full loaded list.
                JsonResult jsonRes1 = Json(modelList.ToDataSourceResult(request));
                jsonRes1.MaxJsonLength = int.MaxValue;
                return jsonRes1;
            }
        }


        // =============================================================
        //                 ILPMaint_FixedPageControlLookups_AjaxUpdate
        // =============================================================

        ///----------------------------------------------------------------------------
        /// <summary>
        ///   This function Updates a Fixed Page Control Lookup Item in the database
        /// </summary> 
        /// <param name="request"></param>
        /// <param name="vm"></param>
        /// <param name="controlID"></param>
        /// <returns>A JSON string indielating the outcome</returns>
    	///----------------------------------------------------------------------------
        [ValidateAntiForgeryToken]
        [HttpPost]
        public ActionResult ILPMaint_FixedPageControlLookups_AjaxUpdate([DataSourceRequest] DataSourceRequest request,
                                        ILPMaintPageControlLookupViewModel vm, int controlID)
        {
            // Uses the same trace naming and the same ordered staff, admin and licence checks as
            // the fixed-control save above.
            string theFuncName = this.PathPost(_ClassName);
            var theHttpContext = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, theFuncName, true, "", "");

			// Security checks
			CallType theCallType = CallType.POST;
			if (!SecurityHelper.CheckUserAndPermission(theHttpContext, this, theFuncName, _StaffPermission))
				return JavaScript(SecurityHelper.PermissionRedirectURL(this, _StaffPermission, theCallType));
			if (!SecurityHelper.CheckUserAndPermission(theHttpContext, this, theFuncName, _AdminPermission))
				return JavaScript(SecurityHelper.PermissionRedirectURL(this, _AdminPermission, theCallType));
			if (!SecurityHelper.CheckLicenceProductOk(theHttpContext, this, theFuncName, Products.ILP))
				return JavaScript(SecurityHelper.LicenceRedirectURL(this, Products.ILP, theCallType));


			BaseViewModel baseVM = new BaseViewModel
            {
                IsSuccess = true
            };

			// --------------------------------------------------------------
			if (ModelState.IsValid)
			// --------------------------------------------------------------
			{
                // As in the control save, this work happens only for a valid model and uses the
                // DATA_UPDATE timeout type.
                SessionParams theSessionParams = SessionHelper.GetSessionParams(theHttpContext, TimeoutTypes.DATA_UPDATE);
    			UserDetsDTO theUserDetails = SecurityHelper.GetUserLoginDetails(theHttpContext);
                ILPMaintMGR myILPMaintMGR = new ILPMaintMGR(theSessionParams);
                // Get Updater information
                var updaterStaffID = "";
                int updaterUserID = -1;
                if (baseVM.IsSuccess)
                {
                    updaterStaffID = theUserDetails.StaffID;
                    // A missing StaffID fails the save with _MissingStaffIdMsg, and updaterUserID
                    // stays -1.
                    if (string.IsNullOrEmpty(updaterStaffID))
                    {
                        baseVM.IsSuccess = false;
                        baseVM.ErrorMsg = _MissingStaffIdMsg;
                        baseVM.FriendlyMsg = _MissingStaffIdMsg;
                    }
                    else
                    {
                        updaterUserID = theUserDetails.UserId;
                        // Convert.ToInt32 throws FormatException for non-numeric StaffID text, and
                        // that exception is not a SqlException.
                        var updaterStaffCode = Convert.ToInt32(updaterStaffID);
                        var updaterName = theUserDetails.UserName;
                    }
                }

				// TEST 
                if (vm.Name == "TEST_ERROR")
                {
                    // A Name of exactly "TEST_ERROR" forces a failure with a fixed message. It
                    // does not check IsSuccess first.
                    baseVM.IsSuccess = false;
                    baseVM.ErrorMsg = "Test Error from ILPMaint_FixedPageControlLookups_AjaxUpdate";
                    baseVM.FriendlyMsg = "Test Error from ILPMaint_FixedPageControlLookups_AjaxUpdate";
                }

                // The checks after this run in order, and each one overwrites earlier messages. A
                // controlID of 0 or less fails first, and Name is only checked when the ID is
                // positive. So a call with controlID 0 and an empty Name reports only "Fixed Page
                // Control Id is Missing".
                if (controlID <= 0)
                {
                    baseVM.IsSuccess = false;
                    baseVM.FriendlyMsg = baseVM.ErrorMsg = "Fixed Page Control Id is Missing";
                }
                else if (string.IsNullOrEmpty(vm.Name))
                {
                    baseVM.IsSuccess = false;
                    baseVM.FriendlyMsg = baseVM.ErrorMsg = "Lookup Name is Missing";
                }

                if (baseVM.IsSuccess)
                {
                    try
                    {
                        // Save Page Control details
						
						#region       Save Page Control details
						BaseDTO myResDTO = null;
                        // A lookup ID of 0 or less means a new row. For example, vm.ID 0 gives
                        // "INSERT" and the message "Fixed Page Control Lookup inserted", while
                        // vm.ID 12 gives "UPDATE" and "Fixed Page Control Lookup updated".
                        var strUpdateType = (vm.ID <= 0 ? "INSERT" : "UPDATE");
                        // The parent controlID comes from the action parameter, not from the view
                        // model, so every saved item is attached to the control the grid was
                        // opened for.
                        myResDTO = myILPMaintMGR.SaveFixedPageControlLookupData(strUpdateType, updaterUserID,
                                                controlID, vm.ID, vm.Name, vm.IsVisible, vm.OrderBy);
                        // The success message is built from strUpdateType, so it matches whichever
                        // operation was sent to the manager.
                        if (myResDTO.Success)
                        {
                            baseVM.IsSuccess = true;
                            baseVM.SuccessMsg = "Fixed Page Control Lookup " + (strUpdateType =="INSERT" ? "inserted" : "updated");
                        }
                        else
                        {
                            baseVM.IsSuccess = false;
                            baseVM.FriendlyMsg = myResDTO.FriendlyMsg;
                            baseVM.ErrorMsg = myResDTO.ErrMsg;
                        }
						#endregion

                    }
                    catch (SqlException sqlex)
                    {
                        // Only SqlException is turned into an error response here. The friendly
                        // text is fixed and the raw SQL message goes in ErrorMsg.
                        baseVM.IsSuccess = false;
                        baseVM.FriendlyMsg = "A SQL error occured Updating the ILP Fixed Page Control";
                        baseVM.ErrorMsg = sqlex.Message;
                    }
                }
            }
            else
            {
                // Model-binding errors are joined after "Invalid Data:" the same way as in the
                // control save.
                baseVM.IsSuccess = false;
                baseVM.ErrorMsg = "Invalid Data:";
                foreach (ModelError myError in ModelState.Values.SelectMany(v => v.Errors))
                {
                    baseVM.ErrorMsg += " ";
                    baseVM.ErrorMsg += myError.ErrorMessage;
                }
                baseVM.FriendlyMsg = baseVM.ErrorMsg;
            }
            if (baseVM.IsSuccess)
            {
                TraceHelper.TraceNonError(theHttpContext, theFuncName, "Success: " + baseVM.SuccessMsg);
                // Success returns only the message string. Failure below returns a
                // DataSourceResult with ERRORTYPE=UPDATE.
                return Json(baseVM.SuccessMsg);
            }
            else
            {
                var combErrMsg = baseVM.FriendlyMsg + " Error=" + baseVM.ErrorMsg;
                TraceHelper.TraceNonError(theHttpContext, theFuncName, combErrMsg);
                TraceHelper.TraceError(theHttpContext, theFuncName, combErrMsg);
                var myResultArray = new List<string> { "ERRORTYPE=UPDATE", "PROCNAME=" + theFuncName, "FRIENDLYMSG=" + baseVM.FriendlyMsg, "ERRORMSG=" + baseVM.ErrorMsg };
                var ex = new DataSourceResult { Errors = myResultArray };
                return Json(ex);
            }
        }


        // =============================================================
        //                 ILPMaint_FixedPageControlLookup_AjaxDelete
        // =============================================================

        ///----------------------------------------------------------------------------
        /// <summary>
        ///    This function Delete a Fixed Page Control Lookup Item in the database
        /// </summary> 
        /// <param name="request"></param>
        /// <param name="ID"></param>
        /// <returns>A JSON string indielating the outcome</returns>
    	///----------------------------------------------------------------------------
        [ValidateAntiForgeryToken]
        [HttpPost]
        public ActionResult ILPMaint_FixedPageControlLookup_AjaxDelete([DataSourceRequest] DataSourceRequest request, int ID)
        {
            // Uses CallType.WRITE instead of POST. The call type is only passed to the redirect
            // URL builders when a check fails.
            string theFuncName = this.PathPost(_ClassName);
            var theHttpContext = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, theFuncName, true, "", "");

            // Security checks
            CallType theCallType = CallType.WRITE;
            if (!SecurityHelper.CheckUserAndPermission(theHttpContext, this, theFuncName, _StaffPermission))
                return JavaScript(SecurityHelper.PermissionRedirectURL(this, _StaffPermission, theCallType));
            if (!SecurityHelper.CheckUserAndPermission(theHttpContext, this, theFuncName, _AdminPermission))
                return JavaScript(SecurityHelper.PermissionRedirectURL(this, _AdminPermission, theCallType));
            if (!SecurityHelper.CheckLicenceProductOk(theHttpContext, this, theFuncName, Products.ILP))
                return JavaScript(SecurityHelper.LicenceRedirectURL(this, Products.ILP, theCallType));


            BaseViewModel baseVM = new BaseViewModel
            {
                IsSuccess = true
            };


            // Unlike the save actions, there is no model-state check. The manager and user details
            // are fetched straight away.
            SessionParams theSessionParams = SessionHelper.GetSessionParams(theHttpContext, TimeoutTypes.DATA_UPDATE);
            UserDetsDTO theUserDetails = SecurityHelper.GetUserLoginDetails(theHttpContext);
            ILPMaintMGR myILPMaintMGR = new ILPMaintMGR(theSessionParams);
            // Get Updater information
            var updaterStaffID = "";
            int updaterUserID = -1;
            if (baseVM.IsSuccess)
            {
                updaterStaffID = theUserDetails.StaffID;
                // A missing StaffID fails the delete with _MissingStaffIdMsg before the ID is
                // examined.
                if (string.IsNullOrEmpty(updaterStaffID))
                {
                    baseVM.IsSuccess = false;
                    baseVM.ErrorMsg = _MissingStaffIdMsg;
                    baseVM.FriendlyMsg = _MissingStaffIdMsg;
                }
                else
                {
                    updaterUserID = theUserDetails.UserId;
                    var updaterStaffCode = Convert.ToInt32(updaterStaffID);
                    var updaterName = theUserDetails.UserName;
                }
            }


            if (baseVM.IsSuccess)
            {
                // An item ID of 0 or less fails with the same message in both fields, and the
                // delete is skipped.
                if (ID <= 0)
                {
                    baseVM.IsSuccess = false;
                    baseVM.ErrorMsg = "ID must be greater than 0";
                    baseVM.FriendlyMsg = "ID must be greater than 0";
                }
            }

            if (baseVM.IsSuccess == true)
            {
                try
                {
                    // *** Perform Deletion ***
                    // Delete it from Database
                    BaseDTO myResDTO = myILPMaintMGR.DeleteFixedPageControlLookupItem(updaterUserID, ID);
                    if (myResDTO.Success)
                    {
                        baseVM.SuccessMsg = "ILP Control Lookup Item Deleted";
                    }
                    else
                    {
                        baseVM.IsSuccess = false;
                        baseVM.FriendlyMsg = myResDTO.FriendlyMsg;
                        baseVM.ErrorMsg = myResDTO.ErrMsg;
                    }
                }
                catch (SqlException sqlex)
                {
                    baseVM.IsSuccess = false;
                    baseVM.FriendlyMsg = "A SQL error occured Deleting the ILP Control Lookup Item";
                    baseVM.ErrorMsg = sqlex.Message;
                }
            }

            // Unlike the other actions, this one returns the whole BaseViewModel as JSON on both
            // success and failure, including its IsSuccess flag and messages. A client therefore
            // reads the flag here, not an Errors list. AllowGet lets the result be served for GET
            // requests too.
            var jsonContent = Json(baseVM, JsonRequestBehavior.AllowGet);

            if (baseVM.IsSuccess)
            {
                TraceHelper.TraceNonError(theHttpContext, theFuncName, "Success: " + baseVM.SuccessMsg);
                return jsonContent;
            }
            else
            {
                var combErrMsg = baseVM.FriendlyMsg + " Error=" + baseVM.ErrorMsg;
                TraceHelper.TraceNonError(theHttpContext, theFuncName, combErrMsg);
                TraceHelper.TraceError(theHttpContext, theFuncName, combErrMsg);
                return jsonContent;
            }
        }



        // =============================================================
        //                 ILPMaint_LoadPageControls_AjaxPost
        // =============================================================

        ///----------------------------------------------------------------------------
        /// <summary>
        ///  This function Loads a list of page controls
        /// </summary>
        /// <returns>A JSON string holding required live data</returns>
    	///----------------------------------------------------------------------------
        [ValidateAntiForgeryToken]
        [HttpPost]
        public ActionResult ILPMaint_LoadPageControls_AjaxPost(string pageType, int pageID, string editMode)
        {
            // Only staff permission is checked for this loader. There is no admin or licence
            // check, unlike the other actions in this class.
            string theFuncName = this.PathGet(_ClassName);
            var theHttpContext = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, theFuncName, true, "", "");

            if (!SecurityHelper.CheckUserAndPermission(theHttpContext, this, theFuncName, _StaffPermission))
                return JavaScript(SecurityHelper.PermissionRedirectURL(this, _StaffPermission, CallType.POST));

            BaseViewModel baseVM = new BaseViewModel
            {
                IsSuccess = true
            };
            // Nothing below reads this view model.
            var vm = new StaffAllocationViewModel();

            // Stays null unless a load is attempted. The success response reads myDTOs.DTOlist,
            // and that response is only reached after a load has succeeded.
            ILPMaintPageControlListDTO myDTOs = null;

            // Becomes true only when a live page was copied into a new draft during this call, and
            // it is returned to the client as copyHappened.
            bool bCopyHappened = false;
            bool bUpdateMode = false;
            bool bDraftMode = false;
            // Set only for editMode "VIEW_LIVE". When set, the controls come from pageID itself
            // and no draft is touched.
            bool bReadOnly = false;

            // Becomes the newPageID sent back to the client: the incoming pageID for a read-only
            // view, otherwise the draft (head) page whose controls were loaded.
            int scrPageID = 0;

            string connStr = this.GetConnectionString();

            // --------------------------------------------------------------
            // Checks ...
            // --------------------------------------------------------------

            if (pageID <= 0)
            {
                // A pageID of 0 or less fails at once, and the later checks and loads are skipped.
                baseVM.IsSuccess = false;
                baseVM.ErrorMsg = baseVM.FriendlyMsg = "Page ID is Missing";
            }

            // A missing selected academic year in SystemCache also fails the request with
            // _MissingAcademicYearMsg.
            if (baseVM.IsSuccess && (string.IsNullOrEmpty(SystemCache.GetSelectedYear()) == true))
            {
                baseVM.IsSuccess = false;
                baseVM.ErrorMsg = baseVM.FriendlyMsg = _MissingAcademicYearMsg;
            }


            // The user ID is read only when the checks passed. It is passed to DiscardDraftPage
            // and CopyLiveToDraft below.
            var myUserID = -1;
            if (baseVM.IsSuccess)
            {
                // Get staff login info
                UserDetsDTO theUserDetails = SecurityHelper.GetUserLoginDetails(theHttpContext);
                var myStaffID = theUserDetails.StaffID;
                myUserID = theUserDetails.UserId;
            }


            // The manager uses the DATA_LOOKUP timeout type, even though this action can discard
            // and create draft pages.
            SessionParams theSessionParams = SessionHelper.GetSessionParams(theHttpContext, TimeoutTypes.DATA_LOOKUP);
            ILPMaintMGR myILPMaintMGR = new ILPMaintMGR(theSessionParams);


            // --------------------------------------------------------------
            if (baseVM.IsSuccess)
            // --------------------------------------------------------------
            {
                // Maps editMode to flags. EDIT_DRAFT sets bUpdateMode, REVERT_DRAFT sets
                // bDraftMode and VIEW_LIVE sets bReadOnly. EDIT_LIVE, DISCARD_DRAFT and any other
                // value leave all three false, so they take the discard-and-copy branch below.
                if (editMode == "EDIT_DRAFT")
                    bUpdateMode = true;
                else if (editMode == "REVERT_DRAFT")
                {
                    bDraftMode = true;
                }
                else if (editMode == "VIEW_LIVE")
                {
                    // We are going to use the pageID handed in ...
                    bReadOnly = true;
                }
                else if (editMode == "EDIT_LIVE")
                {
                    // Debugger.Break runs only when a debugger is attached. Otherwise this
                    // editMode just falls through with all flags false.
                    if (System.Diagnostics.Debugger.IsAttached)
                        System.Diagnostics.Debugger.Break();
                }
                else if (editMode == "DISCARD_DRAFT")
                {
                    if (System.Diagnostics.Debugger.IsAttached)
                        System.Diagnostics.Debugger.Break();
                }


                // The draft page whose controls are loaded when the view is not read-only. It
                // stays -1 until a draft is found, given or created.
                var myHeadPageID = -1;

                // -------------------------------------------------------------
                if (bUpdateMode || bDraftMode)
                // -------------------------------------------------------------
                {
                    // For EDIT_DRAFT or REVERT_DRAFT, a page type of LIVE or LIVEDRAFT looks up
                    // that page's existing draft through GetDraftPageId. Any other type treats
                    // pageID as already being a draft.
                    if ((pageType == "LIVE") || (pageType == "LIVEDRAFT"))
                    {
                        // Get ID of an existing draft for this page
                        myHeadPageID = GetDraftPageId(myILPMaintMGR, pageID);
                    }
                    else
                    {
                        // Already working on a draft (which was just copied)
                        myHeadPageID = pageID;

                    }
                    bCopyHappened = false;
                    // Both draft modes end here in update mode with no copy, so from this point
                    // REVERT_DRAFT behaves the same as EDIT_DRAFT.
                    bUpdateMode = true;
                }
                // -------------------------------------------------------------
                else if (bReadOnly)
                // -------------------------------------------------------------
                {
                    // A read-only view prepares no draft. The original pageID is loaded directly
                    // below.
                    if (System.Diagnostics.Debugger.IsAttached)
                        System.Diagnostics.Debugger.Break();
                }
                // -------------------------------------------------------------
                else
                // -------------------------------------------------------------
                {
                    // Default branch: the existing draft for pageID is discarded first, for every
                    // page type. Only after that is a new draft copied from the live page, and
                    // only for LIVE or LIVEDRAFT pages.
                    DiscardDraftPage(myILPMaintMGR, myUserID, pageID);

                    if ((pageType == "LIVE") || (pageType == "LIVEDRAFT"))
                    {
                        // Create new draft page
                        string theDraftPageRes = CopyLiveToDraft(myILPMaintMGR, myUserID, pageID);
                        // CopyLiveToDraft returns a string. A leading "-" marks failure, and
                        // ExtractMsg takes the message from it. Otherwise ExtractID reads the new
                        // draft's page ID. On failure myHeadPageID stays -1 and no controls are
                        // loaded.
                        if (theDraftPageRes.StartsWith("-"))
                        {
                            string theErrorMsg = ExtractMsg(theDraftPageRes);
                            baseVM.IsSuccess = false;
                            baseVM.ErrorMsg = baseVM.FriendlyMsg = theErrorMsg;
                        }
                        else
                        {
                            myHeadPageID = ExtractID(theDraftPageRes);
                            bCopyHappened = true;
                        }
                    }
                    else
                    {
                        // Already working on a draft (which was just copied)
                        myHeadPageID = pageID;

                    }

                    // Update mode is set only when a positive head page ID was obtained.
                    if (myHeadPageID > 0)
                        bUpdateMode = true;
                }

                if (baseVM.IsSuccess)
                {
                    // Load recs into model

                    if (bReadOnly)
                    {
                        // The manager's first argument is true only for a read-only view, paired
                        // with the original pageID. Every other mode loads myHeadPageID with
                        // false.
                        myDTOs = myILPMaintMGR.LoadPageControls(true, pageID);
                    }
                    else
                    {
                        myDTOs = myILPMaintMGR.LoadPageControls(false, myHeadPageID);
                    }

                    // If the load fails, the manager's messages are copied and the error response
                    // is returned. Any draft already discarded or copied above is not undone here.
                    if (myDTOs.Success)
                    {
                        // success
                        baseVM.SuccessMsg = string.Format("Page Controls Loaded ({0} rows)", myDTOs.DTOlist.Count);

                        foreach (ILPMaintPageControlDTO myDTOControl in myDTOs.DTOlist)
                        {
                            // Each control with a positive data-source ID triggers a separate
                            // filter load. The filters are flattened into DataSourceFilters as
                            // "column,operator,value,join" entries joined by ";". For example, two
                            // filters give "Year,EQ,2,AND;Status,NE,X,". A failed filter load
                            // leaves that control's field unchanged and does not fail the request.
                            if (myDTOControl.ControlDataSourceId > 0)
                            {
                                ILPMaintPageControlDataSourceFilterListDTO myDTOsFilter = myILPMaintMGR.LoadPageControlDataSourceFilters(myDTOControl.ControlDataSourceId);
                                if (myDTOsFilter.Success)
                                {
                                    myDTOControl.DataSourceFilters = string.Join(";",
                                        myDTOsFilter.DTOlist.Select(dtoFilter => 
                                            $"{dtoFilter.ColumnName},{dtoFilter.OperatorCode},{dtoFilter.ValueText},{dtoFilter.JoinCode}"
                                        )
                                    );

                                }
                            }
                        }

                        // The page ID sent back follows the same choice as the load: the incoming
                        // pageID when read-only, otherwise the draft head page.
                        if (bReadOnly == true)
                            scrPageID = pageID;
                        else
                            scrPageID = myHeadPageID;
                    }
                    else
                    {
                        baseVM.IsSuccess = false;
                        baseVM.ErrorMsg = myDTOs.ErrMsg;
                        baseVM.FriendlyMsg = myDTOs.FriendlyMsg;
                    }
                }
            }

            // --------------------------------------------------------------
            if (baseVM.IsSuccess)
            // --------------------------------------------------------------
            {
                // Success
                JsonResult jsonRes1 = new JsonResult
                {
                    Data = new
                    {
                        status = true,
                        vals = myDTOs.DTOlist,
                        copyHappened = bCopyHappened,
                        readOnly = bReadOnly,
                        newPageID = scrPageID
                    },
                    JsonRequestBehavior = JsonRequestBehavior.AllowGet,
                    MaxJsonLength = int.MaxValue
                };
                // The anonymous payload is wrapped in a JsonResult, and that JsonResult is then
                // itself passed to Json(). The client therefore receives the serialized JsonResult
                // object, with status, vals, copyHappened, readOnly and newPageID under its Data
                // property.
                TraceHelper.TraceNonError(theHttpContext, theFuncName, "Success: " + baseVM.SuccessMsg);
                return Json(jsonRes1, JsonRequestBehavior.AllowGet);
            }
            else
            {
                // Error
                var combErrMsg = baseVM.FriendlyMsg + " Error=" + baseVM.ErrorMsg;
                // On failure the combined message is written both as a non-error trace and as an
                // error trace, as in the other actions.
                TraceHelper.TraceNonError(theHttpContext, theFuncName, combErrMsg);
                TraceHelper.TraceError(theHttpContext, theFuncName, combErrMsg);
                JsonResult jsonRes2 = new JsonResult
                {
                    Data = new
                    {
                        status = false,
                        ErrorMsg = baseVM.ErrorMsg,
                        FriendlyMsg = baseVM.FriendlyMsg
                    },
                    JsonRequestBehavior = JsonRequestBehavior.AllowGet,
                    MaxJsonLength = int.MaxValue
                };

                // The error payload is wrapped the same way, with status false, ErrorMsg and
                // FriendlyMsg under Data. There is no Errors list here, unlike the grid actions.
                return Json(jsonRes2, JsonRequestBehavior.AllowGet);
            };
        }
        #endregion

    }
}
