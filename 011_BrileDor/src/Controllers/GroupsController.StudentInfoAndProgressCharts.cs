/*
 * Supplies JSON data for student detail grids and charts. Each action first gets a trace name and
 * runs session initialisation on the current HTTP context. The two qualification grid reads check
 * for a staff ID and a selected academic year, load DTOs through StudentMGR and copy them into
 * view models shaped by the Kendo DataSourceRequest. Load failures become a DataSourceResult whose
 * Errors list holds KEY=value strings. The in-year chart actions build points from a
 * StudentListDTO already stored in session under the VA or EM key, so an earlier request must have
 * put it there; without it they return an empty list.
 */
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
using TC.DAL.Utils;
using static TC.DAL.Utils.OGWPermission;
using TC.DALHelpers;
using static TC.DALHelpers.MGRHelper;
using Kendo.Mvc.UI;
using Kendo.Mvc.Extensions;

namespace BrileDor.Controllers
{
    public partial class GroupsController : Controller
    {
        /// <summary>
        /// Returns the completion and attainment rows for one record ID in the selected academic
        /// year. A missing staff ID or academic year is an error. An ID of zero or below is
        /// reported as a success with no rows, so the grid binds an empty list.
        /// </summary>
        public ActionResult StudentCompletionAttainment_AjaxRead([DataSourceRequest] DataSourceRequest request, int editingEstactVAID)
        {
            // _PROC names this action in every trace line and in the error payload sent back to
            // the client.
            string _PROC = ControllerExtensions.PathGet(this, _ClassName);

            // Initialisation must run first, because the returned context is what the login,
            // session and trace calls below read from.
            HttpContext ctx = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, _PROC, true, "", "");

            // Collects the outcome; IsSuccess alone decides which of the two JSON shapes is
            // returned at the end.
            BaseViewModel baseViewModel = new BaseViewModel();

            List<StudentCompAttainViewModel> compAttainModelList = new List<StudentCompAttainViewModel>();

            var connectionString = this.GetConnectionString();

            // With no staff ID the same message fills both ErrorMsg and FriendlyMsg, so the client
            // and the trace show identical text.
            if (string.IsNullOrEmpty(SecurityHelper.GetUserLoginDetails(ctx).StaffID))
            {
                baseViewModel.IsSuccess = false;
                baseViewModel.ErrorMsg = _MissingStaffIdMsg;
                baseViewModel.FriendlyMsg = _MissingStaffIdMsg;
            }
            else
            {
                // The year comes from the system cache rather than the request. It is passed to
                // the loader and echoed in the success message.
                var activeAcademicYear = SystemCache.GetSelectedYear();

                if (string.IsNullOrEmpty(activeAcademicYear))
                {
                    baseViewModel.IsSuccess = false;
                    baseViewModel.ErrorMsg = baseViewModel.FriendlyMsg = _MissingAcademicYearMsg;
                }
                else
                {
                    // A non-positive ID is not treated as a failure, so the grid gets an empty
                    // result instead of an error entry.
                    if (editingEstactVAID > 0)
                    {
                        StudentMGR stuManager = new StudentMGR(SessionHelper.GetSessionParams(ctx));
                        // The returned DTO carries Success, DTOlist and the error and friendly
                        // messages used in the failure branch below.
                        CompAttainListDTO compAttainDTO = stuManager.LoadCompletionAttainmentForID(activeAcademicYear, editingEstactVAID);

                        if (compAttainDTO.Success)
                        {
                            // Only these nine fields are copied, so any other DTO data never
                            // reaches the client.
                            foreach (var dto in compAttainDTO.DTOlist)
                            {
                                StudentCompAttainViewModel studentViewModel = new StudentCompAttainViewModel();

                                studentViewModel.ID = dto.ID;
                                studentViewModel.MostRecentNationalDataYear = dto.MostRecentNationalDataYear;
                                studentViewModel.AcademicYearID = dto.AcademicYearID;
                                studentViewModel.CA_QualificationCode = dto.CA_QualificationCode;
                                studentViewModel.QualificationCodeName = dto.QualificationCodeName;
                                studentViewModel.Size = dto.Size;
                                studentViewModel.SizeEquivalence = dto.SizeEquivalence;
                                studentViewModel.AvgPoints = dto.AvgPoints;
                                studentViewModel.AvgGrade = dto.AvgGrade;

                                compAttainModelList.Add(studentViewModel);
                            }

                            baseViewModel.IsSuccess = true;
                            // With three rows loaded the message reads "3 Quals Loaded (Year="
                            // followed by the cached year and a closing bracket; it is only
                            // traced.
                            baseViewModel.SuccessMsg = String.Format("{0} Quals Loaded (Year={1})", compAttainModelList.Count(), activeAcademicYear);
                        }
                        else
                        {
                            // On a failed load the loader's own messages are passed through
                            // unchanged.
                            baseViewModel.IsSuccess = false;
                            baseViewModel.ErrorMsg = compAttainDTO.ErrMsg;
                            baseViewModel.FriendlyMsg = compAttainDTO.FriendlyMsg;
                        }
                    }
                    else
                    {
                        baseViewModel.IsSuccess = true;
                        baseViewModel.SuccessMsg = "No data read (missing ID)";
                    }
                }
            }

            // Both outcomes are logged with TraceNonError, with the prefix "Success: " or "Error:
            // " to tell them apart.
            if (baseViewModel.IsSuccess)
            {
                TraceHelper.TraceNonError(ctx,_PROC, "Success: " + baseViewModel.SuccessMsg);

                // ToDataSourceResult applies the grid request's paging, sorting and filtering to
                // the in-memory list. Without JsonRequestBehavior.AllowGet, MVC serves this JSON
                // only to non-GET requests.
                return Json(compAttainModelList.ToDataSourceResult(request));
            }
            else
            {
                TraceHelper.TraceNonError(ctx, _PROC, "Error: " + baseViewModel.ErrorMsg);

                // Four prefixed entries describe the failure: a fixed type, the action path, the
                // friendly text and the raw error.
                List<string> msgsNew = new List<string>()
                {
                    "ERRORTYPE=AJAX",
                    "PROCNAME="+_PROC,
                    "FriendlyMsg="+ baseViewModel.FriendlyMsg,
                    "ERRORMSG="+ baseViewModel.ErrorMsg
                };

                // Only Errors is set, so the result carries no rows and a Kendo data source reads
                // it as an error response.
                DataSourceResult dataSourceResults = new DataSourceResult
                {
                    Errors = msgsNew
                };

                return Json(dataSourceResults);
            }
        }

        /// <summary>
        /// Returns one student's qualifications for the selected year, with the fields filled
        /// depending on productType. The checks mirror the completion and attainment read: staff
        /// ID, then year, then an empty student ref gives a success with no rows.
        /// </summary>
        public ActionResult StudentInfoQuals_AjaxRead([DataSourceRequest] DataSourceRequest request, string productType, string editingStudentRef)
        {
            string _PROC = ControllerExtensions.PathGet(this, _ClassName);

            HttpContext ctx = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, _PROC, true, "", "");

            BaseViewModel baseViewModel = new BaseViewModel();

            List<StudentInfoQualsViewModel> studentQualViewModelList = new List<StudentInfoQualsViewModel>();

            var connectionString = this.GetConnectionString();

            if (string.IsNullOrEmpty(SecurityHelper.GetUserLoginDetails(ctx).StaffID))
            {
                baseViewModel.IsSuccess = false;
                baseViewModel.ErrorMsg = _MissingStaffIdMsg;
                baseViewModel.FriendlyMsg = _MissingStaffIdMsg;
            }
            else
            {
                var activeAcademicYear = SystemCache.GetSelectedYear();

                if (string.IsNullOrEmpty(activeAcademicYear))
                {
                    baseViewModel.IsSuccess = false;
                    baseViewModel.ErrorMsg = baseViewModel.FriendlyMsg = _MissingAcademicYearMsg;
                }
                else
                {
                    // A null or empty ref skips loading and still counts as a success.
                    if (!string.IsNullOrEmpty(editingStudentRef))
                    {
                        StudentQualsListDTO studentQualsDTO = new StudentQualsListDTO();

                        // The product type, cached year and student ref go to the loader, and its
                        // result replaces the empty DTO created above.
                        studentQualsDTO = new StudentMGR(SessionHelper.GetSessionParams(ctx)).LoadQualsForStudent(productType, activeAcademicYear,editingStudentRef);

                        if (studentQualsDTO.Success)
                        {
                            foreach (var dto in studentQualsDTO.DTOlist)
                            {
                                // These fields are filled for every product type; DateAwarded
                                // takes the DTO's string form of the date.
                                StudentInfoQualsViewModel studentViewModel = new StudentInfoQualsViewModel
                                {
                                    ID = dto.ID,
                                    StudentRef = dto.StudentRef,
                                    DateAwarded = dto.DateAwardedString,
                                    EntrylearningAimRef = dto.EntrylearningAimRef,
                                    Title = dto.Title,
                                    Grade = dto.Grade,
                                    EngMatType = dto.EngMatType,
                                    AcademicYearID = dto.AcademicYearID,
                                };

                                // "VA" is matched without regard to case and gets eight extra
                                // fields; any other value gets only MappedGrade and CappedPoints.
                                // A null productType throws here once there are rows.
                                if (productType.ToUpper() == "VA")
                                {
                                    studentViewModel.StudentID = dto.StudentID;
                                    studentViewModel.Points = dto.Points;
                                    studentViewModel.Pointsfrom1718 = dto.Pointsfrom1718;
                                    studentViewModel.Size = dto.Size;
                                    studentViewModel.LearningAimType = dto.LearningAimType;
                                    studentViewModel.IsGCSE = dto.IsGCSE;
                                    studentViewModel.IsQualTypeMapped = dto.IsQualTypeMapped;
                                    studentViewModel.IsGradeMapped = dto.IsGradeMapped;

                                }
                                else
                                {
                                    studentViewModel.MappedGrade = dto.MappedGrade;
                                    studentViewModel.CappedPoints = dto.CappedPoints;
                                }

                                studentQualViewModelList.Add(studentViewModel);
                            }

                            // Success is set only after every row has been copied, so the count in
                            // the message matches the rows returned.
                            baseViewModel.IsSuccess = true;
                            baseViewModel.SuccessMsg = String.Format("{0} Quals Loaded (Year={1})", studentQualViewModelList.Count(), activeAcademicYear);
                        }
                        else
                        {
                            // A failed load passes the loader's messages on to the error payload
                            // built below.
                            baseViewModel.IsSuccess = false;
                            baseViewModel.ErrorMsg = studentQualsDTO.ErrMsg;
                            baseViewModel.FriendlyMsg = studentQualsDTO.FriendlyMsg;
                        }
                    }
                    else
                    {
                        baseViewModel.IsSuccess = true;
                        baseViewModel.SuccessMsg = "No data read (missing Studentref)";
                    }
                }
            }

            if (baseViewModel.IsSuccess)
            {
                TraceHelper.TraceNonError(ctx, _PROC, "Success: " + baseViewModel.SuccessMsg);

                // Same paging, sorting and filtering as the other grid read, on the list built
                // above.
                return Json(studentQualViewModelList.ToDataSourceResult(request));
            }
            else
            {
                TraceHelper.TraceNonError(ctx, _PROC, "Error: " + baseViewModel.ErrorMsg);

                // Uses the same four-entry error format as the completion and attainment read, so
                // one client handler can read both.
                List<string> msgsNew = new List<string>()
                {
                    "ERRORTYPE=AJAX",
                    "PROCNAME="+_PROC,
                    "FriendlyMsg="+ baseViewModel.FriendlyMsg,
                    "ERRORMSG="+ baseViewModel.ErrorMsg
                };

                DataSourceResult dataSourceResults = new DataSourceResult
                {
                    Errors = msgsNew
                };

                return Json(dataSourceResults);
            }
        }

        /// <summary>
        /// Returns the grade bands for one record as grid rows. There is no staff ID or year check
        /// and no error payload: the response is always a grid result, and it is empty when the ID
        /// is zero or below.
        /// </summary>
        public ActionResult StudentInfoBands_AjaxRead([DataSourceRequest] DataSourceRequest request, string typeOfData, string gradeType, int estactVAID)
        {
            string _PROC = ControllerExtensions.PathGet(this, _ClassName);

            HttpContext ctx = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, _PROC, true, "", "");

            BaseViewModel baseViewModel = new BaseViewModel();

            // Assigned only inside the positive-ID branch and read only there.
            List<StudentGradeViewModel> studentGradesList;
            List<StudentGradeViewModel> studentGradesListForDisplay = new List<StudentGradeViewModel>();

            if (estactVAID > 0)
            {
                // typeOfData "VA" (any case) picks the VA grade retrieval and every other value
                // picks the EM one. Both are called with "VA" and false as the second and fourth
                // arguments.
                if (typeOfData.ToUpper() == "VA")
                {
                    studentGradesList = RetrieveStudentGradesVA(ctx, "VA", estactVAID, false);
                }
                else
                {
                    studentGradesList = RetrieveStudentGradesEM(ctx, "VA", estactVAID, false);
                }

                if (studentGradesList.Count > 0)
                {
                    foreach (var sgGrade in studentGradesList)
                    {
                        // Rows with GradeID of zero or below are dropped; grades with IDs 0, 3 and
                        // 4 give two display rows.
                        if (sgGrade.GradeID > 0)
                        {
                            // Only ID, name, points and the no-grade flag are copied to the fresh
                            // view model sent to the grid.
                            var sgViewModel = new StudentGradeViewModel();
                            sgViewModel.GradeID = sgGrade.GradeID;
                            sgViewModel.GradeName = sgGrade.GradeName;
                            sgViewModel.Points = sgGrade.Points;
                            sgViewModel.IsNoGrade = sgGrade.IsNoGrade;

                            studentGradesListForDisplay.Add(sgViewModel);
                        }
                    }
                }
            }
            else
            {
                baseViewModel.IsSuccess = true;
                baseViewModel.SuccessMsg = "No data read (missing Studentref)";
            }

            // The result is built the same way whatever happened above, so the client cannot tell
            // an empty band list from a skipped read.
            return Json(studentGradesListForDisplay.ToDataSourceResult(request));
        }

        /// <summary>
        /// Builds scatter points of national chart data for one record and year. It can add a mean
        /// marker made from the record's own points value. The points are returned only when the ID
        /// is positive, a year is given and the type is L3VA; otherwise the response is an empty
        /// array.
        /// </summary>
        public ActionResult StudentNationalDataChart_AjaxRead([DataSourceRequest] DataSourceRequest request, int editingEstactVAID, string editingStudentVAType, string editingNationalDataYear)
        {
            string _PROC = ControllerExtensions.PathGet(this, _ClassName);

            HttpContext ctx = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, _PROC, true, "", "");

            // The session mode value decides which permission is checked; when it is absent,
            // "GROUP" is used.
            object studentModeTypeObject = ctx.Session["STUDENTS_MODE_EMVA"];
            if (studentModeTypeObject == null)
                studentModeTypeObject = "GROUP";

            // Student mode needs the student permission, and any other mode needs the staff
            // permission. Failing the check returns a JavaScript redirect instead of chart data.
            if (SystemHelper.IsStudentMode(studentModeTypeObject.ToString().ToUpper()))
            {
                if (!SecurityHelper.CheckUserAndPermission(ctx, this, _PROC, _StudentPermission)) return JavaScript(SecurityHelper.PermissionRedirectURL(this, _StudentPermission, CallType.NOTATTEMPTED));
            }
            else
            {
                if (!SecurityHelper.CheckUserAndPermission(ctx, this, _PROC, _StaffPermission)) return JavaScript(SecurityHelper.PermissionRedirectURL(this, _StaffPermission, CallType.NOTATTEMPTED));
            }

            var connectionString = this.GetConnectionString();

            // Starts empty so that every skipped condition still returns a valid JSON array.
            GraphDataViewModel[] graphDataArray = new GraphDataViewModel[] { };

            // All three conditions must hold; the type is compared in upper case, so "l3va" also
            // passes.
            if ((editingEstactVAID > 0) &&
                (!string.IsNullOrEmpty(editingNationalDataYear)) &&
                (editingStudentVAType.ToUpper() == "L3VA"))
            {
                StudentMGR stuMgr = new StudentMGR(SessionHelper.GetSessionParams(ctx));

                // -1 marks "no mean available", and later every point then gets XMean and YMean of
                // 0.
                decimal qoeMeanvalueAdded = -1;

                // An empty string here means the calculation below is skipped and the sentinel
                // stays -1.
                string studentValue = stuMgr.LoadQOEPointsForOGPlusNationalDataGraph(editingEstactVAID);

                if (!string.IsNullOrEmpty(studentValue))
                {
                    // Convert.ToDecimal parses with the current culture and throws FormatException
                    // on text that is not a number.
                    qoeMeanvalueAdded = Convert.ToDecimal(studentValue);

                    // The loaded value and year go into the calculation, and its result replaces
                    // the loaded value. An empty result resets the value to the -1 sentinel, so a
                    // partly available mean is never plotted.
                    studentValue = stuMgr.CalcActualQOEPoints(editingEstactVAID, editingNationalDataYear, qoeMeanvalueAdded);

                    if (!string.IsNullOrEmpty(studentValue))
                    {
                        qoeMeanvalueAdded = Convert.ToDecimal(studentValue);
                    }
                    else
                    {
                        qoeMeanvalueAdded = -1;
                    }

                }

                // The chart data is loaded whether or not a mean was found; only the mean fields
                // depend on it.
                ChartDataListDTO chartsDataListDTO = stuMgr.LoadNationalChartData(editingNationalDataYear, editingEstactVAID);

                if (chartsDataListDTO.Success)
                {
                    // Despite the X in their names, both bounds track the lowest and highest
                    // YValue. Starting at 1000000 and 0, they give the true extremes only when the
                    // Y values lie within that range.
                    decimal SmallestXValue = 1000000;
                    decimal LargestXValue = 0;

                    foreach (var chartDataItem in chartsDataListDTO.DTOlist)
                    {
                        if (chartDataItem.YValue < SmallestXValue)
                            SmallestXValue = chartDataItem.YValue;
                        if (chartDataItem.YValue > LargestXValue)
                            LargestXValue = chartDataItem.YValue;
                    }

                    int itemCount = 0;
                    foreach (var chartDataItem in chartsDataListDTO.DTOlist)
                    {
                        itemCount++;
                         
                            // Each point keeps the year and its X and Y rounded to two places.
                            // Math.Round on decimals rounds halves to even, so 2.345 becomes 2.34.
                            GraphDataViewModel graphItem = new GraphDataViewModel
                            {
                                Year = editingNationalDataYear,
                                XValue = Math.Round(chartDataItem.XValue, 2),
                                YValue = Math.Round(chartDataItem.YValue, 2),
                            };

                            if (qoeMeanvalueAdded == -1)
                            {
                                graphItem.XMean = 0;
                                graphItem.YMean = 0;
                            }
                            else
                            {
                                // Every point shares the same XMean. A point whose unrounded Y
                                // equals the lowest Y gets that as YMean and all others get the
                                // highest, so with Y values 10, 25 and 40 the YMeans are 10, 40
                                // and 40.
                                graphItem.XMean = qoeMeanvalueAdded;
                                if (chartDataItem.YValue == SmallestXValue)
                                    graphItem.YMean = SmallestXValue;
                                else
                                    graphItem.YMean = LargestXValue;
                            }

                            // The array grows by one slot per point, and each resize copies the
                            // existing items.
                            Array.Resize(ref graphDataArray, graphDataArray.Length + 1);
                            graphDataArray[graphDataArray.Length - 1] = graphItem;
                         
                    }

                }
            }

            // Plain Json without AllowGet means MVC serves this array only to non-GET requests.
            return Json(graphDataArray);
        }

        /// <summary>
        /// Builds one chart item per VA student in session, filtered by completion status
        /// checkboxes. Each item holds the student's in-year value added, and every item also gets
        /// the average over the included students. With no list in session the response is an empty
        /// list.
        /// </summary>
        public ActionResult InYearProgressVsTargetChartVA_AjaxRead([DataSourceRequest] DataSourceRequest request, string typeOfData, string mode, bool completedChecked, bool continuingChecked, bool withdrawnChecked, bool tempWithdrawnChecked, bool transferredChecked)
        {
            string _PROC = ControllerExtensions.PathGet(this, _ClassName);

            HttpContext ctx = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, _PROC, true, "", "");

            // Only the staff permission is checked here, whatever the mode.
            if (!SecurityHelper.CheckUserAndPermission(ctx, this, _PROC, _StaffPermission)) return JavaScript(SecurityHelper.PermissionRedirectURL(this, _StaffPermission, CallType.NOTATTEMPTED));

            var connectionString = this.GetConnectionString();

            BaseViewModel baseViewModel = new BaseViewModel();

            GraphStudentDataViewModel[] graphDataArray = new GraphStudentDataViewModel[] { };

            List<GraphStudentDataViewModel> graStuDataModelList = new List<GraphStudentDataViewModel>();

            // Reads the VA student list stored in session; when it is absent, nothing is built.
            var ctxEditingStudentsObject = ctx.Session[_SessionKeyStudentBeingEditedVA];

            if (ctxEditingStudentsObject != null)
            {
                StudentListDTO stuListDTO = (StudentListDTO)ctxEditingStudentsObject;

                // Sorts the session list in place by surname with culture-aware CompareTo;
                // List.Sort does not keep the order of equal surnames.
                stuListDTO.DTOlist.Sort(delegate (StudentDTO x, StudentDTO y)
                {
                    return x.Surname.CompareTo(y.Surname);
                });

                foreach (var stuDTO in stuListDTO.DTOlist)
                {
                    // Students with no in-year value are skipped before any status test.
                    string IYvalueAdded = stuDTO.InYearValueAdded;

                    if (!string.IsNullOrEmpty(IYvalueAdded))
                    {
                            bool getData = false;

                            // Status text is trimmed and upper-cased. "COMPLETE" and "TRANSFER"
                            // match as substrings, while the other three must match exactly. A
                            // student is included when any matched status has its checkbox ticked.
                            string completedProgressDesc = stuDTO.CompletionDescription.ToUpper().Trim();

                            if (completedProgressDesc.Contains("COMPLETE") && completedChecked)
                            {
                                getData = true;
                            }
                            else if (completedProgressDesc == "CONTINUING" && continuingChecked)
                            {
                                getData = true;
                            }
                            else if (completedProgressDesc == "WITHDRAWN" && withdrawnChecked)
                            {
                                getData = true;
                            }
                            else if (completedProgressDesc == "TEMP WITHDRAWN" && tempWithdrawnChecked)
                            {
                                getData = true;
                            }
                            else if (completedProgressDesc.Contains("TRANSFER") && transferredChecked)
                            {
                                getData = true;
                            }
                            else
                            {
                                getData = false;
                            }

                            if (getData)
                            {
                                GraphStudentDataViewModel graphItem = new GraphStudentDataViewModel();

                                // Each listed mode, including "DEPT" and "DEPARTMENT", sets
                                // GroupField to the group code. Any other mode leaves GroupField
                                // unset.
                                if (mode.ToUpper() == "GROUP")
                                    graphItem.GroupField = stuDTO.GroupCode;
                                if (mode.ToUpper() == "LEARN")
                                    graphItem.GroupField = stuDTO.GroupCode;
                                if (mode.ToUpper() == "COURSE")
                                    graphItem.GroupField = stuDTO.GroupCode;
                                if (mode.ToUpper() == "DEPT" || mode.ToUpper() == "DEPARTMENT")
                                    graphItem.GroupField = stuDTO.GroupCode;

                                // The label starts with the raw value string, in the form value,
                                // forenames, surname, ref in brackets, then status.
                                graphItem.StudentName = IYvalueAdded + " " + stuDTO.Forenames + " " + stuDTO.Surname + " (" + stuDTO.StudentRef + ") " + stuDTO.CompletionDescription;

                                // Parsed only for included students, so a non-numeric value on a
                                // filtered-out student never reaches Convert.
                                decimal iyValueAdded = Convert.ToDecimal(IYvalueAdded);

                                graphItem.InYearValueAdded = iyValueAdded;

                                // A zero value is plotted as 0.01 so that YValue is never exactly
                                // zero. InYearValueAdded keeps the real 0, and the average uses
                                // that field.
                                if (iyValueAdded == 0)
                                {
                                    graphItem.YValue = Convert.ToDecimal(0.01M);
                                }
                                else
                                {
                                    graphItem.YValue = iyValueAdded;
                                }

                                graStuDataModelList.Add(graphItem);
                            }


                    }
                }

                //calc avg of the data items
                decimal iyValueAddedTotalValue = 0;

                // Averages the included students' unadjusted values; for 1, 0 and -0.5 the total
                // 0.5 over 3 items gives about 0.1667.
                int itemCount = 0;
                foreach (var item in graStuDataModelList)
                {
                    itemCount++;

                    iyValueAddedTotalValue += item.InYearValueAdded;
                }
                decimal iyValueAddedAvg = 0;

                // The guard avoids dividing by zero when no student passed the filters, leaving
                // the average at 0.
                if (itemCount > 0)
                    iyValueAddedAvg = iyValueAddedTotalValue / itemCount;

                //update the data list to include the avg value
                foreach (var item in graStuDataModelList)
                {
                    // The "F" format with the culture's usual two decimals turns 0.1667 into
                    // "0.17", which is parsed back. Every item carries the same rounded average.
                    item.InYearValueAddedAvg = Convert.ToDecimal(iyValueAddedAvg.ToString("F"));
                }
            }

            // AllowGet lets MVC return this list to GET requests as well.
            return Json(graStuDataModelList, JsonRequestBehavior.AllowGet);
        }

        /// <summary>
        /// Works like the VA in-year chart but reads the EM session list and the most recent
        /// in-year progress value. GroupField is always the group code, whatever the mode, and zero
        /// values are plotted as 0.1.
        /// </summary>
        public ActionResult InYearProgressVsTargetChartEM_AjaxRead([DataSourceRequest] DataSourceRequest request, string typeOfData, string mode, bool completedChecked, bool continuingChecked, bool withdrawnChecked, bool tempWithdrawnChecked, bool transferredChecked)
        {
            string _PROC = ControllerExtensions.PathGet(this, _ClassName);

            HttpContext ctx = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, _PROC, true, "", "");

            if (!SecurityHelper.CheckUserAndPermission(ctx, this, _PROC, _StaffPermission)) return JavaScript(SecurityHelper.PermissionRedirectURL(this, _StaffPermission, CallType.NOTATTEMPTED));

            var connectionString = this.GetConnectionString();

            BaseViewModel baseViewModel = new BaseViewModel();

            GraphStudentDataViewModel[] graphDataArray = new GraphStudentDataViewModel[] { };

            List<GraphStudentDataViewModel> graStuDataModelList = new List<GraphStudentDataViewModel>();

            // The EM session key holds a separate student list from the VA key used by the VA
            // charts.
            var ctxEditingStudentsObject = ctx.Session[_SessionKeyStudentBeingEditedEM];

            if (ctxEditingStudentsObject != null)
            {
                StudentListDTO stuListDTO = (StudentListDTO)ctxEditingStudentsObject;

                stuListDTO.DTOlist.Sort(delegate (StudentDTO x, StudentDTO y)
                {
                    return x.Surname.CompareTo(y.Surname);
                });

                foreach (var stuDTO in stuListDTO.DTOlist)
                {
                    string IYvalueAdded = stuDTO.IYProgressMostRecent;

                    //plot the chart line for this student
                    if (!string.IsNullOrEmpty(IYvalueAdded))
                    {
                        // The value is parsed before the status filter, so a non-numeric value
                        // throws even for a student the checkboxes would exclude.
                        decimal iyValueAdded = Convert.ToDecimal(IYvalueAdded);

                        bool getData = false;

                        // The same five status tests as the VA chart decide inclusion: substring
                        // matches for "COMPLETE" and "TRANSFER", exact matches for the rest.
                        string completedProgressDesc = stuDTO.CompletionDescription.ToUpper().Trim();

                        if (completedProgressDesc.Contains("COMPLETE") && completedChecked)
                        {
                            getData = true;
                        }
                        else if (completedProgressDesc == "CONTINUING" && continuingChecked)
                        {
                            getData = true;
                        }
                        else if (completedProgressDesc == "WITHDRAWN" && withdrawnChecked)
                        {
                            getData = true;
                        }
                        else if (completedProgressDesc == "TEMP WITHDRAWN" && tempWithdrawnChecked)
                        {
                            getData = true;
                        }
                        else if (completedProgressDesc.Contains("TRANSFER") && transferredChecked)
                        {
                            getData = true;
                        }
                        else
                        {
                            getData = false;
                        }

                        if (getData)
                        {
                            GraphStudentDataViewModel graphItem = new GraphStudentDataViewModel();

                            // The mode parameter is not consulted; every item is grouped by its
                            // group code.
                            graphItem.GroupField = stuDTO.GroupCode;

                            graphItem.StudentName = IYvalueAdded + " " + stuDTO.Forenames + " " + stuDTO.Surname + " (" + stuDTO.StudentRef + ") " + stuDTO.CompletionDescription;

                            graphItem.InYearValueAdded = iyValueAdded;

                            if (iyValueAdded == 0)
                            {
                                // The zero replacement here is 0.1, ten times the VA chart's 0.01;
                                // InYearValueAdded still holds the true 0.
                                graphItem.YValue = Convert.ToDecimal(0.1M);
                            }
                            else
                            {
                                graphItem.YValue = iyValueAdded;
                            }

                            graStuDataModelList.Add(graphItem);
                        }
                    }
                }

                //calc avg of the data items
                decimal iyValueAddedTotalValue = 0;

                // The average is computed exactly as in the VA chart, from the unadjusted values
                // of the included students only.
                int itemCount = 0;
                foreach (var item in graStuDataModelList)
                {
                    itemCount++;

                    iyValueAddedTotalValue += item.InYearValueAdded;
                }
                decimal iyValueAddedAvg = 0;

                if (itemCount > 0)
                    iyValueAddedAvg = iyValueAddedTotalValue / itemCount;

                //update the data list to include the avg value
                foreach (var item in graStuDataModelList)
                {
                    // The average is rounded through the "F" string round trip and copied onto
                    // every item.
                    item.InYearValueAddedAvg = Convert.ToDecimal(iyValueAddedAvg.ToString("F"));
                }
            }


            return Json(graStuDataModelList, JsonRequestBehavior.AllowGet);
        }

        /// <summary>
        /// Builds scatter points of in-year value added (X) against final value added (Y) for VA
        /// students in session. Points are filtered by the status checkboxes. Any points that share
        /// exact coordinates with another have their labels replaced by a shared notice.
        /// </summary>
        public ActionResult InYearProgressVsFinalChartVA_AjaxRead([DataSourceRequest] DataSourceRequest request, string typeOfData, string mode, bool completedChecked, bool continuingChecked, bool withdrawnChecked, bool tempWithdrawnChecked, bool transferredChecked)
        {
            string _PROC = ControllerExtensions.PathGet(this, _ClassName);

            HttpContext ctx = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, _PROC, true, "", "");

            // The permission is chosen from the mode parameter here, not from the session mode
            // value used by the national data chart.
            if (SystemHelper.IsStudentMode(mode))
            {
                if (!SecurityHelper.CheckUserAndPermission(ctx, this, _PROC, _StudentPermission)) return JavaScript(SecurityHelper.PermissionRedirectURL(this, _StudentPermission, CallType.NOTATTEMPTED));
            }
            else
            {
                if (!SecurityHelper.CheckUserAndPermission(ctx, this, _PROC, _StaffPermission)) return JavaScript(SecurityHelper.PermissionRedirectURL(this, _StaffPermission, CallType.NOTATTEMPTED));
            }

            var connectionString = this.GetConnectionString();

            BaseViewModel baseViewModel = new BaseViewModel();

            GraphDataViewModel[] graphDataArray = new GraphDataViewModel[] { };

            var ctxEditingStudentsObject = ctx.Session[_SessionKeyStudentBeingEditedVA];

            if (ctxEditingStudentsObject != null)
            {
                StudentListDTO stuListDTO = (StudentListDTO)ctxEditingStudentsObject;

                stuListDTO.DTOlist.Sort(delegate (StudentDTO x, StudentDTO y)
                {
                    return x.Surname.CompareTo(y.Surname);
                });

                foreach (var stuDTO in stuListDTO.DTOlist)
                {
                    string finalvalueAdded = stuDTO.FinalValueAdded;
                    
                    string iyvalueAdded = stuDTO.InYearValueAdded;

                    // Both values must be present; a student with only one of them is not plotted.
                    if (!string.IsNullOrEmpty(finalvalueAdded) && !string.IsNullOrEmpty(iyvalueAdded))
                    {
                        bool getData = false;

                        // The original-case status is kept for the label, while the upper-cased
                        // copy below is used only for matching.
                        string completedProgressDesc = stuDTO.CompletionDescription;

                        string completedProgressDescUpper = stuDTO.CompletionDescription.ToUpper().Trim();

                        if (completedProgressDescUpper.Contains("COMPLETE") && completedChecked)
                        {
                            getData = true;
                        }
                        else if (completedProgressDescUpper == "CONTINUING" && continuingChecked)
                        {
                            getData = true;
                        }
                        else if (completedProgressDescUpper == "WITHDRAWN" && withdrawnChecked)
                        {
                            getData = true;
                        }
                        else if (completedProgressDescUpper == "TEMP WITHDRAWN" && tempWithdrawnChecked)
                        {
                            getData = true;
                        }
                        else if (completedProgressDescUpper.Contains("TRANSFER") && transferredChecked)
                        {
                            getData = true;
                        }
                        else
                        {
                            getData = false;
                        }

                        if (getData)
                        {
                            GraphDataViewModel graphItem = new GraphDataViewModel();

                            // Every point here is marked not to display a mean, unlike the
                            // national data chart.
                            graphItem.DisplayMean = false;

                            // Unlike the in-year charts, this label has no value prefix:
                            // forenames, surname, ref in brackets, then status.
                            graphItem.StudentName = stuDTO.Forenames + " " + stuDTO.Surname + " (" + stuDTO.StudentRef + ") " + completedProgressDesc;

                            // Both strings are parsed with the current culture, and a non-numeric
                            // value throws.
                            graphItem.XValue = Convert.ToDecimal(iyvalueAdded);
                            graphItem.YValue = Convert.ToDecimal(finalvalueAdded);  

                            Array.Resize(ref graphDataArray, graphDataArray.Length + 1);
                            graphDataArray[graphDataArray.Length - 1] = graphItem;
                        }
                    }
                }

                // Compares every pair of points. Each point sharing exact X and Y with another
                // gets its name replaced, so for (1,2), (1,2) and (3,4) the first two are
                // relabelled and the third keeps its name. The points are not merged, so both
                // duplicates are still returned.
                for (int i = 0; i < graphDataArray.Length; i++)
                {
                    GraphDataViewModel graphDataCheckItem1 = graphDataArray[i];

                    for (int j = 0; j < graphDataArray.Length; j++)
                    {
                        if (i != j)
                        {
                            GraphDataViewModel graphDataCheckItem2 = graphDataArray[j];

                            if (graphDataCheckItem1.XValue == graphDataCheckItem2.XValue && graphDataCheckItem1.YValue == graphDataCheckItem2.YValue)
                            {
                                graphDataCheckItem1.StudentName = " (Multiple Students with these values)";
                            }
                        }
                    }
                }
            }

            // As with the national data chart, the array is returned without AllowGet, so only
            // non-GET requests receive it.
            return Json(graphDataArray);
        }
    }
}
