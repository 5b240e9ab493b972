/*
 * Backs the ILP maintenance admin screens: two Kendo grid Ajax endpoints read meeting type rows
 * and save a record through ILPMaintMGR, and private helpers build fixed drop-down lists and
 * permission grids. Both endpoints follow the same sequence. They set up the session, run the
 * staff, admin and licence checks in that order, and do their work while recording the outcome in
 * a BaseViewModel. They then trace the result and return either data or a DataSourceResult whose
 * Errors hold key=value strings. The permission helpers pivot group-and-type permission records
 * into one row per group, with up to ten numbered type columns.
 */
using BrileDor.BL.Extensions;
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;
using Kendo.Mvc.Extensions;
using Kendo.Mvc.UI;
using BrileDor.Models;
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Linq;
using System.Web;
using System.Web.Mvc;
using TC.DAL.DataMGT;
using static TC.DAL.Utils.OGWPermission;
using TC.DAL.DataMGT.DTO;
using BrileDor.Helpers;
using BrileDor.Cache;
using static TC.DALHelpers.MGRHelper;
using System.Net.Http.Headers;
using System.Data;
using System.Web.UI;
using System.Net.Sockets;
using System.Web.UI.WebControls.WebParts;
using System.Web.Security;
using TC.DAL.Utils;

namespace BrileDor.Controllers
{
    public partial class AdminILPController : Controller
    {
        #region AjaxRead and AjaxUpdate
        /// <summary>
        /// Read endpoint for the meeting type grid. Because of the anti-forgery attribute, the
        /// grid's data source must post the token with every read. On success the reply is the
        /// mapped list shaped by the Kendo request; on failure it is a DataSourceResult that
        /// carries only errors.
        /// </summary>
        [ValidateAntiForgeryToken]
        [HttpPost]
        public ActionResult ILPMaint_MeetingType_AjaxRead([DataSourceRequest] DataSourceRequest request)
        {            
            // procName names this action in every trace entry and security call below.
            string procName = this.PathGet(_ClassName);
            HttpContext httpContext = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, procName);
            CallType ct = CallType.IsAjax;

            // The first failing check ends the request with a JavaScript result built from the
            // redirect URL for that permission or product. Later checks, the year test and the
            // data load then never run.
            if (!SecurityHelper.CheckUserAndPermission(httpContext, this, procName, _StaffPermission))
            {
                return JavaScript(SecurityHelper.PermissionRedirectURL(this, _StaffPermission, ct));
            }

            if (!SecurityHelper.CheckUserAndPermission(httpContext, this, procName, _AdminPermission))
            {
                return JavaScript(SecurityHelper.PermissionRedirectURL(this, _AdminPermission, ct));
            }

            if (!SecurityHelper.CheckLicenceProductOk(httpContext, this, procName, Products.ILP))
            {
                return JavaScript(SecurityHelper.LicenceRedirectURL(this, Products.ILP, ct));
            }

            // bvm gathers success and error text only; the rows themselves go into data.
            BaseViewModel bvm = new BaseViewModel();
            List<ILPMaintMeetingTypeViewModel> data = new List<ILPMaintMeetingTypeViewModel>();

            // With no academic year selected, nothing is loaded. The request fails with
            // _MissingAcademicYearMsg and leaves through the error branch below.
            if (string.IsNullOrEmpty(SystemCache.GetSelectedYear()))
            {
                bvm.IsSuccess = false;
                bvm.ErrorMsg = bvm.FriendlyMsg = _MissingAcademicYearMsg;
            }
            else
            {
                ILPMaintMGR cmgr = new ILPMaintMGR(SessionHelper.GetSessionParams(httpContext));
                // The meeting type rows arrive as comment-type DTOs and are copied field by field
                // into grid view models.
                ILPMaintCommentTypeListDTO mtlist = cmgr.LoadMeetingTypeData();
                

                // On a failed load, the manager's technical and friendly messages are passed
                // through unchanged. An empty but successful list still counts as success.
                if (mtlist.Success)
                {
                    foreach (ILPMaintCommentTypeDTO dto in mtlist.DTOlist)
                    {
                        ILPMaintMeetingTypeViewModel vm = new ILPMaintMeetingTypeViewModel();
                        vm.ID = dto.ID;
                        vm.Description = dto.Description;
                        vm.CanBulkCreateInWeb = dto.CanBulkCreateInWeb;
                        vm.OneMeetingTypePerStudent = dto.OneMeetingTypePerStudent;
                        vm.OrderBy = dto.OrderBy;
                        vm.IsActive = dto.IsActive;

                        data.Add(vm);
                    }

                    bvm.IsSuccess = true;
                    // For example, 4 DTOs give "Loaded 4 CommentType records". This text only
                    // reaches the trace, not the client.
                    bvm.SuccessMsg = string.Format("Loaded {0} CommentType records", mtlist.DTOlist.Count);
                }
                else
                {
                    bvm.IsSuccess = false;
                    bvm.ErrorMsg = mtlist.ErrMsg;
                    bvm.FriendlyMsg = mtlist.FriendlyMsg;
                }
            }

            // On failure no rows are sent. The errors travel as key=value strings in
            // DataSourceResult.Errors so the grid's error handler can split and show them.
            if (!bvm.IsSuccess)
            {                
                TraceHelper.TraceNonError(httpContext, procName, "Error: " + bvm.ErrorMsg);

                List<string> errors = new List<string>();
                errors.Add("ERRORTYPE=AJAX");
                errors.Add("PROCNAME=" + procName);
                errors.Add("FriendlyMsg=" + bvm.FriendlyMsg);
                errors.Add("ERRORMSG=" + bvm.ErrorMsg);

                // Only Errors is set, so the grid receives no data along with the failure.
                var result = new DataSourceResult { Errors = errors };
                
                return Json(result);
            }
            else
            {
                // Success
                TraceHelper.TraceNonError(httpContext, procName, "Success: " + bvm.SuccessMsg);
                // ToDataSourceResult applies the grid's paging, sorting, filtering and grouping to
                // the full in-memory list. Every row is therefore loaded on each read, and the
                // request only shapes the reply.
                var specificJsonResult = Json(data.ToDataSourceResult(request));
                // Raising MaxJsonLength removes JsonResult's default length cap, so a long list is
                // not refused while it is being serialized.
                specificJsonResult.MaxJsonLength = int.MaxValue;
                return specificJsonResult;
            }
        }  // ILPMaint_MeetingType_AjaxRead

        /// <summary>
        /// Save endpoint for the grid. It binds an ILPMaintCategoryViewModel and writes it through
        /// SaveCategoryData, inserting or updating according to the ID. On success it returns the
        /// success message as a JSON string; otherwise it returns a DataSourceResult with errors.
        /// </summary>
        [ValidateAntiForgeryToken]
        [HttpPost]
        public ActionResult ILPMaint_MeetingType_AjaxUpdate([DataSourceRequest] DataSourceRequest request, ILPMaintCategoryViewModel vm)
        {
            string procName = this.PathPost(_ClassName);
            HttpContext httpContext = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, procName);
            CallType ct = CallType.IsAjax;

            if (!SecurityHelper.CheckUserAndPermission(httpContext, this, procName, _StaffPermission))
            {
                return JavaScript(SecurityHelper.PermissionRedirectURL(this, _StaffPermission, ct));
            }

            if (!SecurityHelper.CheckUserAndPermission(httpContext, this, procName, _AdminPermission))
            {
                return JavaScript(SecurityHelper.PermissionRedirectURL(this, _AdminPermission, ct));
            }

            if (!SecurityHelper.CheckLicenceProductOk(httpContext, this, procName, Products.ILP))
            {
                return JavaScript(SecurityHelper.LicenceRedirectURL(this, Products.ILP, ct));
            }

            BaseViewModel bvm = new BaseViewModel();            
            // bvm starts as successful. Each later stage runs only while IsSuccess is still true,
            // so the first stage that fails sets the messages that get reported.
            bvm.IsSuccess = true;

            if (ModelState.IsValid)
            {
                // This endpoint asks for session parameters with the short timeout, while the read
                // uses the default call.
                TC.DALHelpers.MGRHelper.SessionParams sp = SessionHelper.GetSessionParams(httpContext, TimeoutTypes.ShortTimeout);

                // The login details supply the user counter passed to the save as the user making
                // the change.
                TC.DAL.DataMGT.DTO.UserDetsDTO udDTO = SecurityHelper.GetUserLoginDetails(httpContext);
                
                ILPMaintMGR mgr = new ILPMaintMGR(sp);

                // The value -1 remains only when the staff step fails, and in that case the save
                // never runs.
                int usrCounter = -1;
                if (bvm.IsSuccess)
                {
                    string sStaffID = udDTO.StaffID;
                    // A logged-in user without a StaffID cannot save, and the request fails with
                    // _MissingStaffIdMsg.
                    if (string.IsNullOrEmpty(sStaffID))
                    {
                        bvm.IsSuccess = false;
                        bvm.FriendlyMsg = bvm.ErrorMsg = _MissingStaffIdMsg;
                    }
                    else
                    {
                        usrCounter = udDTO.UserId;
                        // A non-numeric StaffID makes Convert.ToInt32 throw a FormatException
                        // here. This happens outside the try block below, whose only catch handles
                        // SqlException.
                        int staffID = Convert.ToInt32(sStaffID);
                        string staffName = udDTO.UserName;
                    }
                }

                if (bvm.IsSuccess)
                {
                    // A Name of exactly "TEST_ERROR" forces the failure path with a fixed message,
                    // which exercises the grid's error display without touching the database. A
                    // null or empty Name is rejected next.
                    if (vm.Name == "TEST_ERROR")
                    {
                        bvm.IsSuccess = false;
                        bvm.ErrorMsg = "Test Error from ILPMaint_Categories_AjaxUpdate";
                        bvm.FriendlyMsg = "Test Error from ILPMaint_Categories_AjaxUpdate";
                    }
                    else if (string.IsNullOrEmpty(vm.Name))
                    {
                        bvm.IsSuccess = false;
                        bvm.ErrorMsg = "Please enter a 'Name'";
                        bvm.FriendlyMsg = "Please enter a 'Name'";
                    }
                }

                if (bvm.IsSuccess)
                {
                    try
                    {
                        string saveMode = "UPDATE";
                        // An ID of zero or less marks a new row. For example, ID 0 gives "INSERT"
                        // and ID 17 gives "UPDATE".
                        if (vm.ID <= 0)
                        {
                            saveMode = "INSERT";
                        }
                        // The manager's Success flag and ResultID decide the outcome. Only a
                        // SqlException is turned into an error message; any other exception leaves
                        // the method.
                        BaseDTO ds = mgr.SaveCategoryData(saveMode, usrCounter, vm.ID, vm.Name, vm.Description, vm.HeadingColour, vm.IsActive, vm.OrderBy);

                        if (ds.Success)
                        {
                            // A successful save with a ResultID of zero or less still counts as
                            // success and reports that nothing changed. A positive ResultID is
                            // kept in bvm, and the message depends on whether the incoming ID
                            // marked a new row.
                            if (ds.ResultID <= 0)
                            {
                                bvm.SuccessMsg = "There are No changes to Save";                                
                            }
                            else if (ds.ResultID > 0)
                            {
                                bvm.ResultID = ds.ResultID;
                                if (vm.ID <= 0)
                                {
                                    bvm.SuccessMsg = "ILP Category Created";
                                }
                                else
                                {
                                    bvm.SuccessMsg = "ILP Category Updated";
                                }
                            }
                        }
                        else
                        {
                            // A save the manager reports as failed passes its friendly and
                            // technical messages straight to the client.
                            bvm.IsSuccess = false;
                            bvm.FriendlyMsg = ds.FriendlyMsg;
                            bvm.ErrorMsg = ds.ErrMsg;
                        }
                    }
                    catch (SqlException sqlDBException)
                    {
                        bvm.IsSuccess = false;
                        // The SQL exception's own message becomes the technical text, while the
                        // friendly text stays fixed.
                        bvm.FriendlyMsg = "A SQL error occured Updating the ILP Category";
                        bvm.ErrorMsg = sqlDBException.Message;
                    }
                }
            }

            else
            {
                bvm.IsSuccess = false;

                bvm.ErrorMsg = "Invalid Data:";
                // Every model-binding error is appended after a space. For example, the errors
                // "Name required" and "Too long" give "Invalid Data: Name required Too long", and
                // the same text is used as the friendly message.
                foreach (var error in ModelState.Values.SelectMany(v => v.Errors))
                {
                    bvm.ErrorMsg += " ";
                    bvm.ErrorMsg += error.ErrorMessage;
                }
                bvm.FriendlyMsg = bvm.ErrorMsg;
            }

            if (bvm.IsSuccess)
            {
                TraceHelper.TraceNonError(httpContext, procName, "Success: " + bvm.SuccessMsg);
                // On success the client receives a bare JSON string rather than a
                // DataSourceResult.
                return Json(bvm.SuccessMsg);
            }
            else
            {
                // The failure message joins the friendly and technical text, and the same text is
                // written to both the non-error trace and the error trace.
                string msg = bvm.FriendlyMsg + " Error=" + bvm.ErrorMsg;
                TraceHelper.TraceNonError(httpContext, procName, msg);
                TraceHelper.TraceError(httpContext, procName, msg);

                List<string> errors = new List<string>();
                // ERRORTYPE=UPDATE separates save failures from the read endpoint's AJAX failures
                // in the same key=value format.
                errors.Add("ERRORTYPE=UPDATE");
                errors.Add("PROCNAME=" + procName);
                errors.Add("FRIENDLYMSG=" + bvm.FriendlyMsg);
                errors.Add("ERRORMSG=" + bvm.ErrorMsg);
                var ds = new DataSourceResult { Errors = errors };
                return Json(ds);
            }
        }  // ILPMaint_MeetingType_AjaxUpdate
        
        #endregion

        #region Load and Save Methods
        #region Search Item Methods
        /// <summary>
        /// Fixed AND/OR choice for joining filter conditions, with ids 1 and 2 and both Cargo
        /// fields empty.
        /// </summary>
        private List<ListItemViewModel> LoadFilterAndOrDDL()
        {
            List<ListItemViewModel> lst = new List<ListItemViewModel>();

            ListItemViewModel livmAnd = new ListItemViewModel { IdValue = 1, TextValue = "AND", Cargo1 = "", Cargo2 = "" };
            ListItemViewModel livmOr = new ListItemViewModel { IdValue = 2, TextValue = "OR", Cargo1 = "", Cargo2 = "" };

            lst.Add(livmAnd);
            lst.Add(livmOr);

            return lst;
        }
        /// <summary>
        /// The first entry, id -1, is the "&lt;Enter Value&gt;" prompt, where the user types a
        /// literal value. Ids 1 to 3 are brace-wrapped tokens, and Cargo1 holds the help text shown
        /// for each. Cargo2 is empty throughout.
        /// </summary>
        private List<ListItemViewModel> LoadFilterFixedValuesDDL()
        {
            List<ListItemViewModel> lst = new List<ListItemViewModel>();

            ListItemViewModel livm0 = new ListItemViewModel { IdValue = -1, TextValue = "<Enter Value>", Cargo1 = "Enter the value to filter on", Cargo2 = "" };
            ListItemViewModel livm1 = new ListItemViewModel { IdValue = 1, TextValue = "{AcademicYearID}", Cargo1 = "The currently selected Academic Year ID e.g. 25/26", Cargo2 = "" };
            ListItemViewModel livm2 = new ListItemViewModel { IdValue = 2, TextValue = "{AcademicYear}", Cargo1 = "The currently selected Academic Year e.g. 2526", Cargo2 = "" };
            ListItemViewModel livm3 = new ListItemViewModel { IdValue = 3, TextValue = "{StudentRef}", Cargo1 = "The currently selected Student Reference", Cargo2 = "" };

            lst.Add(livm0);
            lst.Add(livm1);
            lst.Add(livm2);
            lst.Add(livm3);

            return lst;
        }
        /// <summary>
        /// Seven comparison operators in a fixed order with ids 1 to 7. Cargo1 repeats the id as a
        /// string and Cargo2 gives the wording; the "Like" entry notes that it uses the % wildcard.
        /// </summary>
        private List<ListItemViewModel> LoadFilterOperatorsDDL()
        {
            List<ListItemViewModel> lst = new List<ListItemViewModel>();

            ListItemViewModel livm1 = new ListItemViewModel { IdValue = 1, TextValue = "=", Cargo1 = "1", Cargo2 = "Equals" };
            ListItemViewModel livm2 = new ListItemViewModel { IdValue = 2, TextValue = ">", Cargo1 = "2", Cargo2 = "Greater than" };
            ListItemViewModel livm3 = new ListItemViewModel { IdValue = 3, TextValue = "<", Cargo1 = "3", Cargo2 = "Less than" };
            ListItemViewModel livm4 = new ListItemViewModel { IdValue = 4, TextValue = "<>", Cargo1 = "4", Cargo2 = "Not equal to" };
            ListItemViewModel livm5 = new ListItemViewModel { IdValue = 5, TextValue = ">=", Cargo1 = "5", Cargo2 = "Greater than or equal to" };
            ListItemViewModel livm6 = new ListItemViewModel { IdValue = 6, TextValue = "<=", Cargo1 = "6", Cargo2 = "Less than or equal to" };
            ListItemViewModel livm7 = new ListItemViewModel { IdValue = 7, TextValue = "Like", Cargo1 = "7", Cargo2 = "Like - uses wildcard (%)" };

            lst.Add(livm1);
            lst.Add(livm2);
            lst.Add(livm3);
            lst.Add(livm4);
            lst.Add(livm5);
            lst.Add(livm6);
            lst.Add(livm7);

            return lst;
        }
        #endregion

        #region Control Methods
        /// <summary>
        /// Five width choices with ids 1 to 5. Cargo1 repeats the id, and Cargo2 describes the
        /// width as a share of the page, from 20% to 100% in steps of 20.
        /// </summary>
        private List<ListItemViewModel> LoadControlWidthsDDL()
        {
            List<ListItemViewModel> lst = new List<ListItemViewModel>();

            ListItemViewModel livm0 = new ListItemViewModel { IdValue = 1, TextValue = "Very Small", Cargo1 = "1", Cargo2 = "20% Page Width" };
            ListItemViewModel livm1 = new ListItemViewModel { IdValue = 2, TextValue = "Small", Cargo1 = "2", Cargo2 = "40% Page Width" };
            ListItemViewModel livm2 = new ListItemViewModel { IdValue = 3, TextValue = "Medium", Cargo1 = "3", Cargo2 = "60% Page Width" };
            ListItemViewModel livm3 = new ListItemViewModel { IdValue = 4, TextValue = "Large", Cargo1 = "4", Cargo2 = "80% Page Width" };
            ListItemViewModel livm4 = new ListItemViewModel { IdValue = 5, TextValue = "Very Large", Cargo1 = "5", Cargo2 = "100% Page Width" };

            lst.Add(livm0);
            lst.Add(livm1);
            lst.Add(livm2);
            lst.Add(livm3);
            lst.Add(livm4);

            return lst;
        }
        /// <summary>
        /// Two label placements, inline and above, with ids 1 and 2 repeated in Cargo1.
        /// </summary>
        private List<ListItemViewModel> LoadLabelPositionsDDL()
        {
            List<ListItemViewModel> lst = new List<ListItemViewModel>();

            ListItemViewModel livm0 = new ListItemViewModel { IdValue = 1, TextValue = "Inline", Cargo1 = "1", Cargo2 = "Label is positioned next to the control" };
            ListItemViewModel livm1 = new ListItemViewModel { IdValue = 2, TextValue = "Above", Cargo1 = "2", Cargo2 = "Label is positioned above the control" };

            lst.Add(livm0);
            lst.Add(livm1);

            return lst;
        }
        /// <summary>
        /// Five label font sizes with ids 1 to 5. Cargo2 holds the pixel size, from 8px to 16px in
        /// steps of 2.
        /// </summary>
        private List<ListItemViewModel> LoadLabelFontSizesDDL()
        {
            List<ListItemViewModel> lst = new List<ListItemViewModel>();

            ListItemViewModel livm0 = new ListItemViewModel { IdValue = 1, TextValue = "Very Small", Cargo1 = "1", Cargo2 = "8px" };
            ListItemViewModel livm1 = new ListItemViewModel { IdValue = 2, TextValue = "Small", Cargo1 = "2", Cargo2 = "10px" };
            ListItemViewModel livm2 = new ListItemViewModel { IdValue = 3, TextValue = "Medum", Cargo1 = "3", Cargo2 = "12px" };
            ListItemViewModel livm3 = new ListItemViewModel { IdValue = 4, TextValue = "Large", Cargo1 = "4", Cargo2 = "14px" };
            ListItemViewModel livm4 = new ListItemViewModel { IdValue = 5, TextValue = "Very Large", Cargo1 = "5", Cargo2 = "16px" };

            lst.Add(livm0);
            lst.Add(livm1);
            lst.Add(livm2);
            lst.Add(livm3);
            lst.Add(livm4);

            return lst;
        }

        #endregion

        #region ILPMaint_Permissions
        /// <summary>
        /// Builds the permission grid for one live page, with one row per permission group. The
        /// type list fills columns 1 to 10 in the order it is returned. Each page permission for
        /// that group whose type matches a column then records its own ID in that column and ticks
        /// the column's flag.
        /// </summary>
        private List<ILPPagePermissionViewModel> LoadPagePermissionsAsColumns(ILPMaintMGR mgr, int livePageID)
        {
            List<ILPPagePermissionViewModel> lst = new List<ILPPagePermissionViewModel>();

            // The group and type lists are loaded before the page permissions and are read again
            // on every call.
            List<SecurityPermissionGroupViewModel> grouplist = LoadPermissionGroupsDDL(mgr);
            List<SecurityPermissionTypeViewModel> typelist = LoadPermissionTypesDDL(mgr);

            ILPMaintPagePermissionListDTO pdto = mgr.LoadPagePermissions(livePageID);

            // If LoadPagePermissions fails, the method returns an empty list and reports no error
            // to its caller.
            if (pdto.Success)
            {
                foreach (var group in grouplist)
                {
                    ILPPagePermissionViewModel vm = new ILPPagePermissionViewModel();
                    // The row ID is the group ID, so rows are keyed by group rather than by a
                    // permission record.
                    vm.ID = group.PermissionGroupID;
                    vm.LivePageID = livePageID;
                    vm.PermissionGroupID = group.PermissionGroupID;
                    vm.PermissionGroupName = group.PermissionGroupName;

                    // The counter puts the nth type into column n. For example, types returned as
                    // [View, Edit, Delete] fill columns 1, 2 and 3, and columns 4 to 10 keep their
                    // default values. An eleventh or later type gets no column, so its permissions
                    // are never shown.
                    int counter = 0;
                    foreach (var type in typelist)
                    {
                        counter = counter + 1;
                        if (counter == 1)
                        {
                            vm.PermissionTypeID1 = type.ID;
                            vm.PermissionTypeName1 = type.PermissionTypeName;
                        }
                        else if (counter == 2)
                        {
                            vm.PermissionTypeID2 = type.ID;
                            vm.PermissionTypeName2 = type.PermissionTypeName;
                        }
                        else if (counter == 3)
                        {
                            vm.PermissionTypeID3 = type.ID;
                            vm.PermissionTypeName3 = type.PermissionTypeName;
                        }
                        else if (counter == 4)
                        {
                            vm.PermissionTypeID4 = type.ID;
                            vm.PermissionTypeName4 = type.PermissionTypeName;
                        }
                        else if (counter == 5)
                        {
                            vm.PermissionTypeID5 = type.ID;
                            vm.PermissionTypeName5 = type.PermissionTypeName;
                        }
                        else if (counter == 6)
                        {
                            vm.PermissionTypeID6 = type.ID;
                            vm.PermissionTypeName6 = type.PermissionTypeName;
                        }
                        else if (counter == 7)
                        {
                            vm.PermissionTypeID7 = type.ID;
                            vm.PermissionTypeName7 = type.PermissionTypeName;
                        }
                        else if (counter == 8)
                        {
                            vm.PermissionTypeID8 = type.ID;
                            vm.PermissionTypeName8 = type.PermissionTypeName;
                        }
                        else if (counter == 9)
                        {
                            vm.PermissionTypeID9 = type.ID;
                            vm.PermissionTypeName9 = type.PermissionTypeName;
                        }
                        else if (counter == 10)
                        {
                            vm.PermissionTypeID10 = type.ID;
                            vm.PermissionTypeName10 = type.PermissionTypeName;
                        }
                    }

                    // Only this group's permissions are considered. Each one is tested against
                    // columns 1 to 10 in order, and the first column with an equal type ID takes
                    // it. For example, a permission whose type equals PermissionTypeID2 sets
                    // PermissionID2 and PermissionTypeValue2 = true. Columns with no matching
                    // permission keep their default values.
                    foreach (var livePagePermission in pdto.DTOlist)
                    {
                        if (livePagePermission.PermissionGroupID == vm.PermissionGroupID)
                        {
                            if (livePagePermission.PermissionTypeID == vm.PermissionTypeID1)
                            {
                                vm.PermissionID1 = livePagePermission.ID;
                                vm.PermissionTypeValue1 = true;
                            }
                            else if (livePagePermission.PermissionTypeID == vm.PermissionTypeID2)
                            {
                                vm.PermissionID2 = livePagePermission.ID;
                                vm.PermissionTypeValue2 = true;
                            }
                            else if (livePagePermission.PermissionTypeID == vm.PermissionTypeID3)
                            {
                                vm.PermissionID3 = livePagePermission.ID;
                                vm.PermissionTypeValue3 = true;
                            }
                            else if (livePagePermission.PermissionTypeID == vm.PermissionTypeID4)
                            {
                                vm.PermissionID4 = livePagePermission.ID;
                                vm.PermissionTypeValue4 = true;
                            }
                            else if (livePagePermission.PermissionTypeID == vm.PermissionTypeID5)
                            {
                                vm.PermissionID5 = livePagePermission.ID;
                                vm.PermissionTypeValue5 = true;
                            }
                            else if (livePagePermission.PermissionTypeID == vm.PermissionTypeID6)
                            {
                                vm.PermissionID6 = livePagePermission.ID;
                                vm.PermissionTypeValue6 = true;
                            }
                            else if (livePagePermission.PermissionTypeID == vm.PermissionTypeID7)
                            {
                                vm.PermissionID7 = livePagePermission.ID;
                                vm.PermissionTypeValue7 = true;
                            }
                            else if (livePagePermission.PermissionTypeID == vm.PermissionTypeID8)
                            {
                                vm.PermissionID8 = livePagePermission.ID;
                                vm.PermissionTypeValue8 = true;
                            }
                            else if (livePagePermission.PermissionTypeID == vm.PermissionTypeID9)
                            {
                                vm.PermissionID9 = livePagePermission.ID;
                                vm.PermissionTypeValue9 = true;
                            }
                            else if (livePagePermission.PermissionTypeID == vm.PermissionTypeID10)
                            {
                                vm.PermissionID10 = livePagePermission.ID;
                                vm.PermissionTypeValue10 = true;
                            }
                        }
                    }

                    // A row is added for every group, even one with no permissions ticked, so the
                    // grid always lists every group.
                    lst.Add(vm);
                }
            }

            return lst;
        }

        /// <summary>
        /// Uses the same pivot as LoadPagePermissionsAsColumns, but the permission records come
        /// from LoadFixedPagePermissions. Any change to the column mapping has to be made in both
        /// methods to keep them in step.
        /// </summary>
        private List<ILPPagePermissionViewModel> LoadFixedPagePermissionsAsColumns(ILPMaintMGR mgr, int livePageID)
        {
            List<ILPPagePermissionViewModel> lst = new List<ILPPagePermissionViewModel>();

            List<SecurityPermissionGroupViewModel> grouplist = LoadPermissionGroupsDDL(mgr);
            List<SecurityPermissionTypeViewModel> typelist = LoadPermissionTypesDDL(mgr);

            ILPMaintPagePermissionListDTO pdto = mgr.LoadFixedPagePermissions(livePageID);

            // If the fixed permissions fail to load, the method returns an empty list and reports
            // no error.
            if (pdto.Success)
            {
                foreach (var group in grouplist)
                {
                    ILPPagePermissionViewModel vm = new ILPPagePermissionViewModel();
                    vm.ID = group.PermissionGroupID;
                    vm.LivePageID = livePageID;
                    vm.PermissionGroupID = group.PermissionGroupID;
                    vm.PermissionGroupName = group.PermissionGroupName;

                    int counter = 0;
                    // The same ten-column limit applies here: types after the tenth get no column.
                    foreach (var type in typelist)
                    {
                        counter = counter + 1;
                        if (counter == 1)
                        {
                            vm.PermissionTypeID1 = type.ID;
                            vm.PermissionTypeName1 = type.PermissionTypeName;
                        }
                        else if (counter == 2)
                        {
                            vm.PermissionTypeID2 = type.ID;
                            vm.PermissionTypeName2 = type.PermissionTypeName;
                        }
                        else if (counter == 3)
                        {
                            vm.PermissionTypeID3 = type.ID;
                            vm.PermissionTypeName3 = type.PermissionTypeName;
                        }
                        else if (counter == 4)
                        {
                            vm.PermissionTypeID4 = type.ID;
                            vm.PermissionTypeName4 = type.PermissionTypeName;
                        }
                        else if (counter == 5)
                        {
                            vm.PermissionTypeID5 = type.ID;
                            vm.PermissionTypeName5 = type.PermissionTypeName;
                        }
                        else if (counter == 6)
                        {
                            vm.PermissionTypeID6 = type.ID;
                            vm.PermissionTypeName6 = type.PermissionTypeName;
                        }
                        else if (counter == 7)
                        {
                            vm.PermissionTypeID7 = type.ID;
                            vm.PermissionTypeName7 = type.PermissionTypeName;
                        }
                        else if (counter == 8)
                        {
                            vm.PermissionTypeID8 = type.ID;
                            vm.PermissionTypeName8 = type.PermissionTypeName;
                        }
                        else if (counter == 9)
                        {
                            vm.PermissionTypeID9 = type.ID;
                            vm.PermissionTypeName9 = type.PermissionTypeName;
                        }
                        else if (counter == 10)
                        {
                            vm.PermissionTypeID10 = type.ID;
                            vm.PermissionTypeName10 = type.PermissionTypeName;
                        }
                    }

                    // The matching works as in the page-permission method: the first column whose
                    // type ID equals the record's type takes the record's ID and its flag is set
                    // to true.
                    foreach (var livePagePermission in pdto.DTOlist)
                    {
                        if (livePagePermission.PermissionGroupID == vm.PermissionGroupID)
                        {
                            if (livePagePermission.PermissionTypeID == vm.PermissionTypeID1)
                            {
                                vm.PermissionID1 = livePagePermission.ID;
                                vm.PermissionTypeValue1 = true;
                            }
                            else if (livePagePermission.PermissionTypeID == vm.PermissionTypeID2)
                            {
                                vm.PermissionID2 = livePagePermission.ID;
                                vm.PermissionTypeValue2 = true;
                            }
                            else if (livePagePermission.PermissionTypeID == vm.PermissionTypeID3)
                            {
                                vm.PermissionID3 = livePagePermission.ID;
                                vm.PermissionTypeValue3 = true;
                            }
                            else if (livePagePermission.PermissionTypeID == vm.PermissionTypeID4)
                            {
                                vm.PermissionID4 = livePagePermission.ID;
                                vm.PermissionTypeValue4 = true;
                            }
                            else if (livePagePermission.PermissionTypeID == vm.PermissionTypeID5)
                            {
                                vm.PermissionID5 = livePagePermission.ID;
                                vm.PermissionTypeValue5 = true;
                            }
                            else if (livePagePermission.PermissionTypeID == vm.PermissionTypeID6)
                            {
                                vm.PermissionID6 = livePagePermission.ID;
                                vm.PermissionTypeValue6 = true;
                            }
                            else if (livePagePermission.PermissionTypeID == vm.PermissionTypeID7)
                            {
                                vm.PermissionID7 = livePagePermission.ID;
                                vm.PermissionTypeValue7 = true;
                            }
                            else if (livePagePermission.PermissionTypeID == vm.PermissionTypeID8)
                            {
                                vm.PermissionID8 = livePagePermission.ID;
                                vm.PermissionTypeValue8 = true;
                            }
                            else if (livePagePermission.PermissionTypeID == vm.PermissionTypeID9)
                            {
                                vm.PermissionID9 = livePagePermission.ID;
                                vm.PermissionTypeValue9 = true;
                            }
                            else if (livePagePermission.PermissionTypeID == vm.PermissionTypeID10)
                            {
                                vm.PermissionID10 = livePagePermission.ID;
                                vm.PermissionTypeValue10 = true;
                            }
                        }
                    }

                    // Every group gets a row, whether or not any fixed permission matched it.
                    lst.Add(vm);
                }
            }

            return lst;
        }
        #endregion

        #endregion
    }
}
