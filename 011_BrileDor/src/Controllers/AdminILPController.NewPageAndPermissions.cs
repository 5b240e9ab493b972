/*
 * Handles the Ajax endpoints of the AdminILPController partial class that create ILP maintenance
 * pages and read and update their permission grids. Every action starts with the same steps:
 * SessionHelper initialises the session, then SecurityHelper checks permissions. If a permission
 * is missing (and, for the grid actions, the ILP licence), the action returns a JavaScript result
 * instead of data. The save action inserts a page through ILPMaintMGR and can copy control data
 * into it from an existing live or draft page; if that copy fails, it deletes the new page again.
 * The three read actions fill Kendo grids from the LoadPagePermissionsAsColumns,
 * LoadFixedPagePermissionsAsColumns and LoadControlPermissionsAsColumns helpers. The update action
 * reloads the stored page permissions, compares them with the submitted rows and writes one insert
 * or delete for each changed column, tracing every outcome before returning JSON.
 */
using Kendo.Mvc.UI;//  DataSourceResult//  DataSourceRequest
using Kendo.Mvc.Extensions;
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Linq;
using System.Web;
using System.Web.Mvc;
using BrileDor.BL.Extensions;
using BrileDor.Cache;
using BrileDor.Models;
using BrileDor.Helpers;
using BrileDor.BL;
using static TC.DAL.Utils.OGWPermission;   //Permission-CallType-Products
using TC.DAL.DataMGT;               //KeyTablesMGR
using TimeoutTypes = TC.DALHelpers.MGRHelper.TimeoutTypes;

namespace BrileDor.Controllers
{
    public partial class AdminILPController : Controller
    {
        //
        [ValidateAntiForgeryToken]
        [HttpPost]
        public ActionResult ILPMaint_SaveNewPage_AjaxPost(
               string mode
            , string copyPageTypeID
            , int categoryId
            , string pageTitle
            , string pageDescription
            , bool isActive
            , bool isSignOffReqd
            , int frequencyID
            )
        {
            // The name returned by PathGet is passed to session init, the permission check and
            // every trace call, so all output of this action carries the same label.
            string className = this.PathGet(_ClassName);
            // The context returned here is what the security, session-parameter and trace helpers
            // below receive, so init has to come before them.
            HttpContext currentContext = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, className);

            // A user without _StaffPermission gets the JavaScript result from
            // PermissionRedirectURL, built for an Ajax call, instead of JSON, and nothing below
            // runs.
            if (!SecurityHelper.CheckUserAndPermission(currentContext, this, className, _StaffPermission))
            {
                return JavaScript(SecurityHelper.PermissionRedirectURL(this, _StaffPermission, CallType.Ajax));
            }

            // bvm starts successful. The copy parsing, year check, user lookup and save are each
            // guarded by bvm.IsSuccess, so they are skipped once a check has failed.
            var bvm = new BaseViewModel();
            bvm.IsSuccess = true;

            // Stays 0 unless the insert succeeds. A successful save that still yields an id of 0
            // or below is treated as a failure further down.
            int newPageId = 0;

            var vm = new StaffAllocationViewModel();

            string connStr = this.GetConnectionString();

            #region Validate Parameters
            // Validation is an if/else-if chain, so only the first failing rule is reported, and
            // Fail replaces bvm with the view model it builds. A null description passes, but a
            // null or empty title does not. Example: a 401-character title fails with the
            // 400-length message.
            if(categoryId <= 0)
            {
                bvm = Fail("Category is missing");
            }
            else if (string.IsNullOrEmpty(pageTitle))
            {
                bvm = Fail("Title is missing");
            }
            else if (pageTitle.Length > 400)
            {
                bvm = Fail("Maximum length for Title is 400");
            }
            else if (pageDescription != null && pageDescription.Length > 1000)
            {
                bvm = Fail("Maximum length for Description is 1000");
            }
            #endregion
            #region Test
            // A title of exactly TEST_ERROR forces a failure with fixed texts. This check runs
            // even when validation already failed, and it then overwrites the ErrorMsg and
            // FriendlyMsg that validation set.
            if(pageTitle == "TEST_ERROR")
            {
                bvm.IsSuccess = false;
                bvm.ErrorMsg = "Test Error Msg";
                bvm.FriendlyMsg = "Test Friendly Msg";
            }
            #endregion
            
            // The source ids stay as strings here and are only converted with Int32.Parse when the
            // copy runs. -1 is what remains in the one the copy branch does not use.
            string copyLivePageId = "-1";
            string copyDraftPageId = "-1";
            string livePageId = "-1";
            // Set to LIVE or DRAFT from the prefix of copyPageTypeID, and later decides which
            // source id the copy uses. Outside COPY mode it stays empty.
            string pageSourceTypeCode="";

            #region copyPageTypeID Parsing
            // mode goes through ToUpper before the comparison, so copy, Copy and COPY all select
            // copying. Any other mode creates a page without copied content.
            if (bvm.IsSuccess && mode.ToUpper() == "COPY")
            {
                // The prefix is removed by its length. LIVE_42 gives LIVE and the id string 42 via
                // Substring(5); DRAFT_17 gives DRAFT and 17 via Substring(6). A value with neither
                // prefix leaves the code empty and both ids at -1, so the later copy takes the
                // draft branch with source id -1.
                if (copyPageTypeID.StartsWith("LIVE_"))
                {
                    pageSourceTypeCode = "LIVE";
                    copyLivePageId = copyPageTypeID.Substring(5);

                    int x;
                    // Only a suffix that parses to zero or less fails here, for example LIVE_0 or
                    // LIVE_-5. A suffix that does not parse as a number passes this check
                    // unchanged.
                    if (int.TryParse(copyLivePageId, out x)
                        && x <= 0)
                    {
                        bvm = Fail("PageID to copy is missing");
                    }
                }
                else if (copyPageTypeID.StartsWith("DRAFT_"))
                {
                    pageSourceTypeCode = "DRAFT";
                    copyDraftPageId = copyPageTypeID.Substring(6);

                    int x;
                    // Same rule as the live branch: DRAFT_0 fails with the same missing-PageID
                    // message.
                    if (int.TryParse(copyDraftPageId, out x) && x <= 0)
                    {
                        bvm = Fail("PageID to copy is missing");
                    }
                }
            }
            #endregion

            //---*Be sure To Check If Academic Year Set*-----------
            if (bvm.IsSuccess)
            {
                // Page creation is refused while SystemCache has no selected academic year. This
                // check is skipped when an earlier step has already failed.
                if (string.IsNullOrEmpty(SystemCache.GetSelectedYear()))
                {
                    bvm = Fail(_MissingAcademicYearMsg);
                }
            }


            #region Get User
            // Stays -1 when an earlier step failed. In that case the save block below does not
            // run, so -1 never reaches the manager from this action.
            int userId = -1;

            if (bvm.IsSuccess)
            {

                // Only UserId is taken from the login details; it is passed as the acting user to
                // every manager call in this action.
                var ud=SecurityHelper.GetUserLoginDetails(currentContext);
        
                string staffId = ud.StaffID;
                userId = ud.UserId;

            }
            #endregion

            // Built with the Heavy timeout, and shared by the insert, the copy and the
            // compensating delete below. It is constructed even when validation has failed.
            var mgr = new ILPMaintMGR(SessionHelper.GetSessionParams(currentContext, TimeoutTypes.Heavy));

            #region Save new Page
            if (bvm.IsSuccess)
            {
                // The page is always inserted as LIVE, with id -1 and 0 for the argument after
                // isActive, even when its content will be copied from a draft page. The real id is
                // read back from saveDto.ResultID.
                var saveDto = mgr.SavePageData(
                                      "INSERT"
                                    , userId
                                    , "LIVE"//pageTypeCode
                                    , -1
                                    , categoryId
                                    , pageTitle
                                    , pageDescription
                                    , isActive
                                    , 0
                                    , isSignOffReqd
                                    , frequencyID
                                    );

                if (saveDto.Success)
                {
                    newPageId = saveDto.ResultID;

                    // A successful save that returns an id of 0 or below is reported as Draft Page
                    // ID not created, and no copy is attempted.
                    if (newPageId > 0)
                    {
                        // In any other mode nothing more happens here, and bvm keeps the IsSuccess
                        // it had from the start, so the new page is returned as success.
                        if (mode.ToUpper() == "COPY")
                        {
                            BaseDTO copyDto = new BaseDTO();

                            // Both branches call the same copy method into newPageId with
                            // pageSourceTypeCode. They differ only in which stored source id
                            // string is parsed and passed.
                            if (pageSourceTypeCode == "LIVE")
                            {
                                //-- CopyPageControlDataToLive (copy live -> live)
                                copyDto = mgr.CopyPageControlDataToLive(
                                                        userId
                                                        , newPageId
                                                        , pageSourceTypeCode
                                                        , Int32.Parse(copyLivePageId)
                                                        );
                            }
                            else
                            {
                                //-- CopyPageControlDataToLive (copy draft -> live)
                                copyDto = mgr.CopyPageControlDataToLive(
                                                        userId
                                                        , newPageId
                                                        , pageSourceTypeCode
                                                        , Int32.Parse(copyDraftPageId)
                                                        );
                            }

                            // On success the new id is also stored in bvm.ResultID, but the JSON
                            // sent back takes newPageId directly.
                            if (copyDto.Success)
                            {
                                bvm.IsSuccess = true;
                                bvm.SuccessMsg = "New Page Created";
                                bvm.ResultID = newPageId;
                            }
                            else
                            {
                                //---Copy Failed
                                bvm.IsSuccess = false;
                                // The client receives the copy's own error and friendly messages.
                                // The DELETE call that follows targets the just-inserted newPageId
                                // with the same category and title, and its result is not read, so
                                // the response reports the copy failure either way.
                                bvm.ErrorMsg = copyDto.ErrMsg;
                                bvm.FriendlyMsg = copyDto.FriendlyMsg;

                                ////-----------Delete The page-------------------
                                mgr.SavePageData(
                                      "DELETE"
                                    , userId
                                    , "LIVE"//pageTypeCode
                                    , newPageId
                                    , categoryId
                                    , pageTitle
                                    , pageDescription
                                    , isActive
                                    , 0
                                    , false
                                    , 1
                                    );
                            }
                        }
                    }
                    else
                    {
                        bvm.IsSuccess = false;
                        bvm.ErrorMsg = bvm.FriendlyMsg = "Draft Page ID not created";
                    }
                }

                else
                {
                    // When the insert fails, the manager's messages are passed through unchanged
                    // and control falls to the shared error response after this block.
                    bvm.IsSuccess = false;
                    bvm.ErrorMsg = saveDto.ErrMsg;
                    bvm.FriendlyMsg = saveDto.FriendlyMsg;
                }

                // Every failed outcome in this block falls through to the error response after the
                // region, so that is the single exit for failures.
                if (bvm.IsSuccess)
                {
                    // This JsonResult is itself handed to Json, so the serialized body is the
                    // result object. The client finds success and message, which holds the new
                    // page id, under its Data property.
                    JsonResult result = new JsonResult()
                    {
                        Data = new { success = true, message = newPageId },
                        JsonRequestBehavior = JsonRequestBehavior.AllowGet,
                        MaxJsonLength = int.MaxValue
                    };
                    TraceHelper.TraceNonError(currentContext, className, "Success: " + bvm.SuccessMsg);
                    return Json(result, JsonRequestBehavior.AllowGet);
                }
            } 
            #endregion
            // Validation failures, a failed insert, a non-positive new id and a failed copy all
            // end here. Each is traced both as a non-error and as an error.
            TraceHelper.TraceNonError(currentContext, className, "Error: " + bvm.ErrorMsg);
            TraceHelper.TraceError(currentContext, className, bvm.ErrorMsg, null);

            // Unlike the success body, this payload carries both message and friendlyMessage. It
            // is again nested under Data, because the whole result object is serialized.
            var jr = new JsonResult()
            {
                Data = new { success = false, message = bvm.ErrorMsg, friendlyMessage = bvm.FriendlyMsg },
                JsonRequestBehavior = JsonRequestBehavior.AllowGet,
                MaxJsonLength = int.MaxValue
            };
            return Json(jr, JsonRequestBehavior.AllowGet);
        }

        //==============================================================
        [ValidateAntiForgeryToken]
        [HttpPost]
        public ActionResult ILPMaint_PagePermissions_AjaxRead([DataSourceRequest] DataSourceRequest request, int livePageID) 
        {
            string className = this.PathGet(_ClassName);
            HttpContext currentContext = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, className);

            CallType callType = CallType.Ajax;

            // Three gates run in order: staff permission, then admin permission, then the ILP
            // licence. Each failure returns its own JavaScript result for an Ajax call instead of
            // grid data.
            if (!SecurityHelper.CheckUserAndPermission(currentContext, this, className, _StaffPermission))
            {
                return JavaScript(SecurityHelper.PermissionRedirectURL(this, _StaffPermission, callType));
            }

            if (!SecurityHelper.CheckUserAndPermission(currentContext, this, className, _AdminPermission))
            {
                return JavaScript(SecurityHelper.PermissionRedirectURL(this, _AdminPermission, callType));
            }

            //-- Check specific Product/FeatureCode permission if needed
            if (!SecurityHelper.CheckLicenceProductOk(currentContext, this, className, Products.ILP))
            {
                return JavaScript(SecurityHelper.LicenceRedirectURL(this, Products.ILP, callType));
            }

            var vm = new BaseViewModel();

            // Starts empty so that the livePageID <= 0 case can return it as an empty grid without
            // calling the manager.
            var returnList = new List<ILPPagePermissionViewModel>();

            //---*Be sure To Check If Academic Year Set*-----------
            if (string.IsNullOrEmpty(SystemCache.GetSelectedYear()))
            {
                vm.IsSuccess = false;
                vm.ErrorMsg = vm.FriendlyMsg = _MissingAcademicYearMsg;
            }
            else if (livePageID <= 0) //-- Just return an EMPTY LIST
            {
                // A page with no live id gets an empty, successful grid instead of an error. This
                // is the only case where zero rows count as success in this action.
                vm.IsSuccess = true;
            }
            else
            {

                // The read actions use the Normal timeout, while the save and update actions use
                // Heavy.
                var mgr = new ILPMaintMGR(SessionHelper.GetSessionParams(currentContext, TimeoutTypes.Normal));

                // The update action reloads the same helper's rows as its baseline when it
                // compares submitted rows, so both actions depend on the shape this helper
                // returns.
                returnList = LoadPagePermissionsAsColumns(mgr, livePageID);

                // For a positive livePageID, zero rows are reported as a failure, not as an empty
                // grid.
                if (returnList.Count > 0)
                {
                    vm.IsSuccess = true;
                    vm.SuccessMsg = String.Format("Loaded {0} ILP Page Permission records", returnList.Count);
                }
                else
                {
                    vm.IsSuccess = false;
                    vm.ErrorMsg = vm.FriendlyMsg = "Unable to load Page Permissions";
                }
            }

            #region Error Results
            // Errors go back in a DataSourceResult's Errors collection as KEY=value strings
            // instead of an HTTP error, so the Kendo data source can raise its error event. The
            // reads use the keys ERRORTYPE, PROCNAME, FriendlyMsg and ERRORMSG, while the update
            // spells the friendly key FRIENDLYMSG; client code that splits these strings has to
            // match each spelling.
            if (!vm.IsSuccess)
            {
                // The traced text joins both messages, for example Unable to load Page Permissions
                // Error=Unable to load Page Permissions when they are the same.
                string tryMsg = vm.FriendlyMsg + " Error=" + vm.ErrorMsg;

                TraceHelper.TraceNonError(currentContext, className, tryMsg);
                TraceHelper.TraceError(currentContext, className, tryMsg, null);

                var errorList = new List<string>();


                errorList.Add("ERRORTYPE=AJAX");
                errorList.Add("PROCNAME=" + className);
                errorList.Add("FriendlyMsg=" + vm.FriendlyMsg);
                errorList.Add("ERRORMSG=" + vm.ErrorMsg);

                var d = new DataSourceResult
                {
                    Errors = errorList
                };

                return Json(d);
            }
            #endregion
            TraceHelper.TraceNonError(currentContext, className, "Success: " + vm.SuccessMsg);

            // ToDataSourceResult applies the grid's paging, sorting, filtering and grouping from
            // request to the in-memory list. MaxJsonLength is raised because the serializer's
            // default limit would reject a large result.
            var jr = Json(returnList.ToDataSourceResult(request));
            jr.MaxJsonLength = int.MaxValue;
            return jr;
        }

        //==============================================================
        [ValidateAntiForgeryToken]
        [HttpPost]
        public ActionResult ILPMaint_FixedPagePermissions_AjaxRead([DataSourceRequest] DataSourceRequest request, int livePageID)
        {
            string className = this.PathGet(_ClassName);
            HttpContext currentContext = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, className);

            CallType callType = CallType.Ajax;

            if (!SecurityHelper.CheckUserAndPermission(currentContext, this, className, _StaffPermission))
            {
                return JavaScript(SecurityHelper.PermissionRedirectURL(this, _StaffPermission, callType));
            }

            if (!SecurityHelper.CheckUserAndPermission(currentContext, this, className, _AdminPermission))
            {
                return JavaScript(SecurityHelper.PermissionRedirectURL(this, _AdminPermission, callType));
            }

            //-- Check specific Product/FeatureCode permission if needed
            if (!SecurityHelper.CheckLicenceProductOk(currentContext, this, className, Products.ILP))
            {
                return JavaScript(SecurityHelper.LicenceRedirectURL(this, Products.ILP, callType));
            }

            var vm = new BaseViewModel();

            var returnList = new List<ILPPagePermissionViewModel>();

            //---*Be sure To Check If Academic Year Set*-----------
            if (string.IsNullOrEmpty(SystemCache.GetSelectedYear()))
            {
                vm.IsSuccess = false;
                vm.ErrorMsg = vm.FriendlyMsg = _MissingAcademicYearMsg;
            }
            else if (livePageID <= 0) //-- Just return an EMPTY LIST
            {
                // Same empty-grid rule as the page permissions read: a livePageID of 0 or less
                // returns an empty, successful result without calling the manager.
                vm.IsSuccess = true;
            }
            else
            {

                var mgr = new ILPMaintMGR(SessionHelper.GetSessionParams(currentContext, TimeoutTypes.Normal));

                // Apart from this loader and the message text, this action follows
                // ILPMaint_PagePermissions_AjaxRead step for step.
                returnList = LoadFixedPagePermissionsAsColumns(mgr, livePageID);

                // Zero rows for a positive livePageID are reported as Unable to load FixedPage
                // Permissions.
                if (returnList.Count > 0)
                {
                    vm.IsSuccess = true;
                    vm.SuccessMsg = String.Format("Loaded {0} ILP FixedPage Permission records", returnList.Count);
                }
                else
                {
                    vm.IsSuccess = false;
                    vm.ErrorMsg = vm.FriendlyMsg = "Unable to load FixedPage Permissions";
                }
            }

            #region Error Results
            if (!vm.IsSuccess)
            {
                string tryMsg = vm.FriendlyMsg + " Error=" + vm.ErrorMsg;

                TraceHelper.TraceNonError(currentContext, className, tryMsg);
                TraceHelper.TraceError(currentContext, className, tryMsg, null);

                var errorList = new List<string>();


                errorList.Add("ERRORTYPE=AJAX");
                errorList.Add("PROCNAME=" + className);
                errorList.Add("FriendlyMsg=" + vm.FriendlyMsg);
                errorList.Add("ERRORMSG=" + vm.ErrorMsg);

                var d = new DataSourceResult
                {
                    Errors = errorList
                };

                // Returned with the same Errors packing as the page permissions read, with
                // ERRORTYPE=AJAX.
                return Json(d);
            }
            #endregion
            TraceHelper.TraceNonError(currentContext, className, "Success: " + vm.SuccessMsg);

            // Paged, sorted and filtered from request in memory, with the length limit raised,
            // like the other grid reads.
            var jr = Json(returnList.ToDataSourceResult(request));
            jr.MaxJsonLength = int.MaxValue;
            return jr;
        }

        //==============================================================
        [ValidateAntiForgeryToken]
        [HttpPost]
        public ActionResult ILPMaint_ControlPermissions_AjaxRead([DataSourceRequest] DataSourceRequest request, int livePageID
            , int draftPageID, int draftControlID, string editStatusValue)
        {
            string className = this.PathGet(_ClassName);
            HttpContext currentContext = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, className);

            CallType callType = CallType.Ajax;

            if (!SecurityHelper.CheckUserAndPermission(currentContext, this, className, _StaffPermission))
            {
                return JavaScript(SecurityHelper.PermissionRedirectURL(this, _StaffPermission, callType));
            }

            if (!SecurityHelper.CheckUserAndPermission(currentContext, this, className, _AdminPermission))
            {
                return JavaScript(SecurityHelper.PermissionRedirectURL(this, _AdminPermission, callType));
            }

            //-- Check specific Product/FeatureCode permission if needed
            if (!SecurityHelper.CheckLicenceProductOk(currentContext, this, className, Products.ILP))
            {
                return JavaScript(SecurityHelper.LicenceRedirectURL(this, Products.ILP, callType));
            }

            var vm = new BaseViewModel();

            var returnList = new List<ILPControlPermissionViewModel>();

            //---*Be sure To Check If Academic Year Set*-----------
            if (string.IsNullOrEmpty(SystemCache.GetSelectedYear()))
            {
                // Only the academic year is checked here. Unlike the other reads there is no
                // page-id guard, so whenever the year is set the loader runs.
                vm.IsSuccess = false;
                vm.ErrorMsg = vm.FriendlyMsg = _MissingAcademicYearMsg;
            }
            else
            {

                var mgr = new ILPMaintMGR(SessionHelper.GetSessionParams(currentContext, TimeoutTypes.Normal));

                // The rows are keyed by draftControlID alone and loaded with the Normal-timeout
                // manager.
                returnList = LoadControlPermissionsAsColumns(mgr, draftControlID);

                // Zero rows always count as a failure here and produce Unable to load Grid
                // Permissions.
                if (returnList.Count > 0)
                {
                    vm.IsSuccess = true;
                    vm.SuccessMsg = String.Format("Loaded {0} ILP Grid Permission records", returnList.Count);
                }
                else
                {
                    vm.IsSuccess = false;
                    vm.ErrorMsg = vm.FriendlyMsg = "Unable to load Grid Permissions";
                }
            }

            #region Error Results
            if (!vm.IsSuccess)
            {
                string tryMsg = vm.FriendlyMsg + " Error=" + vm.ErrorMsg;

                TraceHelper.TraceNonError(currentContext, className, tryMsg);
                TraceHelper.TraceError(currentContext, className, tryMsg, null);

                var errorList = new List<string>();


                errorList.Add("ERRORTYPE=AJAX");
                errorList.Add("PROCNAME=" + className);
                errorList.Add("FriendlyMsg=" + vm.FriendlyMsg);
                errorList.Add("ERRORMSG=" + vm.ErrorMsg);

                var d = new DataSourceResult
                {
                    Errors = errorList
                };

                // Packed into DataSourceResult.Errors with ERRORTYPE=AJAX, like the other grid
                // reads.
                return Json(d);
            }
            #endregion
            TraceHelper.TraceNonError(currentContext, className, "Success: " + vm.SuccessMsg);

            // Same in-memory paging and raised length limit as the page permission reads.
            var jr = Json(returnList.ToDataSourceResult(request));
            jr.MaxJsonLength = int.MaxValue;
            return jr;
        }

        //*==============================COMMIT CHANGES===============================
        [ValidateAntiForgeryToken]
        [HttpPost]
        public ActionResult ILPMaint_PagePermissions_AjaxUpdate([DataSourceRequest] DataSourceRequest request, [Bind(Prefix = "models")] IEnumerable<ILPPagePermissionViewModel> vmList, int livePageID) {
            // PathPost is used here where the reads use PathGet; the resulting name labels every
            // trace and error entry from this action.
            string className = this.PathPost(_ClassName);
            // ajaxCall is passed on the update path only. The read actions call the same
            // init without it.
            HttpContext currentContext = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, className, ajaxCall: true);

            CallType callType = CallType.Ajax;

            if (!SecurityHelper.CheckUserAndPermission(currentContext, this, className, _StaffPermission))
            {
                return JavaScript(SecurityHelper.PermissionRedirectURL(this, _StaffPermission, callType));
            }

            if (!SecurityHelper.CheckUserAndPermission(currentContext, this, className, _AdminPermission))
            {
                return JavaScript(SecurityHelper.PermissionRedirectURL(this, _AdminPermission, callType));
            }

            //-- Check specific Product/FeatureCode permission if needed
            if (!SecurityHelper.CheckLicenceProductOk(currentContext, this, className, Products.ILP))
            {
                return JavaScript(SecurityHelper.LicenceRedirectURL(this, Products.ILP, callType));
            }

            // vm starts successful, and the user check and the save loop are each guarded by it.
            var vm = new BaseViewModel();
            vm.IsSuccess = true;

            // ModelState reflects the binding of the models collection. When binding reported
            // errors, nothing is read or written, and the messages are joined into one string
            // below.
            if (ModelState.IsValid)
            {
                // The update uses the Heavy timeout; one request can issue up to ten saves for
                // each submitted group.
                var sessionParams = SessionHelper.GetSessionParams(currentContext, TimeoutTypes.Heavy);

                var ud = SecurityHelper.GetUserLoginDetails(currentContext);

                var mgr = new ILPMaintMGR(sessionParams);

                string staffId;
                int userId = -1;

                #region Get User
                if (vm.IsSuccess)
                {
                    staffId = ud.StaffID;

                    // An empty StaffID stops the update with _MissingStaffIdMsg before any
                    // permission is loaded or written.
                    if (string.IsNullOrEmpty(staffId))
                    {
                        vm.IsSuccess = false;
                        vm.FriendlyMsg = vm.ErrorMsg = _MissingStaffIdMsg;
                    }
                    else
                    {
                        userId = ud.UserId;
                        // staffId must be numeric here, because Convert.ToInt32 throws a
                        // FormatException otherwise, and this line sits outside the try block
                        // below.
                        var staffIdNum = Convert.ToInt32(staffId);

                        var staffName = ud.UserName;
                    }
                }
                #endregion

                if (vm.IsSuccess)
                {
                    try
                    {
                        // The stored permissions for livePageID are reloaded as the baseline. A
                        // column is written only when its submitted value differs from this
                        // baseline, so an unchanged grid produces no save calls.
                        var existingPermissions = LoadPagePermissionsAsColumns(mgr, livePageID);
                        // Counts successful saves across all groups and columns. It picks the
                        // message below: 0 with no failure means no changes, 1 gives the singular
                        // text and more gives the plural.
                        int changesDone = 0;

                        // saveDto holds the latest save result and carries over from one group to
                        // the next; failedDto keeps only the first failed one.
                        BaseDTO saveDto = null;
                        BaseDTO failedDto = null;

                        // Each submitted group is matched to the stored group with the same
                        // PermissionGroupID. A submitted group with no stored match is skipped
                        // without a save, and stored groups that were not submitted are left as
                        // they are.
                        foreach (var vmPermissionGroup in vmList)
                        {
                            string existOrNewCode="";

                            foreach (var existingPermGroup in existingPermissions)
                            {
                                if (existingPermGroup.PermissionGroupID == vmPermissionGroup.PermissionGroupID)
                                {
                                    #region Permission 1
                                    // All ten columns follow one rule. A changed column with a
                                    // PermissionID above 0 and a new value of false sends DELETE;
                                    // any other change sends INSERT. Example: PermissionID1 = 57
                                    // going from true to false deletes 57, and PermissionID1 = 0
                                    // going from false to true inserts with PermissionTypeID1.
                                    if (existingPermGroup.PermissionTypeValue1 != vmPermissionGroup.PermissionTypeValue1)
                                    {
                                        existOrNewCode = (vmPermissionGroup.PermissionID1 > 0 && !vmPermissionGroup.PermissionTypeValue1) ? "DELETE" : "INSERT";

                                        saveDto = mgr.SavePagePermission(
                                              existOrNewCode
                                            , userId
                                            , livePageID
                                            , vmPermissionGroup.PermissionID1
                                            , vmPermissionGroup.PermissionGroupID
                                            , vmPermissionGroup.PermissionTypeID1
                                            );

                                        // This break leaves the inner foreach over stored groups,
                                        // so a failed save skips only the remaining columns of
                                        // this group. The outer loop still continues with the next
                                        // submitted group.
                                        if (!saveDto.Success)
                                        {
                                            break;
                                        }
                                        // Incremented only after a save reports success, so a
                                        // failed save is never counted as a change.
                                        ++changesDone;
                                    }
                                    #endregion

                                    #region Permission 2
                                    // Column 2 repeats the column 1 rule with PermissionID2,
                                    // PermissionTypeValue2 and PermissionTypeID2.
                                    if (existingPermGroup.PermissionTypeValue2 != vmPermissionGroup.PermissionTypeValue2)
                                    {
                                        existOrNewCode = (vmPermissionGroup.PermissionID2 > 0 && !vmPermissionGroup.PermissionTypeValue2) ? "DELETE" : "INSERT";

                                        saveDto = mgr.SavePagePermission(
                                              existOrNewCode
                                            , userId
                                            , livePageID
                                            , vmPermissionGroup.PermissionID2
                                            , vmPermissionGroup.PermissionGroupID
                                            , vmPermissionGroup.PermissionTypeID2
                                            );
                                                                                
                                        if (!saveDto.Success)
                                        {
                                            break;
                                        }
                                        ++changesDone;
                                    }
                                    #endregion

                                    #region Permission 3
                                    if (existingPermGroup.PermissionTypeValue3 != vmPermissionGroup.PermissionTypeValue3)
                                    {
                                        existOrNewCode = (vmPermissionGroup.PermissionID3 > 0 && !vmPermissionGroup.PermissionTypeValue3) ? "DELETE" : "INSERT";

                                        saveDto = mgr.SavePagePermission(
                                              existOrNewCode
                                            , userId
                                            , livePageID
                                            , vmPermissionGroup.PermissionID3
                                            , vmPermissionGroup.PermissionGroupID
                                            , vmPermissionGroup.PermissionTypeID3
                                            );

                                        if (!saveDto.Success)
                                        {
                                            break;
                                        }
                                        ++changesDone;
                                    }
                                    #endregion

                                    #region Permission 4
                                    if (existingPermGroup.PermissionTypeValue4 != vmPermissionGroup.PermissionTypeValue4)
                                    {
                                        existOrNewCode = (vmPermissionGroup.PermissionID4 > 0 && !vmPermissionGroup.PermissionTypeValue4) ? "DELETE" : "INSERT";

                                        saveDto = mgr.SavePagePermission(
                                              existOrNewCode
                                            , userId
                                            , livePageID
                                            , vmPermissionGroup.PermissionID4
                                            , vmPermissionGroup.PermissionGroupID
                                            , vmPermissionGroup.PermissionTypeID4
                                            );

                                        if (!saveDto.Success)
                                        {
                                            break;
                                        }
                                        ++changesDone;
                                    }
                                    #endregion

                                    #region Permission 5
                                    if (existingPermGroup.PermissionTypeValue5 != vmPermissionGroup.PermissionTypeValue5)
                                    {
                                        existOrNewCode = (vmPermissionGroup.PermissionID5 > 0 && !vmPermissionGroup.PermissionTypeValue5) ? "DELETE" : "INSERT";

                                        saveDto = mgr.SavePagePermission(
                                              existOrNewCode
                                            , userId
                                            , livePageID
                                            , vmPermissionGroup.PermissionID5
                                            , vmPermissionGroup.PermissionGroupID
                                            , vmPermissionGroup.PermissionTypeID5
                                            );

                                        if (!saveDto.Success)
                                        {
                                            break;
                                        }
                                        ++changesDone;
                                    }
                                    #endregion

                                    #region Permission 6
                                    if (existingPermGroup.PermissionTypeValue6 != vmPermissionGroup.PermissionTypeValue6)
                                    {
                                        existOrNewCode = (vmPermissionGroup.PermissionID6 > 0 && !vmPermissionGroup.PermissionTypeValue6) ? "DELETE" : "INSERT";

                                        saveDto = mgr.SavePagePermission(
                                              existOrNewCode
                                            , userId
                                            , livePageID
                                            , vmPermissionGroup.PermissionID6
                                            , vmPermissionGroup.PermissionGroupID
                                            , vmPermissionGroup.PermissionTypeID6
                                            );

                                        if (!saveDto.Success)
                                        {
                                            break;
                                        }
                                        ++changesDone;
                                    }
                                    #endregion

                                    #region Permission 7
                                    if (existingPermGroup.PermissionTypeValue7 != vmPermissionGroup.PermissionTypeValue7)
                                    {
                                        existOrNewCode = (vmPermissionGroup.PermissionID7 > 0 && !vmPermissionGroup.PermissionTypeValue7) ? "DELETE" : "INSERT";

                                        saveDto = mgr.SavePagePermission(
                                              existOrNewCode
                                            , userId
                                            , livePageID
                                            , vmPermissionGroup.PermissionID7
                                            , vmPermissionGroup.PermissionGroupID
                                            , vmPermissionGroup.PermissionTypeID7
                                            );

                                        if (!saveDto.Success)
                                        {
                                            break;
                                        }
                                        ++changesDone;
                                    }
                                    #endregion

                                    #region Permission 8
                                    if (existingPermGroup.PermissionTypeValue8 != vmPermissionGroup.PermissionTypeValue8)
                                    {
                                        existOrNewCode = (vmPermissionGroup.PermissionID8 > 0 && !vmPermissionGroup.PermissionTypeValue8) ? "DELETE" : "INSERT";

                                        saveDto = mgr.SavePagePermission(
                                              existOrNewCode
                                            , userId
                                            , livePageID
                                            , vmPermissionGroup.PermissionID8
                                            , vmPermissionGroup.PermissionGroupID
                                            , vmPermissionGroup.PermissionTypeID8
                                            );

                                        if (!saveDto.Success)
                                        {
                                            break;
                                        }
                                        ++changesDone;
                                    }
                                    #endregion

                                    #region Permission 9
                                    if (existingPermGroup.PermissionTypeValue9 != vmPermissionGroup.PermissionTypeValue9)
                                    {
                                        existOrNewCode = (vmPermissionGroup.PermissionID9 > 0 && !vmPermissionGroup.PermissionTypeValue9) ? "DELETE" : "INSERT";

                                        saveDto = mgr.SavePagePermission(
                                              existOrNewCode
                                            , userId
                                            , livePageID
                                            , vmPermissionGroup.PermissionID9
                                            , vmPermissionGroup.PermissionGroupID
                                            , vmPermissionGroup.PermissionTypeID9
                                            );

                                        if (!saveDto.Success)
                                        {
                                            break;
                                        }
                                        ++changesDone;
                                    }
                                    #endregion

                                    #region Permission 10
                                    // Columns are compared in order 1 to 10, so a failure in an
                                    // earlier column leaves this one unsaved for the same group.
                                    if (existingPermGroup.PermissionTypeValue10 != vmPermissionGroup.PermissionTypeValue10)
                                    {
                                        existOrNewCode = (vmPermissionGroup.PermissionID10 > 0 && !vmPermissionGroup.PermissionTypeValue10) ? "DELETE" : "INSERT";

                                        saveDto = mgr.SavePagePermission(
                                              existOrNewCode
                                            , userId
                                            , livePageID
                                            , vmPermissionGroup.PermissionID10
                                            , vmPermissionGroup.PermissionGroupID
                                            , vmPermissionGroup.PermissionTypeID10
                                            );

                                        if (!saveDto.Success)
                                        {
                                            break;
                                        }
                                        ++changesDone;
                                    } 
                                    #endregion

                                    // Reached only when every changed column of this group saved;
                                    // a failure has already left the loop at its own break.
                                    break; //Break out of FOREACH when found the MATCH (Don't look at rest of existing Permission Groups)
                                }
                            }
                            // Checked once per submitted group, right after its inner loop, so a
                            // failure is recorded before the next group can overwrite saveDto with
                            // a success.
                            if (failedDto == null && saveDto != null && !saveDto.Success)
                            {
                                failedDto = saveDto;
                            }
                        }

                        // A failure overrides any successful saves in the response. Saves made
                        // before it are not undone in this method, but only the failure is
                        // reported.
                        if (changesDone <= 0 && failedDto == null)
                        {
                            vm.IsSuccess = true;
                            vm.SuccessMsg = "There are No changes to Save";
                        }
                        else if (failedDto == null)
                        {
                            vm.IsSuccess = true;

                            if (changesDone == 1)
                            {
                                vm.SuccessMsg = "Permission Group Updated";
                            }
                            else if (changesDone > 1)
                            {
                                vm.SuccessMsg = "Permission Groups Updated";
                            }
                        }
                        else
                        {
                            // The first failed save's messages are returned; failures in later
                            // groups are not reported.
                            vm.IsSuccess = false;
                            vm.FriendlyMsg = failedDto.FriendlyMsg;
                            vm.ErrorMsg = failedDto.ErrMsg;
                        }
                    }
                    catch (SqlException e)
                    {
                        // Only SqlException is caught. Its message becomes ErrorMsg while the user
                        // sees a fixed text, and saves already made in the loop stay in place.
                        vm.IsSuccess = false;
                        vm.FriendlyMsg = "A SQL error occured Updating the ILP Page Permission";
                        vm.ErrorMsg = e.Message;
                    }
                }

            }
            else
            {//-- Bad Model State
                // Each binding error is appended after a space. Two errors X and Y give Invalid
                // Data: X Y, and the same text is used as the friendly message.
                vm.IsSuccess = false;
                vm.ErrorMsg = "Invalid Data:";

                foreach (var eachModelStateValues in ModelState.Values)
                {
                    foreach (var error in eachModelStateValues.Errors)
                    {
                        vm.ErrorMsg += " ";
                        vm.ErrorMsg += error.ErrorMessage;
                    }
                }
                //**Something to show users**
                vm.FriendlyMsg = vm.ErrorMsg;
            }

            if (vm.IsSuccess)
            {//-- Success!

                TraceHelper.TraceNonError(currentContext, className, "Success: " + vm.SuccessMsg);
                // On success the body is just the message string, not a DataSourceResult, so no
                // updated rows are sent back.
                return Json(vm.SuccessMsg);
            }
            else
            {//-- *ERROR*---
                string tryMsg = vm.FriendlyMsg + " Error=" + vm.ErrorMsg;

                TraceHelper.TraceNonError(currentContext, className, tryMsg);
                TraceHelper.TraceError(currentContext, className, tryMsg, null);

                var errorList = new List<string>();


                // Packed like the read errors, but with ERRORTYPE=UPDATE and the friendly key
                // spelled FRIENDLYMSG.
                errorList.Add("ERRORTYPE=UPDATE");
                errorList.Add("PROCNAME=" + className);
                errorList.Add("FRIENDLYMSG=" + vm.FriendlyMsg);
                errorList.Add("ERRORMSG=" + vm.ErrorMsg);

                var d = new DataSourceResult
                {
                    Errors = errorList
                };

                return Json(d);
            }
        }

    }
}
