/*
 * Serves three grid read endpoints for audit trail data. Each one takes a Kendo DataSourceRequest
 * and a posted date range, and all run the same sequence. They set up the session context for the
 * controller path and require the AuditAdmin permission, answering with a JavaScript redirect if
 * it is missing. They then widen the end date and convert the Kendo filters to column filters.
 * Finally they ask AuditTrailMGR for one page and wrap its list and total in a DataSourceResult
 * returned as JSON. They differ in which manager query they call and its argument order, and only
 * the general read sets a default page size.
 */
using System;
using System.Diagnostics;
using System.Linq;
using System.Web;
using System.Web.Mvc;
using Kendo.Mvc.UI;
using BrileDor.BL.Extensions;
using BrileDor.Helpers;
using TC.DAL.DataMGT;
using TC.DAL.Utils;

namespace BrileDor.Controllers
{
    public class AuditController : Controller
    {
        /// <summary>
        /// Full name of the declaring type, taken from a stack frame when the class is initialised
        /// and passed through StringUtils; each action hands it to PathGet to build the path used
        /// for session set-up and the permission check.
        /// </summary>
        private static string _ClassName = StringUtils.ShortenFullNamespace(new StackFrame().GetMethod().DeclaringType.FullName);
        /// <summary>
        /// The one permission every action here requires.
        /// </summary>
        private static OGWPermission.Permission _AdminPermission = OGWPermission.Permission.AuditAdmin;

        [HttpPost]
        [ValidateAntiForgeryToken]
        public ActionResult Audit_General_AjaxRead([DataSourceRequest] DataSourceRequest request, AuditDates auditDates)
        {
            string fullPath = this.PathGet(_ClassName);
            // This must run first, because both the permission check and GetSessionParams read the
            // context it returns.
            HttpContext httpContext = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, fullPath, true, "", "");
            OGWPermission.CallType callType = OGWPermission.CallType.FirstLevel;
            // On failure the caller gets script from PermissionRedirectURL instead of grid JSON.
            if (!SecurityHelper.CheckUserAndPermission(httpContext, this, fullPath, _AdminPermission))
                return JavaScript(SecurityHelper.PermissionRedirectURL(this, _AdminPermission, callType));

            AuditTrailMGR auditMgr = new AuditTrailMGR(SessionHelper.GetSessionParams(httpContext));

            // AuditDates is a class, so this is the same object, and the change below also changes
            // auditDates.DateTo, the value passed to the query; a DateTo of 00:00 on a day becomes
            // 23:59 on that same day.
            var localAuditDates = auditDates;
            localAuditDates.DateTo = auditDates.DateTo.AddDays(1).AddMinutes(-1);

            var filters = KendoFilterConverter.ToColumnFilters(request.Filters);
            // Use a large page size when none is passed in from the front end.
            if (request.PageSize == 0)
                request.PageSize = 50000;


            // Only the first Kendo sort is used; with no sort the field is null and the ascending
            // flag is false.
            var result = auditMgr.GetGeneralAuditTrailData(request.Page, request.PageSize, auditDates.DateFrom, auditDates.DateTo, filters, request.Sorts.Count > 0 ? request.Sorts[0].Member : null, request.Sorts.Count > 0 && request.Sorts[0].SortDirection == System.ComponentModel.ListSortDirection.Ascending);
            DataSourceResult dsr = new DataSourceResult() { Data = result.AuditTrailList, Total = result.Total };
            // AllowGet and the maximum JSON length let large pages, such as the 50000-row default,
            // be serialised without the default length limit stopping them.
            return new JsonResult() { Data = dsr, JsonRequestBehavior = JsonRequestBehavior.AllowGet, MaxJsonLength = Int32.MaxValue };
        }

        [HttpPost]
        [ValidateAntiForgeryToken]
        public ActionResult Audit_MarkbookStructure_AjaxRead([DataSourceRequest] DataSourceRequest request, AuditDates auditDates)
        {
            string fullPath = this.PathGet(_ClassName);
            HttpContext httpContext = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, fullPath, true, "", "");
            OGWPermission.CallType callType = OGWPermission.CallType.FirstLevel;
            if (!SecurityHelper.CheckUserAndPermission(httpContext, this, fullPath, _AdminPermission))
                return JavaScript(SecurityHelper.PermissionRedirectURL(this, _AdminPermission, callType));

            AuditTrailMGR auditMgr = new AuditTrailMGR(SessionHelper.GetSessionParams(httpContext));

            var localAuditDates = auditDates;
            localAuditDates.DateTo = auditDates.DateTo.AddDays(1).AddMinutes(-1);

            var filters = KendoFilterConverter.ToColumnFilters(request.Filters);

            // Unlike the general read, PageSize is passed as received, even zero, and the filters
            // come last in this call.
            var result = auditMgr.GetMarkbookStructureAuditTrailData(request.Page, request.PageSize, auditDates.DateFrom, auditDates.DateTo, 
               request.Sorts.Count > 0 ? request.Sorts[0].Member : null, 
               request.Sorts.Count > 0 && request.Sorts[0].SortDirection == System.ComponentModel.ListSortDirection.Ascending, filters);
            DataSourceResult dsr = new DataSourceResult() { Data = result.AuditTrailList, Total = result.Total };
            return new JsonResult() { Data = dsr, JsonRequestBehavior = JsonRequestBehavior.AllowGet, MaxJsonLength = Int32.MaxValue };
        }

        [HttpPost]
        [ValidateAntiForgeryToken]
        public ActionResult Audit_ILPStructure_AjaxRead([DataSourceRequest] DataSourceRequest request, AuditDates auditDates)
        {
            string fullPath = this.PathGet(_ClassName);
            HttpContext httpContext = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, fullPath, true, "", "");
            OGWPermission.CallType callType = OGWPermission.CallType.FirstLevel;
            if (!SecurityHelper.CheckUserAndPermission(httpContext, this, fullPath, _AdminPermission))
                return JavaScript(SecurityHelper.PermissionRedirectURL(this, _AdminPermission, callType));

            AuditTrailMGR auditMgr = new AuditTrailMGR(SessionHelper.GetSessionParams(httpContext));

            var localAuditDates = auditDates;
            localAuditDates.DateTo = auditDates.DateTo.AddDays(1).AddMinutes(-1);

            var filters = KendoFilterConverter.ToColumnFilters(request.Filters);

            // Same shape as the markbook structure read; only the manager query differs.
            var result = auditMgr.GetILPStructureAuditTrailData(request.Page, request.PageSize, auditDates.DateFrom, auditDates.DateTo,
               request.Sorts.Count > 0 ? request.Sorts[0].Member : null,
               request.Sorts.Count > 0 && request.Sorts[0].SortDirection == System.ComponentModel.ListSortDirection.Ascending, filters);
            DataSourceResult dsr = new DataSourceResult() { Data = result.AuditTrailList, Total = result.Total };
            return new JsonResult() { Data = dsr, JsonRequestBehavior = JsonRequestBehavior.AllowGet, MaxJsonLength = Int32.MaxValue };
        }

        /// <summary>
        /// Date range bound from each grid read; the actions extend DateTo to the end of its day
        /// before querying.
        /// </summary>
        public class AuditDates
        {
            public DateTime DateFrom { get; set; }
            public DateTime DateTo { get; set; }
        }
    }
}
