/*
 * Serves the AJAX read for a grouped reporting grid in GroupsController. After a session and
 * permission check, it scopes the request to the selected academic year and to a code chosen by
 * mode. It then turns up to four grouping IDs into field names and asks the reporting loader for a
 * table of grouped results. Each DataRow is copied column by column into a
 * GroupedReportingDataViewModel, skipping DBNull values, and the list is returned through Kendo's
 * ToDataSourceResult. One BaseViewModel carries success and messages between stages: once
 * IsSuccess is cleared, later stages are skipped and the response is a JSON error list instead of
 * rows.
 */
using Kendo.Mvc.Extensions;
using Kendo.Mvc.UI;
using Newtonsoft.Json.Linq;
using BrileDor.BL.Extensions;
using BrileDor.Cache;
using BrileDor.Helpers;
using BrileDor.Models;
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Web;
using System.Web.Mvc;
using System.Web.UI;
using TC.DAL.DataMGT;
using TC.DAL.DataMGT.DTO;
using TC.DAL.Extensions;
using TC.DAL.Utils;
using static TC.DALHelpers.MGRHelper;

namespace BrileDor.Controllers 
{
    public partial class GroupsController : Controller
    {
        /// <summary>
        /// Kendo grid read action. The DataSourceRequest carries the grid's paging, sorting and
        /// filter state, and it is only applied at the end, to the fully loaded list. mode decides
        /// which of groupID, courseID, learningAimRef or deptName becomes the scoping code.
        /// filterID is passed to the loader after being clamped. grouped1 to grouped4 are IDs
        /// looked up in the grouping definitions; each one that resolves fills one grouping slot,
        /// in order.
        /// </summary>
        public ActionResult GroupReportingGroups_AjaxRead([DataSourceRequest]DataSourceRequest request, string groupTypeProduct, string mode, int groupID, int courseID, string learningAimRef, string deptName, int filterID, int grouped1, int grouped2, int grouped3, int grouped4)
        {
            // The same medthodName value labels the permission check and both trace calls at the
            // end, so they all report under one name.
            string medthodName = this.PathGet(_ClassName); 
            // Must run before anything else, because the returned context is what the permission
            // check, session id, user name, session params and tracing all read from.
            HttpContext context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, medthodName, true, "", "");

            // The permission check happens before any academic-year or database work, so an
            // unauthorised caller never reaches the loaders.
            if (!SecurityHelper.CheckUserAndPermission(context, this, medthodName, _StaffPermission))
            {
                // For an AJAX call, the denial is sent as a JavaScriptResult whose content is the
                // URL string from PermissionRedirectURL. The grid gets that content in place of a
                // DataSourceResult.
                string redirectUrl = SecurityHelper.PermissionRedirectURL(this, _StaffPermission, OGWPermission.CallType.AJAX);
                return JavaScript(redirectUrl);
            }

            // baseVm is the status carrier for the whole method. IsSuccess gates the grouping
            // lookup, the grouping check and the load, and its ErrorMsg, FriendlyMsg and
            // SuccessMsg end up in the trace and in the response.
            BaseViewModel baseVm = new BaseViewModel();
            // Filled one entry per loaded row. It stays empty on the early-exit path below, which
            // then returns an empty grid.
            List<GroupedReportingDataViewModel> items = new List<GroupedReportingDataViewModel>(); 
            List<StudentGradeViewModel> results = new List<StudentGradeViewModel>();
            // Every later load is scoped to this year string, and it is also stamped on each
            // returned item as AcademicYearID.
            string acadYr = SystemCache.GetSelectedYear();

            // A null or empty year makes the method skip all loading and fall through to the error
            // response with _MissingAcademicYearMsg as both messages.
            if (string.IsNullOrEmpty(acadYr))
            {
                baseVm.IsSuccess = false;
                baseVm.ErrorMsg = baseVm.FriendlyMsg = _MissingAcademicYearMsg;
            }
            else
            {
                baseVm.IsSuccess = true;
            }

            if (baseVm.IsSuccess)
            {
                // A grid with no grouping chosen gets an empty result instead of an error, but
                // only when all four IDs are negative. Zero is not negative: with grouped1 = -1
                // and the others 0, this check fails, no slot is filled later (each lookup needs a
                // value above 0), and the call ends with the "Please select at least 1 Grouping"
                // error instead.
                if (grouped1 < 0 && grouped2 < 0 && grouped3 < 0 && grouped4 < 0)
                {
                    // This return comes before the tracing at the end, so an empty-selection
                    // request leaves no trace entry. It also keeps the default JSON length limit,
                    // which an empty list cannot exceed.
                    return Json(items.ToDataSourceResult(request));
                }
            }

            if (baseVm.IsSuccess)
            {
                string connStr = this.GetConnectionString();
                int loadTimeoutSeconds = ConfigHelper.GetDataLoadTimeoutSeconds();
                string sessionId = SessionHelper.GetSessionId(context);
                string userName = SecurityHelper.GetUserName(context);
                // The session params are built with the Long timeout type and handed to every
                // manager created below, so all three loads share that session setting.
                SessionParams sp = SessionHelper.GetSessionParams(context, TimeoutTypes.Long);

                // The three managers are built from the same session params. tgm and cm are only
                // used by the GROUP and COURSE modes, while rm serves both the grouping
                // definitions and the final load.
                TeachingGroupsMGR tgm = new TeachingGroupsMGR(sp);
                CourseMGR cm = new CourseMGR(sp);
                ReportingMGR rm = new ReportingMGR(sp);

                // The comparisons call ToUpper on mode, so matching is case-insensitive ("group"
                // works), but a null mode throws NullReferenceException here. A mode matching none
                // of the branches leaves groupCode as the empty string and the load still runs.
                string groupCode = "";
                if (mode.ToUpper() == "GROUP")
                {
                    // If the group cannot be loaded, groupCode silently stays empty and the report
                    // is still requested. No error reaches the caller from this lookup.
                    TeachingGroupDTO groupDTO = tgm.LoadGroupForID(acadYr, groupID);
                    if (groupDTO.Success)
                    {
                        groupCode = groupDTO.GroupCode;
                    }
                }
                else if (mode.ToUpper() == "COURSE")
                {
                    // Same pattern as GROUP: a failed course load leaves groupCode empty and
                    // raises no error.
                    CourseDTO courseDTO = cm.LoadCourseForID(acadYr, courseID);
                    if (courseDTO.Success)
                    {
                        groupCode = courseDTO.CourseCode;
                    }
                }
                else if (mode.ToUpper() == "LEARN")
                {
                    // learningAimRef is used as given, so a missing query value passes null
                    // straight to the loader.
                    groupCode = learningAimRef;
                }
                else if (mode.ToUpper() == "DEPT" || mode.ToUpper() == "DEPARTMENT")
                {
                    // "DEPT" and "DEPARTMENT" are treated as the same mode.
                    groupCode = deptName;
                }
                else if (mode.ToUpper() == "GROUPED_CRITERIA" || mode.ToUpper() == "GROUPED_STUDENTS")
                {
                    // These two modes pass null rather than the empty string that unmatched modes
                    // leave, so the loader receives a distinct value for them. The same null is
                    // stored as MainCode on every item.
                    groupCode = null;
                }
                // This list of grouping definitions is searched by ID for each selected slot
                // below; each GroupingDataViewModel found supplies FieldName and
                // IsUserDefinedField.
                var groups = DataHelper.RetrieveGroupedGroupingData(context, rm, false);

                // Any zero or negative filter is normalised to 0 before it reaches the loader; for
                // example, -5 becomes 0 and 12 stays 12.
                if (filterID <= 0)
                {
                    filterID = 0;
                }

                // An empty string marks a slot as unused. The check after the four lookups relies
                // on that to tell whether any grouping was resolved.
                string grouping1 = ""; string grouping2 = ""; string grouping3 = ""; string grouping4 = ""; 

                // Only positive IDs are looked up. FirstOrDefault takes the first definition with
                // a matching ID, and an ID with no match leaves the slot empty without any error.
                if (grouped1 > 0)
                {
                    GroupingDataViewModel group1 = groups.Where(x => x.ID == grouped1).FirstOrDefault();
                    if (group1 != null)
                    {
                        grouping1 = group1.FieldName;
                        if (group1.IsUserDefinedField)
                        {
                            // For user-defined fields every dot is removed from the field name
                            // before it is sent to the loader; for example, "A.B" would become
                            // "AB". Other field names are passed unchanged.
                            grouping1 = grouping1.Replace(".", "");
                        }
                    }
                }
                // Slots 2 to 4 repeat slot 1's lookup independently, so gaps are allowed: grouped1
                // = 0 with grouped2 = 7 leaves grouping1 empty and fills grouping2 if ID 7 exists.
                if (grouped2 > 0)
                {
                    GroupingDataViewModel group2 = groups.Where(x => x.ID == grouped2).FirstOrDefault();
                    if (group2 != null)
                    {
                        grouping2 = group2.FieldName;
                        if (group2.IsUserDefinedField)
                        {
                            grouping2 = grouping2.Replace(".", "");
                        }
                    }
                }
                if (grouped3 > 0)
                {
                    GroupingDataViewModel group3 = groups.Where(x => x.ID == grouped3).FirstOrDefault();
                    if (group3 != null)
                    {
                        grouping3 = group3.FieldName;
                        if (group3.IsUserDefinedField)
                        {
                            grouping3 = grouping3.Replace(".", "");
                        }
                    }
                }
                if (grouped4 > 0)
                {
                    GroupingDataViewModel group4 = groups.Where(x => x.ID == grouped4).FirstOrDefault();
                    if (group4 != null)
                    {
                        grouping4 = group4.FieldName;
                        if (group4.IsUserDefinedField)
                        {
                            grouping4 = grouping4.Replace(".", "");
                        }
                    }
                }

                // Reset before the grouping check so that the check alone decides whether the load
                // goes ahead.
                baseVm.IsSuccess = true;
                // Fails when every slot is still empty. That happens when no grouped value is
                // above 0, or when every positive ID is missing from the definitions; for example,
                // grouped1 = 99 with no definition 99 and the rest 0 gives this error.
                if (string.IsNullOrEmpty(grouping1) && string.IsNullOrEmpty(grouping2) && string.IsNullOrEmpty(grouping3) && string.IsNullOrEmpty(grouping4))
                {
                    baseVm.IsSuccess = false;
                    baseVm.ErrorMsg = baseVm.FriendlyMsg = "Please select at least 1 Grouping";
                }

                if (baseVm.IsSuccess)
                {
                    // The slot order is kept exactly: grouping1 is always sent as the first
                    // grouping argument even when an earlier slot is empty. The result's Grouping1
                    // to Grouping4 columns are mapped back to the same slots.
                    TCDataSet groupTable = rm.LoadGroupedReportingGroups(acadYr, filterID, grouping1, grouping2, grouping3, grouping4, groupCode);
                    // When the loader reports failure, no rows are read and its own ErrMsg and
                    // FriendlyMsg are passed on to the error response.
                    if (groupTable.Success)
                    {
                        // Only the first table of the returned data set is read; each of its rows
                        // becomes one grid item.
                        foreach (DataRow dr in groupTable.Tables[0].Rows)
                        {
                            GroupedReportingDataViewModel item = new GroupedReportingDataViewModel();
                            item.AcademicYearID = acadYr;
                            // ID is read without a DBNull check, so every row must have a non-null
                            // ID; Convert.ToInt32 on DBNull throws InvalidCastException.
                            item.ID = Convert.ToInt32(dr["ID"]);
                            // MainCode is the same for every item: the code chosen by mode above,
                            // or null in the grouped modes.
                            item.MainCode = groupCode;

                            // Every optional field follows this pattern: a DBNull column leaves
                            // the property at its default, and any other value is converted. Each
                            // column name must exist in the result table, because the DataRow
                            // indexer throws ArgumentException for a missing column even when the
                            // value would be null.
                            if (!Convert.IsDBNull(dr["Grouping1"])) { item.Grouping1 = Convert.ToString(dr["Grouping1"]); }
                            if (!Convert.IsDBNull(dr["Grouping2"])) { item.Grouping2 = Convert.ToString(dr["Grouping2"]); }
                            if (!Convert.IsDBNull(dr["Grouping3"])) { item.Grouping3 = Convert.ToString(dr["Grouping3"]); }
                            if (!Convert.IsDBNull(dr["Grouping4"])) { item.Grouping4 = Convert.ToString(dr["Grouping4"]); }
                            if (!Convert.IsDBNull(dr["VA_Type"])) { item.VA_Type = Convert.ToString(dr["VA_Type"]); }
                            if (!Convert.IsDBNull(dr["Cohort"])) { item.Cohort = Convert.ToString(dr["Cohort"]); }
                            if (!Convert.IsDBNull(dr["QualificationType"])) { item.QualificationType = Convert.ToString(dr["QualificationType"]); }
                            if (!Convert.IsDBNull(dr["Grouping1"])) { item.Grouping1 = Convert.ToString(dr["Grouping1"]); }
                            if (!Convert.IsDBNull(dr["Grouping2"])) { item.Grouping2 = Convert.ToString(dr["Grouping2"]); }
                            if (!Convert.IsDBNull(dr["Grouping3"])) { item.Grouping3 = Convert.ToString(dr["Grouping3"]); }
                            if (!Convert.IsDBNull(dr["Grouping4"])) { item.Grouping4 = Convert.ToString(dr["Grouping4"]); }
                            // The counts go through Convert.ToInt32. A decimal or double source is
                            // rounded to the nearest even integer (2.5 gives 2, 3.5 gives 4), and
                            // a value outside the Int32 range throws OverflowException.
                            if (!Convert.IsDBNull(dr["CountOfStudent"])) { item.CountOfStudent = Convert.ToInt32(dr["CountOfStudent"]); }
                            if (!Convert.IsDBNull(dr["CountOfEnrol"])) { item.CountOfEnrol = Convert.ToInt32(dr["CountOfEnrol"]); }
                            // The point averages are read as decimals, while their _Dividend and
                            // _Divisor parts are kept as text from Convert.ToString. A numeric
                            // source column is therefore formatted with the server's current
                            // culture before it reaches the client.
                            if (!Convert.IsDBNull(dr["GroupingQOEPoints_College"])) { item.GroupingQOEPoints_College = Convert.ToDecimal(dr["GroupingQOEPoints_College"]); }
                            if (!Convert.IsDBNull(dr["GroupingQOEPoints_College_Dividend"])) { item.GroupingQOEPoints_College_Dividend = Convert.ToString(dr["GroupingQOEPoints_College_Dividend"]); }
                            if (!Convert.IsDBNull(dr["GroupingQOEPoints_College_Divisor"])) { item.GroupingQOEPoints_College_Divisor = Convert.ToString(dr["GroupingQOEPoints_College_Divisor"]); }
                            if (!Convert.IsDBNull(dr["GroupingQOEPoints_GCSE_College"])) { item.GroupingQOEPoints_GCSE_College = Convert.ToDecimal(dr["GroupingQOEPoints_GCSE_College"]); }
                            if (!Convert.IsDBNull(dr["GroupingQOEPoints_GCSE_College_Dividend"])) { item.GroupingQOEPoints_GCSE_College_Dividend = Convert.ToString(dr["GroupingQOEPoints_GCSE_College_Dividend"]); }
                            if (!Convert.IsDBNull(dr["GroupingQOEPoints_GCSE_College_Divisor"])) { item.GroupingQOEPoints_GCSE_College_Divisor = Convert.ToString(dr["GroupingQOEPoints_GCSE_College_Divisor"]); }
                            if (!Convert.IsDBNull(dr["GroupingIYMostRecentPoints"])) { item.GroupingIYMostRecentPoints = Convert.ToDecimal(dr["GroupingIYMostRecentPoints"]); }
                            if (!Convert.IsDBNull(dr["GroupingIYMostRecentPoints_Dividend"])) { item.GroupingIYMostRecentPoints_Dividend = Convert.ToString(dr["GroupingIYMostRecentPoints_Dividend"]); }
                            if (!Convert.IsDBNull(dr["GroupingIYMostRecentPoints_Divisor"])) { item.GroupingIYMostRecentPoints_Divisor = Convert.ToString(dr["GroupingIYMostRecentPoints_Divisor"]); }
                            // Grade and GradeNo are both stored as strings, so any numeric grade
                            // number is passed through as text rather than as a number.
                            if (!Convert.IsDBNull(dr["GroupingIYMostRecentGrade"])) { item.GroupingIYMostRecentGrade = Convert.ToString(dr["GroupingIYMostRecentGrade"]); }
                            if (!Convert.IsDBNull(dr["GroupingIYMostRecentGradeNo"])) { item.GroupingIYMostRecentGradeNo = Convert.ToString(dr["GroupingIYMostRecentGradeNo"]); }
                            // The most-recent above, equal and below estimate counts are converted
                            // to decimal here. The per-point versions further down are read as
                            // strings, so each conversion must match the type of its model
                            // property.
                            if (!Convert.IsDBNull(dr["GroupingIYMostRecentAboveEstGradeNo"])) { item.GroupingIYMostRecentAboveEstGradeNo = Convert.ToDecimal(dr["GroupingIYMostRecentAboveEstGradeNo"]); }
                            if (!Convert.IsDBNull(dr["GroupingIYMostRecentBelowEstGradeNo"])) { item.GroupingIYMostRecentBelowEstGradeNo = Convert.ToDecimal(dr["GroupingIYMostRecentBelowEstGradeNo"]); }
                            if (!Convert.IsDBNull(dr["GroupingIYMostRecentEqualEstGradeNo"])) { item.GroupingIYMostRecentEqualEstGradeNo = Convert.ToDecimal(dr["GroupingIYMostRecentEqualEstGradeNo"]); }
                            // Note that this enrolment count is read as decimal, unlike the
                            // per-point CountofIYEnrolPoint columns, which are read as Int32.
                            if (!Convert.IsDBNull(dr["CountofIYEnrol"])) { item.CountofIYEnrol = Convert.ToDecimal(dr["CountofIYEnrol"]); }
                            // The comparison to target comes with its dividend and divisor as text
                            // plus a banding string; the banding is only ever read as a string.
                            if (!Convert.IsDBNull(dr["GroupingIYMostRecent_vs_RecentTarget"])) { item.GroupingIYMostRecent_vs_RecentTarget = Convert.ToDecimal(dr["GroupingIYMostRecent_vs_RecentTarget"]); }
                            if (!Convert.IsDBNull(dr["GroupingIYMostRecent_vs_RecentTarget_Dividend"])) { item.GroupingIYMostRecent_vs_RecentTarget_Dividend = Convert.ToString(dr["GroupingIYMostRecent_vs_RecentTarget_Dividend"]); }
                            if (!Convert.IsDBNull(dr["GroupingIYMostRecent_vs_RecentTarget_Divisor"])) { item.GroupingIYMostRecent_vs_RecentTarget_Divisor = Convert.ToString(dr["GroupingIYMostRecent_vs_RecentTarget_Divisor"]); }
                            if (!Convert.IsDBNull(dr["GroupingIYMostRecent_vs_RecentTarget_NationalBanding"])) { item.GroupingIYMostRecent_vs_RecentTarget_NationalBanding = Convert.ToString(dr["GroupingIYMostRecent_vs_RecentTarget_NationalBanding"]); }
                            // From here to Point12, the same ten-column block repeats for each
                            // numbered point: Points, Dividend, Divisor, Grade, GradeNo, the
                            // target comparison and its parts, the enrolment count, and the above,
                            // below and equal numbers. All 120 columns must be present in the
                            // result.
                            if (!Convert.IsDBNull(dr["GroupingPoint1Points"])) { item.GroupingPoint1Points = Convert.ToDecimal(dr["GroupingPoint1Points"]); }
                            if (!Convert.IsDBNull(dr["GroupingPoint1Points_Dividend"])) { item.GroupingPoint1Points_Dividend = Convert.ToString(dr["GroupingPoint1Points_Dividend"]); }
                            if (!Convert.IsDBNull(dr["GroupingPoint1Points_Divisor"])) { item.GroupingPoint1Points_Divisor = Convert.ToString(dr["GroupingPoint1Points_Divisor"]); }
                            if (!Convert.IsDBNull(dr["GroupingPoint1Grade"])) { item.GroupingPoint1Grade = Convert.ToString(dr["GroupingPoint1Grade"]); }
                            if (!Convert.IsDBNull(dr["GroupingPoint1GradeNo"])) { item.GroupingPoint1GradeNo = Convert.ToString(dr["GroupingPoint1GradeNo"]); }
                            if (!Convert.IsDBNull(dr["GroupingPoint1_vs_RecentTarget"])) { item.GroupingPoint1_vs_RecentTarget = Convert.ToDecimal(dr["GroupingPoint1_vs_RecentTarget"]); }
                            if (!Convert.IsDBNull(dr["GroupingPoint1_vs_RecentTarget_Dividend"])) { item.GroupingPoint1_vs_RecentTarget_Dividend = Convert.ToString(dr["GroupingPoint1_vs_RecentTarget_Dividend"]); }
                            if (!Convert.IsDBNull(dr["GroupingPoint1_vs_RecentTarget_Divisor"])) { item.GroupingPoint1_vs_RecentTarget_Divisor = Convert.ToString(dr["GroupingPoint1_vs_RecentTarget_Divisor"]); }
                            // Per-point enrolment counts use Convert.ToInt32, with the same
                            // rounding and overflow rules as the main counts above.
                            if (!Convert.IsDBNull(dr["CountofIYEnrolPoint1"])) { item.CountofIYEnrolPoint1 = Convert.ToInt32(dr["CountofIYEnrolPoint1"]); }
                            // In the per-point blocks, the above, below and equal estimate numbers
                            // are strings, so whatever the source column holds reaches the client
                            // as text.
                            if (!Convert.IsDBNull(dr["GroupingIYPoint1AboveEstGradeNo"])) { item.GroupingIYPoint1AboveEstGradeNo = Convert.ToString(dr["GroupingIYPoint1AboveEstGradeNo"]); }
                            if (!Convert.IsDBNull(dr["GroupingIYPoint1BelowEstGradeNo"])) { item.GroupingIYPoint1BelowEstGradeNo = Convert.ToString(dr["GroupingIYPoint1BelowEstGradeNo"]); }
                            if (!Convert.IsDBNull(dr["GroupingIYPoint1EqualEstGradeNo"])) { item.GroupingIYPoint1EqualEstGradeNo = Convert.ToString(dr["GroupingIYPoint1EqualEstGradeNo"]); }
                            if (!Convert.IsDBNull(dr["GroupingPoint2Points"])) { item.GroupingPoint2Points = Convert.ToDecimal(dr["GroupingPoint2Points"]); }
                            if (!Convert.IsDBNull(dr["GroupingPoint2Points_Dividend"])) { item.GroupingPoint2Points_Dividend = Convert.ToString(dr["GroupingPoint2Points_Dividend"]); }
                            if (!Convert.IsDBNull(dr["GroupingPoint2Points_Divisor"])) { item.GroupingPoint2Points_Divisor = Convert.ToString(dr["GroupingPoint2Points_Divisor"]); }
                            if (!Convert.IsDBNull(dr["GroupingPoint2Grade"])) { item.GroupingPoint2Grade = Convert.ToString(dr["GroupingPoint2Grade"]); }
                            if (!Convert.IsDBNull(dr["GroupingPoint2GradeNo"])) { item.GroupingPoint2GradeNo = Convert.ToString(dr["GroupingPoint2GradeNo"]); }
                            if (!Convert.IsDBNull(dr["GroupingPoint2_vs_RecentTarget"])) { item.GroupingPoint2_vs_RecentTarget = Convert.ToDecimal(dr["GroupingPoint2_vs_RecentTarget"]); }
                            if (!Convert.IsDBNull(dr["GroupingPoint2_vs_RecentTarget_Dividend"])) { item.GroupingPoint2_vs_RecentTarget_Dividend = Convert.ToString(dr["GroupingPoint2_vs_RecentTarget_Dividend"]); }
                            if (!Convert.IsDBNull(dr["GroupingPoint2_vs_RecentTarget_Divisor"])) { item.GroupingPoint2_vs_RecentTarget_Divisor = Convert.ToString(dr["GroupingPoint2_vs_RecentTarget_Divisor"]); }
                            if (!Convert.IsDBNull(dr["CountofIYEnrolPoint2"])) { item.CountofIYEnrolPoint2 = Convert.ToInt32(dr["CountofIYEnrolPoint2"]); }
                            if (!Convert.IsDBNull(dr["GroupingIYPoint2AboveEstGradeNo"])) { item.GroupingIYPoint2AboveEstGradeNo = Convert.ToString(dr["GroupingIYPoint2AboveEstGradeNo"]); }
                            if (!Convert.IsDBNull(dr["GroupingIYPoint2BelowEstGradeNo"])) { item.GroupingIYPoint2BelowEstGradeNo = Convert.ToString(dr["GroupingIYPoint2BelowEstGradeNo"]); }
                            if (!Convert.IsDBNull(dr["GroupingIYPoint2EqualEstGradeNo"])) { item.GroupingIYPoint2EqualEstGradeNo = Convert.ToString(dr["GroupingIYPoint2EqualEstGradeNo"]); }
                            if (!Convert.IsDBNull(dr["GroupingPoint3Points"])) { item.GroupingPoint3Points = Convert.ToDecimal(dr["GroupingPoint3Points"]); }
                            if (!Convert.IsDBNull(dr["GroupingPoint3Points_Dividend"])) { item.GroupingPoint3Points_Dividend = Convert.ToString(dr["GroupingPoint3Points_Dividend"]); }
                            if (!Convert.IsDBNull(dr["GroupingPoint3Points_Divisor"])) { item.GroupingPoint3Points_Divisor = Convert.ToString(dr["GroupingPoint3Points_Divisor"]); }
                            if (!Convert.IsDBNull(dr["GroupingPoint3Grade"])) { item.GroupingPoint3Grade = Convert.ToString(dr["GroupingPoint3Grade"]); }
                            if (!Convert.IsDBNull(dr["GroupingPoint3GradeNo"])) { item.GroupingPoint3GradeNo = Convert.ToString(dr["GroupingPoint3GradeNo"]); }
                            if (!Convert.IsDBNull(dr["GroupingPoint3_vs_RecentTarget"])) { item.GroupingPoint3_vs_RecentTarget = Convert.ToDecimal(dr["GroupingPoint3_vs_RecentTarget"]); }
                            if (!Convert.IsDBNull(dr["GroupingPoint3_vs_RecentTarget_Dividend"])) { item.GroupingPoint3_vs_RecentTarget_Dividend = Convert.ToString(dr["GroupingPoint3_vs_RecentTarget_Dividend"]); }
                            if (!Convert.IsDBNull(dr["GroupingPoint3_vs_RecentTarget_Divisor"])) { item.GroupingPoint3_vs_RecentTarget_Divisor = Convert.ToString(dr["GroupingPoint3_vs_RecentTarget_Divisor"]); }
                            if (!Convert.IsDBNull(dr["CountofIYEnrolPoint3"])) { item.CountofIYEnrolPoint3 = Convert.ToInt32(dr["CountofIYEnrolPoint3"]); }
                            if (!Convert.IsDBNull(dr["GroupingIYPoint3AboveEstGradeNo"])) { item.GroupingIYPoint3AboveEstGradeNo = Convert.ToString(dr["GroupingIYPoint3AboveEstGradeNo"]); }
                            if (!Convert.IsDBNull(dr["GroupingIYPoint3BelowEstGradeNo"])) { item.GroupingIYPoint3BelowEstGradeNo = Convert.ToString(dr["GroupingIYPoint3BelowEstGradeNo"]); }
                            if (!Convert.IsDBNull(dr["GroupingIYPoint3EqualEstGradeNo"])) { item.GroupingIYPoint3EqualEstGradeNo = Convert.ToString(dr["GroupingIYPoint3EqualEstGradeNo"]); }
                            if (!Convert.IsDBNull(dr["GroupingPoint4Points"])) { item.GroupingPoint4Points = Convert.ToDecimal(dr["GroupingPoint4Points"]); }
                            if (!Convert.IsDBNull(dr["GroupingPoint4Points_Dividend"])) { item.GroupingPoint4Points_Dividend = Convert.ToString(dr["GroupingPoint4Points_Dividend"]); }
                            if (!Convert.IsDBNull(dr["GroupingPoint4Points_Divisor"])) { item.GroupingPoint4Points_Divisor = Convert.ToString(dr["GroupingPoint4Points_Divisor"]); }
                            if (!Convert.IsDBNull(dr["GroupingPoint4Grade"])) { item.GroupingPoint4Grade = Convert.ToString(dr["GroupingPoint4Grade"]); }
                            if (!Convert.IsDBNull(dr["GroupingPoint4GradeNo"])) { item.GroupingPoint4GradeNo = Convert.ToString(dr["GroupingPoint4GradeNo"]); }
                            if (!Convert.IsDBNull(dr["GroupingPoint4_vs_RecentTarget"])) { item.GroupingPoint4_vs_RecentTarget = Convert.ToDecimal(dr["GroupingPoint4_vs_RecentTarget"]); }
                            if (!Convert.IsDBNull(dr["GroupingPoint4_vs_RecentTarget_Dividend"])) { item.GroupingPoint4_vs_RecentTarget_Dividend = Convert.ToString(dr["GroupingPoint4_vs_RecentTarget_Dividend"]); }
                            if (!Convert.IsDBNull(dr["GroupingPoint4_vs_RecentTarget_Divisor"])) { item.GroupingPoint4_vs_RecentTarget_Divisor = Convert.ToString(dr["GroupingPoint4_vs_RecentTarget_Divisor"]); }
                            if (!Convert.IsDBNull(dr["CountofIYEnrolPoint4"])) { item.CountofIYEnrolPoint4 = Convert.ToInt32(dr["CountofIYEnrolPoint4"]); }
                            if (!Convert.IsDBNull(dr["GroupingIYPoint4AboveEstGradeNo"])) { item.GroupingIYPoint4AboveEstGradeNo = Convert.ToString(dr["GroupingIYPoint4AboveEstGradeNo"]); }
                            if (!Convert.IsDBNull(dr["GroupingIYPoint4BelowEstGradeNo"])) { item.GroupingIYPoint4BelowEstGradeNo = Convert.ToString(dr["GroupingIYPoint4BelowEstGradeNo"]); }
                            if (!Convert.IsDBNull(dr["GroupingIYPoint4EqualEstGradeNo"])) { item.GroupingIYPoint4EqualEstGradeNo = Convert.ToString(dr["GroupingIYPoint4EqualEstGradeNo"]); }
                            if (!Convert.IsDBNull(dr["GroupingPoint5Points"])) { item.GroupingPoint5Points = Convert.ToDecimal(dr["GroupingPoint5Points"]); }
                            if (!Convert.IsDBNull(dr["GroupingPoint5Points_Dividend"])) { item.GroupingPoint5Points_Dividend = Convert.ToString(dr["GroupingPoint5Points_Dividend"]); }
                            if (!Convert.IsDBNull(dr["GroupingPoint5Points_Divisor"])) { item.GroupingPoint5Points_Divisor = Convert.ToString(dr["GroupingPoint5Points_Divisor"]); }
                            if (!Convert.IsDBNull(dr["GroupingPoint5Grade"])) { item.GroupingPoint5Grade = Convert.ToString(dr["GroupingPoint5Grade"]); }
                            if (!Convert.IsDBNull(dr["GroupingPoint5GradeNo"])) { item.GroupingPoint5GradeNo = Convert.ToString(dr["GroupingPoint5GradeNo"]); }
                            if (!Convert.IsDBNull(dr["GroupingPoint5_vs_RecentTarget"])) { item.GroupingPoint5_vs_RecentTarget = Convert.ToDecimal(dr["GroupingPoint5_vs_RecentTarget"]); }
                            if (!Convert.IsDBNull(dr["GroupingPoint5_vs_RecentTarget_Dividend"])) { item.GroupingPoint5_vs_RecentTarget_Dividend = Convert.ToString(dr["GroupingPoint5_vs_RecentTarget_Dividend"]); }
                            if (!Convert.IsDBNull(dr["GroupingPoint5_vs_RecentTarget_Divisor"])) { item.GroupingPoint5_vs_RecentTarget_Divisor = Convert.ToString(dr["GroupingPoint5_vs_RecentTarget_Divisor"]); }
                            if (!Convert.IsDBNull(dr["CountofIYEnrolPoint5"])) { item.CountofIYEnrolPoint5 = Convert.ToInt32(dr["CountofIYEnrolPoint5"]); }
                            if (!Convert.IsDBNull(dr["GroupingIYPoint5AboveEstGradeNo"])) { item.GroupingIYPoint5AboveEstGradeNo = Convert.ToString(dr["GroupingIYPoint5AboveEstGradeNo"]); }
                            if (!Convert.IsDBNull(dr["GroupingIYPoint5BelowEstGradeNo"])) { item.GroupingIYPoint5BelowEstGradeNo = Convert.ToString(dr["GroupingIYPoint5BelowEstGradeNo"]); }
                            if (!Convert.IsDBNull(dr["GroupingIYPoint5EqualEstGradeNo"])) { item.GroupingIYPoint5EqualEstGradeNo = Convert.ToString(dr["GroupingIYPoint5EqualEstGradeNo"]); }
                            if (!Convert.IsDBNull(dr["GroupingPoint6Points"])) { item.GroupingPoint6Points = Convert.ToDecimal(dr["GroupingPoint6Points"]); }
                            if (!Convert.IsDBNull(dr["GroupingPoint6Points_Dividend"])) { item.GroupingPoint6Points_Dividend = Convert.ToString(dr["GroupingPoint6Points_Dividend"]); }
                            if (!Convert.IsDBNull(dr["GroupingPoint6Points_Divisor"])) { item.GroupingPoint6Points_Divisor = Convert.ToString(dr["GroupingPoint6Points_Divisor"]); }
                            if (!Convert.IsDBNull(dr["GroupingPoint6Grade"])) { item.GroupingPoint6Grade = Convert.ToString(dr["GroupingPoint6Grade"]); }
                            if (!Convert.IsDBNull(dr["GroupingPoint6GradeNo"])) { item.GroupingPoint6GradeNo = Convert.ToString(dr["GroupingPoint6GradeNo"]); }
                            if (!Convert.IsDBNull(dr["GroupingPoint6_vs_RecentTarget"])) { item.GroupingPoint6_vs_RecentTarget = Convert.ToDecimal(dr["GroupingPoint6_vs_RecentTarget"]); }
                            if (!Convert.IsDBNull(dr["GroupingPoint6_vs_RecentTarget_Dividend"])) { item.GroupingPoint6_vs_RecentTarget_Dividend = Convert.ToString(dr["GroupingPoint6_vs_RecentTarget_Dividend"]); }
                            if (!Convert.IsDBNull(dr["GroupingPoint6_vs_RecentTarget_Divisor"])) { item.GroupingPoint6_vs_RecentTarget_Divisor = Convert.ToString(dr["GroupingPoint6_vs_RecentTarget_Divisor"]); }
                            if (!Convert.IsDBNull(dr["CountofIYEnrolPoint6"])) { item.CountofIYEnrolPoint6 = Convert.ToInt32(dr["CountofIYEnrolPoint6"]); }
                            if (!Convert.IsDBNull(dr["GroupingIYPoint6AboveEstGradeNo"])) { item.GroupingIYPoint6AboveEstGradeNo = Convert.ToString(dr["GroupingIYPoint6AboveEstGradeNo"]); }
                            if (!Convert.IsDBNull(dr["GroupingIYPoint6BelowEstGradeNo"])) { item.GroupingIYPoint6BelowEstGradeNo = Convert.ToString(dr["GroupingIYPoint6BelowEstGradeNo"]); }
                            if (!Convert.IsDBNull(dr["GroupingIYPoint6EqualEstGradeNo"])) { item.GroupingIYPoint6EqualEstGradeNo = Convert.ToString(dr["GroupingIYPoint6EqualEstGradeNo"]); }
                            if (!Convert.IsDBNull(dr["GroupingPoint7Points"])) { item.GroupingPoint7Points = Convert.ToDecimal(dr["GroupingPoint7Points"]); }
                            if (!Convert.IsDBNull(dr["GroupingPoint7Points_Dividend"])) { item.GroupingPoint7Points_Dividend = Convert.ToString(dr["GroupingPoint7Points_Dividend"]); }
                            if (!Convert.IsDBNull(dr["GroupingPoint7Points_Divisor"])) { item.GroupingPoint7Points_Divisor = Convert.ToString(dr["GroupingPoint7Points_Divisor"]); }
                            if (!Convert.IsDBNull(dr["GroupingPoint7Grade"])) { item.GroupingPoint7Grade = Convert.ToString(dr["GroupingPoint7Grade"]); }
                            if (!Convert.IsDBNull(dr["GroupingPoint7GradeNo"])) { item.GroupingPoint7GradeNo = Convert.ToString(dr["GroupingPoint7GradeNo"]); }
                            if (!Convert.IsDBNull(dr["GroupingPoint7_vs_RecentTarget"])) { item.GroupingPoint7_vs_RecentTarget = Convert.ToDecimal(dr["GroupingPoint7_vs_RecentTarget"]); }
                            if (!Convert.IsDBNull(dr["GroupingPoint7_vs_RecentTarget_Dividend"])) { item.GroupingPoint7_vs_RecentTarget_Dividend = Convert.ToString(dr["GroupingPoint7_vs_RecentTarget_Dividend"]); }
                            if (!Convert.IsDBNull(dr["GroupingPoint7_vs_RecentTarget_Divisor"])) { item.GroupingPoint7_vs_RecentTarget_Divisor = Convert.ToString(dr["GroupingPoint7_vs_RecentTarget_Divisor"]); }
                            if (!Convert.IsDBNull(dr["CountofIYEnrolPoint7"])) { item.CountofIYEnrolPoint7 = Convert.ToInt32(dr["CountofIYEnrolPoint7"]); }
                            if (!Convert.IsDBNull(dr["GroupingIYPoint7AboveEstGradeNo"])) { item.GroupingIYPoint7AboveEstGradeNo = Convert.ToString(dr["GroupingIYPoint7AboveEstGradeNo"]); }
                            if (!Convert.IsDBNull(dr["GroupingIYPoint7BelowEstGradeNo"])) { item.GroupingIYPoint7BelowEstGradeNo = Convert.ToString(dr["GroupingIYPoint7BelowEstGradeNo"]); }
                            if (!Convert.IsDBNull(dr["GroupingIYPoint7EqualEstGradeNo"])) { item.GroupingIYPoint7EqualEstGradeNo = Convert.ToString(dr["GroupingIYPoint7EqualEstGradeNo"]); }
                            if (!Convert.IsDBNull(dr["GroupingPoint8Points"])) { item.GroupingPoint8Points = Convert.ToDecimal(dr["GroupingPoint8Points"]); }
                            if (!Convert.IsDBNull(dr["GroupingPoint8Points_Dividend"])) { item.GroupingPoint8Points_Dividend = Convert.ToString(dr["GroupingPoint8Points_Dividend"]); }
                            if (!Convert.IsDBNull(dr["GroupingPoint8Points_Divisor"])) { item.GroupingPoint8Points_Divisor = Convert.ToString(dr["GroupingPoint8Points_Divisor"]); }
                            if (!Convert.IsDBNull(dr["GroupingPoint8Grade"])) { item.GroupingPoint8Grade = Convert.ToString(dr["GroupingPoint8Grade"]); }
                            if (!Convert.IsDBNull(dr["GroupingPoint8GradeNo"])) { item.GroupingPoint8GradeNo = Convert.ToString(dr["GroupingPoint8GradeNo"]); }
                            if (!Convert.IsDBNull(dr["GroupingPoint8_vs_RecentTarget"])) { item.GroupingPoint8_vs_RecentTarget = Convert.ToDecimal(dr["GroupingPoint8_vs_RecentTarget"]); }
                            if (!Convert.IsDBNull(dr["GroupingPoint8_vs_RecentTarget_Dividend"])) { item.GroupingPoint8_vs_RecentTarget_Dividend = Convert.ToString(dr["GroupingPoint8_vs_RecentTarget_Dividend"]); }
                            if (!Convert.IsDBNull(dr["GroupingPoint8_vs_RecentTarget_Divisor"])) { item.GroupingPoint8_vs_RecentTarget_Divisor = Convert.ToString(dr["GroupingPoint8_vs_RecentTarget_Divisor"]); }
                            if (!Convert.IsDBNull(dr["CountofIYEnrolPoint8"])) { item.CountofIYEnrolPoint8 = Convert.ToInt32(dr["CountofIYEnrolPoint8"]); }
                            if (!Convert.IsDBNull(dr["GroupingIYPoint8AboveEstGradeNo"])) { item.GroupingIYPoint8AboveEstGradeNo = Convert.ToString(dr["GroupingIYPoint8AboveEstGradeNo"]); }
                            if (!Convert.IsDBNull(dr["GroupingIYPoint8BelowEstGradeNo"])) { item.GroupingIYPoint8BelowEstGradeNo = Convert.ToString(dr["GroupingIYPoint8BelowEstGradeNo"]); }
                            if (!Convert.IsDBNull(dr["GroupingIYPoint8EqualEstGradeNo"])) { item.GroupingIYPoint8EqualEstGradeNo = Convert.ToString(dr["GroupingIYPoint8EqualEstGradeNo"]); }
                            if (!Convert.IsDBNull(dr["GroupingPoint9Points"])) { item.GroupingPoint9Points = Convert.ToDecimal(dr["GroupingPoint9Points"]); }
                            if (!Convert.IsDBNull(dr["GroupingPoint9Points_Dividend"])) { item.GroupingPoint9Points_Dividend = Convert.ToString(dr["GroupingPoint9Points_Dividend"]); }
                            if (!Convert.IsDBNull(dr["GroupingPoint9Points_Divisor"])) { item.GroupingPoint9Points_Divisor = Convert.ToString(dr["GroupingPoint9Points_Divisor"]); }
                            if (!Convert.IsDBNull(dr["GroupingPoint9Grade"])) { item.GroupingPoint9Grade = Convert.ToString(dr["GroupingPoint9Grade"]); }
                            if (!Convert.IsDBNull(dr["GroupingPoint9GradeNo"])) { item.GroupingPoint9GradeNo = Convert.ToString(dr["GroupingPoint9GradeNo"]); }
                            if (!Convert.IsDBNull(dr["GroupingPoint9_vs_RecentTarget"])) { item.GroupingPoint9_vs_RecentTarget = Convert.ToDecimal(dr["GroupingPoint9_vs_RecentTarget"]); }
                            if (!Convert.IsDBNull(dr["GroupingPoint9_vs_RecentTarget_Dividend"])) { item.GroupingPoint9_vs_RecentTarget_Dividend = Convert.ToString(dr["GroupingPoint9_vs_RecentTarget_Dividend"]); }
                            if (!Convert.IsDBNull(dr["GroupingPoint9_vs_RecentTarget_Divisor"])) { item.GroupingPoint9_vs_RecentTarget_Divisor = Convert.ToString(dr["GroupingPoint9_vs_RecentTarget_Divisor"]); }
                            if (!Convert.IsDBNull(dr["CountofIYEnrolPoint9"])) { item.CountofIYEnrolPoint9 = Convert.ToInt32(dr["CountofIYEnrolPoint9"]); }
                            if (!Convert.IsDBNull(dr["GroupingIYPoint9AboveEstGradeNo"])) { item.GroupingIYPoint9AboveEstGradeNo = Convert.ToString(dr["GroupingIYPoint9AboveEstGradeNo"]); }
                            if (!Convert.IsDBNull(dr["GroupingIYPoint9BelowEstGradeNo"])) { item.GroupingIYPoint9BelowEstGradeNo = Convert.ToString(dr["GroupingIYPoint9BelowEstGradeNo"]); }
                            if (!Convert.IsDBNull(dr["GroupingIYPoint9EqualEstGradeNo"])) { item.GroupingIYPoint9EqualEstGradeNo = Convert.ToString(dr["GroupingIYPoint9EqualEstGradeNo"]); }
                            if (!Convert.IsDBNull(dr["GroupingPoint10Points"])) { item.GroupingPoint10Points = Convert.ToDecimal(dr["GroupingPoint10Points"]); }
                            if (!Convert.IsDBNull(dr["GroupingPoint10Points_Dividend"])) { item.GroupingPoint10Points_Dividend = Convert.ToString(dr["GroupingPoint10Points_Dividend"]); }
                            if (!Convert.IsDBNull(dr["GroupingPoint10Points_Divisor"])) { item.GroupingPoint10Points_Divisor = Convert.ToString(dr["GroupingPoint10Points_Divisor"]); }
                            if (!Convert.IsDBNull(dr["GroupingPoint10Grade"])) { item.GroupingPoint10Grade = Convert.ToString(dr["GroupingPoint10Grade"]); }
                            if (!Convert.IsDBNull(dr["GroupingPoint10GradeNo"])) { item.GroupingPoint10GradeNo = Convert.ToString(dr["GroupingPoint10GradeNo"]); }
                            if (!Convert.IsDBNull(dr["GroupingPoint10_vs_RecentTarget"])) { item.GroupingPoint10_vs_RecentTarget = Convert.ToDecimal(dr["GroupingPoint10_vs_RecentTarget"]); }
                            if (!Convert.IsDBNull(dr["GroupingPoint10_vs_RecentTarget_Dividend"])) { item.GroupingPoint10_vs_RecentTarget_Dividend = Convert.ToString(dr["GroupingPoint10_vs_RecentTarget_Dividend"]); }
                            if (!Convert.IsDBNull(dr["GroupingPoint10_vs_RecentTarget_Divisor"])) { item.GroupingPoint10_vs_RecentTarget_Divisor = Convert.ToString(dr["GroupingPoint10_vs_RecentTarget_Divisor"]); }
                            if (!Convert.IsDBNull(dr["CountofIYEnrolPoint10"])) { item.CountofIYEnrolPoint10 = Convert.ToInt32(dr["CountofIYEnrolPoint10"]); }
                            if (!Convert.IsDBNull(dr["GroupingIYPoint10AboveEstGradeNo"])) { item.GroupingIYPoint10AboveEstGradeNo = Convert.ToString(dr["GroupingIYPoint10AboveEstGradeNo"]); }
                            if (!Convert.IsDBNull(dr["GroupingIYPoint10BelowEstGradeNo"])) { item.GroupingIYPoint10BelowEstGradeNo = Convert.ToString(dr["GroupingIYPoint10BelowEstGradeNo"]); }
                            if (!Convert.IsDBNull(dr["GroupingIYPoint10EqualEstGradeNo"])) { item.GroupingIYPoint10EqualEstGradeNo = Convert.ToString(dr["GroupingIYPoint10EqualEstGradeNo"]); }
                            if (!Convert.IsDBNull(dr["GroupingPoint11Points"])) { item.GroupingPoint11Points = Convert.ToDecimal(dr["GroupingPoint11Points"]); }
                            if (!Convert.IsDBNull(dr["GroupingPoint11Points_Dividend"])) { item.GroupingPoint11Points_Dividend = Convert.ToString(dr["GroupingPoint11Points_Dividend"]); }
                            if (!Convert.IsDBNull(dr["GroupingPoint11Points_Divisor"])) { item.GroupingPoint11Points_Divisor = Convert.ToString(dr["GroupingPoint11Points_Divisor"]); }
                            if (!Convert.IsDBNull(dr["GroupingPoint11Grade"])) { item.GroupingPoint11Grade = Convert.ToString(dr["GroupingPoint11Grade"]); }
                            if (!Convert.IsDBNull(dr["GroupingPoint11GradeNo"])) { item.GroupingPoint11GradeNo = Convert.ToString(dr["GroupingPoint11GradeNo"]); }
                            if (!Convert.IsDBNull(dr["GroupingPoint11_vs_RecentTarget"])) { item.GroupingPoint11_vs_RecentTarget = Convert.ToDecimal(dr["GroupingPoint11_vs_RecentTarget"]); }
                            if (!Convert.IsDBNull(dr["GroupingPoint11_vs_RecentTarget_Dividend"])) { item.GroupingPoint11_vs_RecentTarget_Dividend = Convert.ToString(dr["GroupingPoint11_vs_RecentTarget_Dividend"]); }
                            if (!Convert.IsDBNull(dr["GroupingPoint11_vs_RecentTarget_Divisor"])) { item.GroupingPoint11_vs_RecentTarget_Divisor = Convert.ToString(dr["GroupingPoint11_vs_RecentTarget_Divisor"]); }
                            if (!Convert.IsDBNull(dr["CountofIYEnrolPoint11"])) { item.CountofIYEnrolPoint11 = Convert.ToInt32(dr["CountofIYEnrolPoint11"]); }
                            if (!Convert.IsDBNull(dr["GroupingIYPoint11AboveEstGradeNo"])) { item.GroupingIYPoint11AboveEstGradeNo = Convert.ToString(dr["GroupingIYPoint11AboveEstGradeNo"]); }
                            if (!Convert.IsDBNull(dr["GroupingIYPoint11BelowEstGradeNo"])) { item.GroupingIYPoint11BelowEstGradeNo = Convert.ToString(dr["GroupingIYPoint11BelowEstGradeNo"]); }
                            if (!Convert.IsDBNull(dr["GroupingIYPoint11EqualEstGradeNo"])) { item.GroupingIYPoint11EqualEstGradeNo = Convert.ToString(dr["GroupingIYPoint11EqualEstGradeNo"]); }
                            if (!Convert.IsDBNull(dr["GroupingPoint12Points"])) { item.GroupingPoint12Points = Convert.ToDecimal(dr["GroupingPoint12Points"]); }
                            if (!Convert.IsDBNull(dr["GroupingPoint12Points_Dividend"])) { item.GroupingPoint12Points_Dividend = Convert.ToString(dr["GroupingPoint12Points_Dividend"]); }
                            if (!Convert.IsDBNull(dr["GroupingPoint12Points_Divisor"])) { item.GroupingPoint12Points_Divisor = Convert.ToString(dr["GroupingPoint12Points_Divisor"]); }
                            if (!Convert.IsDBNull(dr["GroupingPoint12Grade"])) { item.GroupingPoint12Grade = Convert.ToString(dr["GroupingPoint12Grade"]); }
                            if (!Convert.IsDBNull(dr["GroupingPoint12GradeNo"])) { item.GroupingPoint12GradeNo = Convert.ToString(dr["GroupingPoint12GradeNo"]); }
                            if (!Convert.IsDBNull(dr["GroupingPoint12_vs_RecentTarget"])) { item.GroupingPoint12_vs_RecentTarget = Convert.ToDecimal(dr["GroupingPoint12_vs_RecentTarget"]); }
                            if (!Convert.IsDBNull(dr["GroupingPoint12_vs_RecentTarget_Dividend"])) { item.GroupingPoint12_vs_RecentTarget_Dividend = Convert.ToString(dr["GroupingPoint12_vs_RecentTarget_Dividend"]); }
                            if (!Convert.IsDBNull(dr["GroupingPoint12_vs_RecentTarget_Divisor"])) { item.GroupingPoint12_vs_RecentTarget_Divisor = Convert.ToString(dr["GroupingPoint12_vs_RecentTarget_Divisor"]); }
                            if (!Convert.IsDBNull(dr["CountofIYEnrolPoint12"])) { item.CountofIYEnrolPoint12 = Convert.ToInt32(dr["CountofIYEnrolPoint12"]); }
                            if (!Convert.IsDBNull(dr["GroupingIYPoint12AboveEstGradeNo"])) { item.GroupingIYPoint12AboveEstGradeNo = Convert.ToString(dr["GroupingIYPoint12AboveEstGradeNo"]); }
                            if (!Convert.IsDBNull(dr["GroupingIYPoint12BelowEstGradeNo"])) { item.GroupingIYPoint12BelowEstGradeNo = Convert.ToString(dr["GroupingIYPoint12BelowEstGradeNo"]); }
                            if (!Convert.IsDBNull(dr["GroupingIYPoint12EqualEstGradeNo"])) { item.GroupingIYPoint12EqualEstGradeNo = Convert.ToString(dr["GroupingIYPoint12EqualEstGradeNo"]); }
                            // The college estimate points follow the same decimal value plus text
                            // dividend and divisor layout as the point blocks, with the estimate
                            // grade as a string.
                            if (!Convert.IsDBNull(dr["GroupingMostRecentCollegeEstPoints"])) { item.GroupingMostRecentCollegeEstPoints = Convert.ToDecimal(dr["GroupingMostRecentCollegeEstPoints"]); }
                            if (!Convert.IsDBNull(dr["GroupingMostRecentCollegeEstPoints_Dividend"])) { item.GroupingMostRecentCollegeEstPoints_Dividend = Convert.ToString(dr["GroupingMostRecentCollegeEstPoints_Dividend"]); }
                            if (!Convert.IsDBNull(dr["GroupingMostRecentCollegeEstPoints_Divisor"])) { item.GroupingMostRecentCollegeEstPoints_Divisor = Convert.ToString(dr["GroupingMostRecentCollegeEstPoints_Divisor"]); }
                            if (!Convert.IsDBNull(dr["GroupingMostRecentCollegeEstGrade"])) { item.GroupingMostRecentCollegeEstGrade = Convert.ToString(dr["GroupingMostRecentCollegeEstGrade"]); }
                            // This VA score is kept as a string, while the enrolment-grade VA
                            // score below is converted to decimal. Changing either model property
                            // type means changing its conversion here too.
                            if (!Convert.IsDBNull(dr["GroupingVAScore_vs_MostRecent"])) { item.GroupingVAScore_vs_MostRecent = Convert.ToString(dr["GroupingVAScore_vs_MostRecent"]); }
                            if (!Convert.IsDBNull(dr["GroupingVAScore_vs_MostRecent_Dividend"])) { item.GroupingVAScore_vs_MostRecent_Dividend = Convert.ToString(dr["GroupingVAScore_vs_MostRecent_Dividend"]); }
                            if (!Convert.IsDBNull(dr["GroupingVAScore_vs_MostRecent_Divisor"])) { item.GroupingVAScore_vs_MostRecent_Divisor = Convert.ToString(dr["GroupingVAScore_vs_MostRecent_Divisor"]); }
                            if (!Convert.IsDBNull(dr["GroupingEnrolmentGradeVAScore_vs_MostRecent"])) { item.GroupingEnrolmentGradeVAScore_vs_MostRecent = Convert.ToDecimal(dr["GroupingEnrolmentGradeVAScore_vs_MostRecent"]); }
                            if (!Convert.IsDBNull(dr["GroupingEnrolmentGradeVAScore_vs_MostRecent_Dividend"])) { item.GroupingEnrolmentGradeVAScore_vs_MostRecent_Dividend = Convert.ToString(dr["GroupingEnrolmentGradeVAScore_vs_MostRecent_Dividend"]); }
                            if (!Convert.IsDBNull(dr["GroupingEnrolmentGradeVAScore_vs_MostRecent_Divisor"])) { item.GroupingEnrolmentGradeVAScore_vs_MostRecent_Divisor = Convert.ToString(dr["GroupingEnrolmentGradeVAScore_vs_MostRecent_Divisor"]); }
                            if (!Convert.IsDBNull(dr["GroupingEnrolmentGradeVAScore_vs_MostRecent_NationalBanding"])) { item.GroupingEnrolmentGradeVAScore_vs_MostRecent_NationalBanding = Convert.ToString(dr["GroupingEnrolmentGradeVAScore_vs_MostRecent_NationalBanding"]); }
                            // The enrolment points block repeats the decimal value, text dividend
                            // and divisor, and string grade layout used by the other point
                            // figures.
                            if (!Convert.IsDBNull(dr["GroupingEnrolmentPoints"])) { item.GroupingEnrolmentPoints = Convert.ToDecimal(dr["GroupingEnrolmentPoints"]); }
                            if (!Convert.IsDBNull(dr["GroupingEnrolmentPoints_Dividend"])) { item.GroupingEnrolmentPoints_Dividend = Convert.ToString(dr["GroupingEnrolmentPoints_Dividend"]); }
                            if (!Convert.IsDBNull(dr["GroupingEnrolmentPoints_Divisor"])) { item.GroupingEnrolmentPoints_Divisor = Convert.ToString(dr["GroupingEnrolmentPoints_Divisor"]); }
                            if (!Convert.IsDBNull(dr["GroupingEnrolmentGrade"])) { item.GroupingEnrolmentGrade = Convert.ToString(dr["GroupingEnrolmentGrade"]); }
                            // Both identifiers are copied as strings whatever their column type.
                            if (!Convert.IsDBNull(dr["CA_QualTypeID"])) { item.CA_QualTypeID = Convert.ToString(dr["CA_QualTypeID"]); }
                            if (!Convert.IsDBNull(dr["QualificationID"])) { item.QualificationID = Convert.ToString(dr["QualificationID"]); }
                            // These coverage counts (with and without points) are all read with
                            // Convert.ToInt32.
                            if (!Convert.IsDBNull(dr["CountofEnrolsWithQOE_All"])) { item.CountofEnrolsWithQOE_All = Convert.ToInt32(dr["CountofEnrolsWithQOE_All"]); }
                            if (!Convert.IsDBNull(dr["CountofEnrolsWithQOE_GCSE"])) { item.CountofEnrolsWithQOE_GCSE = Convert.ToInt32(dr["CountofEnrolsWithQOE_GCSE"]); }
                            if (!Convert.IsDBNull(dr["CountofEnrolsWithIYPoints"])) { item.CountofEnrolsWithIYPoints = Convert.ToInt32(dr["CountofEnrolsWithIYPoints"]); }
                            if (!Convert.IsDBNull(dr["CountofEnrolsWithMissingIYPoints"])) { item.CountofEnrolsWithMissingIYPoints = Convert.ToInt32(dr["CountofEnrolsWithMissingIYPoints"]); }
                            if (!Convert.IsDBNull(dr["CountofEnrolsWithEnrolmentPoints"])) { item.CountofEnrolsWithEnrolmentPoints = Convert.ToInt32(dr["CountofEnrolsWithEnrolmentPoints"]); }
                            if (!Convert.IsDBNull(dr["CountofEnrolsWithMissingEnrolPoints"])) { item.CountofEnrolsWithMissingEnrolPoints = Convert.ToInt32(dr["CountofEnrolsWithMissingEnrolPoints"]); }
                            // Unlike the decimal most-recent and string per-point versions above,
                            // the enrolment-grade estimate counts are Int32.
                            if (!Convert.IsDBNull(dr["GroupingEnrolmentGradeAboveEstGradeNo"])) { item.GroupingEnrolmentGradeAboveEstGradeNo = Convert.ToInt32(dr["GroupingEnrolmentGradeAboveEstGradeNo"]); }
                            if (!Convert.IsDBNull(dr["GroupingEnrolmentGradeBelowEstGradeNo"])) { item.GroupingEnrolmentGradeBelowEstGradeNo = Convert.ToInt32(dr["GroupingEnrolmentGradeBelowEstGradeNo"]); }
                            if (!Convert.IsDBNull(dr["GroupingEnrolmentGradeEqualEstGradeNo"])) { item.GroupingEnrolmentGradeEqualEstGradeNo = Convert.ToInt32(dr["GroupingEnrolmentGradeEqualEstGradeNo"]); }
                            // Read as a string, so a numeric maximum reaches the client as text.
                            if (!Convert.IsDBNull(dr["IYMostrecentPointMax"])) { item.IYMostrecentPointMax = Convert.ToString(dr["IYMostrecentPointMax"]); }

                            // A row is always added even when every optional column was DBNull;
                            // such an item carries only its year, ID and MainCode.
                            items.Add(item);
                        }
                        baseVm.IsSuccess = true;
                        // The message counts all loaded rows before grid paging, for example
                        // "Loaded 42 Groups" even if the grid shows 20 per page. It is only used
                        // in the success trace.
                        baseVm.SuccessMsg = string.Format("Loaded {0} Groups", items.Count);
                    }
                    else
                    {
                        // The loader's messages replace the local ones, so the error list shows
                        // exactly what the loader reported.
                        baseVm.IsSuccess = false;
                        baseVm.ErrorMsg = groupTable.ErrMsg;
                        baseVm.FriendlyMsg = groupTable.FriendlyMsg;
                    }
                }
            }

            // Reached on any of three failures: a missing academic year, no resolved grouping, or
            // a failed load.
            if (!baseVm.IsSuccess)
            {
                // Failures are traced with TraceNonError and the technical message, and the same
                // text is also sent back in the ERRORMSG entry.
                TraceHelper.TraceNonError(context, medthodName, "Error: " + baseVm.ErrorMsg);
                // Each entry is a KEY=value string: a fixed AJAX error type, the medthodName, and
                // the friendly and technical messages. The client has to split these strings to
                // show them.
                List<string> sb = new List<string>();
                sb.Add("ERRORTYPE=AJAX");
                sb.Add("PROCNAME=" + medthodName);
                sb.Add("FriendlyMsg=" + baseVm.FriendlyMsg);
                sb.Add("ERRORMSG=" + baseVm.ErrorMsg);

                // The DataSourceResult has no rows and only this Errors list, so the grid receives
                // errors instead of data.
                DataSourceResult errorVm = new DataSourceResult();
                errorVm.Errors = sb;
                // Json without JsonRequestBehavior.AllowGet refuses GET requests with
                // InvalidOperationException, so this action (all three of its Json returns) only
                // works when the grid posts its read request.
                return Json(errorVm);
            }
            else
            {
                // Success is traced with the loaded-row count message built above.
                TraceHelper.TraceNonError(context, medthodName, "Success: " + baseVm.SuccessMsg);
                // ToDataSourceResult applies the grid's filtering, sorting, grouping and paging in
                // memory to the complete list, so every matching row is loaded and mapped before
                // the page is cut out of it.
                var rtn = Json(items.ToDataSourceResult(request));
                // Maximum (valid) value
                rtn.MaxJsonLength = int.MaxValue;
                return rtn;
            }
        }
    }
}
