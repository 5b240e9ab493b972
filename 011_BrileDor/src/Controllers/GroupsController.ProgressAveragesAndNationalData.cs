/*
 * Serves the ajax reads behind the group progress pages: a scatter series of students for a
 * progress chart, two averages grids, and the year list used for a student's national data. Each
 * action first runs session setup and a permission check, and answers a failed check with a
 * JavaScript result that carries a redirect URL. The two grid actions turn the mode into an
 * identifier and a comma-separated status filter, and load per-row averages through
 * TeachingGroupsMGR. They then recompute point averages from a student list that other actions
 * must already have stored in session, under the VA or the EM key. Failures in the grid and year
 * actions come back as a DataSourceResult whose Errors hold key=value strings.
 */
namespace BrileDor.Controllers
{
    using Microsoft.Owin.Security;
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
    using System.Web.Security;
    using TC.DAL.DataMGT;
    using TC.DAL.DataMGT.DTO;
    using TC.DAL.Utils;
    using static TC.DAL.Utils.OGWPermission;
    using TC.DALHelpers;
    using Kendo.Mvc.Extensions;
    using Kendo.Mvc.UI;

    public partial class GroupsController : Controller
    {
        #region InYearProgressVsTargetAveragesGridEM_AjaxRead
        /// <summary>
        /// This is an ajax call for the IYProgressVsFinal chart. It will return all students held in the session that have both
        /// a progress and a final progress point and match the requested study statuses.
        /// </summary>
        /// <param name="request">Data Source Request</param>
        public ActionResult InYearProgressVsFinalChartEM_AjaxRead([DataSourceRequestAttribute] DataSourceRequest request, string typeOfData, string mode, bool completedChecked, bool continuingChecked, bool withdrawnChecked, bool tempWithdrawnChecked, bool transferredChecked)
        {
            // procName names this action for the session setup, the permission check and the trace
            // calls that follow.
            string procName = ControllerExtensions.PathGet(this, _ClassName);
            HttpContext context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, procName, true);

            // Check permission
            if (SystemHelper.IsStudentMode(mode))
            {
                // Check permissions (User level)
                if (SecurityHelper.CheckUserAndPermission(context, this, procName, _StudentPermission) == false)
                {
                    return JavaScript(SecurityHelper.PermissionRedirectURL(this, _StudentPermission));
                }
            }
            else
            {
                // Check permissions (User level)
                if (SecurityHelper.CheckUserAndPermission(context, this, procName, _StaffPermission) == false)
                {
                    return JavaScript(SecurityHelper.PermissionRedirectURL(this, _StaffPermission));
                }
            }

            string conn = this.GetConnectionString();
            BaseViewModel returnModel = new();
            // The result starts as an empty array, so the response is an empty JSON array when no
            // list is in session or when no student qualifies.
            GraphDataViewModel[] returnModelArray = [];

            // The chart reads the EM session key, which is the same list the EM averages grid
            // uses.
            var sessionStudentList = context.Session[_SessionKeyStudentBeingEditedEM];
            if (sessionStudentList != null)
            {
                StudentListDTO StudentList = (StudentListDTO)sessionStudentList;
                // Sorting by surname sets the order of the points in the returned array. A null
                // Surname on the left-hand element would throw a NullReferenceException inside the
                // comparison.
                StudentList.DTOlist.Sort((x, y) => x.Surname.CompareTo(y.Surname));
                foreach (StudentDTO student in StudentList.DTOlist)
                {
                    // The X axis gets IYProgressMostRecent and the Y axis gets CappedProgress.
                    // Both are strings that go through Convert.ToDecimal, which uses the current
                    // culture and throws FormatException on text that is not numeric.
                    string SankeyEndValue = student.CappedProgress;
                    string SankeyStartValue = student.IYProgressMostRecent;

                    // A student without both values cannot be placed on the chart, so they are
                    // skipped before any status test runs.
                    if (!string.IsNullOrEmpty(SankeyEndValue) && !string.IsNullOrEmpty(SankeyStartValue))
                    {
                        var matchesStudyStatus = false;
                        var completionDescription = student.CompletionDescription;
                        // The status is upper-cased and trimmed. COMPLETE and TRANSFER are matched
                        // with Contains, so longer wordings still match, while the other three
                        // need the exact text. For example, "Temp Withdrawn " becomes "TEMP
                        // WITHDRAWN", which matches only the temporary-withdrawn box and not
                        // WITHDRAWN.
                        var ss = student.CompletionDescription.ToUpper().Trim();

                        // In this else-if chain the first branch whose text and checkbox both hold
                        // decides. A status whose box is unchecked falls through to the final else
                        // and is left out.
                        if (ss.Contains("COMPLETE") && completedChecked)
                        {
                            matchesStudyStatus = true;
                        }
                        else if (ss == "CONTINUING" && continuingChecked)
                        {
                            matchesStudyStatus = true;
                        }
                        else if (ss == "WITHDRAWN" && withdrawnChecked)
                        {
                            matchesStudyStatus = true;
                        }
                        else if (ss == "TEMP WITHDRAWN" && tempWithdrawnChecked)
                        {
                            matchesStudyStatus = true;
                        }
                        else if (ss.Contains("TRANSFER") && transferredChecked)
                        {
                            matchesStudyStatus = true;
                        }
                        else { matchesStudyStatus = false; }

                        if (matchesStudyStatus)
                        {
                            // DisplayMean is false for every point. The label is built as
                            // forenames, surname, the student ref in parentheses, and then the
                            // untrimmed completion description, e.g. "Forenames Surname (Ref)
                            // Continuing".
                            var priorityTableObj = new GraphDataViewModel
                            {
                                DisplayMean = false,
                                StudentName = student.Forenames + " " + student.Surname + " " + "(" + student.StudentRef + ")" + " " + completionDescription,
                                XValue = Convert.ToDecimal(SankeyStartValue),
                                YValue = Convert.ToDecimal(SankeyEndValue)
                            };

                            // The array grows by one slot for each qualifying student and the new
                            // point goes last, so the output keeps the surname order.
                            Array.Resize(ref returnModelArray, returnModelArray.Length + 1);
                            returnModelArray[returnModelArray.Length - 1] = priorityTableObj;

                        }
                    }
                }

                // Check to see if multiple students have the same x and y values. If so it won't show for one of them as they're on the 'top' of each other.
                // Change the name of such students to say multiple students
                for (int i = 0; i < returnModelArray.Length; i++)
                {
                    GraphDataViewModel graphDataValue1 = returnModelArray[i];
                    for (int j = 0; j < returnModelArray.Length; j++)
                    {
                        if (i != j)
                        {
                            GraphDataViewModel graphDataValue2 = returnModelArray[j];
                            if (graphDataValue1.XValue == graphDataValue2.XValue && graphDataValue1.YValue == graphDataValue2.YValue)
                            {
                                // The replacement label drops the student's name, ref and status,
                                // and it starts with a space.
                                graphDataValue1.StudentName = " (Multiple Students with these values)";
                            }
                        }
                    }
                }
            }

            // Json called without JsonRequestBehavior.AllowGet refuses GET requests in ASP.NET
            // MVC, so this read has to be requested by POST.
            return Json(returnModelArray);
        }

        /// <summary>
        /// This is an ajax call for the InYearProgressVsTargetAveragesGridVA. It will return all the averages
        /// </summary>
        /// <param name="request">Data Source Request</param>
        public ActionResult InYearProgressVsTargetAveragesGridVA_AjaxRead([DataSourceRequestAttribute] DataSourceRequest request, string typeOfData, string mode, string groupCode, string courseCode, string learnAimRef, string deptName, bool completedChecked, bool continuingChecked, bool withdrawnChecked, bool tempWithdrawnChecked, bool transferredChecked)
        {
            string procName = ControllerExtensions.PathGet(this, _ClassName);
            HttpContext context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, procName, true);

            // Check permissions (User level)
            if (SecurityHelper.CheckUserAndPermission(context, this, procName, _StaffPermission) == false)
            {
                return JavaScript(SecurityHelper.PermissionRedirectURL(this, _StaffPermission));
            }

            BaseViewModel returnModel = new();
            List<GroupAvgViewModel> viewModelList = new List<GroupAvgViewModel>();
            // Get selected year from cache
            var selectedYear = SystemCache.GetSelectedYear();
            // Without a selected year nothing is loaded; the failure falls through to the error
            // result at the end of the method.
            if (string.IsNullOrEmpty(selectedYear))
            {
                returnModel.IsSuccess = false;
                returnModel.ErrorMsg = returnModel.FriendlyMsg = this._MissingAcademicYearMsg;
            }
            else
            {
                // The manager is built from the session parameters with the Medium timeout, and it
                // serves both the ad hoc group check and the averages load.
                TeachingGroupsMGR myMGR = new TeachingGroupsMGR(SessionHelper.GetSessionParams(context, MGRHelper.TimeoutTypes.Medium));
                var identifier = "";
                // The mode is compared upper-cased, so "group" and "Group" both select groupCode.
                // A mode that matches none of these leaves the identifier empty and is passed on
                // unchanged. A null mode would throw on ToUpper.
                if (mode.ToUpper() == "GROUP")
                {
                    identifier = groupCode;
                }
                else if (mode.ToUpper() == "COURSE")
                {
                    identifier = courseCode;
                }
                else if (mode.ToUpper() == "LEARN")
                {
                    identifier = learnAimRef;
                }
                else if (mode.ToUpper().Contains("DEPT") || mode.ToUpper().Contains("DEPARTMENT"))
                {
                    mode = "DEPARTMENT";
                    identifier = deptName;
                }

                // The filter codes are appended in a fixed order (1, 2, 3, 6, 4) whatever order
                // the boxes were ticked in, and a comma goes in only once the string is non-empty.
                // For example, continuing, withdrawn and transferred give "1,3,4", and no ticked
                // box leaves an empty string.
                var filterString = "";
                if (continuingChecked)
                {
                    filterString = "1";
                }
                if (completedChecked)
                {
                    if (String.IsNullOrEmpty(filterString))
                    {
                        filterString = "2";
                    }
                    else
                    {
                        filterString += ",2";
                    }
                }
                if (withdrawnChecked)
                {
                    if (String.IsNullOrEmpty(filterString))
                    {
                        filterString = "3";
                    }
                    else
                    {
                        filterString += ",3";
                    }
                }
                if (tempWithdrawnChecked)
                {
                    if (String.IsNullOrEmpty(filterString))
                    {
                        filterString = "6";
                    }
                    else
                    {
                        filterString += ",6";
                    }
                }
                if (transferredChecked)
                {
                    if (String.IsNullOrEmpty(filterString))
                    {
                        filterString = "4";
                    }
                    else
                    {
                        filterString += ",4";
                    }
                }

                // This check runs after the identifier has been chosen, because the group lookup
                // needs the group code.
                if (mode.ToUpper() == "GROUP")
                {
                    // For group mode need to know if it's an adhoc group or normal
                    TeachingGroupDTO MyAdhocCheck = myMGR.LoadGroupForCode(selectedYear, identifier);
                    // When the group loads and its RecordStatus contains ADHOC, the mode becomes
                    // "GROUP-ADHOC". If the lookup fails, the mode stays "GROUP".
                    if (MyAdhocCheck.Success && MyAdhocCheck.RecordStatus.ToUpper().Contains("ADHOC"))
                    {
                        mode = "GROUP-ADHOC";
                    }
                }

                // The VA load takes the year, mode, identifier and status filter; typeOfData is
                // not passed, unlike the EM load.
                TeachingGroupListDTO dbResults = myMGR.LoadAveragesForModeVA(selectedYear, mode, identifier, filterString);

                // returnModel.IsSuccess is set true only inside this branch. A failed load leaves
                // it as it was, which sends the request down the error path below.
                if ((dbResults.Success == true))
                {
                    // ID is a running number starting at 1 for each request and gives each grid
                    // row a key. It is not a database value.
                    int ID = 0;
                    foreach (var dbElement in dbResults.DTOlist)
                    {
                        GroupAvgViewModel dataGridElement = new GroupAvgViewModel();
                        ID++; // this is only used for the grid

                        dataGridElement.ID = ID;
                        dataGridElement.CountofEnrolment = dbElement.CountofEnrolment;
                        dataGridElement.Cohort = dbElement.Cohort;
                        dataGridElement.LearningAimRef = dbElement.LearningAimRef;
                        dataGridElement.GroupCode = dbElement.GroupCode;
                        dataGridElement.AvgTgtGrade = dbElement.AvgTgtGrade;
                        dataGridElement.AvgInYrGrade = dbElement.AvgInYrGrade;
                        // The VA grid's AvgFinalGrade column takes the row's AvgEnrolGrade.
                        dataGridElement.AvgFinalGrade = dbElement.AvgEnrolGrade;
                        // The three enrolment counts are turned into strings for the grid model.
                        dataGridElement.EnrolsWithMostRecentCollegeEstGrades = dbElement.EnrolsWithMostRecentCollegeEstGrades.ToString();
                        dataGridElement.EnrolsWithIYMostRecentGrades = dbElement.EnrolsWithIYMostRecentGrades.ToString();
                        dataGridElement.EnrolsWithEnrolmentGrades = dbElement.EnrolsWithEnrolmentGrades.ToString();


                        viewModelList.Add(dataGridElement);
                    }
                    // The second pass needs the VA student list in session. Without that list,
                    // AvgInYrPoints and AvgFinalPoints are not assigned here and keep whatever the
                    // view model starts with.
                    var sessionStudentList = context.Session[_SessionKeyStudentBeingEditedVA];
                    if (sessionStudentList != null)
                    {
                        StudentListDTO StudentList = (StudentListDTO)sessionStudentList;
                        foreach (GroupAvgViewModel dataGridElement in viewModelList)
                        {
                            // need to calculate the averages values
                            decimal DecimalInYear = 0;
                            int countInYear = 0;
                            decimal DecimalFinal = 0;
                            int countFinal = 0;
                            foreach (var student in StudentList.DTOlist)
                            {

                                // A student belongs to a row when Cohort and GroupCode match,
                                // ignoring case and surrounding spaces; LearningAimRef is not
                                // compared. A null Cohort or GroupCode on either side would throw
                                // on ToUpper.
                                if (!string.IsNullOrEmpty(student.InYearValueAdded) && (student.Cohort.ToUpper().Trim() == dataGridElement.Cohort.ToUpper().Trim() && (student.GroupCode.ToUpper().Trim() == dataGridElement.GroupCode.ToUpper().Trim())))
                                {
                                    var matchesStudyStatus = false;
                                    var ss = student.CompletionDescription.ToUpper().Trim();
                                    // These are separate ifs rather than an else-if chain. Any
                                    // single hit sets the flag, so the outcome is the same as in
                                    // the chart's chain.
                                    if (completedChecked && ss.Contains("COMPLETE"))
                                    {
                                        matchesStudyStatus = true;
                                    }
                                    if (continuingChecked && ss == "CONTINUING")
                                    {
                                        matchesStudyStatus = true;
                                    }
                                    if (withdrawnChecked && ss == "WITHDRAWN")
                                    {
                                        matchesStudyStatus = true;
                                    }
                                    if (tempWithdrawnChecked && ss == "TEMP WITHDRAWN")
                                    {
                                        matchesStudyStatus = true;
                                    }
                                    if (transferredChecked && ss.Contains("TRANSFER"))
                                    {
                                        matchesStudyStatus = true;
                                    }
                                    // For example, two matching students with InYearValueAdded
                                    // "1.5" and "-0.5" give a sum of 1.0 and a count of 2, which
                                    // is shown as "0.50".
                                    if (matchesStudyStatus)
                                    {
                                        DecimalInYear = DecimalInYear + Convert.ToDecimal(student.InYearValueAdded);
                                        countInYear++;
                                    }
                                }
                                // The final value is counted on its own, so the two averages can
                                // rest on different student counts. A student with only one of the
                                // two values adds to just that average.
                                if (!string.IsNullOrEmpty(student.FinalValueAdded) && (student.Cohort.ToUpper().Trim() == dataGridElement.Cohort.ToUpper().Trim() && (student.GroupCode.ToUpper().Trim() == dataGridElement.GroupCode.ToUpper().Trim())))
                                {
                                    var matchesStudyStatus = false;
                                    var ss = student.CompletionDescription.ToUpper().Trim();
                                    if (completedChecked && ss.Contains("COMPLETE"))
                                    {
                                        matchesStudyStatus = true;
                                    }
                                    if (continuingChecked && ss == "CONTINUING")
                                    {
                                        matchesStudyStatus = true;
                                    }
                                    if (withdrawnChecked && ss == "WITHDRAWN")
                                    {
                                        matchesStudyStatus = true;
                                    }
                                    if (tempWithdrawnChecked && ss == "TEMP WITHDRAWN")
                                    {
                                        matchesStudyStatus = true;
                                    }
                                    if (transferredChecked && ss.Contains("TRANSFER"))
                                    {
                                        matchesStudyStatus = true;
                                    }
                                    if (matchesStudyStatus)
                                    {
                                        DecimalFinal = DecimalFinal + Convert.ToDecimal(student.FinalValueAdded);
                                        countFinal++;
                                    }
                                }
                            }
                            // The zero-count guard prevents a division by zero. A row with no
                            // matching students shows an empty string rather than "0.00".
                            if (countInYear > 0)
                            {
                                // The mean is formatted to two decimal places as text for the
                                // grid.
                                dataGridElement.AvgInYrPoints = (DecimalInYear / countInYear).ToString("0.00");
                            }
                            else
                            {
                                dataGridElement.AvgInYrPoints = "";
                            }
                            if (countFinal > 0)
                            {
                                dataGridElement.AvgFinalPoints = (DecimalFinal / countFinal).ToString("0.00");
                            }
                            else
                            {
                                dataGridElement.AvgFinalPoints = "";
                            }
                        }

                    }



                    returnModel.IsSuccess = true;
                }
            }


            // The error result lists the error type, procName, the friendly message and the raw
            // message as key=value strings, which the client side reads from Errors.
            if (returnModel.IsSuccess == false)
            {
                TraceHelper.TraceNonError(context, procName, "Error: " + returnModel.ErrorMsg);
                var returnErrModel = new DataSourceResult
                {
                    Errors = new List<string>
                        {
                            "ERRORTYPE=AJAX",
                            "PROCNAME=" + procName,
                            "FriendlyMsg=" + returnModel.FriendlyMsg,
                            "ERRORMSG=" + returnModel.ErrorMsg,
                        },
                };
                return Json(returnErrModel);
            }

            TraceHelper.TraceNonError(context, procName, "Success: " + returnModel.SuccessMsg);
            // ToDataSourceResult applies the Kendo request's paging, sorting and filtering to the
            // list. AllowGet lets this grid be read by GET, unlike the chart action.
            return Json(viewModelList.ToDataSourceResult(request), JsonRequestBehavior.AllowGet);
        }

        /// <summary>
        /// This is an ajax call for the InYearProgressVsTargetAveragesGridEM. It will return all the averages
        /// </summary>
        /// <param name="request">Data Source Request</param>
        public ActionResult InYearProgressVsTargetAveragesGridEM_AjaxRead([DataSourceRequestAttribute] DataSourceRequest request, string typeOfData, string mode, string groupCode, string courseCode, string learnAimRef, string deptName, bool completedChecked, bool continuingChecked, bool withdrawnChecked, bool tempWithdrawnChecked, bool transferredChecked)
        {
            string procName = ControllerExtensions.PathGet(this, _ClassName);
            HttpContext context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, procName, true);

            // Check permissions (User level)
            if (SecurityHelper.CheckUserAndPermission(context, this, procName, _StaffPermission) == false)
            {
                return JavaScript(SecurityHelper.PermissionRedirectURL(this, _StaffPermission));
            }

            BaseViewModel returnModel = new();
            List<GroupAvgViewModel> viewModelList = new List<GroupAvgViewModel>();
            // Get selected year from cache
            var selectedYear = SystemCache.GetSelectedYear();
            // A missing selected year skips all loading and produces the error result at the end
            // of the method.
            if (string.IsNullOrEmpty(selectedYear))
            {
                returnModel.IsSuccess = false;
                returnModel.ErrorMsg = returnModel.FriendlyMsg = this._MissingAcademicYearMsg;
            }
            else
            {
                TeachingGroupsMGR myMGR = new TeachingGroupsMGR(SessionHelper.GetSessionParams(context, MGRHelper.TimeoutTypes.Medium));
                var identifier = "";
                // The mode-to-identifier mapping matches the VA grid: group, course and learn
                // select their codes, and any DEPT mode becomes "DEPARTMENT" with deptName.
                if (mode.ToUpper() == "GROUP")
                {
                    identifier = groupCode;
                }
                else if (mode.ToUpper() == "COURSE")
                {
                    identifier = courseCode;
                }
                else if (mode.ToUpper() == "LEARN")
                {
                    identifier = learnAimRef;
                }
                else if (mode.ToUpper().Contains("DEPT") || mode.ToUpper().Contains("DEPARTMENT"))
                {
                    mode = "DEPARTMENT";
                    identifier = deptName;
                }

                // The status filter is built in the same fixed 1, 2, 3, 6, 4 order as in the VA
                // grid, so the same ticked boxes send the same string.
                var filterString = "";
                if (continuingChecked)
                {
                    filterString = "1";
                }
                if (completedChecked)
                {
                    if (String.IsNullOrEmpty(filterString))
                    {
                        filterString = "2";
                    }
                    else
                    {
                        filterString += ",2";
                    }
                }
                if (withdrawnChecked)
                {
                    if (String.IsNullOrEmpty(filterString))
                    {
                        filterString = "3";
                    }
                    else
                    {
                        filterString += ",3";
                    }
                }
                if (tempWithdrawnChecked)
                {
                    if (String.IsNullOrEmpty(filterString))
                    {
                        filterString = "6";
                    }
                    else
                    {
                        filterString += ",6";
                    }
                }
                if (transferredChecked)
                {
                    if (String.IsNullOrEmpty(filterString))
                    {
                        filterString = "4";
                    }
                    else
                    {
                        filterString += ",4";
                    }
                }

                // The ad hoc group check must stay after the identifier step, because it looks the
                // group up by that code.
                if (mode.ToUpper() == "GROUP")
                {
                    // For group mode need to know if it's an adhoc group or normal
                    TeachingGroupDTO MyAdhocCheck = myMGR.LoadGroupForCode(selectedYear, identifier);
                    if (MyAdhocCheck.Success && MyAdhocCheck.RecordStatus.ToUpper().Contains("ADHOC"))
                    {
                        mode = "GROUP-ADHOC";
                    }
                }

                // Unlike the VA load, typeOfData is passed through here, so the same mode and
                // filter can return different averages depending on the data type.
                TeachingGroupListDTO dbResults = myMGR.LoadAveragesForModeEM(selectedYear, typeOfData, mode, identifier, filterString);

                // IsSuccess becomes true only when the load succeeds; otherwise the method falls
                // through to the error result.
                if ((dbResults.Success == true))
                {
                    int ID = 0;
                    foreach (var dbElement in dbResults.DTOlist)
                    {
                        GroupAvgViewModel dataGridElement = new GroupAvgViewModel();
                        ID++; // this is only used for the grid

                        dataGridElement.ID = ID;
                        dataGridElement.CountofEnrolment = dbElement.CountofEnrolment;
                        dataGridElement.Cohort = dbElement.Cohort;
                        dataGridElement.LearningAimRef = dbElement.LearningAimRef;
                        dataGridElement.GroupCode = dbElement.GroupCode;
                        dataGridElement.AvgTgtGrade = dbElement.AvgTgtGrade;
                        dataGridElement.AvgInYrGrade = dbElement.AvgInYrGrade;
                        // AvgFinalGrade is always blank in this grid. The capped, in-year and
                        // cumulative averages are copied straight from the database row instead.
                        dataGridElement.AvgFinalGrade = "";
                        dataGridElement.AvgCappedGrade = dbElement.AvgCappedGrade;
                        dataGridElement.AvgCappedProgress = dbElement.AvgCappedProgress;
                        dataGridElement.AvgIYProgressMostRecent = dbElement.AvgIYProgressMostRecent;
                        dataGridElement.AvgCumulativeTargetPoints = dbElement.AvgCumulativeTargetPoints;
                        dataGridElement.AvgCumulativeCappedProgress = dbElement.AvgCumulativeCappedProgress;
                        dataGridElement.AvgCumulativeIYProgressMostRecent = dbElement.AvgCumulativeIYProgressMostRecent;
                        dataGridElement.AvgCumulativeTargetGrade = dbElement.AvgCumulativeTargetGrade;
                        // The enrolment counts are turned into strings; this grid reports
                        // EnrolsWithStartPoints where the VA grid reports college estimate grades.
                        dataGridElement.EnrolsWithStartPoints = dbElement.EnrolsWithStartPoints.ToString();
                        dataGridElement.EnrolsWithIYMostRecentGrades = dbElement.EnrolsWithIYMostRecentGrades.ToString();
                        dataGridElement.EnrolsWithEnrolmentGrades = dbElement.EnrolsWithEnrolmentGrades.ToString();


                        viewModelList.Add(dataGridElement);
                    }
                    // This reads the EM session key, the same list the chart action reads, so the
                    // grid averages and the chart points come from one source.
                    var sessionStudentList = context.Session[_SessionKeyStudentBeingEditedEM];
                    if (sessionStudentList != null)
                    {
                        StudentListDTO StudentList = (StudentListDTO)sessionStudentList;
                        foreach (GroupAvgViewModel dataGridElement in viewModelList)
                        {
                            // need to calculate the averages values
                            decimal DecimalInYear = 0;
                            int countInYear = 0;
                            decimal DecimalFinal = 0;
                            int countFinal = 0;
                            foreach (var student in StudentList.DTOlist)
                            {

                                // The in-year average uses IYProgressMostRecent and the final
                                // average uses CappedProgress, which are the two values the chart
                                // plots on X and Y.
                                if (!string.IsNullOrEmpty(student.IYProgressMostRecent) && (student.Cohort.ToUpper().Trim() == dataGridElement.Cohort.ToUpper().Trim() && (student.GroupCode.ToUpper().Trim() == dataGridElement.GroupCode.ToUpper().Trim())))
                                {
                                    var matchesStudyStatus = false;
                                    var ss = student.CompletionDescription.ToUpper().Trim();
                                    if (completedChecked && ss.Contains("COMPLETE"))
                                    {
                                        matchesStudyStatus = true;
                                    }
                                    if (continuingChecked && ss == "CONTINUING")
                                    {
                                        matchesStudyStatus = true;
                                    }
                                    if (withdrawnChecked && ss == "WITHDRAWN")
                                    {
                                        matchesStudyStatus = true;
                                    }
                                    if (tempWithdrawnChecked && ss == "TEMP WITHDRAWN")
                                    {
                                        matchesStudyStatus = true;
                                    }
                                    if (transferredChecked && ss.Contains("TRANSFER"))
                                    {
                                        matchesStudyStatus = true;
                                    }
                                    // Only students whose status matches a ticked box add to the
                                    // sum. For example, values "2.0", "3.0" and "4.0" give 9.0
                                    // over 3, shown as "3.00".
                                    if (matchesStudyStatus)
                                    {
                                        DecimalInYear = DecimalInYear + Convert.ToDecimal(student.IYProgressMostRecent);
                                        countInYear++;
                                    }
                                }
                                // A student with a CappedProgress but no in-year value still
                                // counts toward the final average, so countFinal can differ from
                                // countInYear.
                                if (!string.IsNullOrEmpty(student.CappedProgress) && (student.Cohort.ToUpper().Trim() == dataGridElement.Cohort.ToUpper().Trim() && (student.GroupCode.ToUpper().Trim() == dataGridElement.GroupCode.ToUpper().Trim())))
                                {
                                    var matchesStudyStatus = false;
                                    var ss = student.CompletionDescription.ToUpper().Trim();
                                    if (completedChecked && ss.Contains("COMPLETE"))
                                    {
                                        matchesStudyStatus = true;
                                    }
                                    if (continuingChecked && ss == "CONTINUING")
                                    {
                                        matchesStudyStatus = true;
                                    }
                                    if (withdrawnChecked && ss == "WITHDRAWN")
                                    {
                                        matchesStudyStatus = true;
                                    }
                                    if (tempWithdrawnChecked && ss == "TEMP WITHDRAWN")
                                    {
                                        matchesStudyStatus = true;
                                    }
                                    if (transferredChecked && ss.Contains("TRANSFER"))
                                    {
                                        matchesStudyStatus = true;
                                    }
                                    if (matchesStudyStatus)
                                    {
                                        DecimalFinal = DecimalFinal + Convert.ToDecimal(student.CappedProgress);
                                        countFinal++;
                                    }
                                }
                            }
                            // A zero count gives an empty string rather than a division by zero;
                            // otherwise the mean is shown with two decimals.
                            if (countInYear > 0)
                            {
                                dataGridElement.AvgInYrPoints = (DecimalInYear / countInYear).ToString("0.00");
                            }
                            else
                            {
                                dataGridElement.AvgInYrPoints = "";
                            }
                            if (countFinal > 0)
                            {
                                dataGridElement.AvgFinalPoints = (DecimalFinal / countFinal).ToString("0.00");
                            }
                            else
                            {
                                dataGridElement.AvgFinalPoints = "";
                            }
                        }
                    }

                    returnModel.IsSuccess = true;
                }
            }


            // Failures, such as a missing year or a failed load, are traced and returned in the
            // same key=value error shape as the VA grid.
            if (returnModel.IsSuccess == false)
            {
                TraceHelper.TraceNonError(context, procName, "Error: " + returnModel.ErrorMsg);
                var returnErrModel = new DataSourceResult
                {
                    Errors = new List<string>
                        {
                            "ERRORTYPE=AJAX",
                            "PROCNAME=" + procName,
                            "FriendlyMsg=" + returnModel.FriendlyMsg,
                            "ERRORMSG=" + returnModel.ErrorMsg,
                        },
                };
                return Json(returnErrModel);
            }

            TraceHelper.TraceNonError(context, procName, "Success: " + returnModel.SuccessMsg);
            // Kendo paging, sorting and filtering are applied to the assembled rows before they
            // are serialised. AllowGet permits GET reads.
            return Json(viewModelList.ToDataSourceResult(request), JsonRequestBehavior.AllowGet);
        }

        /// <summary>
        /// The request must be a POST carrying a valid anti-forgery token, and the permission check
        /// uses _NonePermission.
        /// </summary>
        [ValidateAntiForgeryToken]
        [HttpPost]
        public ActionResult LoadStudentNationalData_AjaxPost(int ID, string yearValue)
        {
            string procName = ControllerExtensions.PathGet(this, _ClassName);
            HttpContext context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, procName, true);

            // Check permission (User Level)
            if (!SecurityHelper.CheckUserAndPermission(context, this, procName, _NonePermission))
            {
                return JavaScript(SecurityHelper.PermissionRedirectURL(this, _NonePermission));
            }

            BaseViewModel returnModel = new();
            var viewModelList = new List<YearViewModel>();
            QualNationalDataViewModel returnModelSuccess = new();
            string conn = this.GetConnectionString();

            // The flag starts true so that each check below runs only while the earlier ones have
            // passed. The first failure sets both messages, and every later block is skipped.
            returnModel.IsSuccess = true; // To pick up any issues with SelectedYear form session
            int staffID = 0;
            String MostRecentNatDataYear = "";

            if (returnModel.IsSuccess)
            {
                // Get selected year from cache
                MostRecentNatDataYear = SystemCache.GetSelectedYear();
                if (string.IsNullOrEmpty(MostRecentNatDataYear))
                {
                    returnModel.IsSuccess = false;
                    returnModel.ErrorMsg = returnModel.FriendlyMsg = this._MissingAcademicYearMsg;
                }
            }

            string accessibilityStaffId;

            if (returnModel.IsSuccess)
            {
                // Check that staff ID is present (shouldnt be a problem as logged in)
                accessibilityStaffId = SecurityHelper.GetUserLoginDetails(context).StaffID;

                if (string.IsNullOrEmpty(accessibilityStaffId))
                {
                    returnModel.IsSuccess = false;
                    returnModel.FriendlyMsg = returnModel.ErrorMsg = this._MissingStaffIdMsg;
                }
                else
                {
                    staffID = Convert.ToInt32(accessibilityStaffId);
                }
            }

            // Check things are in line (maybe will add more as put in to the web app).
            if (returnModel.IsSuccess)
            {
                // Only a positive ID passes; zero or a negative value returns the missing-ID
                // message.
                if (ID > 0)
                {
                    returnModel.IsSuccess = true;
                }
                else
                {
                    returnModel.IsSuccess = false;
                    returnModel.FriendlyMsg = returnModel.ErrorMsg = this._MissingIdMsg;
                }
            }

            if (returnModel.IsSuccess)
            {
                StudentMGR MyMGR = new StudentMGR(SessionHelper.GetSessionParams(context, MGRHelper.TimeoutTypes.Medium));
                String QOEPointsForOGPlusNationalDataGraph;
                // The QOE points string is loaded by ID and set on the result before the years are
                // loaded, so it is part of the response even when no years come back.
                QOEPointsForOGPlusNationalDataGraph = MyMGR.LoadQOEPointsForOGPlusNationalDataGraph(ID);

                returnModelSuccess.QOEPointsForOGPlusNationalDataGraph = QOEPointsForOGPlusNationalDataGraph;
                returnModelSuccess.MostRecentNationalDataYear = "";

                YearListDTO dbResults = MyMGR.LoadRangeOfYearsForID(MostRecentNatDataYear, ID);

                // When the year load fails or returns no rows, returnModel.IsSuccess stays true
                // from the checks above. The success path then returns the model with the QOE
                // points, no new years and no selected year.
                if ((dbResults.Success == true) && dbResults.DTOlist.Count > 0)
                {
                    foreach (var dbElement in dbResults.DTOlist)
                    {
                        YearViewModel model = new YearViewModel();
                        model.ID = dbElement.ID;
                        model.AcademicYearID = dbElement.AcademicYearID;
                        // The most recent national data year is taken from the first row only;
                        // later rows do not replace it.
                        if (string.IsNullOrEmpty(returnModelSuccess.MostRecentNationalDataYear))
                        {
                            returnModelSuccess.MostRecentNationalDataYear = dbElement.MostRecentNationalDataYear;
                        }
                        // A blank yearValue defaults to the first row's
                        // MostRecentNationalDataYear, and that value is then used for every later
                        // row.
                        if (string.IsNullOrEmpty(yearValue))
                        {
                            yearValue = dbElement.MostRecentNationalDataYear;
                        }
                        // This is an exact, case-sensitive string comparison. If several rows
                        // match, the last one sets the selected ID and value; if none match, both
                        // stay unset.
                        if (yearValue == model.AcademicYearID)
                        {
                            returnModelSuccess.SelectedYearID = model.ID;
                            returnModelSuccess.SelectedYearValue = model.AcademicYearID;
                        }
                        returnModelSuccess.YearList.Add(model);
                    }
                    returnModelSuccess.IsSuccess = true;
                    returnModel.IsSuccess = true;

                    // The success message reports how many years were added, e.g. "3 Years
                    // Loaded".
                    returnModel.SuccessMsg = $"{returnModelSuccess.YearList.Count()} Years Loaded";
                }
            }

            // On success the whole QualNationalDataViewModel is returned with AllowGet. Any
            // earlier failure skips this and goes to the error result below.
            if (returnModel.IsSuccess)
            {
                TraceHelper.TraceNonError(context, procName, "Success: " + returnModel.SuccessMsg);
                return Json(returnModelSuccess, JsonRequestBehavior.AllowGet);
            }

            TraceHelper.TraceNonError(context, procName, "Error: " + returnModel.ErrorMsg);
            // The error result uses the same key=value Errors layout as the grid actions, so the
            // client can handle every failure the same way.
            var returnErrModel = new DataSourceResult
            {
                Errors = new List<string>
                        {
                            "ERRORTYPE=AJAX",
                            "PROCNAME=" + procName,
                            "FriendlyMsg=" + returnModel.FriendlyMsg,
                            "ERRORMSG=" + returnModel.ErrorMsg,
                        },
            };
            return Json(returnErrModel);
        }






        #endregion
    }
}
