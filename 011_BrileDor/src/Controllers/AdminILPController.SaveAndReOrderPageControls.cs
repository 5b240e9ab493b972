/*
 * Handles two AJAX POST actions of the ILP admin controller that edit the controls of a page
 * through ILPMaintMGR, writing to a draft page id. The save action validates the posted control
 * and turns its styling fields into a property JSON string. It saves a data source and its filters
 * when the control kind needs one, inserts or updates the control, then saves its options or its
 * columns, and finally applies an optional new order. The reorder action runs the same session,
 * permission, year and user steps, maps the posted live page to its draft and passes the id list
 * to the manager. In both, one BaseViewModel carries the success flag and messages from step to
 * step, and the outcome is traced and returned as JSON.
 */
using Kendo.Mvc.Extensions;
using Kendo.Mvc.UI;
using Newtonsoft.Json;
using BrileDor.BL.Extensions;
using BrileDor.Cache;
using BrileDor.Helpers;
using BrileDor.Models;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Web;
using System.Web.Mvc;

using TC.DAL.DataMGT;
using TC.DAL.DataMGT.DTO;
using TC.DAL.Helpers;
using Kendo.Mvc;
using System.Web.UI;
using System.Web.Security;
using System.Web.Configuration;
using static TC.DAL.Helpers.ControlPropertyJSON;
using static TC.DAL.Utils.OGWPermission;

namespace BrileDor.Controllers
{
    public partial class AdminILPController : Controller
    {
        #region ILP Maint
        /// <summary>
        /// Saves one control of an ILP draft page and returns JSON with Success, the draft PageId,
        /// ControlId and ControlKindName. Checks run in order and the first failure sets the
        /// message. Data source, options or columns are saved before the control itself, and the
        /// control is saved before its options or columns.
        /// </summary>
        [HttpPost]
        [ValidateAntiForgeryToken]
        [ValidateInput(false)]
        public ActionResult ILPMaint_SavePageControl_AjaxPost(string pageType, int pageId, ILPMaintPageControlDTO dataItem,
                                                                string idListForReOrder,
                                                                List<ILPMaintPageControlOptionDTO> pageControlOptions,
                                                                List<ILPMaintPageControlColumnDTO> pageControlColumns,
                                                                List<ILPMaintPageControlDataSourceColumnDTO> pageControlDataSourceItems,
                                                                List<string> pageControlDataSourceFilterItems,
                                                                List<string> pageControlDataSourceOrderItems
            )
        {
            // The same path string is used for session setup, the permission check and every trace
            // call at the end, so all log lines for this request share one key.
            string path = this.PathGet(_ClassName);
            // Session setup has to come first, because the permission check, the user lookup and
            // the manager's session parameters all read the context it returns.
            HttpContext context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, path);
            if (!SecurityHelper.CheckUserAndPermission(context, this, path, _StaffPermission))
            {
                // On a failed permission check the client gets a JavaScript result built from the
                // redirect URL. It does not get the Success and ErrorMsg JSON object that every
                // other exit returns, so client code must handle both shapes.
                return JavaScript(SecurityHelper.PermissionRedirectURL(this, _StaffPermission, CallType.Get));
            }
            // The model starts as a success. Each failing check sets IsSuccess to false and a
            // message, and the later blocks test that flag, so one flag chains all the steps.
            BaseViewModel vm = new BaseViewModel();
            vm.IsSuccess = true;

            // Starts at -1 and is only replaced inside the success branch. It reaches the client
            // as PageId only when the request succeeds, which needs a draft id above 0.
            int ILPMaintPageId = -1;

            StaffAllocationViewModel myStaffAlloc = new StaffAllocationViewModel();

            string connectionString = this.GetConnectionString();
            // A pageId of 0 or below fails before anything else. For example, pageId 0 gives "Page
            // ID is Missing".
            if (pageId <= 0)
            {
                vm.IsSuccess = false;
                vm.ErrorMsg = vm.FriendlyMsg = "Page ID is Missing";
            }

            // The year check is skipped once the page id check has failed, so it cannot overwrite
            // that message.
            if (vm.IsSuccess && string.IsNullOrEmpty(SystemCache.GetSelectedYear()))
            {
                vm.IsSuccess = false;
                vm.ErrorMsg = vm.FriendlyMsg = _MissingAcademicYearMsg;
            }

            // userId stays -1 when an earlier check failed. It is only passed to the manager
            // inside the later success branch, so -1 never reaches a save.
            int userId = -1;
            if (vm.IsSuccess)
            {
                // The login details come from the initialised context. Only UserId is used further
                // on, as the user argument of every manager call.
                UserDetsDTO userDtls = SecurityHelper.GetUserLoginDetails(context);
                var staffId = userDtls.StaffID;
                userId = userDtls.UserId;
            }

            // These two flags decide which validation rules apply and whether the data source
            // block runs before the control save.
            bool isDataSource = false;
            bool isDataSourceColumns = false;

            // Kinds 18, 10 and 8 carry a data source. Only kind 10 also needs a posted column
            // list, checked below.
            if (dataItem.ControlKindId == 18 || dataItem.ControlKindId == 10 || dataItem.ControlKindId == 8)
            {
                isDataSource = true;

                if (dataItem.ControlKindId == 10)
                {
                    isDataSourceColumns = true;
                }
            }



            // Kinds 19, 17 and 13 may have no label. Every kind needs a SystemName, and kind 19
            // also needs an image.
            if (dataItem.ControlKindId != 19 && dataItem.ControlKindId != 17 && dataItem.ControlKindId != 13 && string.IsNullOrEmpty(dataItem.Label))
            {
                // These checks do not test vm.IsSuccess first, so a failure here replaces a page
                // id or year message set above. For example, pageId 0 with an empty label on kind
                // 5 returns "Label is Missing".
                vm.IsSuccess = false;
                vm.ErrorMsg = vm.FriendlyMsg = "Label is Missing";
            }
            else if (string.IsNullOrEmpty(dataItem.SystemName))
            {
                vm.IsSuccess = false;
                vm.ErrorMsg = vm.FriendlyMsg = "SystemName is Missing";
            }
            else if (dataItem.ControlKindId == 19 && dataItem.ImageId <= 0)
            {
                vm.IsSuccess = false;
                vm.ErrorMsg = vm.FriendlyMsg = "Image is Missing";
            }
            else if (isDataSource && dataItem.PageControlId > 0 && dataItem.OGPDataSourceId <= 0)
            {
                // This rule applies only to an existing control (PageControlId above 0). A new
                // data source control passes with OGPDataSourceId 0, and the column loop below may
                // then fill the id in from the posted columns.
                vm.IsSuccess = false;
                vm.ErrorMsg = vm.FriendlyMsg = "ControlDataSource is Missing";
            }
            else if (isDataSourceColumns)
            {
                if (pageControlDataSourceItems == null || pageControlDataSourceItems.Count <= 0)
                {
                    // Kind 10 needs at least one posted column. Both a null list and an empty list
                    // end here, so the column loop below never sees null.
                    vm.IsSuccess = false;
                    vm.ErrorMsg = vm.FriendlyMsg = "DataSource Columns are Missing";
                }

            }


            if (vm.IsSuccess)
            {
                // One manager instance serves every save in this request, from the data source
                // through to the reorder.
                ILPMaintMGR mgr = new ILPMaintMGR(SessionHelper.GetSessionParams(context));

                // Edits to a LIVE or LIVEDRAFT page go to its draft copy. The posted pageId is
                // still passed to the manager next to the draft id.
                if (pageType == "LIVE" || pageType == "LIVEDRAFT")
                {
                    // The resolved draft id is the page the control is written to. The posted live
                    // id is still passed to the manager next to it in the control, option and
                    // reorder saves.
                    ILPMaintPageId = GetDraftPageId(mgr, pageId);
                }
                else
                {
                    // For any other page type, including null or an unknown value, the posted id
                    // is used directly as the draft id.
                    ILPMaintPageId = pageId;
                }

                // A live page with no draft resolves to 0 or less, and nothing is saved.
                if (ILPMaintPageId > 0)
                {
                    // The list starts empty, so the property JSON is built only from the posted
                    // fields of this request. A property that is not set below does not appear in
                    // the string passed to the control save.
                    List<ControlPropertyJSON> controlPropertyItems = new List<ControlPropertyJSON>();
                    // Font colour is written only when given. Bold, italic, underline and new line
                    // are always written, so the stored JSON always holds them.
                    if (!string.IsNullOrEmpty(dataItem.Fontcolour))
                    {
                        // Upsert returns the list, and the result is assigned back each time, so
                        // each call below builds on the entries added so far.
                        controlPropertyItems = ControlPropertyJSON.Upsert(controlPropertyItems, ControlPropertyJSON.Types.labelFontColour, dataItem.Fontcolour);
                    }

                    // These three booleans are written on every save, true or false, unlike the
                    // colour, width and size entries, which depend on the posted value.
                    controlPropertyItems = ControlPropertyJSON.Upsert(controlPropertyItems, ControlPropertyJSON.Types.labelBold, dataItem.IsBold);
                    controlPropertyItems = ControlPropertyJSON.Upsert(controlPropertyItems, ControlPropertyJSON.Types.labelItalic, dataItem.IsItalic);
                    controlPropertyItems = ControlPropertyJSON.Upsert(controlPropertyItems, ControlPropertyJSON.Types.labelUnderline, dataItem.IsUnderline);

                    // Only position 1 starts a new line. Any other value, including 0, stores
                    // false.
                    if(dataItem.PositionID == 1)    //Left
                    {
                        // The Left position marks the control as the first on its row.
                        controlPropertyItems = ControlPropertyJSON.Upsert(controlPropertyItems, ControlPropertyJSON.Types.IsNewLine, true);
                    }
                    else
                    {
                        controlPropertyItems = ControlPropertyJSON.Upsert(controlPropertyItems, ControlPropertyJSON.Types.IsNewLine, false);
                    }
                   
                    // WidthID 1 to 5 maps to 20% steps, so 3 gives "60%". Any other value stores
                    // no width.
                    if (dataItem.WidthID == 1)
                    {
                        // A WidthID of 0 or 6 matches none of these branches, so the JSON then has
                        // no controlWidth entry at all, not an empty one.
                        controlPropertyItems = ControlPropertyJSON.Upsert(controlPropertyItems, ControlPropertyJSON.Types.controlWidth, "20%");
                    }
                    else if (dataItem.WidthID == 2)
                    {
                        controlPropertyItems = ControlPropertyJSON.Upsert(controlPropertyItems, ControlPropertyJSON.Types.controlWidth, "40%");
                    }
                    else if (dataItem.WidthID == 3)
                    {
                        controlPropertyItems = ControlPropertyJSON.Upsert(controlPropertyItems, ControlPropertyJSON.Types.controlWidth, "60%");
                    }
                    else if (dataItem.WidthID == 4)
                    {
                        controlPropertyItems = ControlPropertyJSON.Upsert(controlPropertyItems, ControlPropertyJSON.Types.controlWidth, "80%");
                    }
                    else if (dataItem.WidthID == 5)
                    {
                        controlPropertyItems = ControlPropertyJSON.Upsert(controlPropertyItems, ControlPropertyJSON.Types.controlWidth, "100%");
                    }


                    // Fontsize: S = 8px; M = 10px; L = 12px; XL = 14px; XXL = 16px;        
                    if (dataItem.FontsizeID == 1) //S 8px
                    {
                        // As with width, a FontsizeID outside 1 to 5 writes no labelFontSize
                        // entry.
                        controlPropertyItems = ControlPropertyJSON.Upsert(controlPropertyItems, ControlPropertyJSON.Types.labelFontSize, "8px");
                    }
                    else if(dataItem.FontsizeID == 2)  //M 10px
                    {
                        controlPropertyItems = ControlPropertyJSON.Upsert(controlPropertyItems, ControlPropertyJSON.Types.labelFontSize, "10px");
                    }
                    else if (dataItem.FontsizeID == 3)  //L  12px
                    {
                        controlPropertyItems = ControlPropertyJSON.Upsert(controlPropertyItems, ControlPropertyJSON.Types.labelFontSize, "12px");
                    }
                    else if (dataItem.FontsizeID == 4) //XL  14px
                    {
                        controlPropertyItems = ControlPropertyJSON.Upsert(controlPropertyItems, ControlPropertyJSON.Types.labelFontSize, "14px");
                    }
                    else if (dataItem.FontsizeID == 5)  //XXL  16px
                    {
                        controlPropertyItems = ControlPropertyJSON.Upsert(controlPropertyItems, ControlPropertyJSON.Types.labelFontSize, "16px");
                    }

                    //Date/Time Format - Date 6, DateTime 20
                    if (dataItem.ControlKindId == 6)    //Date
                    {
                        // The same DateTimeFormat field goes under a different key by kind:
                        // dateFormat for 6 and timeFormat for 20. For any other kind a posted
                        // format is ignored.
                        controlPropertyItems = ControlPropertyJSON.Upsert(controlPropertyItems, ControlPropertyJSON.Types.dateFormat, dataItem.DateTimeFormat);
                    }
                    else if(dataItem.ControlKindId == 20)    //DateTime
                    {
                        controlPropertyItems = ControlPropertyJSON.Upsert(controlPropertyItems, ControlPropertyJSON.Types.timeFormat, dataItem.DateTimeFormat);
                    }



                    // The serialised string is the control property argument of both the UPDATE
                    // and the INSERT control save below.
                    string ilpMaintControlProperty = ControlPropertyJSON.ToStorageJson(controlPropertyItems);

                    // Starts as a success so that the control save below still runs when this
                    // control has no data source. The data source branch replaces it with the
                    // manager's result or with a failure.
                    BaseDTO controlDataSourceMgrResult = new BaseDTO();
                    controlDataSourceMgrResult.Success = true;

                    if (isDataSource)
                    {
                        // The action is always INSERT, even when ControlDataSourceId already holds
                        // a value.
                        string cdsAction = "INSERT";
                        List<ILPMaintPageControlDataSourceFilterDTO> cdtaFiltersDtos = new List<ILPMaintPageControlDataSourceFilterDTO>();

                        // These locals start from the posted control. The column loop may fill in
                        // cdsOGPDataSourceId and cdsTableName, and may replace cdsColumnsCsv,
                        // before the data source is saved.
                        string cdsSystemName = dataItem.SystemName;
                        int cdsControlDataSrcId = dataItem.ControlDataSourceId;
                        string cdsTableName = dataItem.DataSourceTableName;
                        string cdsColumnsCsv = dataItem.DataSourceColumnsCsv;
                        // Stays "" unless kind 10 columns are serialised below, so kinds 18 and 8
                        // always send an empty column JSON.
                        string cdsColumns_JSON = "";
                        string cdsOrderByCsv = dataItem.DataSourceOrderBy;
                        string cdsFilters = dataItem.DataSourceFilters;
                        int cdsOGPDataSourceId = dataItem.OGPDataSourceId;
                        bool cdsChanged = dataItem.DataSourceChanged;

                        if (isDataSourceColumns)
                        {
                            // dsCols feeds the comma-separated column list and jsonObj feeds the
                            // column JSON. Both keep the posted column order.
                            List<string> dsCols = new List<string>();
                            List<ILPMaintPageControlDataSourceColumnJSON> jsonObj = new List<ILPMaintPageControlDataSourceColumnJSON>();
                            // The first column without a name stops the loop and fails the
                            // request. Nothing about the data source is saved then.
                            foreach (ILPMaintPageControlDataSourceColumnDTO col in pageControlDataSourceItems)
                            {
                                if (string.IsNullOrEmpty(col.ColName))
                                {
                                    vm.IsSuccess = false;
                                    vm.ErrorMsg = vm.FriendlyMsg = "DataSource ColumnName is Missing";
                                    break;
                                }
                                else
                                {
                                    dsCols.Add(col.ColName);
                                    // Inside this block the flag is already true, so every named
                                    // column also goes into the JSON list.
                                    if (isDataSourceColumns)
                                    {
                                        ILPMaintPageControlDataSourceColumnJSON dscj = new ILPMaintPageControlDataSourceColumnJSON();
                                        dscj.ColumnName = col.ColName;
                                        dscj.ColumnWidth = col.ColWidth;
                                        dscj.ColumnHeading = col.ColHeading;
                                        jsonObj.Add(dscj);
                                    }

                                    //This is to handle mixed set Data Sources being assoc to the same SQL Control
                                    if (cdsOGPDataSourceId <= 0)
                                    {
                                        // Only a missing id is filled in. With a posted id of 0
                                        // and columns whose DataSourceId are 5 then 7, the first
                                        // column sets 5 and the second leaves it. A column with an
                                        // id of 0 or below leaves it unset for the next column.
                                        cdsOGPDataSourceId = col.DataSourceId;
                                    }
                                    if (string.IsNullOrEmpty(cdsTableName))
                                    {
                                        // The table name follows the same rule: the first column
                                        // with a non-empty TableViewName supplies it when none was
                                        // posted.
                                        cdsTableName = col.TableViewName;
                                    }
                                }
                            }

                            if (vm.IsSuccess)
                            {
                                // The CSV keeps posted order, so columns "Id" and "Name" give
                                // "Id,Name". The JSON also keeps width and heading.
                                cdsColumnsCsv = String.Join(",", dsCols);
                                // Each JSON entry holds ColumnName, ColumnWidth and ColumnHeading.
                                cdsColumns_JSON = JsonConvert.SerializeObject(jsonObj);
                            }
                            
                        }

                        // A column name error set in the loop above sends control to the else
                        // branch further down, so no data source or filter is written for this
                        // request.
                        if (vm.IsSuccess)
                        {
                            // When DataSourceChanged is false, no data source or filters are
                            // written. The control keeps the posted ControlDataSourceId.
                            if (cdsChanged)
                            {
                                #region Set up filters
                                // Filters are separated by ';' and fields by ','. For example,
                                // "Year,=,7,;Name,LIKE,A,OR" gives two filters: the first with
                                // join AND and order 1, the second with join OR and order 2. A
                                // name, operator or value cannot hold ',' or ';', because it would
                                // be split. Fields past the fourth are ignored.
                                if (!string.IsNullOrEmpty(cdsFilters))
                                {
                                    int filterOrder = 0;
                                    // A trailing ';' or ";;" produces empty entries, which the
                                    // next check skips.
                                    foreach (string fltr in cdsFilters.Split(';'))
                                    {
                                        if (!string.IsNullOrEmpty(fltr))
                                        {
                                            string[] fltrArray = fltr.Split(',');
                                            // An entry with fewer than four fields is dropped
                                            // without an error. For example, "Year,=,7" has three
                                            // fields and adds no filter.
                                            if (fltrArray.Length >= 4)
                                            {
                                                string name = fltrArray[0];
                                                string op = fltrArray[1];
                                                string val = fltrArray[2];
                                                string join = fltrArray[3];
                                                if (string.IsNullOrEmpty(join))
                                                {
                                                    // The join text is not checked against any list. Any
                                                    // non-empty fourth field is stored as given.
                                                    join = "AND";
                                                }

                                                // An entry with an empty name, operator or value is
                                                // dropped.
                                                if (!string.IsNullOrEmpty(name) && !string.IsNullOrEmpty(op) && !string.IsNullOrEmpty(val))
                                                {
                                                    // Each accepted filter is marked active and carries
                                                    // its column, operator, value and join text as split
                                                    // from the entry.
                                                    ILPMaintPageControlDataSourceFilterDTO filterItem = new ILPMaintPageControlDataSourceFilterDTO();
                                                    filterItem.ColumnName = name;
                                                    filterItem.OperatorCode = op;
                                                    filterItem.ValueText = val;
                                                    filterItem.JoinCode = join;
                                                    filterItem.IsActive = true;
                                                    // The order counts only accepted filters, so dropped
                                                    // entries leave no gaps.
                                                    filterItem.OrderBy = ++filterOrder;

                                                    cdtaFiltersDtos.Add(filterItem);
                                                }
                                            }
                                        }
                                    }
                                }
                                #endregion

                                // A data source with no column CSV is refused, and the control is
                                // then not saved.
                                if (string.IsNullOrEmpty(cdsColumnsCsv))
                                {
                                    controlDataSourceMgrResult.Success = false;
                                    controlDataSourceMgrResult.ErrMsg = controlDataSourceMgrResult.FriendlyMsg = "DataSource Columns are Missing";
                                }
                                else
                                {
                                    // The returned ResultID is taken as this control's data source
                                    // id, and the call always uses the INSERT action with the
                                    // posted ControlDataSourceId.
                                    controlDataSourceMgrResult = mgr.SavePageControlDataSourceData(cdsAction, userId, cdsControlDataSrcId, cdsOGPDataSourceId, cdsSystemName, cdsTableName, cdsColumnsCsv, cdsColumns_JSON, true, cdsOrderByCsv);
                                    if (controlDataSourceMgrResult.Success)
                                    {
                                        // The new data source id is stored on the control, so the
                                        // control save below links to it.
                                        dataItem.ControlDataSourceId = controlDataSourceMgrResult.ResultID;
                                        // Filters are written only after the data source save has
                                        // succeeded, because each filter needs the new data source
                                        // id.
                                        if (cdtaFiltersDtos.Count > 0)
                                        {
                                            foreach (ILPMaintPageControlDataSourceFilterDTO item in cdtaFiltersDtos)
                                            {
                                                // Filters are saved one at a time, and the loop
                                                // stops at the first failure. Filters saved before
                                                // it remain.
                                                controlDataSourceMgrResult = mgr.SavePageControlDataSourceFilter("CREATE", userId, dataItem.ControlDataSourceId, item);
                                                if (!controlDataSourceMgrResult.Success)
                                                {
                                                    break;
                                                }
                                            }
                                        }
                                    }
                                }
                            }
                        }
                        else
                        {
                            // A column error is copied here so that the control save below is
                            // skipped.
                            controlDataSourceMgrResult.Success = vm.IsSuccess;
                            // The column check set ErrorMsg and FriendlyMsg to the same text, so
                            // copying FriendlyMsg into both fields loses nothing.
                            controlDataSourceMgrResult.ErrMsg = vm.FriendlyMsg;
                            controlDataSourceMgrResult.FriendlyMsg = vm.FriendlyMsg;
                        }
                    }
                    else
                    {
                        // Controls without a data source go straight on to the control save.
                        controlDataSourceMgrResult.Success = true;
                    }


                    // When the data source step failed, its message becomes the request's error.
                    BaseDTO mgrResult = controlDataSourceMgrResult;
                    // mgrResult is replaced by the control save result below. Whichever step runs
                    // last decides the result that the later checks read.
                    if (controlDataSourceMgrResult.Success)
                    {
                        if (dataItem.PageControlId > 0)
                        {
                            // An existing control is updated in place. Its posted
                            // ControlDataSourceId is sent, or the new one from the data source
                            // step.
                            mgrResult = mgr.SavePageControlData("UPDATE", userId, pageId, ILPMaintPageId
                                , dataItem.PageControlId, dataItem.ControlKindId, dataItem.SystemName, dataItem.Label, dataItem.HelpText, dataItem.Placeholder
                                , dataItem.IsRequired, dataItem.IsVisible, dataItem.OrderBy, dataItem.Length, ilpMaintControlProperty
                                , dataItem.ImageId
                                , dataItem.ControlDataSourceId
                                , dataItem.IsShowOnGroupProfile
                                , dataItem.AdditionalInfo
                                );

                        }
                        else if (dataItem.PageControlId <= 0)
                        {
                            // A PageControlId of 0 or below is treated as a new control. The
                            // posted value is passed as it stands with the INSERT action.
                            mgrResult = mgr.SavePageControlData("INSERT", userId, pageId, ILPMaintPageId
                               , dataItem.PageControlId, dataItem.ControlKindId, dataItem.SystemName, dataItem.Label, dataItem.HelpText, dataItem.Placeholder
                               , dataItem.IsRequired, dataItem.IsVisible, dataItem.OrderBy, dataItem.Length, ilpMaintControlProperty
                               , dataItem.ImageId
                               , dataItem.ControlDataSourceId
                               , dataItem.IsShowOnGroupProfile
                               , dataItem.AdditionalInfo
                               );
                            // The new control id is placed on each option or column before they
                            // are saved below.
                            if (mgrResult.ResultID > 0)
                            {
                                // Setting the new id here also lets the reorder step below replace
                                // "-999" with it. If the insert returns no id above 0,
                                // PageControlId keeps its posted value.
                                dataItem.PageControlId = mgrResult.ResultID;

                                if (dataItem.ControlKindId == 7)    //OPTIONS
                                {
                                    // For an update this loop does not run, so options keep
                                    // whatever PageControlId was posted with them.
                                    if (pageControlOptions != null)
                                    {
                                        foreach (ILPMaintPageControlOptionDTO op in pageControlOptions)
                                        {
                                            op.PageControlId = mgrResult.ResultID;
                                        }
                                    }
                                }
                                else if (dataItem.ControlKindId == 9)   //COLUMNS
                                {
                                    if (pageControlColumns != null)
                                    {
                                        foreach (ILPMaintPageControlColumnDTO col in pageControlColumns)
                                        {
                                            col.PageControlId = mgrResult.ResultID;
                                        }
                                    }
                                }

                            }
                        }
                    }


                    // For kinds other than 7 and 9 nothing is saved here, and mgrResult stays the
                    // control save result.
                    if (mgrResult.Success)
                    {
                        if (dataItem.ControlKindId == 7)    //OPTIONS
                        {
                            // A null list is sent as an empty list, so the manager always receives
                            // a set, possibly empty.
                            if (pageControlOptions == null)
                            {
                                pageControlOptions = new List<ILPMaintPageControlOptionDTO>();
                            }
                            // This call's result replaces mgrResult, so a failure here fails the
                            // request even though the control itself was saved.
                            mgrResult = mgr.SavePageControlOptionData(userId, pageId, ILPMaintPageId, dataItem.PageControlId, pageControlOptions);
                        }
                        else if (dataItem.ControlKindId == 9)   //COLUMNS
                        {
                            // Ids are collected as strings so they can be joined into the CSV that
                            // decides which stored columns remain.
                            List<string> colIds = new List<string>();

                            if (pageControlColumns == null)
                            {
                                pageControlColumns = new List<ILPMaintPageControlColumnDTO>();
                            }

                            // Columns are handled in posted order. Each one's id is set before its
                            // data source, column and option saves run.
                            foreach (ILPMaintPageControlColumnDTO col in pageControlColumns)
                            {
                                // A column of kind 8 gets its own data source saved first, so the
                                // column save records its ControlDataSourceId.
                                if (col.ControlKindId == 8) //SQL LoadListData
                                {
                                    #region Data source check for SQL LoadListData
                                    // These locals come from the column itself, not from the
                                    // parent control, so each column of kind 8 has its own data
                                    // source settings.
                                    string cdsOrderByCsv = col.DataSourceOrderBy;

                                    string cdsTableName = col.DataSourceTableName;
                                    string cdsColumnsCsv = col.DataSourceColumnsCsv;
                                    string cdsColumns_JSON = "";

                                    string cdsSystemName = col.SystemName;

                                    int cdsControlDataSrcId = col.ControlDataSourceId;
                                    int cdsOGPDataSourceId = col.OGPDataSourceId;
                                    string cdsFilters = col.DataSourceFilters;
                                    bool isDataSourceFiltersChanged = col.DataSourceChanged;

                                    // When the filters have not changed, the column keeps its
                                    // posted ControlDataSourceId.
                                    if ( isDataSourceFiltersChanged)
                                    {
                                        // The filter string is parsed by the same rules as the
                                        // control data source filters above.
                                        List<ILPMaintPageControlDataSourceFilterDTO> cdtaFiltersDtos = new List<ILPMaintPageControlDataSourceFilterDTO>();
                                        #region Set up filters
                                        if (!string.IsNullOrEmpty(cdsFilters))
                                        {
                                            int filterOrder = 0;
                                            foreach (string fltr in cdsFilters.Split(';'))
                                            {
                                                if (!string.IsNullOrEmpty(fltr))
                                                {
                                                    string[] fltrArray = fltr.Split(',');
                                                    if (fltrArray.Length >= 4)
                                                    {
                                                        string name = fltrArray[0];
                                                        string op = fltrArray[1];
                                                        string val = fltrArray[2];
                                                        string join = fltrArray[3];
                                                        if (string.IsNullOrEmpty(join))
                                                        {
                                                            join = "AND";
                                                        }

                                                        if (!string.IsNullOrEmpty(name) && !string.IsNullOrEmpty(op) && !string.IsNullOrEmpty(val))
                                                        {
                                                            ILPMaintPageControlDataSourceFilterDTO filterItem = new ILPMaintPageControlDataSourceFilterDTO();
                                                            filterItem.ColumnName = name;
                                                            filterItem.OperatorCode = op;
                                                            filterItem.ValueText = val;
                                                            filterItem.JoinCode = join;
                                                            filterItem.IsActive = true;
                                                            filterItem.OrderBy = ++filterOrder;

                                                            cdtaFiltersDtos.Add(filterItem);
                                                        }
                                                    }
                                                }
                                            }
                                        }
                                        #endregion

                                        // No column JSON is built for a column data source. Only
                                        // the posted CSV is sent.
                                        mgrResult = mgr.SavePageControlDataSourceData("INSERT", userId, cdsControlDataSrcId, cdsOGPDataSourceId,
                                                                                        cdsSystemName, cdsTableName, cdsColumnsCsv, cdsColumns_JSON, true, cdsOrderByCsv);
                                        if (mgrResult.Success)
                                        {
                                            // The column gets the new data source id before its
                                            // own save, which then stores the link.
                                            col.ControlDataSourceId = mgrResult.ResultID;
                                            if (cdtaFiltersDtos.Count > 0)
                                            {
                                                foreach (ILPMaintPageControlDataSourceFilterDTO item in cdtaFiltersDtos)
                                                {
                                                    // Filters are linked to the column's new data source
                                                    // id and stop at the first failure, as for the
                                                    // control.
                                                    mgrResult = mgr.SavePageControlDataSourceFilter("CREATE", userId, col.ControlDataSourceId, item);
                                                    if (!mgrResult.Success)
                                                    {
                                                        break;
                                                    }
                                                }
                                            }
                                        }
                                    }
                                    #endregion
                                }


                                // The column save runs for every column, whatever the result of
                                // its data source step.
                                BaseDTO columnResult = mgr.SavePageControlColumnData(userId, dataItem.PageControlId, col);
                                if (columnResult.Success)
                                {
                                    // A new column takes its id from the save. Every saved id is
                                    // collected so the columns not listed can be removed
                                    // afterwards.
                                    if (col.Id <= 0)
                                    {
                                        // A posted id above 0 is kept. Only a new column takes the
                                        // id returned by the save.
                                        col.Id = columnResult.ResultID;
                                    }

                                    // Only columns whose save succeeded are added. Together with
                                    // the success check below, this keeps the delete from running
                                    // after a failed column.
                                    colIds.Add(col.Id.ToString());
                                    // Only option-style columns (kinds 7 and 8) carry option data
                                    // to save.
                                    if (col.ControlKindId == 7 || col.ControlKindId == 8)
                                    {

                                        // A null value becomes "", so it is still saved and
                                        // replaces the stored options with empty data.
                                        if (string.IsNullOrEmpty(col.ColumnOptionData))
                                        {
                                            col.ColumnOptionData = "";
                                        }

                                        // "NOT_LOADED" marks options the client never loaded.
                                        // These are skipped, so the stored options stay as they
                                        // are.
                                        if (string.IsNullOrEmpty(col.ColumnOptionData)
                                            || col.ColumnOptionData != "NOT_LOADED")
                                        {
                                            // col.PageControlId is the new control id after an
                                            // insert. On an update it is the value posted with the
                                            // column.
                                            BaseDTO colOptionResult = mgr.SavePageControlColumnOptionData(userId, col.PageControlId, col.Id, col.ColumnOptionData);
                                            if (!colOptionResult.Success)
                                            {
                                                // A failed option save marks the request failed but
                                                // does not stop the loop, so the remaining columns
                                                // are still saved.
                                                mgrResult.Success = false;
                                                mgrResult.ErrMsg = colOptionResult.ErrMsg;
                                                mgrResult.FriendlyMsg = colOptionResult.FriendlyMsg;
                                            }
                                        }
                                    }
                                }
                                else
                                {
                                    // A failed column save copies its messages into mgrResult and
                                    // the loop moves on to the next column.
                                    mgrResult.Success = false;
                                    mgrResult.ErrMsg = columnResult.ErrMsg;
                                    mgrResult.FriendlyMsg = columnResult.FriendlyMsg;
                                }
                            }

                            // Unlisted columns are deleted only when every step succeeded. If no
                            // column was posted, the CSV is "" and is passed on as-is.
                            if (mgrResult.Success)
                            {
                                string ColIdsCsv = String.Join(",", colIds);
                                // Ids are joined in posted order, for example "3,8,11". The result
                                // of this call is not read, so it never changes the response.
                                mgr.DeleteUnusedPageControlColumnData(userId, dataItem.PageControlId, ColIdsCsv);
                            }

                        }
                    }

                    if (mgrResult.Success)
                    {
                        // Cargo carries the posted ControlKindName back to the client as
                        // ControlKindName.
                        vm.IsSuccess = true;
                        vm.ErrorMsg = vm.FriendlyMsg = "Page Control Saved";
                        vm.ResultID = mgrResult.ResultID;
                        vm.Cargo = dataItem.ControlKindName;

                        // "-999" stands for the new control in the order list. For example,
                        // "12,-999,15" with new id 40 becomes "12,40,15".
                        if (dataItem.PageControlId > 0
                            && !string.IsNullOrEmpty(idListForReOrder)
                            && idListForReOrder.Contains("-999"))
                        {
                            // Replace changes every "-999" in the list, not only the first one.
                            idListForReOrder = idListForReOrder.Replace("-999", dataItem.PageControlId.ToString());
                        }

                        // The reorder runs after the control is saved. If it fails, the request
                        // reports failure, but the control save is not undone.
                        if (!string.IsNullOrEmpty(idListForReOrder))
                        {
                            // The order is saved against the same draft id as the control, with
                            // the posted page id beside it.
                            BaseDTO reOrderResult = mgr.ReOrderPageControlData(userId, pageId, ILPMaintPageId, idListForReOrder);
                            if (!reOrderResult.Success)
                            {
                                vm.IsSuccess = false;
                                // The control and its options or columns are already saved at this
                                // point. Only the order result decides the reported outcome.
                                vm.ErrorMsg = reOrderResult.ErrMsg;
                                vm.FriendlyMsg = reOrderResult.FriendlyMsg;
                            }
                        }
                    }
                    else
                    {
                        // Any failure from the data source, control, option or column steps ends
                        // here with that step's messages.
                        vm.IsSuccess = false;
                        vm.ErrorMsg = mgrResult.ErrMsg;
                        vm.FriendlyMsg = mgrResult.FriendlyMsg;
                    }
                }
                else
                {
                    vm.IsSuccess = false;
                    vm.ErrorMsg = vm.FriendlyMsg = "Draft page not found";
                }
            }
            #region Return Status

            // Every failure path above has set IsSuccess to false, so this one test chooses the
            // response shape.
            if (vm.IsSuccess)
            {
                vm.SuccessMsg = "Page Control Saved";
                // ControlId is the last manager ResultID. For options or columns, that comes from
                // the later save, not the control insert.
                JsonResult jsr = new JsonResult() { Data = new { Success = true, ErrorMsg = "", PageId = ILPMaintPageId, ControlId = vm.ResultID, ControlKindName = vm.Cargo }, JsonRequestBehavior = JsonRequestBehavior.AllowGet, MaxJsonLength = Int32.MaxValue };
                // On success only the non-error trace is written.
                TraceHelper.TraceNonError(context, path, "Success: " + vm.SuccessMsg);
                return Json(jsr, JsonRequestBehavior.AllowGet);
            }
            else
            {
                string traceMsg = vm.FriendlyMsg + " Error=" + vm.ErrorMsg;
                TraceHelper.TraceNonError(context, path, traceMsg);
                // Failures are written to both trace channels.
                TraceHelper.TraceError(context, path, traceMsg);
                // The failure response carries only the flag and the two messages, with no PageId
                // or ControlId.
                JsonResult jsr = new JsonResult() { Data = new { Success = false, ErrorMsg = vm.ErrorMsg, FriendlyMsg = vm.FriendlyMsg }, JsonRequestBehavior = JsonRequestBehavior.AllowGet, MaxJsonLength = Int32.MaxValue };
                return Json(jsr, JsonRequestBehavior.AllowGet);
            }

            #endregion
        }

        /// <summary>
        /// Saves a new control order for a page. Unlike the save action, the id here is always
        /// treated as a live page and mapped to its draft.
        /// </summary>
        [HttpPost]
        [ValidateAntiForgeryToken]
        public ActionResult ILPMaint_ReOrderPageControls_AjaxPost(int livePageID, string controlIdList)
        {
            // The prologue matches the save action: path, session setup and permission check, in
            // that order, for the same reasons.
            string path = this.PathGet(_ClassName);
            HttpContext context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, path);
            if (!SecurityHelper.CheckUserAndPermission(context, this, path, _StaffPermission))
            {
                // As in the save action, a permission failure returns JavaScript rather than the
                // JSON result.
                return JavaScript(SecurityHelper.PermissionRedirectURL(this, _StaffPermission, CallType.Get));
            }
            BaseViewModel vm = new BaseViewModel();
            vm.IsSuccess = true;
            // Starts at 0 here, and is returned as PageId only after a draft id above 0 has been
            // found.
            int ILPMaintPageId = 0;
            StaffAllocationViewModel myStaffAlloc = new StaffAllocationViewModel();

            string connectionString = this.GetConnectionString();
            // A live page id of 0 or below fails at once with "PageId is Missing".
            if (livePageID <= 0)
            {
                vm.IsSuccess = false;
                vm.ErrorMsg = vm.FriendlyMsg = "PageId is Missing";
            }

            // The year check runs only when the page id check passed, so the first message is
            // kept.
            if (vm.IsSuccess && string.IsNullOrEmpty(SystemCache.GetSelectedYear()))
            {
                vm.IsSuccess = false;
                vm.ErrorMsg = vm.FriendlyMsg = _MissingAcademicYearMsg;
            }

            int userId = -1;
            if (vm.IsSuccess)
            {
                // Only UserId is taken from the login details and passed to the reorder call.
                UserDetsDTO userDtls = SecurityHelper.GetUserLoginDetails(context);
                var staffId = userDtls.StaffID;
                userId = userDtls.UserId;
            };


            // The manager is built even when earlier checks failed. It is only used when they
            // passed.
            ILPMaintMGR mgr = new ILPMaintMGR(SessionHelper.GetSessionParams(context));

            //Find the draft page
            if (vm.IsSuccess)
            {
                // The id is always mapped through GetDraftPageId, so a draft id posted here would
                // be looked up as if it were a live page.
                ILPMaintPageId = GetDraftPageId(mgr, livePageID);
                if (ILPMaintPageId > 0)
                {
                    // The list is passed as given. An empty or null list reaches the manager
                    // unchecked.
                    BaseDTO mgrResult = mgr.ReOrderPageControlData(userId, livePageID, ILPMaintPageId, controlIdList);
                    if (mgrResult.Success)
                    {
                        vm.IsSuccess = true;
                        vm.ErrorMsg = vm.FriendlyMsg = "Order Saved";
                        // The manager's ResultID is stored on the model, but the success response
                        // below does not include it.
                        vm.ResultID = mgrResult.ResultID;

                    }
                    else
                    {
                        vm.IsSuccess = false;
                        vm.ErrorMsg = mgrResult.ErrMsg;
                        vm.FriendlyMsg = mgrResult.FriendlyMsg;
                    }
                }
                else
                {
                    vm.IsSuccess = false;
                    // A value of 0 or below from the lookup means no draft exists, and nothing is
                    // reordered.
                    vm.ErrorMsg = vm.FriendlyMsg = "Draft page not found";
                }
            }
            #region Return Status

            if (vm.IsSuccess)
            {
                // The success message is used only for the trace line, not in the returned JSON.
                vm.SuccessMsg = "ReOrder Saved";
                // Both ids are returned so the client can tell the live page from the draft it
                // edits.
                JsonResult jsr = new JsonResult() { Data = new { Success = true, LivePageId = livePageID, PageId = ILPMaintPageId }, JsonRequestBehavior = JsonRequestBehavior.AllowGet, MaxJsonLength = Int32.MaxValue };
                // As in the save action, success writes only the non-error trace, with the same
                // path key.
                TraceHelper.TraceNonError(context, path, "Success: " + vm.SuccessMsg);
                return Json(jsr, JsonRequestBehavior.AllowGet);
            }
            else
            {
                string traceMsg = vm.FriendlyMsg + " Error=" + vm.ErrorMsg;
                TraceHelper.TraceNonError(context, path, traceMsg);
                // Failures are traced on both channels before the JSON error is returned.
                TraceHelper.TraceError(context, path, traceMsg);
                // The error response has the same shape as the save action's, so client code can
                // handle both alike.
                JsonResult jsr = new JsonResult() { Data = new { Success = false, ErrorMsg = vm.ErrorMsg, FriendlyMsg = vm.FriendlyMsg }, JsonRequestBehavior = JsonRequestBehavior.AllowGet, MaxJsonLength = Int32.MaxValue };
                return Json(jsr, JsonRequestBehavior.AllowGet);
            }

            #endregion
        }

        #region Support procedures
        #endregion
        #endregion
    }
}
