/*
 * These AdminILPController actions serve the ILP page editor. They load a page control's data
 * source and its filters, list the tables, views or columns of a chosen data source's database,
 * check whether an item may be deleted, and fetch a page's last name sequence. A non-AJAX action
 * also switches the session to an impersonated student. Every AJAX action follows the same path:
 * it initialises the session context, checks staff and then admin permission, records the outcome
 * in a BaseViewModel, calls an ILPMaintMGR built from the session parameters, and returns a
 * JsonResult wrapped again by Json(), so the client finds its fields nested under Data. The
 * table/view and column actions both find the connection string through LoadDataSourcesDDL.
 */
namespace BrileDor.Controllers
{
    using Kendo.Mvc.Extensions;
    using Kendo.Mvc.UI;
    using BrileDor.BL.Extensions;
    using BrileDor.Helpers;
    using BrileDor.Models;
    using System;
    using System.Collections.Generic;
    using System.Web;
    using System.Web.Mvc;
    using TC.DAL.DataMGT;
    using TC.DAL.DataMGT.DTO;
    using TC.DALHelpers;
    using static TC.DAL.Utils.OGWPermission;
    using BrileDor.Cache;

    public partial class AdminILPController : Controller
    {
        #region DraftPageDataSources Methods: LoadPropertiesDataSource, LoadDataSourceTableView, LoadDataSourceColumn, LoadDataSourceColumns

        /// <summary>
        /// Loads the data source stored for controlID and then that data source's filters, and
        /// returns the data source with FilterList filled in. pageID is only checked for being
        /// positive. Neither lookup uses it. If either load fails, that DTO's ErrMsg and
        /// FriendlyMsg are copied into the view model and the error branch is returned.
        /// </summary>
        [ValidateAntiForgeryToken]
        [HttpPost]
        public ActionResult ILPMaint_LoadPropertiesDataSource_AjaxPost(string pageType, int pageID, int controlID)
        {
            string pathGet = this.PathGet(_ClassName);
            HttpContext context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, pathGet);
            CallType callType = CallType.AjaxPOST;

            // Staff permission is checked before admin permission, so a user without staff
            // permission gets the staff redirect and never reaches the admin check. A
            // JavaScriptResult is returned instead of JSON so the client runs the redirect script.
            if (!SecurityHelper.CheckUserAndPermission(context, this, pathGet, _StaffPermission))
            {
                return new JavaScriptResult { Script = SecurityHelper.PermissionRedirectURL(this, _StaffPermission, callType) };
            }
            if (!SecurityHelper.CheckUserAndPermission(context, this, pathGet, _AdminPermission))
            {
                return new JavaScriptResult { Script = SecurityHelper.PermissionRedirectURL(this, _AdminPermission, callType) };
            }
            //Initialse Return Data                    
            BaseViewModel vm = new BaseViewModel();
            vm.IsSuccess = true;
            StaffAllocationViewModel CoreVM = new StaffAllocationViewModel();
            ILPMaintPageControlDataSourceDTO DataSource = new ILPMaintPageControlDataSourceDTO();
            ControllerExtensions.GetConnectionString(this);

            //Check Inputs
            if (pageID <= 0) { vm.IsSuccess = false; vm.ErrorMsg = vm.FriendlyMsg = "Page ID is Missing"; }
            // The year check runs only if the page id passed. Only the first failing check sets
            // the message that the client sees.
            if (vm.IsSuccess && string.IsNullOrEmpty(SystemCache.GetSelectedYear()))
            { vm.IsSuccess = false; vm.ErrorMsg = vm.FriendlyMsg = _MissingAcademicYearMsg; }

            //Get User & Connection Details
            if (vm.IsSuccess)
            {
                UserDetsDTO userDetails = SecurityHelper.GetUserLoginDetails(context);
                string StaffID = userDetails.StaffID;
                int UserId = userDetails.UserId;
            }

            // The manager is built even when validation has failed, but every manager call below
            // is guarded by IsSuccess.
            ILPMaintMGR ilpManager = new ILPMaintMGR(SessionHelper.GetSessionParams(context, MGRHelper.TimeoutTypes.Standard));

            //Load DraftPage PageControl DataSource                       
            if (vm.IsSuccess)
            {
                // Only after this load succeeds are the filters requested. A failed load skips the
                // filter call entirely.
                DataSource = ilpManager.LoadPageControlDataSource(controlID);
                if (DataSource.Success)
                {
                    //Load Filters
                    ILPMaintPageControlDataSourceFilterListDTO dsFilters = ilpManager.LoadPageControlDataSourceFilters(DataSource.Id);
                    // Filters are looked up by the loaded data source's own Id, not by controlID.
                    // If the filter load fails, the whole request fails, even though the data
                    // source itself loaded.
                    if (dsFilters.Success)
                    {
                        DataSource.FilterList = dsFilters.DTOlist;
                    }
                    else
                    {
                        vm.IsSuccess = false; vm.ErrorMsg = dsFilters.ErrMsg; vm.FriendlyMsg = dsFilters.FriendlyMsg;
                    }
                }
                else
                {
                    vm.IsSuccess = false; vm.ErrorMsg = DataSource.ErrMsg; vm.FriendlyMsg = DataSource.FriendlyMsg;
                }
            }

            //Return Result                                
            if (vm.IsSuccess)
            {                
                vm.SuccessMsg = "Page Control DataSource Loaded";
                // The success payload uses a lower-case "data" key. Since this JsonResult is
                // serialised again by Json(), the client reads it as Data.data.
                var jsonResult = new JsonResult { Data = new { Success = true, data = DataSource }, JsonRequestBehavior = JsonRequestBehavior.AllowGet, MaxJsonLength = int.MaxValue };
                TraceHelper.TraceNonError(context, pathGet, "Success: " + vm.SuccessMsg);
                return Json(jsonResult, JsonRequestBehavior.AllowGet);
            }
            else
            {
                // The combined "friendly Error=raw" text is written to both the non-error and the
                // error trace, so failures appear in both logs.
                string errVM = $"{vm.FriendlyMsg} Error={vm.ErrorMsg}";
                TraceHelper.TraceNonError(context, pathGet, errVM);
                TraceHelper.TraceError(context, pathGet, errVM, null);
                var jsonResult = new JsonResult { Data = new { Success = false, ErrorMsg = vm.ErrorMsg, FriendlyMsg = vm.FriendlyMsg }, JsonRequestBehavior = JsonRequestBehavior.AllowGet, MaxJsonLength = int.MaxValue };
                return Json(jsonResult, JsonRequestBehavior.AllowGet);
            }
        }        

        /// <summary>
        /// Lists the tables or views of the database behind dataSourceId as dropdown items. A
        /// placeholder item with id -1 comes first. The data source's id, not a connection string
        /// from the client, selects the database to query.
        /// </summary>
        [ValidateAntiForgeryToken]
        [HttpPost]
        public ActionResult ILPMaint_LoadDataSourceTableView_AjaxPost([DataSourceRequest] DataSourceRequest request, int dataSourceId, bool tableChecked, bool viewChecked)
        {
            string pathGet = this.PathGet(_ClassName);
            HttpContext context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, pathGet);
            CallType callType = CallType.AjaxGridRead;
            if (!SecurityHelper.CheckUserAndPermission(context, this, pathGet, _StaffPermission))
            {
                return new JavaScriptResult { Script = SecurityHelper.PermissionRedirectURL(this, _StaffPermission, callType) };
            }
            if (!SecurityHelper.CheckUserAndPermission(context, this, pathGet, _AdminPermission))
            {
                return new JavaScriptResult { Script = SecurityHelper.PermissionRedirectURL(this, _AdminPermission, callType) };
            }
            //Initialse Return Data                    
            BaseViewModel vm = new BaseViewModel();
            vm.IsSuccess = true;
            ListItemListDTO allItems = new ListItemListDTO();
            // These session parameters are shared by the manager and by LoadDataSourcesDDL, so
            // both use the same standard timeout.
            MGRHelper.SessionParams ssParams = SessionHelper.GetSessionParams(context, MGRHelper.TimeoutTypes.Standard);
            ILPMaintMGR ilpManager = new ILPMaintMGR(ssParams);
            string conn = "";
            // A positive id and at least one checked box are both required. Otherwise the single
            // message in the else branch covers every case.
            if(dataSourceId > 0 && (tableChecked || viewChecked))
            {
                //Get ConnectionString
                List<SystemMaintDataSourceViewModel> list = LoadDataSourcesDDL(ssParams);
                // This is a linear scan for the matching ID, and break keeps the first match. If
                // no entry matches, conn stays empty and the request later fails with
                // "ConnectionString not found".
                foreach (SystemMaintDataSourceViewModel item in list)
                {
                    if(item.ID == dataSourceId)
                    {
                        // Local data sources use the application's own configured connection
                        // string instead of the one stored on the entry.
                        if(item.IsLocal)
                        {
                            //use local cs
                            conn = ConfigHelper.GetConnectionString();
                        }
                        else
                        {
                            //use remote cs (decrypt if neccessary)
                            conn = item.ConnectionString;                            
                        }
                        // The prefix test is case-insensitive because conn is upper-cased first.
                        // It also applies to the local connection string. The whole string, prefix
                        // included, is passed to Decrypt.
                        if (conn.ToUpper().StartsWith("ENCRYPTED:"))
                        {
                            conn = LegacyEncryptDecrypt.Decrypt(conn);
                        }
                        break;
                    }
                }
                //Get Sql Command
                string sqlCommand = "";
                // When both boxes are checked, tables take precedence. For example,
                // tableChecked=true and viewChecked=true runs SQL_ALLTABLES and shows "Select
                // Table...".
                if(tableChecked)
                {
                    sqlCommand = ilpManager.GetSqlCommand("SQL_ALLTABLES", 0);
                }
                else if (viewChecked)
                {
                    sqlCommand = ilpManager.GetSqlCommand("SQL_ALLVIEWS", 0);
                }
                // The SQL command is checked before the connection, so when both are missing the
                // client sees "SQL Command not found".
                if (string.IsNullOrEmpty(sqlCommand))
                { vm.IsSuccess = false; vm.ErrorMsg = vm.FriendlyMsg = "SQL Command not found"; }
                else if (string.IsNullOrEmpty(conn))
                { vm.IsSuccess = false; vm.ErrorMsg = vm.FriendlyMsg = "ConnectionString not found"; }
                else
                {
                    //Get DataSource Table/Views
                    allItems = ilpManager.LoadDataSourceTableViews(conn, sqlCommand);
                    if (allItems.Success)
                    {
                        //Add DropDown Text
                        ListItemDTO selItem = new ListItemDTO();
                        // The -1 placeholder is inserted at index 0 so the dropdown opens on a
                        // prompt. The row count in SuccessMsg includes it, so 5 tables are
                        // reported as "(6 rows)".
                        selItem.IdValue = -1;
                        selItem.TextValue = tableChecked ? "Select Table..." : "Select View...";
                        allItems.DTOlist.Insert(0, selItem);
                    }
                    else
                    { vm.IsSuccess = false; vm.ErrorMsg = allItems.ErrMsg; vm.FriendlyMsg = allItems.FriendlyMsg; }
                }
            }
            else
            {
                // This one message covers a missing data source id and the case where neither box
                // is checked.
                vm.IsSuccess = false; vm.ErrorMsg = vm.FriendlyMsg = "Please select a DataSource Table/View";
            }

            //Return Result                                
            if (vm.IsSuccess)
            {
                vm.SuccessMsg = $"DataSource Table/View Items Loaded ({allItems.DTOlist.Count} rows)";
                var jsonResult = new JsonResult { Data = new { Success = true, Data = allItems.DTOlist }, JsonRequestBehavior = JsonRequestBehavior.AllowGet, MaxJsonLength = int.MaxValue };
                TraceHelper.TraceNonError(context, pathGet, "Success: " + vm.SuccessMsg);
                return Json(jsonResult, JsonRequestBehavior.AllowGet);
            }
            else
            {
                string errVM = $"{vm.FriendlyMsg} Error={vm.ErrorMsg}";
                TraceHelper.TraceNonError(context, pathGet, errVM);
                TraceHelper.TraceError(context, pathGet, errVM, null);
                var jsonResult = new JsonResult { Data = new { Success = false, ErrorMsg = vm.ErrorMsg, FriendlyMsg = vm.FriendlyMsg }, JsonRequestBehavior = JsonRequestBehavior.AllowGet, MaxJsonLength = int.MaxValue };
                return Json(jsonResult, JsonRequestBehavior.AllowGet);
            }
        }
        
        /// <summary>
        /// Lists the columns of tableViewName as dropdown items. The table and view flags only gate
        /// the request here. SQL_ALLCOLUMNS is used either way, with tableViewName passed as the
        /// third argument to GetSqlCommand.
        /// </summary>
        [ValidateAntiForgeryToken]
        [HttpPost]
        public ActionResult ILPMaint_LoadDataSourceColumns_AjaxPost([DataSourceRequest] DataSourceRequest request, int dataSourceId, bool tableChecked, bool viewChecked, string tableViewName)
        {
            string pathGet = this.PathGet(_ClassName);
            HttpContext context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, pathGet);
            CallType callType = CallType.AjaxGridRead;
            if (!SecurityHelper.CheckUserAndPermission(context, this, pathGet, _StaffPermission))
            {
                return new JavaScriptResult { Script = SecurityHelper.PermissionRedirectURL(this, _StaffPermission, callType) };
            }
            if (!SecurityHelper.CheckUserAndPermission(context, this, pathGet, _AdminPermission))
            {
                return new JavaScriptResult { Script = SecurityHelper.PermissionRedirectURL(this, _AdminPermission, callType) };
            }
            //Initialse Return Data                    
            BaseViewModel vm = new BaseViewModel();
            vm.IsSuccess = true;
            ListItemListDTO allItems = new ListItemListDTO();
            MGRHelper.SessionParams ssParams = SessionHelper.GetSessionParams(context, MGRHelper.TimeoutTypes.Standard);
            ILPMaintMGR ilpManager = new ILPMaintMGR(ssParams);
            string conn = "";
            // An empty or null tableViewName fails here before any lookup, with the message in the
            // else branch.
            if (dataSourceId > 0 && (tableChecked || viewChecked) && !string.IsNullOrEmpty(tableViewName))
            {
                //Get ConnectionString
                List<SystemMaintDataSourceViewModel> list = LoadDataSourcesDDL(ssParams);
                // This is the same connection lookup as the table/view action: first match, local
                // config when IsLocal, and decryption of an "ENCRYPTED:" prefix. Changes to one
                // lookup should be mirrored in the other.
                foreach (SystemMaintDataSourceViewModel item in list)
                {
                    if (item.ID == dataSourceId)
                    {
                        if (item.IsLocal)
                        {
                            //use local cs
                            conn = ConfigHelper.GetConnectionString();
                        }
                        else
                        {
                            //use remote cs (decrypt if neccessary)
                            conn = item.ConnectionString;
                        }
                        if (conn.ToUpper().StartsWith("ENCRYPTED:"))
                        {
                            conn = LegacyEncryptDecrypt.Decrypt(conn);
                        }
                        break;
                    }
                }
                //Get Sql Command
                string sqlCommand = ilpManager.GetSqlCommand("SQL_ALLCOLUMNS", 0, tableViewName);
                // A missing SQL command is reported before a missing connection string, matching
                // the table/view action.
                if (string.IsNullOrEmpty(sqlCommand))
                { vm.IsSuccess = false; vm.ErrorMsg = vm.FriendlyMsg = "SQL Command not found"; }
                else if (string.IsNullOrEmpty(conn))
                { vm.IsSuccess = false; vm.ErrorMsg = vm.FriendlyMsg = "ConnectionString not found"; }
                else
                {
                    //Get DataSource Columns
                    allItems = ilpManager.LoadDataSourceColumns(conn, sqlCommand);
                    if (allItems.Success)
                    {
                        //Add DropDown Text
                        ListItemDTO selItem = new ListItemDTO();
                        selItem.IdValue = -1;
                        selItem.TextValue = "Select Column...";
                        // The "Select Column..." placeholder with id -1 is counted in the reported
                        // row count.
                        allItems.DTOlist.Insert(0, selItem);
                    }
                    else
                    { vm.IsSuccess = false; vm.ErrorMsg = allItems.ErrMsg; vm.FriendlyMsg = allItems.FriendlyMsg; }
                }
            }
            else
            {
                vm.IsSuccess = false; vm.ErrorMsg = vm.FriendlyMsg = "Please select a DataSource Table/View Column";
            }

            //Return Result                                
            if (vm.IsSuccess)
            {
                vm.SuccessMsg = $"DataSource Column Items Loaded ({allItems.DTOlist.Count} rows)";
                var jsonResult = new JsonResult { Data = new { Success = true, Data = allItems.DTOlist }, JsonRequestBehavior = JsonRequestBehavior.AllowGet, MaxJsonLength = int.MaxValue };
                TraceHelper.TraceNonError(context, pathGet, "Success: " + vm.SuccessMsg);
                return Json(jsonResult, JsonRequestBehavior.AllowGet);
            }
            else
            {
                string errVM = $"{vm.FriendlyMsg} Error={vm.ErrorMsg}";
                TraceHelper.TraceNonError(context, pathGet, errVM);
                TraceHelper.TraceError(context, pathGet, errVM, null);
                var jsonResult = new JsonResult { Data = new { Success = false, ErrorMsg = vm.ErrorMsg, FriendlyMsg = vm.FriendlyMsg }, JsonRequestBehavior = JsonRequestBehavior.AllowGet, MaxJsonLength = int.MaxValue };
                return Json(jsonResult, JsonRequestBehavior.AllowGet);
            }
        }

        #endregion   

        #region DeleteAllowed Method (IsDeleteAllowed, ILPMaint_GetLastNameSeq)

        /// <summary>
        /// Decides whether an item of the given kind and id may be deleted. The client's typeOfData
        /// is mapped to the manager's ILP_ type names first. The reply is always a JSON object with
        /// Success and Message.
        /// </summary>
        [ValidateAntiForgeryToken]
        [HttpPost]
        public ActionResult ILPMaint_IsDeleteAllowed_AjaxPost(string typeOfData, int id)
        {
            string pathGet = this.PathGet(_ClassName);
            HttpContext context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, pathGet);
            CallType callType = CallType.AjaxGridRead;
            if (!SecurityHelper.CheckUserAndPermission(context, this, pathGet, _StaffPermission))
            {
                return new JavaScriptResult { Script = SecurityHelper.PermissionRedirectURL(this, _StaffPermission, callType) };
            }
            if (!SecurityHelper.CheckUserAndPermission(context, this, pathGet, _AdminPermission))
            {
                return new JavaScriptResult { Script = SecurityHelper.PermissionRedirectURL(this, _AdminPermission, callType) };
            }
            //Initialse Return Data                    
            BaseViewModel vm = new BaseViewModel();
            vm.IsSuccess = true;
            StaffAllocationViewModel CoreVM = new StaffAllocationViewModel();
            ControllerExtensions.GetConnectionString(this);

            // The manager here uses the Delete timeout type, unlike the standard timeout used by
            // the loading actions above.
            ILPMaintMGR ilpManager = new ILPMaintMGR(SessionHelper.GetSessionParams(context, MGRHelper.TimeoutTypes.Delete));

            //Check Is DeleteAllowed
            if (vm.IsSuccess)
            {
                // An id of zero or below is reported as allowed without any lookup, and typeOfData
                // is not mapped in that case.
                if (id <= 0) { vm.IsSuccess = true; vm.ErrorMsg = vm.FriendlyMsg = "Delete is Allowed"; }
                else
                {
                    // Matching is case-insensitive and order matters. GRID_COLUMN_OPTION is tested
                    // before GRID_COLUMN because the shorter text is contained in the longer one,
                    // so "grid_column_option_1" maps to ILP_GRID_COLUMN_OPTION. A value that
                    // matches none of these is passed on unchanged.
                    if (typeOfData.ToUpper().Contains("DDL_OPTION")) { typeOfData = "ILP_DDL_OPTION"; }
                    else if (typeOfData.ToUpper().Contains("GRID_COLUMN_OPTION")) { typeOfData = "ILP_GRID_COLUMN_OPTION"; }
                    else if (typeOfData.ToUpper().Contains("GRID_COLUMN")) { typeOfData = "ILP_GRID_COLUMN"; }
                    else if (typeOfData.ToUpper().Contains("PAGE_CONTROL")) { typeOfData = "ILP_DRAFTPAGECONTROL"; }
                    else if (typeOfData.ToUpper().Contains("DATASOURCE_COLUMN")) { typeOfData = "ILP_DATASOURCE_COLUMN"; }

                    BaseDTO baseDTO = ilpManager.IsDeleteAllowed(typeOfData, id);
                    // A delete is allowed only when the call succeeds and ResultID is exactly 1. A
                    // result of 0, 2 or a failed call is treated as refused.
                    if (baseDTO.Success && baseDTO.ResultID == 1)
                    { vm.IsSuccess = true; vm.ErrorMsg = vm.FriendlyMsg = "Delete is Allowed"; }
                    else
                    {
                        vm.IsSuccess = false;
                        // The manager's ErrMsg text picks the message. This match is
                        // case-sensitive because ErrMsg is not upper-cased. The mapped type name
                        // is echoed back, which helps spot an unmapped typeOfData.
                        if (baseDTO.ErrMsg.Contains("INVALID PARAMETER"))
                        {
                            vm.ErrorMsg = vm.FriendlyMsg = $"Delete is Not Allowed - Invalid Parameter ({typeOfData})";
                        }
                        else
                        {
                            vm.ErrorMsg = vm.FriendlyMsg = "Delete is Not Allowed (Item is being used)";
                        }

                    }
                }

                // Refusals and permissions both come back through this JSON. A refused delete is
                // written only to the non-error trace, with its "Result:" message.
                var jResult = new JsonResult();
                if (vm.IsSuccess)
                { jResult = new JsonResult { Data = new { Success = true, Message = vm.FriendlyMsg }, JsonRequestBehavior = JsonRequestBehavior.AllowGet, MaxJsonLength = int.MaxValue }; }
                else
                { jResult = new JsonResult { Data = new { Success = false, Message = vm.FriendlyMsg }, JsonRequestBehavior = JsonRequestBehavior.AllowGet, MaxJsonLength = int.MaxValue }; }
                TraceHelper.TraceNonError(context, pathGet, "Result: " + vm.FriendlyMsg);
                return Json(jResult, JsonRequestBehavior.AllowGet);
            }
            else
            {
                TraceHelper.TraceNonError(context, pathGet, "Error: " + vm.ErrorMsg);
                TraceHelper.TraceError(context, pathGet, vm.ErrorMsg, null);
                var jResult = new JsonResult { Data = new { Success = false, ErrorMsg = vm.ErrorMsg, FriendlyMsg = vm.FriendlyMsg }, JsonRequestBehavior = JsonRequestBehavior.AllowGet, MaxJsonLength = int.MaxValue };
                return Json(jResult, JsonRequestBehavior.AllowGet);
            }
        }

        /// <summary>
        /// Returns the last page name sequence for a draft page as ResultID, so the client can name
        /// the next new section. The manager is built with the Delete timeout type.
        /// </summary>
        [ValidateAntiForgeryToken]
        [HttpPost]
        public ActionResult ILPMaint_GetLastNameSeq_AjaxPost(int draftPageId)
        {
            string pathGet = this.PathGet(_ClassName);
            HttpContext context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, pathGet);
            CallType callType = CallType.AjaxGridRead;
            if (!SecurityHelper.CheckUserAndPermission(context, this, pathGet, _StaffPermission))
            {
                return new JavaScriptResult { Script = SecurityHelper.PermissionRedirectURL(this, _StaffPermission, callType) };
            }
            if (!SecurityHelper.CheckUserAndPermission(context, this, pathGet, _AdminPermission))
            {
                return new JavaScriptResult { Script = SecurityHelper.PermissionRedirectURL(this, _AdminPermission, callType) };
            }
            //Initialse Return Data                    
            BaseViewModel vm = new BaseViewModel();
            vm.IsSuccess = true;
            StaffAllocationViewModel CoreVM = new StaffAllocationViewModel();
            ControllerExtensions.GetConnectionString(this);

            ILPMaintMGR ilpManager = new ILPMaintMGR(SessionHelper.GetSessionParams(context, MGRHelper.TimeoutTypes.Delete));

            //Get LastSectionSeq
            //Note: All Section on PagLayout should be new - hence the next Section Lastname
            if (vm.IsSuccess)
            {
                // A non-positive draftPageId fails before the manager is called.
                if (draftPageId <= 0)
                {
                    vm.IsSuccess = false; vm.ErrorMsg = vm.FriendlyMsg = "PageId is missing";
                }
                else
                {
                    BaseDTO baseDTO = ilpManager.GetLastPageNameSeq(draftPageId);
                    // A ResultID of zero is accepted as a valid sequence. Only a failed call or a
                    // negative ResultID is an error, and ResultID is then reset to 0.
                    if (baseDTO.Success && baseDTO.ResultID >= 0)
                    {
                        vm.IsSuccess = true;
                        vm.ResultID = baseDTO.ResultID;
                        vm.ErrorMsg = vm.FriendlyMsg = "";
                    }
                    else
                    { vm.IsSuccess = false; vm.ResultID = 0; vm.ErrorMsg = baseDTO.ErrMsg; vm.FriendlyMsg = baseDTO.FriendlyMsg; }
                }

                var jResult = new JsonResult();
                if (vm.IsSuccess)
                { jResult = new JsonResult { Data = new { Success = true, Message = "", ResultID = vm.ResultID }, JsonRequestBehavior = JsonRequestBehavior.AllowGet, MaxJsonLength = int.MaxValue }; }
                else
                { jResult = new JsonResult { Data = new { Success = false, Message = vm.FriendlyMsg }, JsonRequestBehavior = JsonRequestBehavior.AllowGet, MaxJsonLength = int.MaxValue }; }
                // On success FriendlyMsg was set to empty, so the trace line is just "Result: ".
                TraceHelper.TraceNonError(context, pathGet, "Result: " + vm.FriendlyMsg);
                return Json(jResult, JsonRequestBehavior.AllowGet);
            }
            else
            {
                TraceHelper.TraceNonError(context, pathGet, "Error: " + vm.ErrorMsg);
                TraceHelper.TraceError(context, pathGet, vm.ErrorMsg, null);
                var jResult = new JsonResult { Data = new { Success = false, ErrorMsg = vm.ErrorMsg, FriendlyMsg = vm.FriendlyMsg }, JsonRequestBehavior = JsonRequestBehavior.AllowGet, MaxJsonLength = int.MaxValue };
                return Json(jResult, JsonRequestBehavior.AllowGet);
            }
        }

        #endregion

        #region Impersonate Student

        /// <summary>
        /// Switches the current session to act as the student whose reference is held in the
        /// WebPlusImpersonateStudentRef system setting. It then returns the view, or redirects home
        /// when the setting is missing or empty. Unlike the AJAX actions, it runs no permission
        /// check, and false is passed as the third init argument.
        /// </summary>
        [AllowAnonymous]
        public ActionResult ImpersonateStudentRef()
        {
            string pathGet = this.PathGet(_ClassName);

            HttpContext context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, pathGet, false );

            string impStudentsRef = "";
            // A null setting or an empty value both leave impStudentsRef empty, which leads to the
            // redirect at the end.
            SystemFlagDTO impStudentsRefSetting = SystemSettingsHelper.GetSystemValueByName("WebPlusImpersonateStudentRef");
            if (impStudentsRefSetting != null)
            {
                if (!string.IsNullOrEmpty(impStudentsRefSetting.SettingValue))
                {
                    impStudentsRef = impStudentsRefSetting.SettingValue;
                }
                else
                { impStudentsRef = ""; }
            }


            if (!string.IsNullOrEmpty(impStudentsRef))
            {
                // The session flag is set before the login and student details are rewritten.
                context.Session["SESSION_STUDENT_IMPERSONATE"] = true;

                //Update User Details
                //Update Impersonated Student Details                                
                UserDetsDTO userDetails = SecurityHelper.GetUserLoginDetails(context);
                userDetails.IsStudent = true;
                userDetails.IsStaff = false;
                userDetails.IsAdmin = false;
                userDetails.PermissionGroupName = "Impersonated Student";
                userDetails.PermissionGroupTypeName = "Student";
                userDetails.StaffCode = "";
                userDetails.StaffEmail = "";
                userDetails.StaffEnabled = false;
                userDetails.StaffID = "-1";
                userDetails.StaffMobile = null;

                SecurityHelper.SetUserLoginDetails(context, userDetails);

                //Update Student Details                
                StudentDetsDTO studentDets = new StudentDetsDTO();
                // The student record takes the currently selected year, and this action does not
                // check whether that year is empty. Both student type flags are set to true.
                studentDets.AcademicYearID = SystemCache.GetSelectedYear();
                studentDets.UserName = userDetails.UserName;
                studentDets.UserId = userDetails.UserId;
                studentDets.StudentRef = impStudentsRef;
                studentDets.IsEMStudent = true;
                studentDets.IsVAStudent = true;
                studentDets.Success = true;
                SecurityHelper.SetStudentLoginDetails(context, studentDets);
                // The year values are cleared before the cache is rebuilt for the impersonated
                // student reference. This order makes the years come from the student rather than
                // from the earlier login.
                SystemCache.ClearAcademicYearValues();
                SystemCache.SetAcademicYearssCache(context, userDetails, impStudentsRef);

                return View();
            }
            else
            {
                // Without a configured student reference, the session is left unchanged and the
                // user is sent to the home page.
                return RedirectToAction("Index", "Home");
            }

        }

        #endregion
    }
}
