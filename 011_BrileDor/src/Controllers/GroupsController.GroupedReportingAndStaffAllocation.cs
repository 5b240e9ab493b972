/*
 * Serves three AJAX endpoints: a grouped-reporting student grid read, a lookup of the items in a
 * saved grouped filter, and the staff-allocation data for one teaching group. Each action runs the
 * same preamble: session init, then a user and permission check that returns a JavaScript redirect
 * on failure. It then passes a BaseViewModel along whose IsSuccess flag gates every later step, so
 * the first failure skips the rest and drops to a single error response. That response is a
 * DataSourceResult whose Errors list holds ERRORTYPE, PROCNAME, FriendlyMsg and ERRORMSG entries.
 * The grid read assembles SELECT and WHERE text from the request and from grouping metadata,
 * escapes values through SqlText and SqlNumber, and maps each returned row to a
 * StudentGridViewModel.
 */
namespace BrileDor.Controllers {

    #region Using Directives ***************************************************

    using System;
    using System.Collections.Generic;
    using System.Linq;
    using System.Web;
    using System.Web.Mvc;

    using Newtonsoft.Json;

    using Kendo.Mvc.Extensions;
    using Kendo.Mvc.UI;

    using TC.DAL.DataMGT;
    using TC.DAL.DataMGT.DTO;
    using TC.DAL.Extensions;
    using static TC.DAL.Utils.OGWPermission;
    using static TC.DALHelpers.MGRHelper;
    using TC.DALHelpers;

    using BrileDor.Helpers;
    using BrileDor.Models;
    using BrileDor.Cache;
    using BrileDor.BL.Extensions;

    using System.Data;
    using System.Globalization;

    #endregion

    public partial class GroupsController : Controller {

        #region Class Properties ***********************************************

        /// <summary>
        /// Returns the students matching up to four grouping field/value pairs, plus an optional
        /// saved filter, as a Kendo DataSourceResult. Each groupedFieldN is an ID into the grouping
        /// metadata, and zero or below means that pair is unused. Each groupedValueN is the value
        /// that column must equal, and an empty value matches NULL instead. mode only has to
        /// resolve to a non-empty group, course or learning aim code; that code is a gate and does
        /// not appear in the query.
        /// </summary>
        public ActionResult LoadGroupedReportingStudents_AjaxRead(
            [DataSourceRequest]DataSourceRequest request,
            string typeOfData,
            string mode,
            string VAtype,
            string cohort,
            string qualType,
            int groupID,
            int courseID,
            string learningAimRef,
            int filterID,
            int groupedField1,
            string groupedValue1,
            int groupedField2,
            string groupedValue2,
            int groupedField3,
            string groupedValue3,
            int groupedField4,
            string groupedValue4
            ) {

            // MethodName labels this call in every trace line and in the PROCNAME error entry.
            string MethodName = ControllerExtensions.PathGet(this, _ClassName);
            HttpContext context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, MethodName);
            // A failed user or permission check returns a JavaScript result carrying the redirect
            // URL, not grid JSON.
            if (!SecurityHelper.CheckUserAndPermission(context, this, MethodName, _StaffPermission)) {
                return JavaScript(SecurityHelper.PermissionRedirectURL(this, _StaffPermission));
            }

            // baseViewModel is never returned here; it only holds the status and messages that
            // choose between the grid response and the error response.
            BaseViewModel baseViewModel = new BaseViewModel();
            var retStudents = new List<StudentGridViewModel>();

            // If any of the three selector strings contains the NOT_LOADED marker, the read is
            // treated as premature: it returns an empty grid and no error, and no query runs.
            bool runProc = true;

            if (VAtype.Contains("NOT_LOADED")) {
                runProc = false;
            }

            if (cohort.Contains("NOT_LOADED")) {
                runProc = false;
            }

            if (qualType.Contains("NOT_LOADED")) {
                runProc = false;
            }
            
            if (!runProc) {
                TraceHelper.TraceNonError(context, MethodName, "Params Missing - probably pre-deferred read");
                return Json(retStudents.ToDataSourceResult(request));
            }

            // The academic year comes from SystemCache, not from the request. Without one,
            // _MissingAcademicYearMsg is recorded and control drops to the error response.
            string academicYearID = SystemCache.GetSelectedYear();
            if (string.IsNullOrEmpty(academicYearID)) {
                baseViewModel.IsSuccess = false;
                baseViewModel.ErrorMsg = baseViewModel.FriendlyMsg = _MissingAcademicYearMsg;
            }
            else {
                string connectionStr = ControllerExtensions.GetConnectionString(this);
                var dataLoadTimeoutSeconds = ConfigHelper.GetDataLoadTimeoutSeconds();
                var sessionID = SessionHelper.GetSessionId(context);
                var userName = SecurityHelper.GetUserName(context);

                // These session params carry the data-action timeout shared by the three managers
                // created below.
                SessionParams sp = SessionHelper.GetSessionParams(context, MGRHelper.TimeoutTypes.DataActionTimeout);

                TeachingGroupsMGR tgMGR = new TeachingGroupsMGR(sp);
                CourseMGR cMGR = new CourseMGR(sp);
                ReportingMGR reportMGR = new ReportingMGR(sp);

                // All four field IDs below zero is handled like the NOT_LOADED case: an empty
                // grid, not an error. An ID of 0 passes this check but is skipped when names are
                // resolved. So four zeros end in the 'select at least 1 Group' error instead.
                if (groupedField1 < 0 && groupedField2 < 0 && groupedField3 < 0 && groupedField4 < 0) {
                    TraceHelper.TraceNonError(context, MethodName, "Params Missing - probably pre-deferred read");
                    return Json(retStudents.ToDataSourceResult(request));
                }
                
                // mode is compared upper-cased, so 'group' counts as GROUP. An unknown mode, a
                // failed load or an empty learningAimRef leaves this empty, which leads to
                // _MissingGroupIDMsg.
                string groupCodeOrCourseCodeOrLearningCode = "";
                if (mode.ToUpper() == "GROUP") {
                    // The group and the course are looked up within the selected year, and only a
                    // successful DTO supplies its code.
                    var GroupDTO = tgMGR.LoadGroupForID(academicYearID, groupID);
                    if (GroupDTO.Success) {
                        groupCodeOrCourseCodeOrLearningCode = GroupDTO.GroupCode;
                    }
                }
                else if (mode.ToUpper() == "COURSE") {
                    var CourseDTO = cMGR.LoadCourseForID(academicYearID, courseID);
                    if (CourseDTO.Success) {
                        groupCodeOrCourseCodeOrLearningCode = CourseDTO.CourseCode;
                    }
                }
                else if (mode.ToUpper() == "LEARN") {
                    groupCodeOrCourseCodeOrLearningCode = learningAimRef;
                }

                if (!string.IsNullOrEmpty(groupCodeOrCourseCodeOrLearningCode)) {

                    #region Get Grouped Fields **********************************

                    // The grouping metadata maps each field ID to a column name and flags
                    // user-defined fields.
                    var groupedReportingFields = DataHelper.RetrieveGroupedGroupingData(context, reportMGR);

                    // Negative filter IDs become 0, and 0 skips loading filter items further down.
                    if (filterID <= 0) {
                        filterID = 0;
                    }
                    string groupingField1FieldName = "";
                    string groupingField2FieldName = "";
                    string groupingField3FieldName = "";
                    string groupingField4FieldName = "";

                    #region Field 1

                        // Each of the four blocks resolves one field ID to its column name. An ID
                        // with no matching metadata leaves the name empty, so that pair adds no
                        // condition. For user-defined fields every dot is removed from the stored
                        // name, so 'a.b' becomes 'ab' in the SQL.
                        if (groupedField1 > 0) {
                            var groupedFieldObj = groupedReportingFields.Where(x => x.ID == groupedField1).FirstOrDefault();
                        if (groupedFieldObj != null) {
                            groupingField1FieldName = groupedFieldObj.FieldName;
                            if (groupedFieldObj.IsUserDefinedField) {
                                groupingField1FieldName = groupingField1FieldName.Replace(".", "");
                            }

                        }
                    }

                    #endregion

                    #region Field 2
                    // Same resolution as field 1, for the second pair.
                    if (groupedField2 > 0) {
                        var groupedFieldObj = groupedReportingFields.Where(x => x.ID == groupedField2).FirstOrDefault();
                        if (groupedFieldObj != null) {
                            groupingField2FieldName = groupedFieldObj.FieldName;
                            if (groupedFieldObj.IsUserDefinedField) {
                                groupingField2FieldName = groupingField2FieldName.Replace(".", "");
                            }

                        }
                    }

                    #endregion

                    #region Field 3
                    // Same resolution as field 1, for the third pair.
                    if (groupedField3 > 0) {
                        var groupedFieldObj = groupedReportingFields.Where(x => x.ID == groupedField3).FirstOrDefault();
                        if (groupedFieldObj != null) {
                            groupingField3FieldName = groupedFieldObj.FieldName;
                            if (groupedFieldObj.IsUserDefinedField) {
                                groupingField3FieldName = groupingField3FieldName.Replace(".", "");
                            }
                        }
                    }

                    #endregion

                    #region Field 4
                    // Same resolution as field 1, for the fourth pair.
                    if (groupedField4 > 0) {
                        var groupedFieldObj = groupedReportingFields.Where(x => x.ID == groupedField4).FirstOrDefault();
                        if (groupedFieldObj != null) {
                            groupingField4FieldName = groupedFieldObj.FieldName;
                            if (groupedFieldObj.IsUserDefinedField) {
                                groupingField4FieldName = groupingField4FieldName.Replace(".", "");
                            }
                        }
                    }

                    #endregion
                    
                    // IsSuccess is only cleared again when none of the four IDs resolved. While it
                    // stays true, at least one grouping condition reaches the WHERE clause.
                    baseViewModel.IsSuccess = true;
                    
                    if (string.IsNullOrEmpty(groupingField1FieldName) &&
                            string.IsNullOrEmpty(groupingField2FieldName) &&
                            string.IsNullOrEmpty(groupingField3FieldName) &&
                            string.IsNullOrEmpty(groupingField4FieldName)) {

                        baseViewModel.IsSuccess = false;
                        baseViewModel.ErrorMsg = "You must select at least 1 Group";
                        baseViewModel.FriendlyMsg = "You must select at least 1 Group";

                    }


                    // Both IDs stay 0 unless the matching VA type resolves a numeric ID, and 0
                    // leaves the extra qualification condition out of the WHERE clause.
                    int caQualTypeID = 0;
                    int l3QualID = 0;

                    if (baseViewModel.IsSuccess) {
                        // VAtype is trimmed and upper-cased, so ' ca ' counts as CA. For CA, the
                        // qualification type's ID becomes a CA_QualTypeID condition. For L3VA, the
                        // qual ID only serves as a presence check; the query then filters on
                        // qualType itself as QualificationDescription text.
                        if (VAtype.ToUpper().Trim() == "CA") {
                            string qualTypeID = reportMGR.GetQualTypeID(qualType);
                            if (!string.IsNullOrEmpty(qualTypeID)) {
                                // Only IDs that IsStringNumeric accepts reach Convert.ToInt32; any
                                // other value leaves the ID at 0.
                                if (qualTypeID.IsStringNumeric()) {
                                    caQualTypeID = Convert.ToInt32(qualTypeID);
                                }
                            }
                        }
                        else {
                            if (VAtype.ToUpper().Trim() == "L3VA") {
                                string qualID = reportMGR.GetQualID(qualType);
                                if (!string.IsNullOrEmpty(qualID)) {
                                    if (qualID.IsStringNumeric()) {
                                        l3QualID = Convert.ToInt32(qualID);
                                    }
                                }
                            }
                        }
                    }

                    // With no filter chosen this list stays empty, and the filter loop below adds
                    // nothing.
                    List<BrileDor.Models.GroupedFilterDataViewModel> filteredItems = new List<BrileDor.Models.GroupedFilterDataViewModel>();
                    if (filterID > 0) {
                        filteredItems = DataHelper.RetrieveGroupedFilterItems(context, reportMGR, filterID);
                    }

                    #endregion

                    #region Build Query

                    // Only the exact, case-sensitive value 'VA' appends the EstacTVA table name to
                    // the SELECT.
                    string strSQL = @"SELECT * FROM ";

                    if (typeOfData == "VA") {
                        strSQL += " EstacTVA ";
                    }
                    
                    // The WHERE text is passed to LoadRawData separately from strSQL. The three
                    // fixed conditions always come first, so each later condition can simply start
                    // with ' AND '.
                    string whereStr = " WHERE ";

                    if (baseViewModel.IsSuccess) {
                        // Text values are embedded as quoted literals, with SqlText doubling each
                        // single quote: O'Neil becomes 'O''Neil'.
                        whereStr += @" AcademicYearID = '" + SqlText(academicYearID) + @"' ";
                        whereStr += " AND ";
                        whereStr += @" VA_Type = '" + SqlText(VAtype) + @"' ";
                        whereStr += " AND ";
                        whereStr += @" Cohort = '" + SqlText(cohort) + @"' ";
                        if (caQualTypeID > 0) {
                            whereStr += " AND ";
                            whereStr += @" CA_QualTypeID = " + caQualTypeID.ToString();
                        }
                        if (l3QualID > 0) {
                            whereStr += " AND ";
                            whereStr += @" QualificationDescription = '" + SqlText(qualType) + @"' ";
                        }

                        // Columns whose name contains AGEON31AUG, in any case, are compared as
                        // numbers through SqlNumber. A value of '16' gives = 16, and an unparsable
                        // value gives = NULL. All other columns are compared as quoted text. An
                        // empty value adds IS NULL instead, which is how a blank group bucket is
                        // selected.
                        if (!string.IsNullOrEmpty(groupingField1FieldName)) {
                            if (groupingField1FieldName.ToUpper().Trim().Contains("AGEON31AUG")) {
                                if (!string.IsNullOrEmpty(groupedValue1)) {
                                    whereStr += " AND " + groupingField1FieldName + @" = " + SqlNumber(groupedValue1);
                                }
                                else {
                                    whereStr += " AND " + groupingField1FieldName + @" IS NULL ";
                                }

                            }
                            else {
                                if (!string.IsNullOrEmpty(groupedValue1)) {
                                    whereStr += " AND " + groupingField1FieldName + @" = '" + SqlText(groupedValue1) + @"' ";
                                }
                                else {
                                    whereStr += " AND " + groupingField1FieldName + @" IS NULL ";
                                }
                            }
                        }
                     
                        // Same rules as field 1, for the second pair.
                        if (!string.IsNullOrEmpty(groupingField2FieldName)) {
                            if (groupingField2FieldName.ToUpper().Trim().Contains("AGEON31AUG")) {
                                if (!string.IsNullOrEmpty(groupedValue2)) {
                                    whereStr += " AND " + groupingField2FieldName + @" = " + SqlNumber(groupedValue2);
                                }
                                else {
                                    whereStr += " AND " + groupingField2FieldName + @" IS NULL ";
                                }

                            }
                            else {
                                if (!string.IsNullOrEmpty(groupedValue2)) {
                                    whereStr += " AND " + groupingField2FieldName + @" = '" + SqlText(groupedValue2) + @"' ";
                                }
                                else {
                                    whereStr += " AND " + groupingField2FieldName + @" IS NULL ";
                                }
                            }
                        }

                        // Same rules as field 1, for the third pair.
                        if (!string.IsNullOrEmpty(groupingField3FieldName)) {
                            if (groupingField3FieldName.ToUpper().Trim().Contains("AGEON31AUG")) {
                                if (!string.IsNullOrEmpty(groupedValue3)) {
                                    whereStr += " AND " + groupingField3FieldName + @" = " + SqlNumber(groupedValue3);
                                }
                                else {
                                    whereStr += " AND " + groupingField3FieldName + @" IS NULL ";
                                }

                            }
                            else {
                                if (!string.IsNullOrEmpty(groupedValue3)) {
                                    whereStr += " AND " + groupingField3FieldName + @" = '" + SqlText(groupedValue3) + @"' ";
                                }
                                else {
                                    whereStr += " AND " + groupingField3FieldName + @" IS NULL ";
                                }
                            }
                        }

                        // Same rules as field 1, for the fourth pair.
                        if (!string.IsNullOrEmpty(groupingField4FieldName)) {
                            if (groupingField4FieldName.ToUpper().Trim().Contains("AGEON31AUG")) {
                                if (!string.IsNullOrEmpty(groupedValue4)) {
                                    whereStr += " AND " + groupingField4FieldName + @" = " + SqlNumber(groupedValue4);
                                }
                                else {
                                    whereStr += " AND " + groupingField4FieldName + @" IS NULL ";
                                }
                            }
                            else {
                                if (!string.IsNullOrEmpty(groupedValue4)) {
                                    whereStr += " AND " + groupingField4FieldName + @" = '" + SqlText(groupedValue4) + @"' ";
                                }
                                else {
                                    whereStr += " AND " + groupingField4FieldName + @" IS NULL ";
                                }
                            }
                        }
                                    
                        // Each saved filter item's DisplayName is appended verbatim after AND, so
                        // it has to be a complete SQL predicate in itself. Items with an empty
                        // DisplayName are skipped.
                        if (filteredItems.Count > 0) {
                            foreach (var filterItem in filteredItems) {
                                if (!string.IsNullOrEmpty(filterItem.DisplayName)) {
                                    whereStr += @" AND " + filterItem.DisplayName + @" ";
                                }
                            }
                        }
                    }


                    if (baseViewModel.IsSuccess) {
                        // LoadRawData runs the assembled query for the selected year. On failure,
                        // its error and friendly messages are copied into the view model and no
                        // rows are added.
                        var tcSet = reportMGR.LoadRawData(academicYearID, strSQL, whereStr);
                        if (tcSet.Success) {
                            foreach (DataRow dr in tcSet.Tables[0].Rows) {
                                var student = new StudentGridViewModel();

                                // Core
                                student.ID = Convert.ToInt32(dr["ID"]);

                                // Optional columns are copied only when not DBNull; otherwise the
                                // property keeps its default.
                                student.StudentRef = Convert.ToString(dr["StudentRef"]);
                                if (!Convert.IsDBNull(dr["Surname"])) {
                                    student.Surname = Convert.ToString(dr["Surname"]);
                                }
                                if (!Convert.IsDBNull(dr["Forenames"])) {
                                    student.Forenames = Convert.ToString(dr["Forenames"]);
                                }

                                if (!Convert.IsDBNull(dr["LearningAimRef"])) {
                                    student.LearningAimRef = Convert.ToString(dr["LearningAimRef"]);
                                }

                                if (!Convert.IsDBNull(dr["LearningAimTitle"])) {
                                    student.LearningAimTitle = Convert.ToString(dr["LearningAimTitle"]);
                                }

                                if (!Convert.IsDBNull(dr["CourseCode"])) {
                                    student.CourseCode = Convert.ToString(dr["CourseCode"]);
                                }

                                if (!Convert.IsDBNull(dr["CourseTitle"])) {
                                    student.CourseTitle = Convert.ToString(dr["CourseTitle"]);
                                }


                                // -999 marks 'no value' for the two QOE point columns. The college
                                // L3 figure takes priority and the GCSE figure is the fallback.
                                // For example, L3 NULL and GCSE 5.25 gives QOEPoints 5.25, and
                                // both NULL leaves QOEPoints unset. A stored value of exactly -999
                                // is handled as missing.
                                decimal QOEPointsL3 = -999;
                                if (!Convert.IsDBNull(dr["QOEPoints_College2dp"])) {
                                    QOEPointsL3 = Convert.ToDecimal(dr["QOEPoints_College2dp"]);
                                }
                                decimal QOEPointsGCSE = -999;
                                if (!Convert.IsDBNull(dr["QOEPoints_GCSE_College2dp"])) {
                                    QOEPointsGCSE = Convert.ToDecimal(dr["QOEPoints_GCSE_College2dp"]);
                                }

                                if (QOEPointsL3 != -999) {
                                    student.QOEPoints = QOEPointsL3;
                                }
                                else if (QOEPointsGCSE != -999) {
                                    student.QOEPoints = QOEPointsGCSE;
                                }

                                if (!Convert.IsDBNull(dr["MostRecentCollegeEstPoints2dp"])) {
                                    student.MostRecentCollegeEstPoints2dp = Convert.ToDecimal(dr["MostRecentCollegeEstPoints2dp"]);
                                }

                                // The grade and banding strings default to empty rather than null,
                                // while the decimal point columns are only set when present.
                                student.MostRecentCollegeEstGrade = "";
                                if (!Convert.IsDBNull(dr["MostRecentCollegeEstGrade"])) {
                                    student.MostRecentCollegeEstGrade = Convert.ToString(dr["MostRecentCollegeEstGrade"]);
                                }

                                student.IYMostRecentGrade = "";
                                if (!Convert.IsDBNull(dr["IYMostRecentGrade"])) {
                                    student.IYMostRecentGrade = Convert.ToString(dr["IYMostRecentGrade"]);
                                }

                                if (!Convert.IsDBNull(dr["IYMostRecentPoints"])) {
                                    student.IYMostRecentPoints = Convert.ToDecimal(dr["IYMostRecentPoints"]);
                                }

                                if (!Convert.IsDBNull(dr["IYMostRecent_vs_RecentTarget2dp"])) {
                                    student.IYMostRecent_vs_RecentTarget2dp = Convert.ToDecimal(dr["IYMostRecent_vs_RecentTarget2dp"]);
                                }

                                student.IYMostRecent_vs_RecentTarget_NationalBanding = "";
                                if (!Convert.IsDBNull(dr["IYMostRecent_vs_RecentTarget_NationalBanding"])) {
                                    student.IYMostRecent_vs_RecentTarget_NationalBanding = Convert.ToString(dr["IYMostRecent_vs_RecentTarget_NationalBanding"]);
                                }

                                retStudents.Add(student);
                            }

                            // The count in SuccessMsg covers every row returned, before Kendo
                            // paging is applied.
                            baseViewModel.IsSuccess = true;

                            baseViewModel.SuccessMsg = string.Format("Loaded {0} Students", retStudents.Count);
                        }
                        else {
                            baseViewModel.IsSuccess = false;
                            baseViewModel.ErrorMsg = tcSet.ErrMsg;
                            baseViewModel.FriendlyMsg = tcSet.FriendlyMsg;
                        }
                    }

                    #endregion

                }
                else {
                    baseViewModel.IsSuccess = false;
                    baseViewModel.FriendlyMsg = baseViewModel.ErrorMsg = _MissingGroupIDMsg;
                }
            }

            // Every failure above ends here: the Errors entries are returned in a DataSourceResult
            // that holds no data rows.
            if (!baseViewModel.IsSuccess) {
                TraceHelper.TraceNonError(context, MethodName, @"Error: " + baseViewModel.ErrorMsg);
                List<string> errors = new List<string>();
                errors.Add(@"ERRORTYPE=AJAX");
                errors.Add(@"PROCNAME=" + MethodName);
                errors.Add(@"FriendlyMsg=" + baseViewModel.FriendlyMsg);
                errors.Add(@"ERRORMSG=" + baseViewModel.ErrorMsg);
                DataSourceResult ds = new DataSourceResult() { Errors = errors };
                return Json(ds);
            }

            TraceHelper.TraceNonError(context, MethodName, @"Success: " + baseViewModel.SuccessMsg);
            // ToDataSourceResult applies the grid request's paging, sorting, filtering and
            // grouping to the in-memory list.
            return Json(retStudents.ToDataSourceResult(request));
        }


        /// <summary>
        /// Returns the items of one saved grouped filter in a GroupedFilterItemsViewModel. Here a
        /// filter ID of zero or below is an error, whereas the grid read treats it as no filter.
        /// The POST requires an antiforgery token.
        /// </summary>
        [HttpPost]
        [ValidateAntiForgeryToken]
        public ActionResult LoadGroupedReportingFilterItems_AjaxRead(
            int filterID) {

            string MethodName = ControllerExtensions.PathGet(this, _ClassName);
            HttpContext context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, MethodName);
            if (!SecurityHelper.CheckUserAndPermission(context, this, MethodName, _StaffPermission)) {
                return JavaScript(SecurityHelper.PermissionRedirectURL(this, _StaffPermission));
            }

            BaseViewModel baseViewModel = new BaseViewModel();
            GroupedFilterItemsViewModel gfiViewModel = new GroupedFilterItemsViewModel();


            // The selected year has to exist even though the filter lookup below does not take it.
            string academicYearID = SystemCache.GetSelectedYear();
            if (string.IsNullOrEmpty(academicYearID)) {
                baseViewModel.IsSuccess = false;
                baseViewModel.ErrorMsg = baseViewModel.FriendlyMsg = _MissingAcademicYearMsg;
            }
            else {

                SessionParams sp = SessionHelper.GetSessionParams(context, MGRHelper.TimeoutTypes.DataActionTimeout);

                // The ReportingMGR is only created once the filter ID is known to be positive.
                if (filterID > 0) {
                    var reportMGR = new ReportingMGR(sp);
                    gfiViewModel.ItemList = DataHelper.RetrieveGroupedFilterItems(context, reportMGR, filterID);
                    // IsSuccess is set on both models: gfiViewModel is what the client receives,
                    // and baseViewModel drives the trace and the choice of response.
                    gfiViewModel.IsSuccess = baseViewModel.IsSuccess = true;
                    baseViewModel.SuccessMsg = string.Format("{0} items Loaded", gfiViewModel.ItemList.Count);
                }
                else {
                    baseViewModel.IsSuccess = false;
                    baseViewModel.ErrorMsg = baseViewModel.FriendlyMsg = "Filter ID is Missing";
                }
            }

            if (baseViewModel.IsSuccess) {
                TraceHelper.TraceNonError(context, MethodName, @"Success: " + baseViewModel.SuccessMsg);
                return Json(gfiViewModel, JsonRequestBehavior.AllowGet);
            }
            else {
                TraceHelper.TraceNonError(context, MethodName, @"Error: " + baseViewModel.ErrorMsg);
                List<string> errors = new List<string>();
                errors.Add(@"ERRORTYPE=AJAX");
                errors.Add(@"PROCNAME=" + MethodName);
                errors.Add(@"FriendlyMsg=" + baseViewModel.FriendlyMsg);
                errors.Add(@"ERRORMSG=" + baseViewModel.ErrorMsg);
                DataSourceResult ds = new DataSourceResult() { Errors = errors };
                return Json(ds);
            }

        }


        /// <summary>
        /// Builds the staff allocation for one teaching group: the full staff list, which staff are
        /// assigned to the group, who owns it, and whether the signed-in staff member holds the
        /// group for this data type. typeOfData must be VA, ENGLISH, MATHS or PASTORAL, in any
        /// case. It is also passed to LoadGroupsForStaff and echoed back in TypeOfData.
        /// </summary>
        [HttpPost]
        [ValidateAntiForgeryToken]
        public ActionResult LoadStaffAllocationData_AjaxPost(
            string typeOfData,
            int groupID) {

            string MethodName = ControllerExtensions.PathGet(this, _ClassName);
            HttpContext context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, MethodName);
            if (!SecurityHelper.CheckUserAndPermission(context, this, MethodName, _StaffPermission)) {
                return JavaScript(SecurityHelper.PermissionRedirectURL(this, _StaffPermission));
            }

            BaseViewModel baseViewModel = new BaseViewModel();
            StaffAllocationViewModel finalModel = new StaffAllocationViewModel();

            finalModel.TypeOfData = typeOfData;

            string connectionStr = ControllerExtensions.GetConnectionString(this);


            // Validation runs in stages, each guarded by IsSuccess, so the first failing check
            // sets the message that is returned.
            if (string.IsNullOrEmpty(typeOfData)) {
                baseViewModel.IsSuccess = false;
                baseViewModel.ErrorMsg = baseViewModel.FriendlyMsg = "Type of Data is Missing";
            }
            else {
                // The four accepted values are matched upper-cased; any other value fails with
                // 'Type of Data is Invalid'.
                switch (typeOfData.ToUpper()) {
                    case "VA":
                        baseViewModel.IsSuccess = true;
                        break;
                    case "ENGLISH":
                        baseViewModel.IsSuccess = true;
                        break;
                    case "MATHS":
                        baseViewModel.IsSuccess = true;
                        break;
                    case "PASTORAL":
                        baseViewModel.IsSuccess = true;
                        break;
                    default:
                        baseViewModel.IsSuccess = false;
                        baseViewModel.ErrorMsg = baseViewModel.FriendlyMsg = "Type of Data is Invalid";
                        break;
                }
            }

            string academicYearID = "";
            if (baseViewModel.IsSuccess) {
                academicYearID = SystemCache.GetSelectedYear();
                if (string.IsNullOrEmpty(academicYearID)) {
                    baseViewModel.IsSuccess = false;
                    baseViewModel.ErrorMsg = baseViewModel.FriendlyMsg = _MissingAcademicYearMsg;
                }
            }

            string staffID = "";
            if (baseViewModel.IsSuccess) {
                // The signed-in user's StaffID is held as a string, and LoadGroupsForStaff later
                // gets it through Convert.ToInt32.
                UserDetsDTO logonDetails = SecurityHelper.GetUserLoginDetails(context);
                staffID = logonDetails.StaffID;
            }

            if (baseViewModel.IsSuccess) {
                SessionParams sp = SessionHelper.GetSessionParams(context, MGRHelper.TimeoutTypes.DataActionTimeout);
                var tgMGR = new TeachingGroupsMGR(sp);

                // If the group load fails, IsSuccess is cleared but the owner ID is still read
                // from the DTO. That ID is only used inside later IsSuccess checks.
                var groupDisplayDTO = tgMGR.LoadGroupForID(academicYearID, groupID);
                if (!groupDisplayDTO.Success) {
                    baseViewModel.IsSuccess = false;
                    baseViewModel.FriendlyMsg = baseViewModel.ErrorMsg = "Teaching Group is Missing";
                }

                int groupOwnerStaffID = groupDisplayDTO.GroupOwnerStaffID;

                List<StaffViewModel> staffViewModelList = new List<StaffViewModel>();
                if (baseViewModel.IsSuccess) {
                    // Normally would be loaded by pageload, but if page had been open a long time, then 
                    // maybe cache has expired => so re-load if necessary.
                    staffViewModelList = DataCache.Staff.LoadAllStaff(context, academicYearID, false);
                    // A null list means the staff data could not be loaded and is an error; an
                    // empty list passes.
                    if (staffViewModelList == null) {
                        baseViewModel.IsSuccess = false;
                        baseViewModel.FriendlyMsg = baseViewModel.ErrorMsg = "Staff Data is Missing";
                    }
                }

                // This is true only when the user's group list for this typeOfData contains
                // groupID. A failed or empty lookup leaves it false without raising an error.
                bool isLoggedOnStaffAssigned = false;
                if (baseViewModel.IsSuccess) {
                    var uiGroupListDTO = tgMGR.LoadGroupsForStaff(academicYearID, Convert.ToInt32(staffID), typeOfData);
                    if (uiGroupListDTO.Success) {
                        if (uiGroupListDTO.DTOlist.Count > 0) {
                            foreach (var uiGroup in uiGroupListDTO.DTOlist) {
                                if (uiGroup.GroupID == groupID) {
                                    isLoggedOnStaffAssigned = true;
                                    break;
                                }
                            }
                        }
                    }
                }

                // Assigned staff are matched to the staff list by comparing the string StaffID
                // with the DTO's numeric StaffID as text, so an assigned ID absent from the list
                // is not added. The inner break keeps one entry per listed staff member.
                // FAO_Note_OptIn is set on that StaffViewModel in staffViewModelList.
                List<int> staffAssigned = new List<int>();
                if (baseViewModel.IsSuccess) {
                    var staffAssignedDTO = tgMGR.LoadStaffAssignedToGroup(academicYearID, groupID);
                    if (staffAssignedDTO.Success) {
                        // Check ones from DTO to see if they are in list of all staff
                        foreach (var staffViewModel in staffViewModelList) {
                            foreach (var sDTO in staffAssignedDTO.DTOlist) {
                                if (staffViewModel.StaffID == sDTO.StaffID.ToString()) {
                                    staffAssigned.Add(sDTO.StaffID);
                                    staffViewModel.FAO_Note_OptIn = sDTO.FAO_Note_OptIn;
                                    break;
                                }
                            }
                        }
                    }
                    else {
                        baseViewModel.IsSuccess = false;
                        baseViewModel.FriendlyMsg = staffAssignedDTO.FriendlyMsg;
                        baseViewModel.ErrorMsg = staffAssignedDTO.ErrMsg;

                    }
                }
                // Both flags are written for every entry: true only where StaffID equals
                // groupOwnerStaffID as text, and false for all others. The owner is therefore
                // marked and their removal disallowed.
                if (baseViewModel.IsSuccess) {
                    // Determine if Any of staff is Group Owner
                    foreach (var staffViewModel in staffViewModelList) {
                        if (staffViewModel.StaffID == groupOwnerStaffID.ToString()) {
                            staffViewModel.IsGroupOwner = true;
                            staffViewModel.DisallowStaffRemoval = true;
                        }
                        else {
                            staffViewModel.IsGroupOwner = false;
                            staffViewModel.DisallowStaffRemoval = false;
                        }
                    }
                }

                if (baseViewModel.IsSuccess) {
                    baseViewModel.SuccessMsg = string.Format("Staff Data Loaded ({0} rows)", staffViewModelList.Count);

                    // finalModel is only filled on success; otherwise the error DataSourceResult
                    // is returned instead.
                    finalModel.staffList = staffViewModelList;
                    finalModel.staffAssigned = staffAssigned;
                    finalModel.isLoggedOnStaffAssigned = isLoggedOnStaffAssigned;

                    // Edit Popup
                    finalModel.staffTeachingGroupID = -1;


                    // GroupCode comes from the group loaded above, and GroupID echoes the request.
                    finalModel.GroupCode = groupDisplayDTO.GroupCode;
                    finalModel.GroupID = groupID;
                }
            }


            if (baseViewModel.IsSuccess) {
                TraceHelper.TraceNonError(context, MethodName, @"Success: " + baseViewModel.SuccessMsg);
                return Json(finalModel, JsonRequestBehavior.AllowGet);
            }
            else {
                TraceHelper.TraceNonError(context, MethodName, @"Error: " + baseViewModel.ErrorMsg);
                List<string> errors = new List<string>();
                errors.Add(@"ERRORTYPE=AJAX");
                errors.Add(@"PROCNAME=" + MethodName);
                errors.Add(@"FriendlyMsg=" + baseViewModel.FriendlyMsg);
                errors.Add(@"ERRORMSG=" + baseViewModel.ErrorMsg);
                DataSourceResult ds = new DataSourceResult() { Errors = errors };
                return Json(ds);
            }

        }


        /// <summary>
        /// Escapes a value for a single-quoted SQL string literal by doubling each apostrophe; the
        /// caller adds the surrounding quotes. Null stays null, which then concatenates as empty
        /// text, giving ''.
        /// </summary>
        private static string SqlText(string value) {
            return value == null ? null : value.Replace("'", "''");
        }

        /// <summary>
        /// Turns a value into a numeric SQL literal. The value must parse as a decimal under the
        /// invariant culture; NumberStyles.Number allows a sign, thousands separators and a decimal
        /// point. It is then written back out invariantly, so '1,234.50' becomes 1234.50. Anything
        /// that does not parse, including null, becomes the literal NULL.
        /// </summary>
        private static string SqlNumber(string value) {
            decimal number;
            if (decimal.TryParse(value, NumberStyles.Number, CultureInfo.InvariantCulture, out number)) {
                return number.ToString(CultureInfo.InvariantCulture);
            }
            return "NULL";
        }


        #endregion

    }

}
