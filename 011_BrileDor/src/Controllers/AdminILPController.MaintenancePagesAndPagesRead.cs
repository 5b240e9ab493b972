/*
 * Serves the ILP admin maintenance screens and the Ajax read that feeds their pages grid. Every
 * action first runs session init and then three checks in a fixed order: staff permission, admin
 * permission and the ILP licence. If any check fails, the action returns a redirect before it
 * loads any data. The GET actions put dropdown lists and a tick stamp into ViewBag or ViewData and
 * then render their view. The Ajax read loads all pages through ILPMaintMGR, filters them in
 * memory by category and active flag, and maps each row to a view model with a display label. It
 * returns either a Kendo DataSourceResult or a result that carries only errors.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Web;
using System.Web.Mvc;

using Kendo.Mvc.Extensions;
using Kendo.Mvc.UI;
using Newtonsoft.Json;

using BrileDor.Helpers;
using BrileDor.Models;
using BrileDor.BL.Extensions;
using BrileDor.Cache;

using TC.DAL.DataMGT;
using TC.DAL.DataMGT.DTO;
using static TC.DAL.Utils.OGWPermission;
using TC.DAL.Utils;

namespace BrileDor.Controllers
{
    public partial class AdminILPController : Controller
    {
        [HttpGet]
        public ActionResult MaintILPCategories()
        {
            // The path name identifies this action to session init, to each security check and, in
            // the Ajax read, to tracing.
            string pProcName = this.PathGet(_ClassName);
            // The last argument is false in these GET actions and true in the Ajax read.
            HttpContext context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, pProcName, false);
            CallType callType = CallType.RegularCall;

            //security checks
            if (!SecurityHelper.CheckUserAndPermission(context, this, pProcName, _StaffPermission))
                return RedirectToAction("Index", "Login");
            // This check runs only after the staff check has passed, so a user without staff
            // permission goes to login and never reaches the admin or licence redirect.
            if (!SecurityHelper.CheckUserAndPermission(context, this, pProcName, _AdminPermission))
                return Redirect(SecurityHelper.PermissionRedirectURL(this, _AdminPermission, callType));
            if (!SecurityHelper.CheckLicenceProductOk(context, this, pProcName, Products.ILP, String.Empty))
                return Redirect(SecurityHelper.LicenceRedirectURL(this, Products.ILP, callType));

            // Lookups load only when a year is selected; otherwise the view renders with
            // ViewBag.ILPMaintControlTypes and the ILPMaintCategories entry both unset.
            if (!string.IsNullOrEmpty(SystemCache.GetSelectedYear()))
            {
                // The same manager, built from long-timeout session params, serves both the
                // control-type list and the categories dropdown below.
                ILPMaintMGR dbMGR = new ILPMaintMGR(SessionHelper.GetSessionParams(context, TC.DALHelpers.MGRHelper.TimeoutTypes.Long));
                ListItemListDTO dto = dbMGR.LoadControlTypeData(true, "Select Control Type...");

                // If this load fails, only the control-type ViewBag entry stays unset, and the
                // categories dropdown is still built.
                if (dto.Success)
                {
                    List<ListItemViewModel> ilpMaintCategories = new List<ListItemViewModel>();
                    foreach (ListItemDTO row in dto.DTOlist)
                    {
                        ListItemViewModel model = new ListItemViewModel();
                        model.IdValue = row.IdValue;
                        model.TextValue = row.TextValue;
                        // Cargo1 receives the text value, so the view sees the text in both
                        // TextValue and Cargo1.
                        model.Cargo1 = row.TextValue;
                        ilpMaintCategories.Add(model);
                    }
                    ViewBag.ILPMaintControlTypes = ilpMaintCategories;
                }

                ViewData["ILPMaintCategories"] = LoadCategoriesDDL(dbMGR, false, false);
            }

            // The current local time in ticks gives the view a value that differs on each request.
            ViewBag.OneGradeQueryStringTicks = DateTime.Now.Ticks.ToString();

            return View();
        }

        [HttpGet]
        public ActionResult MaintILPCommentTypes()
        {
            string pProcName = this.PathGet(_ClassName);
            HttpContext context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, pProcName, false);
            CallType callType = CallType.RegularCall;

            //security checks
            if (!SecurityHelper.CheckUserAndPermission(context, this, pProcName, _StaffPermission))
                return RedirectToAction("Index", "Login");
            if (!SecurityHelper.CheckUserAndPermission(context, this, pProcName, _AdminPermission))
                return Redirect(SecurityHelper.PermissionRedirectURL(this, _AdminPermission, callType));
            if (!SecurityHelper.CheckLicenceProductOk(context, this, pProcName, Products.ILP, String.Empty))
                return Redirect(SecurityHelper.LicenceRedirectURL(this, Products.ILP, callType));

            // The academic year for the staff lookups comes from these session params rather than
            // from SystemCache.
            TC.DALHelpers.MGRHelper.SessionParams sp = SessionHelper.GetSessionParams(context, TC.DALHelpers.MGRHelper.TimeoutTypes.Long);

            List<StaffViewModel> allStaff = DataCache.Staff.LoadAllStaff(context, sp.AcademicYear, true, "Please Select Staff...");
            ViewBag.AllStaffWithSelect = allStaff;

            // The staff list is loaded a second time and filtered so that only staff with an email
            // remain, plus the entry whose StaffID is "-1", which is kept even without one. Where
            // is deferred, so ViewBag.StaffWithEmail holds a query that is re-run each time the
            // view enumerates it.
            IEnumerable<StaffViewModel> staff_withEmail = DataCache.Staff.LoadAllStaff(context, sp.AcademicYear, true, "Please Select Staff...")
                .Where(x => x.StaffID == "-1" || !String.IsNullOrEmpty(x.StaffEmail));
            ViewBag.StaffWithEmail = staff_withEmail;

            // ToList materializes the filtered staff here. Each option's Value is the staff email,
            // not the ID, so the multiselect posts emails, and the "-1" entry carries whatever its
            // StaffEmail holds.
            List<SelectListItem> staffSelectList = staff_withEmail.Select(staff => new SelectListItem
            {
                Value = staff.StaffEmail,
                Text = staff.FullnameCode,
            }).ToList();

            ViewBag.StaffMultiSelectList = staffSelectList;

            ViewBag.OneGradeQueryStringTicks = DateTime.Now.Ticks.ToString();

            return View();
        }

        [HttpGet]
        public ActionResult MaintILPMeetingTypes()
        {
            string pProcName = this.PathGet(_ClassName);
            HttpContext context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, pProcName, false);
            CallType callType = CallType.RegularCall;

            //security checks
            if (!SecurityHelper.CheckUserAndPermission(context, this, pProcName, _StaffPermission))
                return RedirectToAction("Index", "Login");
            if (!SecurityHelper.CheckUserAndPermission(context, this, pProcName, _AdminPermission))
                return Redirect(SecurityHelper.PermissionRedirectURL(this, _AdminPermission, callType));
            if (!SecurityHelper.CheckLicenceProductOk(context, this, pProcName, Products.ILP, String.Empty))
                return Redirect(SecurityHelper.LicenceRedirectURL(this, Products.ILP, callType));

            // The meeting types, comment reasons and meeting reasons pages get only the tick stamp
            // from the server; they load no lookup data here.
            ViewBag.OneGradeQueryStringTicks = DateTime.Now.Ticks.ToString();

            return View();
        }

        [HttpGet]
        public ActionResult MaintILPCommentReasons()
        {
            string pProcName = this.PathGet(_ClassName);
            HttpContext context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, pProcName, false);
            CallType callType = CallType.RegularCall;

            //security checks
            if (!SecurityHelper.CheckUserAndPermission(context, this, pProcName, _StaffPermission))
                return RedirectToAction("Index", "Login");
            if (!SecurityHelper.CheckUserAndPermission(context, this, pProcName, _AdminPermission))
                return Redirect(SecurityHelper.PermissionRedirectURL(this, _AdminPermission, callType));
            if (!SecurityHelper.CheckLicenceProductOk(context, this, pProcName, Products.ILP, String.Empty))
                return Redirect(SecurityHelper.LicenceRedirectURL(this, Products.ILP, callType));

            ViewBag.OneGradeQueryStringTicks = DateTime.Now.Ticks.ToString();

            return View();
        }

        [HttpGet]
        public ActionResult MaintILPMeetingReasons()
        {
            string pProcName = this.PathGet(_ClassName);
            HttpContext context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, pProcName, false);
            CallType callType = CallType.RegularCall;

            //security checks
            if (!SecurityHelper.CheckUserAndPermission(context, this, pProcName, _StaffPermission))
                return RedirectToAction("Index", "Login");
            if (!SecurityHelper.CheckUserAndPermission(context, this, pProcName, _AdminPermission))
                return Redirect(SecurityHelper.PermissionRedirectURL(this, _AdminPermission, callType));
            if (!SecurityHelper.CheckLicenceProductOk(context, this, pProcName, Products.ILP, String.Empty))
                return Redirect(SecurityHelper.LicenceRedirectURL(this, Products.ILP, callType));

            ViewBag.OneGradeQueryStringTicks = DateTime.Now.Ticks.ToString();

            return View();
        }

        /**********************************************************************************************/

        [ValidateAntiForgeryToken]
        [HttpPost]
        public ActionResult ILPMaint_Pages_AjaxRead([DataSourceRequest] DataSourceRequest request, int categoryID = 0, Boolean includeInactive = true)
        {
            string pProcName = this.PathGet(_ClassName);
            HttpContext context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, pProcName, true);
            // For Ajax calls, a failed check returns a JavaScript result built from the redirect
            // URL instead of an HTTP redirect. Even the staff-permission failure uses the
            // permission URL rather than login.
            CallType callType = CallType.AjaxCall;

            //security checks
            if (!SecurityHelper.CheckUserAndPermission(context, this, pProcName, _StaffPermission))
                return JavaScript(SecurityHelper.PermissionRedirectURL(this, _StaffPermission, callType));
            if (!SecurityHelper.CheckUserAndPermission(context, this, pProcName, _AdminPermission))
                return JavaScript(SecurityHelper.PermissionRedirectURL(this, _AdminPermission, callType));
            if (!SecurityHelper.CheckLicenceProductOk(context, this, pProcName, Products.ILP, String.Empty))
                return JavaScript(SecurityHelper.LicenceRedirectURL(this, Products.ILP, callType));

            BaseViewModel badModel = new BaseViewModel();
            // returnModel records whether the load succeeded, and the error or success text used
            // for tracing at the end.
            BaseViewModel returnModel = new BaseViewModel();
            List<ILPMaintPageViewModel> records = new List<ILPMaintPageViewModel>();

            // With no selected year, the action skips loading and goes straight to the error
            // response.
            if (String.IsNullOrEmpty(SystemCache.GetSelectedYear()))
            {
                returnModel.IsSuccess = false;
                returnModel.ErrorMsg = returnModel.FriendlyMsg = _MissingAcademicYearMsg;
            }
            else
            {
                ILPMaintPageListDTO dto = null;
                ILPMaintMGR dbMGR = new ILPMaintMGR(SessionHelper.GetSessionParams(context, TC.DALHelpers.MGRHelper.TimeoutTypes.Long));
                // Every page is loaded; the category and active filters are applied in memory
                // below.
                dto = dbMGR.LoadPagesData();

                if (dto.Success)
                {
                    foreach (ILPMaintPageDTO row in dto.DTOlist)
                    {
                        // A categoryID of 0 means all categories. For example, categoryID=5 with
                        // includeInactive=false keeps only active rows whose CategoryID is 5,
                        // while the defaults keep every row.
                        if (categoryID == 0 || row.CategoryID == categoryID)
                        {
                            if (includeInactive || row.IsActive)
                            {
                                ILPMaintPageViewModel model = new ILPMaintPageViewModel();
                                model.LiveID = row.LiveID;
                                model.DraftID = row.DraftID;

                                model.PageType = row.PageType;
                                // The comparison is exact and case-sensitive. A PageType of
                                // "DRAFTONLY" wins regardless of DraftID; any other type is "Live
                                // & Draft" when DraftID is, say, 12, and "Live (no draft)" when
                                // DraftID is 0 or negative.
                                if (model.PageType == "DRAFTONLY")
                                {
                                    model.PageTypeDisplay = "DraftOnly";
                                }
                                else if (model.DraftID > 0)
                                {
                                    model.PageTypeDisplay = "Live & Draft";
                                }
                                else
                                {
                                    model.PageTypeDisplay = "Live (no draft)";
                                }

                                model.CategoryID = row.CategoryID;

                                model.CategoryName = row.CategoryName;

                                model.FrequencyID = row.FrequencyID;
                                model.FrequencyName = row.FrequencyName;

                                model.Title = row.Title;
                                model.Description = row.Description;
                                model.IsActive = row.IsActive;
                                model.IsSignOffReqd = row.IsSignOffReqd;
                                model.OrderBy = row.OrderBy;

                                model.LastNameLive = row.LastNameLive;
                                model.LastNameDraft = row.LastNameDraft;

                                model.DraftUpdatedUserId = row.DraftUpdatedUserId;
                                model.DraftUpdatedUserDetails = row.DraftUpdatedUserDetails;
                                model.LiveUpdatedUserId = row.LiveUpdatedUserId;
                                model.LiveUpdatedUserDetails = row.LiveUpdatedUserDetails;

                                model.DraftUpdatedDateUtc = row.DraftUpdatedDateUtc;
                                model.LiveUpdatedDateUtc = row.LiveUpdatedDateUtc;

                                records.Add(model);
                            }
                        }
                    }

                    returnModel.IsSuccess = true;
                    // The count reported here is taken after filtering, not the number of rows the
                    // manager returned.
                    returnModel.SuccessMsg = String.Format("Loaded {0} ILP Page records", records.Count);
                }
                else
                {
                    // On a failed load, the manager's error and friendly messages are passed on
                    // unchanged.
                    returnModel.IsSuccess = false;
                    returnModel.ErrorMsg = dto.ErrMsg;
                    returnModel.FriendlyMsg = dto.FriendlyMsg;
                }
            }

            if (!returnModel.IsSuccess)
            {
                // The same combined message goes to both the non-error trace and the error trace.
                string errMsg = returnModel.FriendlyMsg + " Error=" + returnModel.ErrorMsg;
                TraceHelper.TraceNonError(context, pProcName, errMsg);
                TraceHelper.TraceError(context, pProcName, errMsg, null);

                // The Kendo grid receives these key=value strings in Errors and no data rows.
                List<String> errorList = new List<String>
            {
                "ERRORTYPE=AJAX",
                "PROCNAME=" + pProcName,
                "FriendlyMsg=" + returnModel.FriendlyMsg,
                "ERRORMSG=" + returnModel.ErrorMsg
            };

                DataSourceResult error = new DataSourceResult();
                error.Errors = errorList;
                return Json(error);
            }

            // The success trace is reached only when no error response was returned above.
            TraceHelper.TraceNonError(context, pProcName, "Success: " + returnModel.SuccessMsg);

            // ToDataSourceResult applies the grid's paging, sorting and filtering from the request
            // to the already-filtered list.
            JsonResult returnJson = Json(records.ToDataSourceResult(request));
            // The JSON length limit is raised to its maximum so that a large page list is not
            // rejected by the serializer's default limit.
            returnJson.MaxJsonLength = int.MaxValue;
            return returnJson;
        }

    }
}
