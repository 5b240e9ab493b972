/*
 * Handles three AJAX posts that maintain markbook course elements: saving one element, deleting
 * one element, and creating a numbered batch of elements. Each action follows the same pipeline:
 * resolve the HTTP context, check staff permission and the WebPlusHomeAccess licence, resolve the
 * staff ID from the login details, validate inputs, then call MarkBookMaintMGR inside a try that
 * catches SqlException. The shared BaseViewModel carries IsSuccess through the pipeline, and every
 * step after the first failure is skipped because each block is gated on that flag. Results are
 * traced and returned as JSON; save and delete also return the auto-complete status of the
 * affected parent and grandparent.
 */
#region ~~~~~~~~~~~~~~~ Using Clauses ~~~~~~~~~~~~~~~~~~~~~~

using System.Linq;
using System.Reflection;
using System.Web.Mvc;
using System;
using System.Collections;
using System.Web;
using System.Security.Principal;
using System.Web.Security;

using BrileDor.BL;
using BrileDor.BL.Extensions;

using BrileDor.Helpers;
using BrileDor.Models;


using BrileDor.Controllers;

using TC.DAL.Utils;
using static TC.DAL.Utils.OGWPermission;

using TC.DAL.DataMGT;

using TC.DAL.DataMGT.DTO;

using static TC.DALHelpers.MGRHelper;

using Kendo.Mvc.Extensions;
using Kendo.Mvc.UI;


using TC.DALHelpers;
using System.Collections.Generic;
using System.Data.SqlClient;
#endregion



namespace BrileDor.Controllers
{
    public partial class MarkbookMaintController : Controller
    {

        #region================ AJAX - Course Elements ================


        /// <summary>
        /// Saves a single course element posted from a Kendo grid, either creating it or updating
        /// it according to markbookDataVM.IsCreatingNew. On success it returns a five-item tuple;
        /// on failure it returns a DataSourceResult whose Errors list the grid can read. levelType
        /// and parentGridRowID decide whether the element hangs under a parent, and selectedGroupID
        /// is used to resolve the course. After the save, the current auto-complete status of the
        /// parent and grandparent is fetched so the client can refresh those rows.
        /// </summary>
        [ValidateAntiForgeryToken]
        [HttpPost]
        public ActionResult MarkbookMaint_CourseElements_AjaxUpdate(
           [DataSourceRequest]DataSourceRequest request,
           MarkbookMaintCourseElementsViewModel markbookDataVM,
            string mode, string modeID, string levelType,
           int? parentGridRowID, int selectedGroupID, int addElementsID)
        {
            // The same path string is the trace key for every log line below and appears as
            // PROCNAME in the error list.
            string pathNameForTrace = ControllerExtensions.PathPost(this, _ClassName);

            // Every helper call below takes this context object rather than reading
            // HttpContext.Current again.
            HttpContext context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, pathNameForTrace, true, "", "");

            var callType = CallType.Update;
            // When the permission check fails, the redirect is returned as a JavaScript result
            // here, whereas the delete and create actions wrap theirs in Json.
            if (!SecurityHelper.CheckUserAndPermission(context, this, pathNameForTrace, _StaffPermission))
            {
                return (JavaScript(SecurityHelper.PermissionRedirectURL(this, _StaffPermission, callType)));
            }

            var productType = Products.WebPlusHomeAccess;
            var webPlusMarkbookDisplay = SystemSettingsHelper.SystemSettingName.WebPlusMarkbookDisplay.ToString();
            // The licence check needs both the WebPlusHomeAccess product and the
            // WebPlusMarkbookDisplay system setting name.
            if (!SecurityHelper.CheckLicenceProductOk(context, this, pathNameForTrace, productType, webPlusMarkbookDisplay))
            {
                return (JavaScript(SecurityHelper.LicenceRedirectURL(this, Products.WebPlusHomeAccess, callType)));
            }
            BaseViewModel returnObj = new BaseViewModel();
            returnObj.IsSuccess = true;
            // This value is read before any validation because it is sent back to the client as
            // the second tuple item.
            bool isCreatingNew = markbookDataVM.IsCreatingNew;
            // cargo stays empty unless a positive parent ID leads to the auto-complete status
            // lookup after a successful save.
            var cargo = "";
            if (ModelState.IsValid)
            {

                // The session parameters use the data-save timeout, and the manager built from
                // them runs the save below.
                SessionParams sessionParams = SessionHelper.GetSessionParams(context, TimeoutTypes.DataSaveTimeout);
                UserDetsDTO userCredentials = SecurityHelper.GetUserLoginDetails(context);
                MarkBookMaintMGR mgr = new MarkBookMaintMGR(sessionParams);

                // Check Items 
                int staffID = -1;
                // A blank StaffID stops the request here; otherwise the ID is converted to an int
                // for the save call, replacing the -1 placeholder.
                if (returnObj.IsSuccess)
                {
                    string staffIDStr = userCredentials.StaffID;
                    if (String.IsNullOrEmpty(staffIDStr))
                    {
                        returnObj.IsSuccess = false;
                        returnObj.ErrorMsg = returnObj.FriendlyMsg = _MissingStaffIdMsg;
                    }
                    else
                    {
                        staffID = Convert.ToInt32(staffIDStr);
                        string loginname = userCredentials.UserName;
                    }
                }
                if (returnObj.IsSuccess)
                {
                    // An ElementCode of exactly TEST_ERROR takes the failure path without calling
                    // the manager, so its message goes out through the error list at the end.
                    if (markbookDataVM.ElementCode == "TEST_ERROR")
                    {
                        returnObj.IsSuccess = false;
                        returnObj.ErrorMsg = "Test Error from MarkbookMaint_CourseElements_AjaxUpdate";
                        returnObj.FriendlyMsg = "Test Error from MarkbookMaint_CourseElements_AjaxUpdate";
                    }
                    else if (markbookDataVM.ElementTypeID <= 0)
                    {
                        returnObj.IsSuccess = false;
                        returnObj.FriendlyMsg = returnObj.ErrorMsg = "Please select a Structure Level";
                    }
                    else if (String.IsNullOrEmpty(markbookDataVM.ElementCode))
                    {
                        returnObj.IsSuccess = false;
                        returnObj.FriendlyMsg = returnObj.ErrorMsg = "Element Code is Missing";
                    }
                    else if (String.IsNullOrEmpty(markbookDataVM.Description))
                    {
                        returnObj.IsSuccess = false;
                        returnObj.FriendlyMsg = returnObj.ErrorMsg = "Description is Missing";
                    }
                    else if (markbookDataVM.ElementCode.ToUpper().Contains("[UNIT]"))
                    {
                        returnObj.IsSuccess = false;
                        returnObj.FriendlyMsg = returnObj.ErrorMsg = "[UNIT] is not allowed in the Code)";
                    }
                    else if (markbookDataVM.ElementCode.ToUpper().Contains("[ASSESSMENT]"))
                    {
                        returnObj.IsSuccess = false;
                        returnObj.FriendlyMsg = returnObj.ErrorMsg = "[ASSESSMENT] is not allowed in the Code)";
                    }
                    else if (markbookDataVM.ElementCode.ToUpper().Contains("[CRITERIA]"))
                    {
                        returnObj.IsSuccess = false;
                        returnObj.FriendlyMsg = returnObj.ErrorMsg = "[CRITERIA] is not allowed in the Code)";
                    }
                    else if (markbookDataVM.ElementCode.ToUpper().Contains("&") || markbookDataVM.ElementCode.ToUpper().Contains(":") || markbookDataVM.ElementCode.ToUpper().Contains("|") || markbookDataVM.ElementCode.ToUpper().Contains("@") || markbookDataVM.ElementCode.ToUpper().Contains("?") || markbookDataVM.ElementCode.ToUpper().Contains("!") || markbookDataVM.ElementCode.ToUpper().Contains("'") || markbookDataVM.ElementCode.ToUpper().Contains("\"") || markbookDataVM.ElementCode.ToUpper().Contains("\\") || markbookDataVM.ElementCode.ToUpper().Contains("/") || markbookDataVM.ElementCode.ToUpper().Contains("<") || markbookDataVM.ElementCode.ToUpper().Contains(",") || markbookDataVM.ElementCode.ToUpper().Contains(">"))
                    {
                        returnObj.IsSuccess = false;
                        returnObj.FriendlyMsg = returnObj.ErrorMsg = "Code contains an Invalid Character (&'?:*|!@\"\\/<>,)";
                    }
                }

                if (returnObj.IsSuccess)
                {
                    // The level comparison ignores case. For L1 the parent is dropped so the
                    // element is saved at top level. L2 and L3 both need a positive parent ID. Any
                    // other levelType passes with the parent as posted.
                    if (levelType.ToUpper() == "L1")
                    {
                        parentGridRowID = null;

                    }
                    else if (levelType.ToUpper() == "L2")
                    {
                        if (!parentGridRowID.HasValue || parentGridRowID <= 0)
                        {
                            returnObj.IsSuccess = false;
                            returnObj.FriendlyMsg = returnObj.ErrorMsg = "Missing Parent ID";
                        }
                    }
                    else if (levelType.ToUpper() == "L3")
                    {
                        if (!parentGridRowID.HasValue || parentGridRowID <= 0)
                        {
                            returnObj.IsSuccess = false;
                            returnObj.FriendlyMsg = returnObj.ErrorMsg = "Missing Parent ID";
                        }
                    }
                }

                // Only Assessment elements require OutOfPoints; other element types may leave it
                // null.
                if (returnObj.IsSuccess && markbookDataVM.ElementTypeID == (int)MarkBookElementType.Assessment)
                {
                    if (!markbookDataVM.OutOfPoints.HasValue)
                    {
                        returnObj.IsSuccess = false;
                        returnObj.FriendlyMsg = returnObj.ErrorMsg = "'Out of Points' is Mandatory for Assessments";
                    }
                }

                int courseID = 0;
                int? elementLevelID = null;
                if (returnObj.IsSuccess)
                {
                    // The course is derived from the selected teaching group, not taken from the
                    // posted model.
                    courseID = SessionHelper.GetCourseIDFromGroupID(context, selectedGroupID);
                    // An ElementLevelID of zero or below is passed to the save as null.
                    if (markbookDataVM.ElementLevelID > 0)
                    {
                        elementLevelID = markbookDataVM.ElementLevelID;
                    }
                }
                if (returnObj.IsSuccess)
                {
                    try
                    {
                        // The grandparent ID is read before the save so the second auto-complete
                        // status can be fetched afterwards. When parentGridRowID is null the
                        // lifted comparison is false, so no lookup happens.
                        int parentElementIDOfParent = 0;
                        if (parentGridRowID > 0){
                            parentElementIDOfParent = mgr.LoadElementData((int)parentGridRowID).DirectParentID;
                        }
                        // ResultCount tells a save with nothing to change (0) apart from one that
                        // wrote data (above 0). Only the second case fetches parent statuses and
                        // reports Created or Updated.
                        BaseDTO resultData = mgr.SaveCourseElementData(staffID, markbookDataVM.ID, parentGridRowID, markbookDataVM.ElementTypeID, courseID, markbookDataVM.ElementCode, markbookDataVM.Description, markbookDataVM.ExternalCode, markbookDataVM.Size, markbookDataVM.OutOfPoints, elementLevelID, markbookDataVM.ReportToParents, markbookDataVM.IsActive, markbookDataVM.OrderBy, selectedGroupID, addElementsID);
                            if (resultData.Success)
                            {
                                returnObj.IsSuccess = true;
                                if (resultData.ResultCount == 0)
                                {
                                    returnObj.ResultID = 0;
                                    returnObj.SuccessMsg = "There are No changes to Save";
                                }
                                else if (resultData.ResultCount > 0)
                                {
                                    // Example: a save under parent 12 whose own parent is 4 yields
                                    // "PARENTAUTOCOMPLETESTATUS=s12,s4". With no grandparent the
                                    // second part is empty, giving
                                    // "PARENTAUTOCOMPLETESTATUS=s12,".
                                    if (parentGridRowID > 0)
                                    {
                                        string parentAutoCompleteStatus = mgr.GetElementAutoCompleteStatus(courseID, (int)parentGridRowID);
                                        string parentAutoCompleteStatus2 = "";
                                        if (parentElementIDOfParent > 0)
                                        {
                                            parentAutoCompleteStatus2 = mgr.GetElementAutoCompleteStatus(courseID, parentElementIDOfParent);
                                        }
                                        cargo = "PARENTAUTOCOMPLETESTATUS=" + parentAutoCompleteStatus + "," + parentAutoCompleteStatus2;
                                    }

                                    // Both branches return the manager's ResultID; only the
                                    // wording of the message differs.
                                    if (isCreatingNew)
                                    {
                                        returnObj.ResultID = resultData.ResultID;
                                        returnObj.SuccessMsg = "Markbook Element '" + markbookDataVM.ElementCode + "' Created";
                                    }
                                    else
                                    {
                                        returnObj.ResultID = resultData.ResultID;
                                        returnObj.SuccessMsg = "Markbook Element '" + markbookDataVM.ElementCode + "' Updated";
                                    }
                                }
                            }
                            else
                            {
                                // A failure reported by the manager passes its friendly and
                                // technical messages straight through to the error list.
                                returnObj.IsSuccess = false;
                                returnObj.FriendlyMsg = resultData.FriendlyMsg;
                                returnObj.ErrorMsg = resultData.ErrMsg;
                            }
                        }
                        catch (SqlException ex)
                        {
                            returnObj.IsSuccess = false;
                            returnObj.FriendlyMsg = "A SQL error occured Updating the Markbook CourseElement";
                            returnObj.ErrorMsg = ex.Message;
                        }

                    
                }
            }
            else
            {
                #region~~~~~~ Invalid Model: Get errors and send back with the returnObject ~~~~~~~~

                // Model-binding errors are joined with spaces after a fixed prefix. For example,
                // two errors "X required" and "Y invalid" become "Invalid Data: X required Y
                // invalid", which is also used as the friendly message.
                returnObj.IsSuccess = false;
                returnObj.ErrorMsg = "Invalid Data:";

                IEnumerable<ModelError> allErrors = ModelState.Values.SelectMany(v => v.Errors);

                foreach (var error in allErrors)
                {
                    returnObj.ErrorMsg += " ";
                    returnObj.ErrorMsg += error.ErrorMessage;

                }
                returnObj.FriendlyMsg = returnObj.ErrorMsg;

                #endregion
            }
            // The tuple serialises as Item1 to Item5: a success flag, the create/update flag, the
            // message, the element ID, and the parent-status cargo.
            if (returnObj.IsSuccess)
            {
                TraceHelper.TraceNonError(context, pathNameForTrace, "Success: " + returnObj.SuccessMsg);

                var jsonOut = Json(new Tuple<bool, bool, string, int,string>(true, isCreatingNew, returnObj.SuccessMsg, returnObj.ResultID,cargo));
                // The JSON length limit is lifted to int.MaxValue so a large response is not cut
                // off by the serializer's default limit.
                jsonOut.MaxJsonLength = int.MaxValue;
                return jsonOut;

            }

            else
            {

                // Failures are written to both the non-error and the error trace with the same
                // text.
                string logError = returnObj.FriendlyMsg + " Error=" + returnObj.ErrorMsg;
                TraceHelper.TraceNonError(context, pathNameForTrace, logError);

                TraceHelper.TraceError(context, pathNameForTrace, logError);
                // Each entry is a KEY=value string (ERRORTYPE, PROCNAME, FRIENDLYMSG, ERRORMSG),
                // so the client can pick out fields by prefix.
                List<string> list = new List<string>() { "ERRORTYPE=UPDATE", "PROCNAME=" + pathNameForTrace, "FRIENDLYMSG=" + returnObj.FriendlyMsg, "ERRORMSG=" + returnObj.ErrorMsg };


                // Placing the messages in DataSourceResult.Errors lets the Kendo data source treat
                // the response as a failed request.
                var result = new DataSourceResult { Errors = list };
                return Json(result);

            }

        }
        /// <summary>
        /// Deletes one course element by ID. It returns the BaseViewModel as JSON whether the
        /// delete succeeds or fails, so the client reads IsSuccess. When the deleted element had a
        /// parent, Cargo carries the parent and grandparent auto-complete statuses in the same
        /// format the save action uses.
        /// </summary>
        [ValidateAntiForgeryToken]
        [HttpPost]
        public ActionResult MarkbookMaint_CourseElements_AjaxDelete(
            [DataSourceRequest]DataSourceRequest request,
            int ID)
        {


            string pathNameForTrace = ControllerExtensions.PathPost(this, _ClassName);

            HttpContext context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, pathNameForTrace, true, "", "");

            var callType = CallType.Delete;
            if (!SecurityHelper.CheckUserAndPermission(context, this, pathNameForTrace, _StaffPermission))
            {
                // Unlike the save action, permission and licence redirects here are returned as
                // JSON values.
                return Json(SecurityHelper.PermissionRedirectURL(this, _StaffPermission, callType));
            }

            var productType = Products.WebPlusHomeAccess;
            var webPlusMarkbookDisplay = SystemSettingsHelper.SystemSettingName.WebPlusMarkbookDisplay.ToString();
            if (!SecurityHelper.CheckLicenceProductOk(context, this, pathNameForTrace, productType, webPlusMarkbookDisplay))
            {
                return Json(SecurityHelper.LicenceRedirectURL(this, Products.WebPlusHomeAccess, callType));
            }

            BaseViewModel returnObj = new BaseViewModel();
            returnObj.IsSuccess = true;
            // Cargo starts as an empty string so the response always has a value, even for
            // top-level elements or failures.
            returnObj.Cargo = "";

            SessionParams sessionParams = SessionHelper.GetSessionParams(context, TimeoutTypes.DataSaveTimeout);
            UserDetsDTO userCredentials = SecurityHelper.GetUserLoginDetails(context);

            MarkBookMaintMGR mgr = new MarkBookMaintMGR(sessionParams);


            // Check Items 
            int staffID = -1;
#pragma warning disable CS0219 // The variable 'loginName' is assigned but its value is never used
            string loginName = "";
#pragma warning restore CS0219 // The variable 'loginName' is assigned but its value is never used
            if (returnObj.IsSuccess)
            {
                string staffIDStr = userCredentials.StaffID;
                if (String.IsNullOrEmpty(staffIDStr))
                {
                    returnObj.IsSuccess = false;
                    returnObj.FriendlyMsg = returnObj.ErrorMsg = _MissingStaffIdMsg;
                }
                else
                {
                    staffID = Convert.ToInt32(staffIDStr);
                    loginName = userCredentials.UserName;
                }
            }

            if (returnObj.IsSuccess)
            {
                // A zero or negative ID is rejected before any database call.
                if (ID <= 0)
                {
                    returnObj.IsSuccess = false;
                    returnObj.ErrorMsg = "ID must be greater than 0";
                    returnObj.FriendlyMsg = "ID must be greater than 0";
                }
            }

            if (returnObj.IsSuccess)
            {
                try
                {

                    int parentElementIDOfParent = 0;
                    int courseID = 0;
                    int parentElementID = 0;
                    // The element's course and parent are read before DeleteCourseElementData
                    // runs, so the status lookups afterwards do not depend on the element that was
                    // just deleted. The grandparent is read only when a parent exists.
                    MarkbookMaintCourseElementDTO cedData = mgr.LoadElementData(ID);
                    courseID = cedData.CourseID;
                    parentElementID = cedData.DirectParentID; 
                    if (parentElementID > 0)
                    {
                        parentElementIDOfParent = mgr.LoadElementData(parentElementID).DirectParentID;
                    }
                


                // The delete is called with the staff ID resolved above and the posted element ID.
                BaseDTO deleteResult = mgr.DeleteCourseElementData(staffID, ID);

                    if (deleteResult.Success)
                    {
                        returnObj.SuccessMsg = "Markbook Element Deleted";
                        // Cargo is filled only when both the course and the parent are positive,
                        // so deleting a top-level element returns an empty Cargo.
                        if (courseID > 0 && parentElementID > 0)
                        {
                            string parentAutoCompleteStatus = mgr.GetElementAutoCompleteStatus(courseID, parentElementID);
                            string parentAutoCompleteStatus2 = "";
                            if (parentElementIDOfParent > 0)
                            {
                                parentAutoCompleteStatus2 = mgr.GetElementAutoCompleteStatus(courseID, parentElementIDOfParent);
                            }
                            // Example: deleting a child of element 7, whose parent is 2, gives
                            // "PARENTAUTOCOMPLETESTATUS=s7,s2".
                            returnObj.Cargo = "PARENTAUTOCOMPLETESTATUS=" + parentAutoCompleteStatus + "," + parentAutoCompleteStatus2;
                        }
                }
                    else
                    {
                        returnObj.IsSuccess = false;
                        returnObj.FriendlyMsg = deleteResult.FriendlyMsg;
                        returnObj.ErrorMsg = deleteResult.ErrMsg;
                    }
                }
                catch (SqlException ex)
                {
                    returnObj.IsSuccess = false;
                    returnObj.FriendlyMsg = "A SQL error occured Deleting the Markbook Element";
                    returnObj.ErrorMsg = ex.Message;
                }

            }

            // Both branches return the same object shape and differ only in what gets traced.
            if (returnObj.IsSuccess)
            {
                TraceHelper.TraceNonError(context, pathNameForTrace, "Success: " + returnObj.SuccessMsg);
                return Json(returnObj, JsonRequestBehavior.AllowGet);
            }

            else
            {

                string logError = returnObj.FriendlyMsg + " Error=" + returnObj.ErrorMsg;
                TraceHelper.TraceNonError(context, pathNameForTrace, logError);

                TraceHelper.TraceError(context, pathNameForTrace, logError);
                return Json(returnObj, JsonRequestBehavior.AllowGet);

            }

        }


        #endregion

        #region================ Create MultipleCodes ================

        /// <summary>
        /// Creates a batch of course elements at one structure level under parentID. It sends the
        /// prefix and the startAtNumber to endAtNumber range to the manager, and the manager
        /// reports the number created in ResultID. On top of the usual permission and licence
        /// checks, the caller must be a markbook administrator or staff assigned to the selected
        /// group.
        /// </summary>
        [ValidateAntiForgeryToken]
        [HttpPost]
        public ActionResult MarkbookMaint_CreateMultipleCodes_AjaxPost(
            [DataSourceRequest]DataSourceRequest request,
            string mode, string modeID, int structureLevelID, int startAtNumber, int endAtNumber, string prefixValue, int parentID, decimal? size, decimal? outOfPoints, Boolean reportToPG, int? elementLevelID, int selectedGroupID, int addElementsID
      )
        {

            string pathNameForTrace = ControllerExtensions.PathGet(this, _ClassName);

            HttpContext context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, pathNameForTrace, true, "", "");

            var callType = CallType.Delete;
            if (!SecurityHelper.CheckUserAndPermission(context, this, pathNameForTrace, _StaffPermission))
            {
                return Json(SecurityHelper.PermissionRedirectURL(this, _StaffPermission, callType));
            }

            var productType = Products.WebPlusHomeAccess;
            var webPlusMarkbookDisplay = SystemSettingsHelper.SystemSettingName.WebPlusMarkbookDisplay.ToString();
            if (!SecurityHelper.CheckLicenceProductOk(context, this, pathNameForTrace, productType, webPlusMarkbookDisplay))
            {
                return Json(SecurityHelper.LicenceRedirectURL(this, Products.WebPlusHomeAccess, callType));
            }


            // Access is refused only when the caller is neither a markbook administrator nor
            // assigned to selectedGroupID as staff.
            bool isAdminStaff = CanAdministerMarkbook(context);
            int loggedOnStaffID = DataHelper.GetLoggedOnStaffId(context);
            bool isGroupStaff = DataHelper.IsStaffAssignedToGroup(context, selectedGroupID, loggedOnStaffID);

            if (!isAdminStaff && !isGroupStaff)
            {
                return Json(SecurityHelper.AdminOrGroupPermissionRedirectURL(this, callType), JsonRequestBehavior.AllowGet);
            }

            BaseViewModel returnObj = new BaseViewModel();
            returnObj.IsSuccess = true;

            string connectionString = this.GetConnectionString();            
            int configTimeout = ConfigHelper.GetDataSaveTimeoutSeconds();

            var sessionId = SessionHelper.GetSessionId(context);

            // Do this to check the User is still okay
            UserDetsDTO userCredentials = SecurityHelper.GetUserLoginDetails(context);
            

            SessionParams sessionParams = SessionHelper.GetSessionParams(context, TimeoutTypes.DataSaveTimeout);
            TeachingGroupsMGR tgMgr = new TeachingGroupsMGR(sessionParams);
            MarkBookMaintMGR mgr = new MarkBookMaintMGR(sessionParams);

            // Check Items 
            int staffID = -1;
            if (returnObj.IsSuccess)
            {
                // A blank StaffID fails the request; otherwise it is converted to the int passed
                // to the manager.
                string staffIDStr = userCredentials.StaffID;
                if (String.IsNullOrEmpty(staffIDStr))
                {
                    returnObj.IsSuccess = false;
                    returnObj.FriendlyMsg = returnObj.ErrorMsg = _MissingStaffIdMsg;
                }
                else
                {
                    staffID = Convert.ToInt32(staffIDStr);
                }
            }

            // The course is resolved before validation runs, and the courseID <= 0 check further
            // down rejects a group whose course cannot be found.
            int courseID = SessionHelper.GetCourseIDFromGroupID(context, selectedGroupID);
            var structureLevels = DataHelper.RetrieveMarkbookStructureLevels(context);

            // These are the configured display names for the three element types; only the
            // Assessment name is used, in the Out of Points message.
            var strL1Name = structureLevels.GetTypeDisplayName((int)MarkBookElementType.Unit);
            var strL2Name = structureLevels.GetTypeDisplayName((int)MarkBookElementType.Assessment);
            var strL3Name = structureLevels.GetTypeDisplayName((int)MarkBookElementType.ProgressCriterion);

            if (returnObj.IsSuccess)
            {

                // A prefix of exactly TEST_ERROR forces the failure path without creating
                // anything.
                if (prefixValue == "TEST_ERROR")
                {
                    returnObj.IsSuccess = false;
                    returnObj.ErrorMsg = "Test Error from " + pathNameForTrace;
                    returnObj.FriendlyMsg = "Test Error from" + pathNameForTrace;
                }

                else if (String.IsNullOrEmpty(prefixValue))
                {
                    returnObj.IsSuccess = false;
                    returnObj.FriendlyMsg = returnObj.ErrorMsg = "Prefix is Missing";
                }
                else if (startAtNumber < 0)
                {
                    returnObj.IsSuccess = false;
                    returnObj.FriendlyMsg = returnObj.ErrorMsg = "StartAt is Invalid";
                }
                else if (endAtNumber <= 0)
                {
                    returnObj.IsSuccess = false;
                    returnObj.FriendlyMsg = returnObj.ErrorMsg = "EndAt is Invalid";
                }
                else if (endAtNumber < startAtNumber)
                {
                    returnObj.IsSuccess = false;
                    returnObj.FriendlyMsg = returnObj.ErrorMsg = "EndAt cannot be less than StartAt";
                }
                else if (parentID < 0)
                {
                    returnObj.IsSuccess = false;
                    returnObj.FriendlyMsg = returnObj.ErrorMsg = "ParentID is Invalid";
                }
                else if (courseID <= 0)
                {
                    returnObj.IsSuccess = false;
                    returnObj.FriendlyMsg = returnObj.ErrorMsg = "CourseID is Invalid";
                }
                else if (prefixValue.ToUpper().Contains("[UNIT]"))
                {
                    returnObj.IsSuccess = false;
                    returnObj.FriendlyMsg = returnObj.ErrorMsg = "[UNIT] is not allowed in the Prefix)";
                }
                else if (prefixValue.ToUpper().Contains("[ASSESSMENT]"))
                {
                    returnObj.IsSuccess = false;
                    returnObj.FriendlyMsg = returnObj.ErrorMsg = "[ASSESSMENT] is not allowed in the Prefix)";
                }
                else if (prefixValue.ToUpper().Contains("[CRITERIA]"))
                {
                    returnObj.IsSuccess = false;
                    returnObj.FriendlyMsg = returnObj.ErrorMsg = "[CRITERIA] is not allowed in the Prefix)";
                }
                else if (prefixValue.ToUpper().Contains("&") || prefixValue.ToUpper().Contains(":") || prefixValue.ToUpper().Contains("|") || prefixValue.ToUpper().Contains("?") || prefixValue.ToUpper().Contains("!") || prefixValue.ToUpper().Contains("@") || prefixValue.ToUpper().Contains("'") || prefixValue.ToUpper().Contains("\"") || prefixValue.ToUpper().Contains("\\") || prefixValue.ToUpper().Contains("/") || prefixValue.ToUpper().Contains("<") || prefixValue.ToUpper().Contains(">"))
                {
                    returnObj.IsSuccess = false;
                    returnObj.FriendlyMsg = returnObj.ErrorMsg = "Prefix contains an Invalid Character (&'?:*|!@\"\\/<>)";
                }
                else if (structureLevelID == (int)MarkBookElementType.Assessment && !outOfPoints.HasValue)
                {
                    returnObj.IsSuccess = false;
                    returnObj.FriendlyMsg = returnObj.ErrorMsg = "'Out of Points' is Mandatory for " + strL2Name;
                }
            }

            if (returnObj.IsSuccess)
            {
                // Progress criteria are always created with reportToPG false, whatever value was
                // posted.
                if (structureLevelID == (int)MarkBookElementType.ProgressCriterion)
                {
                    reportToPG = false;
                }
            }

            if (returnObj.IsSuccess)
            {
                try
                {
                    // All the validated values go to the manager in one call; selectedGroupID and
                    // addElementsID are passed through unchanged.
                    BaseDTO resultData = mgr.CreateMultipleCourseElementData(staffID, prefixValue, startAtNumber, endAtNumber, parentID, structureLevelID, courseID, size, outOfPoints, reportToPG, elementLevelID, selectedGroupID, addElementsID);
                    if (resultData.Success)
                    {
                        // ResultID is read as a count. For example, 5 gives "5 Elements Created";
                        // a negative value leaves SuccessMsg unset while IsSuccess stays true.
                        if (resultData.ResultID >= 0){
                            returnObj.SuccessMsg = $"{ resultData.ResultID } Elements Created";
                        }
                    }
                    else
                    {
                        returnObj.IsSuccess = false;
                        returnObj.FriendlyMsg = resultData.FriendlyMsg;
                        returnObj.ErrorMsg = resultData.ErrMsg;
                    }
                }
                catch (SqlException ex)
                {
                    returnObj.IsSuccess = false;
                    returnObj.FriendlyMsg = "A SQL error occured Creating Markbook CourseElements";
                    returnObj.ErrorMsg = ex.Message;
                }

            }

            // Success and failure both return the BaseViewModel, so the client decides what to do
            // from IsSuccess and the message fields.
            if (returnObj.IsSuccess)
            {
                TraceHelper.TraceNonError(context, pathNameForTrace, "Success: " + returnObj.SuccessMsg);
                return Json(returnObj, JsonRequestBehavior.AllowGet);
            }

            else
            {

                string logError = returnObj.FriendlyMsg + " Error=" + returnObj.ErrorMsg;
                TraceHelper.TraceNonError(context, pathNameForTrace, logError);

                TraceHelper.TraceError(context, pathNameForTrace, logError);
                return Json(returnObj, JsonRequestBehavior.AllowGet);

            }

        }
        #endregion
    }


}
