/*
 * Backs a markbook audit view with two JSON endpoints: a paginated search of audit entries and a
 * group list for its filter. Both decide access with SecurityHelper.IsAdmin on the controller
 * path. Non-administrators must name a positive group id, and for entries they must also be a
 * member of that group. The public actions shape and guard the input, then call the private data
 * methods. Those methods set up the session and build a MarkBookMGR from its parameters to run the
 * query.
 */
using BrileDor.BL.Extensions;
using BrileDor.Cache;
using BrileDor.Helpers;
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Linq;
using System.Threading.Tasks;
using System.Web;
using System.Web.Mvc;
using TC.DAL.DataMGT;
using TC.DAL.DTO;
using TC.DAL.Utils;

namespace BrileDor.Controllers
{
    public class MarkbookAuditController : Controller
    {
        private static string _ClassName = StringUtils.ShortenFullNamespace(new StackFrame().GetMethod().DeclaringType.FullName);


        [HttpPost]
        [ValidateAntiForgeryToken]
        public async Task<ActionResult> GetPaginatedMarkbookAuditEntries(RequestPayload payload)
        {
            List<MarkBookMGR.EnrolmentElementDto> res = null;
            try
            {
                // GroupIDFK filters whose value is "0" are dropped (field compared
                // case-insensitively), so that choice means no group filter; a null Filters1
                // throws here and ends in the catch below.
                List<MarkBookMGR.Filter> excluded = payload.Filters1
                    .Where(f => string.Equals(f.Field, "GroupIDFK", StringComparison.OrdinalIgnoreCase)
                                && f.Value == "0")
                    .ToList();
                if (excluded.Any())
                {
                    foreach (var filter in excluded)
                    {
                        payload.Filters1.Remove(filter);
                    }
                }
                // As on the Audit page, a non-administrator sees only a group they are a member of.
                if (!SecurityHelper.IsAdmin(this.PathGet(_ClassName)) && !payload.Filters1.Any(f => string.Equals(f.Field, "GroupIDFK", StringComparison.OrdinalIgnoreCase)
                        && string.Equals(f.Operator, "eq", StringComparison.OrdinalIgnoreCase) && int.TryParse(f.Value, out int groupId) && groupId > 0 && new BL.MarkbookData().IsUserMemberOfGroup(groupId)))
                {
                    // Reached unless the user is an admin or a remaining filter is GroupIDFK eq a
                    // positive integer that IsUserMemberOfGroup accepts; a group-0 filter removed
                    // above never qualifies, so a non-admin who picked it is refused.
                    return Json(new { Entries = res, success = false, message = "You dont have the required permission to view this group" }, JsonRequestBehavior.AllowGet);
                }
                // One day is added, so a DateTo of 00:00 on a day reaches 00:00 of the next day;
                // how that bound is compared is left to MarkBookMGR.
                payload.DateTo = payload.DateTo.AddDays(1);
                (List<MarkbookAuditDto> data, int totalCount) = await GetPaginatedMarkbookAuditEntrieData(payload.Filters1, payload.Page, payload.Take, payload.OrderByField, payload.IsAscending, payload.DateFrom, payload.DateTo);
                return new JsonResult { Data = new { Entries = data, total = totalCount }, JsonRequestBehavior = JsonRequestBehavior.AllowGet, MaxJsonLength = Int32.MaxValue };
            }
            catch (Exception)
            {
                // Any failure, including a null filter list, yields null Entries, success false
                // and an empty message, with no total field.
                return Json(new { Entries = res, success = false, message = "" }, JsonRequestBehavior.AllowGet);
            }
        }


        [HttpPost]
        [ValidateAntiForgeryToken]
        public async Task<ActionResult> GetGroups(int? groupId)
        {
            bool isAdmin = SecurityHelper.IsAdmin(this.PathGet(_ClassName));

            if (!isAdmin)
            {
                // A non-admin without a positive group id gets an empty list rather than a query.
                if (!groupId.HasValue || groupId.Value < 1)
                {
                    return Json(new List<MarkBookMGR.GroupDto>(), JsonRequestBehavior.AllowGet);
                }
            }
            if (isAdmin)
            {
                // Admins always query with a null id, ignoring any id they sent.
                groupId = null;
            }

            // Each group becomes a Text/Value pair, for example code A1 and title Maths give Text
            // "A1, Maths".
            var groups = (await GetGroupsByAcademicYearData(groupId))
                        .Select(g => new
                        {
                            Text = g.OGP_GroupCode + ", " + g.OGP_GroupTitle,
                            Value = g.ID
                        });

            return Json(groups, JsonRequestBehavior.AllowGet);
        }

        #region Data

        private async Task<(List<MarkbookAuditDto> res, int totalCount)> GetPaginatedMarkbookAuditEntrieData(List<MarkBookMGR.Filter> filters, int page, int take, string orderByField, bool isAscending, DateTime dateFrom, DateTime dateTo)
        {
            string fullPath = this.PathGet(_ClassName);
            var httpContext = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, fullPath, true, "", "");
            DateTime fromDt = dateFrom;
            DateTime toDt = dateTo;

            // The manager is built from the session parameters of the context just set up, and its
            // page and total are returned unchanged.
            var (res, totalCount) = await new MarkBookMGR(SessionHelper.GetSessionParams(httpContext)).GetPaginatedMarkbookAuditEntries(page, take, orderByField, isAscending, filters, fromDt, toDt);


            return (res, totalCount);
        }

        private async Task<List<MarkBookMGR.GroupDto>> GetGroupsByAcademicYearData(int? groupId)
        {
            string fullPath = this.PathGet(_ClassName);
            var sessionParams = SessionHelper.GetSessionParams(SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, fullPath, true, "", ""));
            // The academic year comes from SystemCache, not from the request.
            string selectedYear = SystemCache.GetSelectedYear();

            return await new MarkBookMGR(sessionParams).GetGroupsByAcademicYear(selectedYear, groupId);
        }

        #endregion


        /// <summary>
        /// Posted body for the entry search; the action removes filters from Filters1 and changes
        /// DateTo in place.
        /// </summary>
        public class RequestPayload
        {
            public List<MarkBookMGR.Filter> Filters1 { get; set; }
            public int Page { get; set; }
            public int Take { get; set; }
            public string OrderByField { get; set; }
            public bool IsAscending { get; set; }
            public DateTime DateFrom { get; set; }
            public DateTime DateTo { get; set; }
        }
    }
}
