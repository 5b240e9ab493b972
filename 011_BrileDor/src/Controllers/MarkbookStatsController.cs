/*
 * Serves the markbook statistics screens: two partial views set up a bar chart and a summary grid,
 * and two Kendo read actions return the data for them as JSON. Every action first runs the same
 * staff permission check and product licence check, and returns a JavaScript redirect result if
 * either fails. After that it reads the selected academic year from SystemCache and builds session
 * parameters for the DAL managers. The bar chart path counts one completion status per student for
 * a single group, and loads the group list and the markbook structure levels into ViewBag and
 * ViewData. The summary path offers ENROLMENT or GROUP grouping and the academic year end date,
 * while its grid read takes a grouping name and a numeric dueDays. Both read actions gather
 * failures in a BaseViewModel and return either the rows or a DataSourceResult whose Errors list
 * holds key=value strings.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Linq;
using System.Web.Mvc;
using Kendo.Mvc.Extensions;
using Kendo.Mvc.UI;
using BrileDor.BL.Extensions;
using BrileDor.Cache;
using BrileDor.Helpers;
using BrileDor.Models;
using TC.DAL.DataMGT;
using TC.DAL.DataMGT.DTO;
using TC.DAL.Extensions;
using TC.DAL.Utils;

namespace BrileDor.Controllers
{
    /// <summary>
    /// Each action rebuilds its web context, session parameters and managers on every call, so
    /// nothing carries over between requests except what the session helpers and caches hold.
    /// </summary>
    public class MarkbookStatsController : Controller
    {
        #region Set up Class Name and Security Permissions
        /// <summary>
        /// Set once, when the type is first used: the stack frame is taken inside the static field
        /// initializer, so its method's declaring type is this controller, and that full name is
        /// shortened to form the class part of each action's ProcName.
        /// </summary>
        private static string _ClassName = StringUtils.ShortenFullNamespace((new StackFrame()).GetMethod().DeclaringType.FullName);

        // define the required permissions
        private static OGWPermission.Permission _StaffPermission = OGWPermission.Permission.Staff;
        private static OGWPermission.Permission _AdminPermission = OGWPermission.Permission.Admin;
        private static OGWPermission.Permission _StudentPermission = OGWPermission.Permission.Student;
        #endregion
        #region Primitive messages
        private string _MissingAcademicYearMsg = "Academic Year is missing";
        private string _MissingStaffIdMsg = "Staff ID is missing";
        #endregion
        #region Action Methods

        /// <summary>
        /// Only POST requests reach this action; the other three actions carry no verb attribute.
        /// </summary>
        [HttpPost]
        public ActionResult MarkbookStatsBarchart_Partial(int selectedGroupID, string mode, string modeID)
        {
            #region Basic Init
            // set up the class name and the calling procedure name (to be passed to the custom handlers)
            String ProcName = ControllerExtensions.PathGet(this, _ClassName);

            // retrieve the web context for use below this point
            var webContext = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, ProcName, false);

            // set up the call type for any visual component calls
            OGWPermission.CallType callType = OGWPermission.CallType.Screen;

            // now set up a standard format return url
            string sRedirectUrl = "";

            // run the security access check
            if (!SecurityHelper.CheckUserAndPermission(webContext, this, ProcName, _StaffPermission))
            {
                // When the user check fails the action stops here and returns the redirect URL
                // wrapped as a JavaScript result, so no data is loaded for the caller.
                sRedirectUrl = SecurityHelper.PermissionRedirectURL(this, _StaffPermission, callType);
                return JavaScript(sRedirectUrl);
            }

            // Product ok
            OGWPermission.Products productWebPlus = OGWPermission.Products.BrileDor;
            // The setting name is made from the enum member's name with ToString and is passed
            // with the product to the licence check.
            string systemSettingName = SystemSettingsHelper.SystemSettingName.WebPlusMarkbookDisplay.ToString();
            if (!SecurityHelper.CheckLicenceProductOk(webContext, this, ProcName, productWebPlus, systemSettingName))
            {
                // A licence failure uses the licence redirect URL, which is separate from the
                // permission redirect used for the user check.
                sRedirectUrl = SecurityHelper.LicenceRedirectURL(this, OGWPermission.Products.BrileDor, callType);
                return JavaScript(sRedirectUrl);
            }

            // Academic Year Present - mandatory 
            string academicYear = SystemCache.GetSelectedYear();

            // Setup the session Params and MGR's
            var sessionParams = SessionHelper.GetSessionParams(webContext, TC.DALHelpers.MGRHelper.TimeoutTypes.Session);
            // Both managers share the same session parameters: markbookMaintMgr supplies the
            // completion rows and groupMgr the group list for the mode.
            var markbookMaintMgr = new MarkBookMaintMGR(sessionParams);
            var groupMgr = new TeachingGroupsMGR(sessionParams);
            #endregion
            // Reset groupCode. Make group buttons and batch actions disabled
            ViewBag.CourseID = 0;
            ViewBag.GroupCode = "";
            ViewBag.CourseCode = "Missing CourseCode";
            // set groupId = 0 and groupCode = "" will get all the groups depend on mode and modeId
            int selectedCourseId = 0;

            // With a real group, the course comes from the group itself and the completion counts
            // are worked out. With 0 or the -1 placeholder, the course is derived from mode and
            // modeID instead, and the five count entries are never assigned.
            if (selectedGroupID > 0)
            {
                // get GroupDTO from GroupID
                var selectedGroupDTO = SessionHelper.GetGroupDTO(webContext, selectedGroupID);
                // If the lookup fails, CourseID and GroupCode keep their defaults, but the
                // completion counts below are still loaded for selectedGroupID.
                if (selectedGroupDTO.Success)
                {
                    // selectedCourseId carries the group's course into the staff course check and
                    // the course code load below.
                    selectedCourseId = selectedGroupDTO.CourseID;
                    ViewBag.CourseID = selectedCourseId;
                    ViewBag.GroupCode = selectedGroupDTO.GroupCode;
                }

                // synoptic colmns
                ViewBag.CompletedCount = 0;
                ViewBag.ContinuingCount = 0;
                ViewBag.WithdrawnCount = 0;
                ViewBag.TempWithdrawnCount = 0;
                ViewBag.TransferredCount = 0;

                // The load may return several rows per student, as the loop below assumes; if it
                // fails, the view shows the zeros set just above.
                var statsSynopticList = markbookMaintMgr.LoadMarkbookStatsCompletion(academicYear, selectedGroupID);
                if (statsSynopticList.Success)
                {
                    // allDto only records which StudentRefs have been seen. The first row met for
                    // a student decides that student's status, and later rows for the same student
                    // are skipped.
                    List<MarkbookStatsGroupEnrolmentDTO> allDto = new List<MarkbookStatsGroupEnrolmentDTO>();
                    int completed = 0;
                    int continuing = 0;
                    int withdrawn = 0;
                    int tempWithdrawn = 0;
                    int transferred = 0;

                    //as we have multiple stats for 1 enrolment only add it once
                    foreach (MarkbookStatsGroupEnrolmentDTO dto in statsSynopticList.DTOlist)
                    {
                        // Example: rows for student A at unit, assessment and criteria level, plus
                        // one row for student B, give two entries in allDto and add 2 to the
                        // counts in total, not 4. The lookup scans allDto each time, so the cost
                        // grows with the square of the number of distinct students.
                        if (allDto.Where(stu => stu.StudentRef == dto.StudentRef).FirstOrDefault() == null)
                        {
                            allDto.Add(dto);

                            // Matching ignores case and surrounding spaces, and the order of tests
                            // matters. Any text containing COMPLETE counts as completed before the
                            // exact tests run, so " Completed " lands in completed and
                            // "Transferred" in transferred. A status that matches none of the five
                            // is still kept in allDto but is counted nowhere.
                            string completionDescription = dto.CompletionDescription.ToUpper().Trim();
                            if (completionDescription.Contains("COMPLETE")) completed++;
                            else if (completionDescription == "CONTINUING") continuing++;
                            else if (completionDescription == "WITHDRAWN") withdrawn++;
                            else if (completionDescription == "TEMP WITHDRAWN") tempWithdrawn++;
                            else if (completionDescription.Contains("TRANSFER")) transferred++;
                        }

                    }

                    // Written only after the loop, so the view sees the final totals for the
                    // group.
                    ViewBag.CompletedCount = completed;
                    ViewBag.ContinuingCount = continuing;
                    ViewBag.WithdrawnCount = withdrawn;
                    ViewBag.TempWithdrawnCount = tempWithdrawn;
                    ViewBag.TransferredCount = transferred;
                }
            }
            else
            {
                // GetCourseIdFromMode builds its own web context and session parameters rather
                // than reusing the ones built here, and gives 0 when modeID is empty.
                selectedCourseId = GetCourseIdFromMode(mode, modeID);
            }

            #region Group List
            // get a list of teaching groups 
            List<TeachingGroupDTO> groups = groupMgr.LoadGroupsForMode(sessionParams.AcademicYear, mode, modeID).DTOlist;

            // Add an empty option at the beginning
            var emptyGroupDto = new TeachingGroupDTO
            {
                GroupID = -1,
                GroupCode = "--- No Group Selected ---",
                GroupTitle = ""
            };
            // The placeholder sits at index 0 with GroupID -1, the same value the read actions use
            // as their selectedGroupID default; the chart read treats any id of 0 or less as no
            // group selected.
            groups.Insert(0, emptyGroupDto);

            // use the viewdata rather than viewbag as markbook maint js as we need to access the groups on the batch update popup(s)
            ViewData["MarkbookMaintCourseGroupsList"] = groups;
            #endregion

            #region Set up the viewbags for the security on the partial views
            int loggedOnStaffId = DataHelper.GetLoggedOnStaffId(webContext);

            // Is Staff assigned to group?
            bool staffAssignedToGroup = DataHelper.IsStaffAssignedToGroup(webContext, selectedGroupID, loggedOnStaffId);
            // This check runs with selectedGroupID as passed, including 0 or -1. The course check
            // below uses the course id worked out above, which is 0 when none was found.
            ViewBag.IsStaffAssignedToGroup = staffAssignedToGroup;

            // Is Staff assigned to course?
            bool staffAssignedToCourse = DataHelper.IsStaffAssignedToCourse(webContext, selectedCourseId, loggedOnStaffId);
            ViewBag.IsStaffAssignedToCourse = staffAssignedToCourse;

            // Is staff an admin
            bool staffIsAdmin = ScriptCache.IsAdmin(webContext);
            // IsStaffAdmin is always set to a plain bool, whichever way the admin check goes.
            if (staffIsAdmin)
            {
                ViewBag.IsStaffAdmin = true;
            }
            else
            {
                ViewBag.IsStaffAdmin = false;
            }

            #endregion

            // With no selected academic year, the course code stays "Missing CourseCode" and no
            // structure levels are put on the view, so MarkbookTypes and the level names are
            // absent.
            if (!string.IsNullOrEmpty(academicYear))
            {
                // set the course code passed by the parent session details
                var course = new CourseMGR(sessionParams).LoadCourseForID(academicYear, selectedCourseId);
                if (course.Success)
                {
                    // A null code and title becomes an empty string, which still replaces the
                    // "Missing CourseCode" default.
                    ViewBag.CourseCode = course.CourseCodeAndTitle ?? "";
                }


                #region put the structure on view
                // Each structure level becomes a view model whose display name is AltName when
                // set, else Description. Descriptions UNIT, ASSESSMENT and CRITERIA, compared
                // without regard to case, fill the level 1, 2 and 3 ViewBag name and colour slots.
                // Other descriptions appear only in the MarkbookTypes list, and a repeated
                // description overwrites the slot filled earlier.
                var elementTypeResult = DataHelper.RetrieveMarkbookStructureLevels(webContext);
                if (elementTypeResult.Success)
                {
                    var markbookMaintTypeViewModels = new List<MarkbookMaintTypeViewModel>();

                    foreach (MarkbookMaintElementTypeDTO elementTypeDTO in elementTypeResult.DTOlist)
                    {
                        var vm = new MarkbookMaintTypeViewModel();
                        vm.ElementTypeID = elementTypeDTO.ID;
                        vm.ElementType = elementTypeDTO.Description;
                        vm.ElementBackgroundColour = elementTypeDTO.BackgroundColour;
                        if (!string.IsNullOrEmpty(elementTypeDTO.AltName))
                        {
                            vm.ElementTypeName = elementTypeDTO.AltName;
                        }
                        else
                        {
                            vm.ElementTypeName = elementTypeDTO.Description;
                        }


                        // The slot is chosen from Description, not the display name, so giving a
                        // level an AltName does not move it to another slot.
                        if (vm.ElementType.ToUpper() == "UNIT")
                        {
                            // MarkbookMaintUnit levels stuff
                            ViewBag.MarkbookLevel1TypeName = vm.ElementTypeName;
                            ViewBag.MarkbookLevel1Colour = vm.ElementBackgroundColour;
                        }
                        else if (vm.ElementType.ToUpper() == "ASSESSMENT")
                        {
                            // MarkbookMaintAssessment levels stuff
                            ViewBag.MarkbookLevel2TypeName = vm.ElementTypeName;
                            ViewBag.MarkbookLevel2Colour = vm.ElementBackgroundColour;
                        }
                        else if (vm.ElementType.ToUpper() == "CRITERIA")
                        {
                            // MarkbookMaintCriteria levels stuff
                            ViewBag.MarkbookLevel3TypeName = vm.ElementTypeName;
                            ViewBag.MarkbookLevel3Colour = vm.ElementBackgroundColour;
                        }

                        markbookMaintTypeViewModels.Add(vm);
                    }

                    // Set only when the structure load succeeds; if it fails, the view gets no
                    // MarkbookTypes entry.
                    ViewData["MarkbookTypes"] = markbookMaintTypeViewModels;
                }
                #endregion


            }

            return View();

        }

        /// <summary>
        /// Prepares the summary grid view. Unlike the bar chart action, it needs no group and loads
        /// the structure levels whether or not an academic year is selected.
        /// </summary>
        public ActionResult MarkbookStatsSummary_Partial(int selectedGroupID, string mode, string modeID)
        {
            #region Basic Init
            // set up the class name and the calling procedure name (to be passed to the custom handlers)
            String ProcName = ControllerExtensions.PathGet(this, _ClassName);

            // retrieve the web context for use below this point
            var webContext = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, ProcName, false);

            // set up the call type for any visual component calls
            OGWPermission.CallType callType = OGWPermission.CallType.Screen;

            // now set up a standard format return url
            string sRedirectUrl = "";

            // run the security access check
            if (!SecurityHelper.CheckUserAndPermission(webContext, this, ProcName, _StaffPermission))
            {
                sRedirectUrl = SecurityHelper.PermissionRedirectURL(this, _StaffPermission, callType);
                return JavaScript(sRedirectUrl);
            }

            // Product ok
            OGWPermission.Products productWebPlus = OGWPermission.Products.BrileDor;
            string systemSettingName = SystemSettingsHelper.SystemSettingName.WebPlusMarkbookDisplay.ToString();
            if (!SecurityHelper.CheckLicenceProductOk(webContext, this, ProcName, productWebPlus, systemSettingName))
            {
                sRedirectUrl = SecurityHelper.LicenceRedirectURL(this, OGWPermission.Products.BrileDor, callType);
                return JavaScript(sRedirectUrl);
            }

            // Academic Year Present - mandatory 
            string academicYear = SystemCache.GetSelectedYear();

            // Setup the session Params and MGR's
            var sessionParams = SessionHelper.GetSessionParams(webContext, TC.DALHelpers.MGRHelper.TimeoutTypes.Session);
            // Here markbookMaintMgr is used only for the academic year end date below.
            var markbookMaintMgr = new MarkBookMaintMGR(sessionParams);
            #endregion

            #region put the structure on view
            // Uses the same mapping as the bar chart action: AltName over Description for the
            // name, and UNIT, ASSESSMENT and CRITERIA picking the level 1 to 3 slots. A change to
            // one copy needs the same change in the other to keep the two views consistent.
            var elementTypeResult = DataHelper.RetrieveMarkbookStructureLevels(webContext);

            if (elementTypeResult.Success)
            {
                var markbookMaintTypeViewModels = new List<MarkbookMaintTypeViewModel>();

                foreach (MarkbookMaintElementTypeDTO elementTypeDTO in elementTypeResult.DTOlist)
                {
                    var vm = new MarkbookMaintTypeViewModel();
                    vm.ElementTypeID = elementTypeDTO.ID;
                    vm.ElementType = elementTypeDTO.Description;
                    vm.ElementBackgroundColour = elementTypeDTO.BackgroundColour;
                    if (!string.IsNullOrEmpty(elementTypeDTO.AltName))
                    {
                        vm.ElementTypeName = elementTypeDTO.AltName;
                    }
                    else
                    {
                        vm.ElementTypeName = elementTypeDTO.Description;
                    }


                    if (vm.ElementType.ToUpper() == "UNIT")
                    {
                        // MarkbookMaintUnit levels stuff
                        ViewBag.MarkbookLevel1TypeName = vm.ElementTypeName;
                        ViewBag.MarkbookLevel1Colour = vm.ElementBackgroundColour;
                    }
                    else if (vm.ElementType.ToUpper() == "ASSESSMENT")
                    {
                        // MarkbookMaintAssessment levels stuff
                        ViewBag.MarkbookLevel2TypeName = vm.ElementTypeName;
                        ViewBag.MarkbookLevel2Colour = vm.ElementBackgroundColour;
                    }
                    else if (vm.ElementType.ToUpper() == "CRITERIA")
                    {
                        // MarkbookMaintCriteria levels stuff
                        ViewBag.MarkbookLevel3TypeName = vm.ElementTypeName;
                        ViewBag.MarkbookLevel3Colour = vm.ElementBackgroundColour;
                    }

                    markbookMaintTypeViewModels.Add(vm);
                }

                ViewData["MarkbookTypes"] = markbookMaintTypeViewModels;
            }
            #endregion

            // synoptic colmns
            ViewBag.CompletedCount = 0;
            // This action loads no completion data, so each status count on the summary view is
            // always 0.
            ViewBag.ContinuingCount = 0;
            ViewBag.WithdrawnCount = 0;
            ViewBag.TempWithdrawnCount = 0;
            ViewBag.TransferredCount = 0;

            #region Group By
            // The text values ENROLMENT and GROUP are the ones the summary grid read compares
            // groupBy against; there, any value other than ENROLMENT, in any case, produces group
            // rows.
            var groupBy1 = new ListItemViewModel()
            {
                IdValue = 1,
                DisplayValue = "ENROLMENT",
                TextValue = "ENROLMENT"
            };
            var groupBy2 = new ListItemViewModel()
            {
                IdValue = 2,
                DisplayValue = "GROUP",
                TextValue = "GROUP"
            };

            var groupByList = new List<ListItemViewModel>();
            groupByList.Add(groupBy1);
            groupByList.Add(groupBy2);

            ViewData["MarkbookStatsGroupByOptions"] = groupByList;
            #endregion

            #region Due Days
            DateTime dt = markbookMaintMgr.LoadAcademicYearEndDate(academicYear);
            // Month and day are not zero padded: month 3 and day 9 give "-3-9" after the year, not
            // "-03-09".
            string dueDate = string.Format("{0}-{1}-{2}", dt.Year, dt.Month, dt.Day);

            ViewData["MarkbookStatsDueDaysDate"] = dueDate;
            // The grace day count comes from system settings and goes to the view as its own entry
            // beside the end date; nothing in this action subtracts it.
            int daysToSubtract = SystemSettingsHelper.GetMarkbookStatsDaysGrace();
            ViewData["MarkbookStatsDaysGrace"] = daysToSubtract;
            #endregion

            return View();
        }

        #region Kendo UI methods
        /// <summary>
        /// Kendo read for the completion chart. It returns one row per student in the selected
        /// group, merging that student's unit, assessment and criteria figures and keeping only the
        /// statuses whose boxes are checked. The list goes back as a bare array, so the bound
        /// DataSourceRequest applies no paging or sorting on the server.
        /// </summary>
        public ActionResult MarkbookStatsCompletionChart_AjaxRead([DataSourceRequest]DataSourceRequest request, bool completedChecked,
                                                                                                                    bool continuingChecked,
                                                                                                                    bool withdrawnChecked,
                                                                                                                    bool tempWithdrawnChecked,
                                                                                                                    bool transferredChecked,
                                                                                                                    int selectedGroupID = -1)
        {
            #region Basic Init
            // set up the class name and the calling procedure name (to be passed to the custom handlers)
            String ProcName = ControllerExtensions.PathGet(this, _ClassName);

            // retrieve the web context for use below this point
            var webContext = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, ProcName, true);

            // set up the call type for any visual component calls
            OGWPermission.CallType callType = OGWPermission.CallType.Screen;

            // now set up a standard format return url
            string sRedirectUrl = "";

            // run the security access check
            if (!SecurityHelper.CheckUserAndPermission(webContext, this, ProcName, _StaffPermission))
            {
                sRedirectUrl = SecurityHelper.PermissionRedirectURL(this, _StaffPermission, callType);
                return JavaScript(sRedirectUrl);
            }

            // Product ok
            OGWPermission.Products productWebPlus = OGWPermission.Products.BrileDor;
            string systemSettingName = SystemSettingsHelper.SystemSettingName.WebPlusMarkbookDisplay.ToString();
            if (!SecurityHelper.CheckLicenceProductOk(webContext, this, ProcName, productWebPlus, systemSettingName))
            {
                sRedirectUrl = SecurityHelper.LicenceRedirectURL(this, OGWPermission.Products.BrileDor, callType);
                return JavaScript(sRedirectUrl);
            }

            // Academic Year Present - mandatory 
            string academicYear = SystemCache.GetSelectedYear();

            // Setup the session Params and MGR's
            ControllerExtensions.GetConnectionString(this);
            ConfigHelper.GetDataLoadTimeoutSeconds();
            string sid = SessionHelper.GetSessionId(webContext);

            // Both read actions pass true as the last argument to PerformInitFunctions, where the
            // partial views pass false.
            var sessionParams = SessionHelper.GetSessionParams(webContext, TC.DALHelpers.MGRHelper.TimeoutTypes.Session);
            var groupMgr = new TeachingGroupsMGR(sessionParams);
            var markbookMaintMgr = new MarkBookMaintMGR(sessionParams);
            #endregion

            // Collects the outcome: IsSuccess picks the branch at the end, and ErrorMsg and
            // FriendlyMsg feed the error entries.
            var baseViewModel = new BaseViewModel();
            List<MarkbookStatsGroupEnrolmentViewModel> viewModelList = new List<MarkbookStatsGroupEnrolmentViewModel>();

            #region doCode
            // An id of 0 or the -1 placeholder counts as success with an empty list, so the caller
            // receives an empty JSON array rather than an error.
            if (selectedGroupID <= 0)
            {
                baseViewModel.IsSuccess = true;
                baseViewModel.SuccessMsg = "No Group Selected";
            }
            else if (selectedGroupID > 0)
            {
                string groupCode = "";
                // The group is loaded only for its GroupCode, which is copied onto every row; a
                // failed load fails the whole read with the group's messages.
                var group = groupMgr.LoadGroupForID(academicYear, selectedGroupID);
                if (group.Success)
                {
                    groupCode = group.GroupCode;
                    var statsCompletionList = markbookMaintMgr.LoadMarkbookStatsCompletion(academicYear, selectedGroupID);
                    if (statsCompletionList.Success)
                    {
                        // Sorting by surname before merging keeps the output in surname order,
                        // because each student's row is created when that student's first record
                        // is met.
                        statsCompletionList.DTOlist.Sort((x, y) => x.Surname.CompareTo(y.Surname));
                        foreach (MarkbookStatsGroupEnrolmentDTO dto in statsCompletionList.DTOlist)
                        {
                            bool add = false;

                            //filter by the selected synoptic completion labels
                            string completionDescription = dto.CompletionDescription.ToUpper().Trim();
                            // A row is kept only when its status falls in a checked class, using
                            // the same match order as the bar chart counts: COMPLETE by
                            // containment, then CONTINUING, WITHDRAWN and TEMP WITHDRAWN exactly,
                            // then TRANSFER by containment. Example: with only withdrawnChecked
                            // true, a "Temp Withdrawn" row fails the WITHDRAWN test, its own box
                            // is unchecked, and so it is dropped.
                            if (completionDescription.Contains("COMPLETE") & completedChecked)
                            {
                                add = true;
                            }
                            else if (completionDescription == "CONTINUING" & continuingChecked)
                            {
                                add = true;
                            }
                            else if (completionDescription == "WITHDRAWN" & withdrawnChecked)
                            {
                                add = true;
                            }
                            else if (completionDescription == "TEMP WITHDRAWN" & tempWithdrawnChecked)
                            {
                                add = true;
                            }
                            else if (completionDescription.Contains("TRANSFER") & transferredChecked)
                            {
                                add = true;
                            }
                            else
                            {
                                add = false;
                            }

                            if (add)
                            {
                                //they'd do multiple arrary rows as we have multiple uni/assessment/criteria. We need to assume record id same
                                MarkbookStatsGroupEnrolmentViewModel vm = viewModelList.Where(item => item.StudentRef == dto.StudentRef).FirstOrDefault();
                                if (vm == null)
                                {
                                    vm = new MarkbookStatsGroupEnrolmentViewModel();
                                    vm.StudentRef = dto.StudentRef;
                                    vm.GroupCode = groupCode;
                                    // Holds forenames, surname, the reference in brackets and the
                                    // raw completion description, each on its own line.
                                    vm.EnrolmentName = dto.Forenames + "\n" + dto.Surname + "\n(" + dto.StudentRef + ")\n" + dto.CompletionDescription;
                                    viewModelList.Add(vm);

                                }


                                // Each row fills only the fields for its own element type. A row
                                // of any other type adds nothing, and a second row of the same
                                // type for a student overwrites the first, so a student with only
                                // a unit row keeps default assessment and criteria values.
                                if (dto.ElementTypeID == (int)MarkBookElementType.Unit)
                                {
                                    vm.UnitValue = dto.PercentComplete;
                                    vm.UnitSumComplete = dto.SumComplete;
                                    vm.UnitCountOfAvailable = dto.CountOfAvailable;
                                    vm.UnitProgress = dto.Progress;
                                }
                                else if (dto.ElementTypeID == (int)MarkBookElementType.Assessment)
                                {
                                    vm.AssessmentValue = dto.PercentComplete;
                                    vm.AssessmentSumComplete = dto.SumComplete;
                                    vm.AssessmentCountOfAvailable = dto.CountOfAvailable;
                                    vm.AssessmentProgress = dto.Progress;
                                }
                                else if (dto.ElementTypeID == (int)MarkBookElementType.ProgressCriterion)
                                {
                                    vm.CriteriaValue = dto.PercentComplete;
                                    vm.CriteriaSumComplete = dto.SumComplete;
                                    vm.CriteriaCountOfAvailable = dto.CountOfAvailable;
                                    vm.CriteriaProgress = dto.Progress;
                                }
                            }
                        }


                        // Success is set even when no row passed the filter, giving an empty
                        // array.
                        baseViewModel.IsSuccess = true;
                    }
                    else
                    {
                        baseViewModel.IsSuccess = false;
                        baseViewModel.ErrorMsg = statsCompletionList.ErrMsg;
                        baseViewModel.FriendlyMsg = statsCompletionList.FriendlyMsg;
                    }
                }
                else
                {
                    baseViewModel.IsSuccess = false;
                    baseViewModel.ErrorMsg = group.ErrMsg;
                    baseViewModel.FriendlyMsg = group.FriendlyMsg;
                }
            }
            #endregion

            #region OK or FAIL
            if (baseViewModel.IsSuccess)
            {
                //Success Logging
                TraceHelper.TraceNonError(webContext, ProcName, "Success: " + baseViewModel.SuccessMsg);
                return Json(viewModelList);
            }
            else
            {
                //Error Logging
                TraceHelper.TraceError(webContext, ProcName, "Error: " + baseViewModel.ErrorMsg, null);
                // Errors go back as key=value strings inside DataSourceResult.Errors: the error
                // type, the procedure name, the friendly message and the raw error message, in
                // that order.
                List<string> errors = new List<string>();
                errors.Add("ERRORTYPE=AJAXWARNING");
                errors.Add("PROCNAME=" + ProcName);
                errors.Add("FriendlyMsg=" + baseViewModel.FriendlyMsg);
                errors.Add("ERRORMSG=" + baseViewModel.ErrorMsg);
                DataSourceResult errorResult = new DataSourceResult { Errors = errors };
                return Json(errorResult);
            }
            #endregion
        }

        /// <summary>
        /// Kendo read for the summary grid. It validates the parameters, resolves a search code
        /// from the mode and turns the checked statuses into a comma-separated id list. It then
        /// passes all of this to LoadMarkbookStatsSummary and maps each returned row according to
        /// groupBy.
        /// </summary>
        public ActionResult MarkbookStatsSummaryGrid_AjaxRead([DataSourceRequest]DataSourceRequest request, string mode, 
                                                                                                                    string modeID, 
                                                                                                                    string groupBy, 
                                                                                                                    string dueDays, 
                                                                                                                    bool completedChecked,
                                                                                                                    bool continuingChecked,
                                                                                                                    bool withdrawnChecked,
                                                                                                                    bool tempWithdrawnChecked,
                                                                                                                    bool transferredChecked,
                                                                                                                    int selectedGroupID = -1,
                                                                                                                    bool includeRelatedGroups = false)
        {

            #region Basic Init
            // set up the class name and the calling procedure name (to be passed to the custom handlers)
            String ProcName = ControllerExtensions.PathGet(this, _ClassName);

            // retrieve the web context for use below this point
            var webContext = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, ProcName, true);

            // set up the call type for any visual component calls
            OGWPermission.CallType callType = OGWPermission.CallType.Screen;

            // now set up a standard format return url
            string sRedirectUrl = "";

            // run the security access check
            if (!SecurityHelper.CheckUserAndPermission(webContext, this, ProcName, _StaffPermission))
            {
                sRedirectUrl = SecurityHelper.PermissionRedirectURL(this, _StaffPermission, callType);
                return JavaScript(sRedirectUrl);
            }

            // Product ok
            OGWPermission.Products productWebPlus = OGWPermission.Products.BrileDor;
            string systemSettingName = SystemSettingsHelper.SystemSettingName.WebPlusMarkbookDisplay.ToString();
            if (!SecurityHelper.CheckLicenceProductOk(webContext, this, ProcName, productWebPlus, systemSettingName))
            {
                sRedirectUrl = SecurityHelper.LicenceRedirectURL(this, OGWPermission.Products.BrileDor, callType);
                return JavaScript(sRedirectUrl);
            }

            // Academic Year Present - mandatory 
            string academicYear = SystemCache.GetSelectedYear();

            // Setup the session Params and MGR's
            ControllerExtensions.GetConnectionString(this);
            ConfigHelper.GetDataLoadTimeoutSeconds();
            string sid = SessionHelper.GetSessionId(webContext);

            var sessionParams = SessionHelper.GetSessionParams(webContext, TC.DALHelpers.MGRHelper.TimeoutTypes.Session);
            var groupMgr = new TeachingGroupsMGR(sessionParams);
            var markbookMaintMgr = new MarkBookMaintMGR(sessionParams);
            var courseMgr = new CourseMGR(sessionParams);
            #endregion

            var baseViewModel = new BaseViewModel();
            List<MarkbookStatsSummaryViewModel> viewModelList = new List<MarkbookStatsSummaryViewModel>();

            #region doCode
            //check param
            string code = "";
            string selectedItems = "";
            // The checks run in order and stop at the first failure: groupBy present, dueDays
            // present, then dueDays numeric. The search code is resolved only when all three pass.
            if (string.IsNullOrEmpty(groupBy))
            {
                baseViewModel.IsSuccess = false;
                baseViewModel.ErrorMsg = baseViewModel.FriendlyMsg = "Please select the GroupBy";
            }else if (string.IsNullOrEmpty(dueDays))
            {
                baseViewModel.IsSuccess = false;
                baseViewModel.ErrorMsg = baseViewModel.FriendlyMsg = "Please enter the DueDays";
            }
            else if (!dueDays.IsStringNumeric())
            {
                baseViewModel.IsSuccess = false;
                baseViewModel.ErrorMsg = baseViewModel.FriendlyMsg = "DueDays must be a Number";
            }
            else
            {
                // GROUP mode looks up selectedGroupID, not modeID. COURSE mode parses modeID as a
                // course id only when it is numeric. Every other mode passes modeID through
                // unchanged as the code. A failed lookup leaves code empty.
                if (mode.ToUpper() == "GROUP")
                {
                    var group = groupMgr.LoadGroupForID(academicYear, selectedGroupID);
                    if (group.Success)
                    {
                        code = group.GroupCode;
                    }
                }
                else if (mode.ToUpper() == "COURSE")
                {
                    if (modeID.IsStringNumeric())
                    {
                        int courseId = Convert.ToInt32(modeID);
                        var course = courseMgr.LoadCourseForID(academicYear, courseId);
                        if (course.Success)
                        {
                            code = course.CourseCode;
                        }
                    }
                }
                else
                {
                    //Learn Aim or Dept
                    code = modeID;
                }

                // An empty code stops the read here with a message, so the loader is never called
                // without a search code.
                if (string.IsNullOrEmpty(code))
                {
                    baseViewModel.IsSuccess = false;
                    baseViewModel.ErrorMsg = baseViewModel.FriendlyMsg = "SearchCode is Missing";
                }
                else {
                    // Each checked status appends its id: continuing 1, completed 2, withdrawn 3,
                    // transferred 4, temp withdrawn 6; no box maps to 5. Example: continuing and
                    // withdrawn checked give "1,3,", which the trim below turns into "1,3".
                    if (continuingChecked)
                    {
                        selectedItems += "1,";
                    }

                    if (completedChecked)
                    {
                        selectedItems += "2,";
                    }

                    if (withdrawnChecked)
                    {
                        selectedItems += "3,";
                    }

                    if (transferredChecked)
                    {
                        selectedItems += "4,";
                    }

                    if (tempWithdrawnChecked)
                    {
                        selectedItems += "6,";
                    }

                    // Removes the single trailing comma left after the last id. An empty string
                    // has none and stays empty for the test below.
                    if (selectedItems.EndsWith(","))
                    {
                        selectedItems = selectedItems.Substring(0, selectedItems.Length - 1);
                    }

                    // With no box checked, the read fails with a prompt instead of querying with
                    // an empty id list.
                    if (string.IsNullOrEmpty(selectedItems))
                    {
                        baseViewModel.IsSuccess = false;
                        baseViewModel.ErrorMsg = baseViewModel.FriendlyMsg = "Please select a Completion Filter";
                    }
                    else
                    {
                        baseViewModel.IsSuccess = true;
                    }
                }
            }
            #endregion


            #region call DAL and load the data
            // Reached with IsSuccess true only when groupBy, dueDays, code and selectedItems all
            // passed the checks above.
            if (baseViewModel.IsSuccess)
            {
                // dueDays is converted only after its IsStringNumeric check passed. The loader
                // receives mode as given, the resolved code, the id list, groupBy and
                // includeRelatedGroups, which is false when the client omits it. Only the first
                // table of the result is read.
                var yearResult = markbookMaintMgr.LoadMarkbookStatsSummary(academicYear, 
                                                                                mode, code, selectedItems, 
                                                                                groupBy, 
                                                                                Convert.ToInt32(dueDays), includeRelatedGroups);
                if (yearResult.Success)
                {
                    foreach (System.Data.DataRow dr in yearResult.Tables[0].Rows)
                    {
                        var vm = new MarkbookStatsSummaryViewModel();
                        // The comparison ignores case: "enrolment" maps each row per enrolment,
                        // and any other groupBy, GROUP included, maps it per group.
                        if (groupBy.ToUpper()== "ENROLMENT")
                        {
                            vm.CopyValues_Enrolment(dr);
                        }
                        else
                        {
                            vm.CopyValues_Group(dr);
                        }


                        // A single row that fails to copy stops the loop and turns the whole
                        // response into an error; rows already collected are not returned.
                        if (vm.IsSuccess)
                        {
                            viewModelList.Add(vm);
                        }
                        else
                        {
                            baseViewModel.IsSuccess = false;
                            baseViewModel.ErrorMsg = vm.ErrorMsg;
                            baseViewModel.FriendlyMsg = vm.FriendlyMsg;
                            break;
                        }
                    }
                }
                else
                {
                    baseViewModel.IsSuccess = false;
                    baseViewModel.ErrorMsg = yearResult.ErrMsg;
                    baseViewModel.FriendlyMsg = yearResult.FriendlyMsg;
                }

            }
            #endregion

            #region OK or FAIL
            if (baseViewModel.IsSuccess)
            {
                //Success Logging
                TraceHelper.TraceNonError(webContext, ProcName, "Success: " + baseViewModel.SuccessMsg);
                // ToDataSourceResult applies the Kendo request's paging, sorting and filtering to
                // the full list. MaxJsonLength is raised to int.MaxValue so the serializer's
                // length limit does not refuse a large result.
                var result = Json(viewModelList.ToDataSourceResult(request));
                result.MaxJsonLength = int.MaxValue;
                return result;
            }
            else
            {
                //Error Logging
                TraceHelper.TraceError(webContext, ProcName, "Error: " + baseViewModel.ErrorMsg, null);
                // Uses the same key=value error layout as the chart read.
                List<string> errors = new List<string>();
                errors.Add("ERRORTYPE=AJAXWARNING");
                errors.Add("PROCNAME=" + ProcName);
                errors.Add("FriendlyMsg=" + baseViewModel.FriendlyMsg);
                errors.Add("ERRORMSG=" + baseViewModel.ErrorMsg);
                DataSourceResult errorResult = new DataSourceResult { Errors = errors };
                return Json(errorResult);
            }
            #endregion
        }
        #endregion
        #endregion

        #region Private Supporting methods
        /// <summary>
        /// Get CourseId from Mode
        /// for a group the course of the group, for a course the course id itself, otherwise 0
        /// </summary>
        /// <param name="mode"></param>
        /// <param name="modeID"></param>
        /// <returns></returns>
        private int GetCourseIdFromMode(string mode, string modeID)
        {
            // set up the class name and the calling procedure name (to be passed to the custom handlers)
            String ProcName = ControllerExtensions.PathGet(this, _ClassName);

            // retrieve the web context for use below this point
            var webContext = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, ProcName, true);


            // Setup the session Params and MGR's
            var sessionParams = SessionHelper.GetSessionParams(webContext, TC.DALHelpers.MGRHelper.TimeoutTypes.Session);

            // Academic Year Present - mandatory 
            string academicYear = SystemCache.GetSelectedYear();

            ControllerExtensions.GetConnectionString(this);
            ConfigHelper.GetDataLoadTimeoutSeconds();
            string sid = SessionHelper.GetSessionId(webContext);

            // Stays 0 when modeID is empty, when the mode is neither GROUP nor COURSE, or when the
            // group lookup fails.
            int courseId = 0;

            if (!String.IsNullOrEmpty(modeID))
            {
                // The mode comparison ignores case. In GROUP mode modeID is a group id, and
                // Convert.ToInt32 throws a FormatException if it is not numeric.
                if (mode.ToUpper() == "GROUP")
                {
                    var groupMgr = new TeachingGroupsMGR(sessionParams);
                    var groupResult = groupMgr.LoadGroupForID(academicYear, Convert.ToInt32(modeID));
                    if (groupResult.Success)
                    {
                        // The course id is taken from the loaded group's result.
                        courseId = groupResult.CourseID;
                    }
                }
                else if (mode.ToUpper() == "COURSE")
                {
                    var courseMgr = new CourseMGR(sessionParams);
                    // In COURSE mode modeID is the course id itself and is not looked up; the same
                    // Convert.ToInt32 rule applies.
                    courseId = Convert.ToInt32(modeID);
                }
                else if (mode.ToUpper() == "LEARN")
                {
                    var learningAimMgr = new LearningAimMGR(sessionParams);
                }
                else if (mode.ToUpper() == "DEPT")
                {
                    var deptMgr = new DepartmentMGR(sessionParams);
                
                }
            }
            return courseId;
        }



        #endregion





    }
}
