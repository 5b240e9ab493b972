/*
 * Serves the Kendo grid Ajax calls that list, delete, and insert or update two lookup tables, ILP
 * comment types and comment reasons, through ILPMaintMGR. Every action first initialises the
 * session and then passes three gates in a fixed order: staff permission, admin permission, then
 * the ILP licence. The first gate that fails returns a JavaScript redirect, and the later gates
 * are not checked. A BaseViewModel then carries IsSuccess and the messages through validation and
 * the manager call, and the outcome is traced. Reads answer with a Kendo DataSourceResult, deletes
 * with the BaseViewModel as JSON, and saves with ISSUCCESS/ERRORMSG/FRIENDLYMSG flags wrapped in a
 * JsonResult.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Web;
using System.Web.Mvc;
using System.Web.UI.WebControls;
using Kendo.Mvc.Extensions;
using Kendo.Mvc.UI;
using BrileDor.BL.Extensions;
using BrileDor.Cache;
using BrileDor.Helpers;
using BrileDor.Models;
using static TC.DAL.Utils.OGWPermission;
using TC.DAL.DataMGT;
using TC.DAL.DataMGT.DTO;
using TC.DALHelpers;
using System.Data.SqlClient;

namespace BrileDor.Controllers
{
    public partial class AdminILPController : Controller
    {
        #region ILPMaint - Comment Type

        /// <summary>
        /// Grid read for comment types. The client must post the anti-forgery token. The action
        /// returns a redirect script, an error DataSourceResult, or the mapped rows.
        /// </summary>
        [ValidateAntiForgeryToken]
        [HttpPost]
        public ActionResult ILPMaint_CommentType_AjaxRead([DataSourceRequest] DataSourceRequest request)
        {
            // methodName keys both the security checks and every trace line written by this
            // action.
            String methodName = this.PathGet(_ClassName);

            // Runs before the checks below because each of them takes the httpContext it returns.
            var httpContext = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, methodName);

            CallType callType = CallType.Read;

            // The staff check comes first, so a user without staff rights is sent to the staff
            // redirect even if they also lack admin rights. CallType.Read is passed so the
            // redirect matches a read call.
            if (!SecurityHelper.CheckUserAndPermission(httpContext, this, methodName, _StaffPermission))
            {
                return JavaScript(SecurityHelper.PermissionRedirectURL(this, _StaffPermission, callType));
            }

            if (!SecurityHelper.CheckUserAndPermission(httpContext, this, methodName, _AdminPermission))
            {
                return JavaScript(SecurityHelper.PermissionRedirectURL(this, _AdminPermission, callType));
            }

            // The licence gate runs only after both permission checks pass.
            if (!SecurityHelper.CheckLicenceProductOk(httpContext, this, methodName, Products.ILP))
            {
                return JavaScript(SecurityHelper.LicenceRedirectURL(this, Products.ILP, callType));
            }

            // model holds only the status and messages. The grid rows are collected separately in
            // list.
            var response = new BaseViewModel();
            var model = new BaseViewModel();
            var list = new List<ILPMaintCommentTypeViewModel>();


            // Reads require a selected academic year in SystemCache. When it is empty, the manager
            // is never called and the missing-year message is returned as a grid error.
            if (string.IsNullOrEmpty(SystemCache.GetSelectedYear()))
            {
                model.IsSuccess = false;
                model.ErrorMsg = model.FriendlyMsg = _MissingAcademicYearMsg;
            }
            else
            {
                // Read-type timeout session parameters are used for loading. The write actions use
                // the Create type.
                var manager = new ILPMaintMGR(SessionHelper.GetSessionParams(httpContext, MGRHelper.TimeoutTypes.Read));
                var dtoList = manager.LoadCommentTypeData();
                // When the load fails, the manager's technical and friendly messages are copied so
                // the client can show the friendly one.
                if (dtoList.Success)
                {
                    foreach (var dto in dtoList.DTOlist)
                    {
                        // Each DTO is copied field by field. IncludeInDelta takes its value from
                        // DeltaDefaultIncludeInDelta, so a grid column named IncludeInDelta maps
                        // back to that DTO property.
                        var viewModel = new ILPMaintCommentTypeViewModel()
                        {
                            ID = dto.ID,
                            Description = dto.Description,
                            NotifyEmails = dto.NotifyEmails,
                            NotifyStaffID = dto.NotifyStaffID,
                            NotifyStaffName = dto.NotifyStaffName,
                            RequireNotification = dto.RequireNotification,
                            DefaultVisibleToAllUsers = dto.DefaultVisibleToAllUsers,
                            DeltaDefaultExpiryDays = dto.DeltaDefaultExpiryDays,
                            DeltaDefaultValue = dto.DeltaDefaultValue,
                            IncludeInDelta = dto.DeltaDefaultIncludeInDelta,
                            UDFCheckbox1 = dto.UDFCheckbox1,
                            OrderBy = dto.OrderBy,
                            IsActive = dto.IsActive
                        };
                        list.Add(viewModel);
                    }
                    model.IsSuccess = true;
                    // The count is every row loaded, not the page size the grid later shows.
                    model.SuccessMsg = String.Format("Loaded {0} CommentType records", dtoList.DTOlist.Count);
                }
                else
                {
                    model.IsSuccess = false;
                    model.ErrorMsg = dtoList.ErrMsg;
                    model.FriendlyMsg = dtoList.FriendlyMsg;
                }
            }

            if (!model.IsSuccess)
            {
                // Failures are traced with the non-error tracer only here; the delete and save
                // actions also call TraceError.
                TraceHelper.TraceNonError(httpContext, methodName, "Error: " + model.ErrorMsg);

                // Errors are sent as KEY=value strings in DataSourceResult.Errors, so the grid's
                // error handler receives them instead of rows. A client parsing these depends on
                // the prefixes ERRORTYPE, PROCNAME, FriendlyMsg and ERRORMSG.
                var errors = new List<string>();
                errors.Add("ERRORTYPE=AJAX");
                errors.Add("PROCNAME=" + methodName);
                errors.Add("FriendlyMsg=" + model.FriendlyMsg);
                errors.Add("ERRORMSG=" + model.ErrorMsg);

                var result = new DataSourceResult { Errors = errors };
                return Json(result);
            }
            else
            {
                TraceHelper.TraceNonError(httpContext, methodName, "Success: " + model.SuccessMsg);

                // ToDataSourceResult applies the request's paging, sorting and filtering to the
                // full in-memory list. For example, with 45 rows and a page size of 20, page 3
                // returns 5 rows with Total 45.
                var result = Json(list.ToDataSourceResult(request));
                // Lifts the JavaScriptSerializer length limit so a large list is not rejected at
                // serialisation.
                result.MaxJsonLength = int.MaxValue;
                return result;
            }
        }


        /// <summary>
        /// Deletes one comment type by ID. The BaseViewModel is returned as JSON on both success
        /// and failure, so the client must read IsSuccess rather than rely on the HTTP status.
        /// </summary>
        [ValidateAntiForgeryToken]
        [HttpPost]
        public ActionResult ILPMaint_CommentType_AjaxDelete([DataSourceRequest] DataSourceRequest request, int ID)
        {
            String methodName = this.PathPost(_ClassName);

            var httpContext = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, methodName);

            // Deletes use CallType.Create for the redirect URLs, the same as saves.
            CallType callType = CallType.Create;

            if (!SecurityHelper.CheckUserAndPermission(httpContext, this, methodName, _StaffPermission))
            {
                return JavaScript(SecurityHelper.PermissionRedirectURL(this, _StaffPermission, callType));
            }

            if (!SecurityHelper.CheckUserAndPermission(httpContext, this, methodName, _AdminPermission))
            {
                return JavaScript(SecurityHelper.PermissionRedirectURL(this, _AdminPermission, callType));
            }

            if (!SecurityHelper.CheckLicenceProductOk(httpContext, this, methodName, Products.ILP))
            {
                return JavaScript(SecurityHelper.LicenceRedirectURL(this, Products.ILP, callType));
            }

            // model starts as successful. Each later stage runs only while IsSuccess is still
            // true, so the first failure's message is the one returned.
            BaseViewModel model = new BaseViewModel();
            model.IsSuccess = true;

            // Session parameters use the Create timeout type for this write.
            MGRHelper.SessionParams SessionInfo = SessionHelper.GetSessionParams(httpContext, MGRHelper.TimeoutTypes.Create);
            UserDetsDTO loginDetails = SecurityHelper.GetUserLoginDetails(httpContext);
            ILPMaintMGR manager = new ILPMaintMGR(SessionInfo);

            string userAsStr;
            int userID = -1;

            if (model.IsSuccess)
            {
                // The staff ID only gates the call: an empty StaffID stops the delete with the
                // missing-staff message.
                userAsStr = loginDetails.StaffID;
                if (string.IsNullOrEmpty(userAsStr))
                {
                    model.IsSuccess = false;
                    model.FriendlyMsg = model.ErrorMsg = _MissingStaffIdMsg;
                }
                else
                {
                    // The numeric UserId, not StaffID, is what the manager receives as the acting
                    // user. It stays -1 only on paths that never reach the manager.
                    userID = loginDetails.UserId;
                    int userLogin = Convert.ToInt32(userAsStr);
                    string staffName = loginDetails.UserName;
                }
            }

            // Checked after the staff check, so a missing staff ID takes priority. IDs of 0 or
            // below are rejected before any database call, for example ID=0 gives "ID must be
            // greater than 0".
            if (model.IsSuccess && ID <= 0)
            {
                model.IsSuccess = false;
                model.ErrorMsg = "ID must be greater than 0";
                model.FriendlyMsg = "ID must be greater than 0";
            }

            if (model.IsSuccess)
            {
                try
                {
                    // When the manager reports failure without throwing, its messages replace the
                    // model's and IsSuccess is cleared.
                    var result = manager.DeleteCommentTypeItem(userID, ID);

                    if (result.Success)
                        model.SuccessMsg = "Comment Type Deleted";
                    else
                    {
                        model.IsSuccess = false;
                        model.FriendlyMsg = result.FriendlyMsg;
                        model.ErrorMsg = result.ErrMsg;
                    }
                }
                catch (SqlException exp)
                {
                    model.IsSuccess = false;
                    model.FriendlyMsg = "A SQL error occured Deleting the ILP Comment Type";
                    model.ErrorMsg = exp.Message;
                }

            }

            // Both branches serialise the same BaseViewModel; only the trace calls differ.
            if (model.IsSuccess)
            {
                TraceHelper.TraceNonError(httpContext, methodName, "Success: " + model.SuccessMsg);
                return Json(model, JsonRequestBehavior.AllowGet);
            }
            else
            {
                // The failure is written to both the non-error trace and the error trace, with the
                // friendly text followed by " Error=" and the technical text.
                var traceMsg = model.FriendlyMsg + " Error=" + model.ErrorMsg;
                TraceHelper.TraceNonError(httpContext, methodName, traceMsg);
                TraceHelper.TraceError(httpContext, methodName, traceMsg, null);

                return Json(model, JsonRequestBehavior.AllowGet);
            }

        }

        /// <summary>
        /// Inserts or updates a comment type. An id of 0 or below means a new row, and isFAO and
        /// defaultStaffId go to the manager unchecked.
        /// </summary>
        [ValidateAntiForgeryToken]
        [HttpPost]
        public ActionResult ILPMaint_CommentType_AjaxUpdate([DataSourceRequest] DataSourceRequest request,
                                                            int id, string description, bool isFAO, string emailNotifications,
                                                            int defaultStaffId, bool isActive, int orderBy)
        {
            String methodName = this.PathPost(_ClassName);

            var httpContext = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, methodName);

            // CallType.Create is passed to the redirects for both insert and update.
            CallType callType = CallType.Create;

            if (!SecurityHelper.CheckUserAndPermission(httpContext, this, methodName, _StaffPermission))
            {
                return JavaScript(SecurityHelper.PermissionRedirectURL(this, _StaffPermission, callType));
            }

            if (!SecurityHelper.CheckUserAndPermission(httpContext, this, methodName, _AdminPermission))
            {
                return JavaScript(SecurityHelper.PermissionRedirectURL(this, _AdminPermission, callType));
            }

            if (!SecurityHelper.CheckLicenceProductOk(httpContext, this, methodName, Products.ILP))
            {
                return JavaScript(SecurityHelper.LicenceRedirectURL(this, Products.ILP, callType));
            }

            BaseViewModel model = new BaseViewModel();
            model.IsSuccess = true;

            MGRHelper.SessionParams SessionInfo = SessionHelper.GetSessionParams(httpContext, MGRHelper.TimeoutTypes.Create);
            UserDetsDTO loginDetails = SecurityHelper.GetUserLoginDetails(httpContext);
            ILPMaintMGR manager = new ILPMaintMGR(SessionInfo);

            string userAsStr;
            int userID = -1;

            if (model.IsSuccess)
            {
                // Same staff gate as delete: StaffID must be non-empty, and UserId becomes the
                // acting user passed to the save.
                userAsStr = loginDetails.StaffID;
                if (string.IsNullOrEmpty(userAsStr))
                {
                    model.IsSuccess = false;
                    model.FriendlyMsg = model.ErrorMsg = _MissingStaffIdMsg;
                }
                else
                {
                    userID = loginDetails.UserId;
                    int userLogin = Convert.ToInt32(userAsStr);
                    string staffName = loginDetails.UserName;
                }
            }

            // The rules form one else-if chain, so only the first failing rule is reported. The
            // email list is checked only when the description passes.
            if (model.IsSuccess)
            {

                //Add any custom Validation to Save 
                if (description == "TEST_ERROR")
                {
                    // An exact, case-sensitive match of "TEST_ERROR" forces a failure response
                    // without touching the database.
                    model.IsSuccess = false;
                    model.ErrorMsg = "Test Error from ILPMaint_CommentType_AjaxUpdate";
                    model.FriendlyMsg = "Test Error from ILPMaint_CommentType_AjaxUpdate";
                }
                else if (string.IsNullOrEmpty(description))
                {
                    // Null or empty descriptions are rejected, but whitespace-only text passes
                    // this check.
                    model.IsSuccess = false;
                    model.ErrorMsg = model.FriendlyMsg = "Please enter the 'Description'";
                }
                else if (!string.IsNullOrEmpty(emailNotifications))
                {
                    //we need to check that email notifications enterd are valid
                    //we only need to do this if there are actually some values in the string

                    emailNotifications = emailNotifications.Replace("\n", "");


                    var emailAddresses = emailNotifications.Split(';');

                    // The loop stops at the first bad entry, so only one address is ever reported.
                    foreach (var emailAddress in emailAddresses)
                    {
                        if (string.IsNullOrEmpty(emailAddress))
                        {
                            model.IsSuccess = false;
                            model.ErrorMsg = model.FriendlyMsg = "Email address is missing";
                            break;
                        }
                        else
                        {
                            try
                            {
                                var emailChecker = new System.Net.Mail.MailAddress(emailAddress);
                            }
                            catch (FormatException)
                            {
                                model.IsSuccess = false;
                                model.ErrorMsg = model.FriendlyMsg = "Email address (" + emailAddress + ") is invalid";
                                break;
                            }
                        }
                    }
                }
            }

            if (model.IsSuccess)
            {
                try
                {
                    // The save mode follows the id alone: id 0 or -1 gives INSERT, and id 7 gives
                    // UPDATE of row 7.
                    string saveType = "UPDATE";
                    if (id <= 0)
                        saveType = "INSERT";

                    // The newline-stripped email list is passed, not the value as posted.
                    var result = manager.SaveCommentTypeItem(saveType, userID, id,
                                                                        description,
                                                                        isFAO, emailNotifications,
                                                                        defaultStaffId,
                                                                        isActive, orderBy);

                    if (result.Success)
                    {
                        // ResultID decides the message. A value of 0 or below means nothing
                        // changed. A positive value with id ≤ 0 means a new row, for example id 0
                        // and ResultID 12 gives "Created". Otherwise the row was updated.
                        if (result.ResultID <= 0)
                            model.SuccessMsg = "There are No changes to Save";
                        else if (result.ResultID > 0 && id <= 0)
                        {
                            // ResultID is kept on the model but is not part of the JSON returned
                            // below.
                            model.ResultID = result.ResultID;
                            model.SuccessMsg = "Comment Type Created";
                        }
                        else if (result.ResultID > 0)
                        {
                            model.ResultID = result.ResultID;
                            model.SuccessMsg = "Comment Type Updated";
                        }

                    }
                    else
                    {
                        model.IsSuccess = false;
                        model.FriendlyMsg = result.FriendlyMsg;
                        model.ErrorMsg = result.ErrMsg;
                    }

                }
                catch (SqlException exp)
                {
                    // Only SqlException is caught, with its message kept as the technical error.
                    model.IsSuccess = false;
                    model.FriendlyMsg = "A SQL error occured Updating the ILP Comment Type";
                    model.ErrorMsg = exp.Message;
                }

            }

            if (model.IsSuccess)
            {
                // This JsonResult is itself passed to Json, so the serialised object is the
                // JsonResult's properties. The flag sits under its Data member, and the SuccessMsg
                // text goes only to the trace.
                var jResult = new JsonResult
                {
                    Data = new { ISSUCCESS = true },
                    JsonRequestBehavior = JsonRequestBehavior.AllowGet,
                    MaxJsonLength = Int32.MaxValue
                };

                TraceHelper.TraceNonError(httpContext, methodName, "Success: " + model.SuccessMsg);
                return Json(jResult, JsonRequestBehavior.AllowGet);
            }
            else
            {
                var traceMsg = model.FriendlyMsg + " Error=" + model.ErrorMsg;
                TraceHelper.TraceNonError(httpContext, methodName, traceMsg);
                TraceHelper.TraceError(httpContext, methodName, traceMsg, null);
                // On failure the client receives ISSUCCESS false plus both messages, under the
                // Data member of the serialised JsonResult.
                var jResult = new JsonResult
                {
                    Data = new { ISSUCCESS = false, ERRORMSG = model.ErrorMsg, FRIENDLYMSG = model.FriendlyMsg },
                    JsonRequestBehavior = JsonRequestBehavior.AllowGet,
                    MaxJsonLength = Int32.MaxValue
                };
                return Json(jResult, JsonRequestBehavior.AllowGet);
            }
        }

        #endregion
        #region ILPMaint - Comment Reason

        /// <summary>
        /// Grid read for comment reasons. It follows the same gate, year check and response format
        /// as the comment type read.
        /// </summary>
        [ValidateAntiForgeryToken]
        [HttpPost]
        public ActionResult ILPMaint_CommentReason_AjaxRead([DataSourceRequest] DataSourceRequest request)
        {
            String methodName = this.PathGet(_ClassName);

            var httpContext = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, methodName);

            CallType callType = CallType.Read;

            if (!SecurityHelper.CheckUserAndPermission(httpContext, this, methodName, _StaffPermission))
            {
                return JavaScript(SecurityHelper.PermissionRedirectURL(this, _StaffPermission, callType));
            }

            if (!SecurityHelper.CheckUserAndPermission(httpContext, this, methodName, _AdminPermission))
            {
                return JavaScript(SecurityHelper.PermissionRedirectURL(this, _AdminPermission, callType));
            }

            if (!SecurityHelper.CheckLicenceProductOk(httpContext, this, methodName, Products.ILP))
            {
                return JavaScript(SecurityHelper.LicenceRedirectURL(this, Products.ILP, callType));
            }

            var response = new BaseViewModel();
            var model = new BaseViewModel();
            var list = new List<ILPMaintCommentReasonViewModel>();


            // As for comment types, an empty selected year in SystemCache stops the load before
            // the manager is called.
            if (string.IsNullOrEmpty(SystemCache.GetSelectedYear()))
            {
                model.IsSuccess = false;
                model.ErrorMsg = model.FriendlyMsg = _MissingAcademicYearMsg;
            }
            else
            {
                var manager = new ILPMaintMGR(SessionHelper.GetSessionParams(httpContext, MGRHelper.TimeoutTypes.Read));
                var dtoList = manager.LoadCommentReasonData();
                if (dtoList.Success)
                {
                    foreach (var dto in dtoList.DTOlist)
                    {
                        // Colour is read here, but the reason save below accepts no colour, so it
                        // is shown in the grid but never written by this controller.
                        var viewModel = new ILPMaintCommentReasonViewModel()
                        {
                            ID = dto.ID,
                            Description = dto.Description,
                            Colour = dto.Colour,
                            OrderBy = dto.OrderBy,
                            IsActive = dto.IsActive
                        };
                        list.Add(viewModel);
                    }
                    model.IsSuccess = true;
                    // The count reports all loaded reasons before the grid's paging is applied.
                    model.SuccessMsg = String.Format("Loaded {0} CommentReason records", dtoList.DTOlist.Count);
                }
                else
                {
                    model.IsSuccess = false;
                    model.ErrorMsg = dtoList.ErrMsg;
                    model.FriendlyMsg = dtoList.FriendlyMsg;
                }
            }

            if (!model.IsSuccess)
            {
                TraceHelper.TraceNonError(httpContext, methodName, "Error: " + model.ErrorMsg);

                // Error strings use the same KEY=value prefixes as the comment type read, so one
                // client handler can parse both.
                var errors = new List<string>();
                errors.Add("ERRORTYPE=AJAX");
                errors.Add("PROCNAME=" + methodName);
                errors.Add("FriendlyMsg=" + model.FriendlyMsg);
                errors.Add("ERRORMSG=" + model.ErrorMsg);

                var result = new DataSourceResult { Errors = errors };
                return Json(result);
            }
            else
            {
                TraceHelper.TraceNonError(httpContext, methodName, "Success: " + model.SuccessMsg);

                // Paging, sorting and filtering from the grid request are applied in memory to the
                // whole loaded list.
                var result = Json(list.ToDataSourceResult(request));
                result.MaxJsonLength = int.MaxValue;
                return result;
            }
        }


        /// <summary>
        /// Deletes one comment reason by ID, returning the BaseViewModel as JSON whether or not it
        /// succeeds.
        /// </summary>
        [ValidateAntiForgeryToken]
        [HttpPost]
        public ActionResult ILPMaint_CommentReason_AjaxDelete([DataSourceRequest] DataSourceRequest request, int ID)
        {
            String methodName = this.PathPost(_ClassName);

            var httpContext = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, methodName);

            CallType callType = CallType.Create;

            if (!SecurityHelper.CheckUserAndPermission(httpContext, this, methodName, _StaffPermission))
            {
                return JavaScript(SecurityHelper.PermissionRedirectURL(this, _StaffPermission, callType));
            }

            if (!SecurityHelper.CheckUserAndPermission(httpContext, this, methodName, _AdminPermission))
            {
                return JavaScript(SecurityHelper.PermissionRedirectURL(this, _AdminPermission, callType));
            }

            if (!SecurityHelper.CheckLicenceProductOk(httpContext, this, methodName, Products.ILP))
            {
                return JavaScript(SecurityHelper.LicenceRedirectURL(this, Products.ILP, callType));
            }

            BaseViewModel model = new BaseViewModel();
            model.IsSuccess = true;

            MGRHelper.SessionParams SessionInfo = SessionHelper.GetSessionParams(httpContext, MGRHelper.TimeoutTypes.Create);
            UserDetsDTO loginDetails = SecurityHelper.GetUserLoginDetails(httpContext);
            ILPMaintMGR manager = new ILPMaintMGR(SessionInfo);

            string userAsStr;
            int userID = -1;

            if (model.IsSuccess)
            {
                // An empty StaffID stops the delete. Otherwise UserId is what goes to the manager.
                userAsStr = loginDetails.StaffID;
                if (string.IsNullOrEmpty(userAsStr))
                {
                    model.IsSuccess = false;
                    model.FriendlyMsg = model.ErrorMsg = _MissingStaffIdMsg;
                }
                else
                {
                    userID = loginDetails.UserId;
                    int userLogin = Convert.ToInt32(userAsStr);
                    string staffName = loginDetails.UserName;
                }
            }

            // A non-positive ID is rejected only if the staff check passed, so that check's
            // message takes precedence.
            if (model.IsSuccess && ID <= 0)
            {
                model.IsSuccess = false;
                model.ErrorMsg = "ID must be greater than 0";
                model.FriendlyMsg = "ID must be greater than 0";
            }

            if (model.IsSuccess)
            {
                try
                {
                    // A manager result with Success false copies its messages. A thrown
                    // SqlException is caught below with a fixed friendly message.
                    var result = manager.DeleteCommentReasonItem(userID, ID);

                    if (result.Success)
                        model.SuccessMsg = "Comment Reason Deleted";
                    else
                    {
                        model.IsSuccess = false;
                        model.FriendlyMsg = result.FriendlyMsg;
                        model.ErrorMsg = result.ErrMsg;
                    }
                }
                catch (SqlException exp)
                {
                    model.IsSuccess = false;
                    model.FriendlyMsg = "A SQL error occured Deleting the ILP Comment Reason";
                    model.ErrorMsg = exp.Message;
                }

            }

            // The same model object is serialised on both branches, and only the traces differ.
            if (model.IsSuccess)
            {
                TraceHelper.TraceNonError(httpContext, methodName, "Success: " + model.SuccessMsg);
                return Json(model, JsonRequestBehavior.AllowGet);
            }
            else
            {
                var traceMsg = model.FriendlyMsg + " Error=" + model.ErrorMsg;
                TraceHelper.TraceNonError(httpContext, methodName, traceMsg);
                TraceHelper.TraceError(httpContext, methodName, traceMsg, null);

                return Json(model, JsonRequestBehavior.AllowGet);
            }

        }

        /// <summary>
        /// Inserts or updates a comment reason, taking only the description, the active flag and
        /// the order. An id of 0 or below creates a new row.
        /// </summary>
        [ValidateAntiForgeryToken]
        [HttpPost]
        public ActionResult ILPMaint_CommentReason_AjaxUpdate([DataSourceRequest] DataSourceRequest request,
                                                            int id, string description,
                                                            bool isActive, int orderBy)
        {
            String methodName = this.PathPost(_ClassName);

            var httpContext = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, methodName);

            CallType callType = CallType.Create;

            if (!SecurityHelper.CheckUserAndPermission(httpContext, this, methodName, _StaffPermission))
            {
                return JavaScript(SecurityHelper.PermissionRedirectURL(this, _StaffPermission, callType));
            }

            if (!SecurityHelper.CheckUserAndPermission(httpContext, this, methodName, _AdminPermission))
            {
                return JavaScript(SecurityHelper.PermissionRedirectURL(this, _AdminPermission, callType));
            }

            if (!SecurityHelper.CheckLicenceProductOk(httpContext, this, methodName, Products.ILP))
            {
                return JavaScript(SecurityHelper.LicenceRedirectURL(this, Products.ILP, callType));
            }

            BaseViewModel model = new BaseViewModel();
            model.IsSuccess = true;

            MGRHelper.SessionParams SessionInfo = SessionHelper.GetSessionParams(httpContext, MGRHelper.TimeoutTypes.Create);
            UserDetsDTO loginDetails = SecurityHelper.GetUserLoginDetails(httpContext);
            ILPMaintMGR manager = new ILPMaintMGR(SessionInfo);

            string userAsStr;
            int userID = -1;

            if (model.IsSuccess)
            {
                // The same staff gate as the other write actions, with UserId becoming the acting
                // user for the save.
                userAsStr = loginDetails.StaffID;
                if (string.IsNullOrEmpty(userAsStr))
                {
                    model.IsSuccess = false;
                    model.FriendlyMsg = model.ErrorMsg = _MissingStaffIdMsg;
                }
                else
                {
                    userID = loginDetails.UserId;
                    int userLogin = Convert.ToInt32(userAsStr);
                    string staffName = loginDetails.UserName;
                }
            }

            // Reasons have only the description rules: the exact "TEST_ERROR" value fails on
            // purpose, and null or empty text is rejected.
            if (model.IsSuccess)
            {
                //Add any custom Validation to Save 
                if (description == "TEST_ERROR")
                {
                    model.IsSuccess = false;
                    model.ErrorMsg = "Test Error from ILPMaint_CommentReason_AjaxUpdate";
                    model.FriendlyMsg = "Test Error from ILPMaint_CommentReason_AjaxUpdate";
                }
                else if (string.IsNullOrEmpty(description))
                {
                    model.IsSuccess = false;
                    model.ErrorMsg = model.FriendlyMsg = "Please enter the 'Description'";
                }
            }

            if (model.IsSuccess)
            {
                try
                {
                    // The mode again follows the id alone, for example id 0 gives INSERT and id 3
                    // gives UPDATE.
                    string saveType = "UPDATE";
                    if (id <= 0)
                        saveType = "INSERT";

                    var result = manager.SaveCommentReasonItem(saveType, userID, id,
                                                                        description,
                                                                        isActive, orderBy);

                    if (result.Success)
                    {
                        // A ResultID of 0 or below gives "No changes". A positive ResultID with id
                        // ≤ 0 gives "Created", and otherwise "Updated".
                        if (result.ResultID <= 0)
                            model.SuccessMsg = "There are No changes to Save";
                        else if (result.ResultID > 0 && id <= 0)
                        {
                            model.ResultID = result.ResultID;
                            model.SuccessMsg = "Comment Reason Created";
                        }
                        else if (result.ResultID > 0)
                        {
                            model.ResultID = result.ResultID;
                            model.SuccessMsg = "Comment Reason Updated";
                        }

                    }
                    else
                    {
                        model.IsSuccess = false;
                        model.FriendlyMsg = result.FriendlyMsg;
                        model.ErrorMsg = result.ErrMsg;
                    }

                }
                catch (SqlException exp)
                {
                    // A SqlException becomes a failure with a fixed friendly message and the
                    // exception text as the error.
                    model.IsSuccess = false;
                    model.FriendlyMsg = "A SQL error occured Updating the ILP Comment Reason";
                    model.ErrorMsg = exp.Message;
                }

            }

            if (model.IsSuccess)
            {
                // As with comment types, the wrapping JsonResult is what gets serialised, so the
                // ISSUCCESS flag is nested under Data.
                var jResult = new JsonResult
                {
                    Data = new { ISSUCCESS = true },
                    JsonRequestBehavior = JsonRequestBehavior.AllowGet,
                    MaxJsonLength = Int32.MaxValue
                };

                TraceHelper.TraceNonError(httpContext, methodName, "Success: " + model.SuccessMsg);
                return Json(jResult, JsonRequestBehavior.AllowGet);
            }
            else
            {
                var traceMsg = model.FriendlyMsg + " Error=" + model.ErrorMsg;
                TraceHelper.TraceNonError(httpContext, methodName, traceMsg);
                TraceHelper.TraceError(httpContext, methodName, traceMsg, null);
                // The failure payload carries ERRORMSG and FRIENDLYMSG alongside ISSUCCESS false,
                // after both traces have been written.
                var jResult = new JsonResult
                {
                    Data = new { ISSUCCESS = false, ERRORMSG = model.ErrorMsg, FRIENDLYMSG = model.FriendlyMsg },
                    JsonRequestBehavior = JsonRequestBehavior.AllowGet,
                    MaxJsonLength = Int32.MaxValue
                };
                return Json(jResult, JsonRequestBehavior.AllowGet);
            }
        }

        #endregion
    }
}
