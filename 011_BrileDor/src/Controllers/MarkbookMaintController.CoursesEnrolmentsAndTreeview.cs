/*
 * Answers the markbook maintenance page's AJAX calls for course lists, the students of a group
 * element, the groups an element's values can be copied to, and the course element tree. Every
 * action begins with the same gate. It names itself with PathGet, initialises the session context,
 * checks the staff permission and then the Markbook licence, and returns a redirect result at the
 * first failure. Past the gate, a BaseViewModel gathers IsSuccess and the messages, and that flag
 * picks the trace call and the shape of the JSON reply. Courses come from DataCache and element
 * and student data from MarkBookMaintMGR, while the tree view keeps the loaded course elements in
 * session between its top-level read and its child-node reads.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Web.Mvc;
using Kendo.Mvc.UI;
using Kendo.Mvc.Extensions;
using System.Dynamic;
using System.Data;
using System.IO.Compression;
using System.Text.RegularExpressions;
using BrileDor.BL.Extensions;
using TC.DAL.DataMGT;
using BrileDor.Models;
using TC.DAL.DataMGT.DTO;
using static TC.DAL.Utils.OGWPermission;
using BrileDor.Helpers;
using BrileDor.Cache;
using System.Web.UI.WebControls;
using System.Web;

namespace BrileDor.Controllers
{
    ///-----------------------------------------------------------------------------------------
    /// <summary>
    ///     This controller handles all data requests for MarkbookMaint page. </summary>
    /// <remarks>
    ///     <para>
    ///         This view and controller allows the user to: </para>
    ///     <para>
    ///         View Current Courses,
    ///         View Groups,
    ///         View Elements for selected Group, 
    ///         </para>
    /// </remarks>
    ///-----------------------------------------------------------------------------------------
    public partial class MarkbookMaintController : Controller
    {
        //00930  **************************************************************
        //00940  *              Courses                                        *
        //00970  **************************************************************
        //00980  **************************************************************
        //00990  *         LoadCourses
        //01000  **************************************************************
        [HttpPost]
        public ActionResult MarkbookMaint_LoadCoursesForYear_AjaxPost([DataSourceRequest] DataSourceRequest request, string academicYearID)
        ///-----------------------------------------------------------------------------------------
        /// <summary>
        ///     Get's the Courses for a particular Academic Year. </summary>
        /// <param name="academicYearID">
        ///     ID of the Academic Year to load. </param>
        ///-----------------------------------------------------------------------------------------
        {

            // The method name is used for tracing and is also the name the permission and licence
            // checks are made against, so it is taken before either check.
            string strMethodName = this.PathGet(_ClassName);

            // PerformInitFunctions returns the HttpContext that every later session, security,
            // cache and trace call in this action uses.
            System.Web.HttpContext objHttpContext = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, strMethodName, true);

            // intPermType is passed to both redirect helpers; this POST action uses Staff and
            // returns the redirect as JSON, while the grid reads below use AJAX and return it as
            // JavaScript.
            TC.DAL.Utils.OGWPermission.CallType intPermType = TC.DAL.Utils.OGWPermission.CallType.Staff;
            if (!SecurityHelper.CheckUserAndPermission(objHttpContext, this, strMethodName, _StaffPermission))
            {
                // A user without the staff permission gets only the redirect result, and nothing
                // is loaded.
                return Json(SecurityHelper.PermissionRedirectURL(this, _StaffPermission, intPermType));
            }

            TC.DAL.Utils.OGWPermission.Products licenceProduct = TC.DAL.Utils.OGWPermission.Products.Markbook;
            String strSettingName = BrileDor.Helpers.SystemSettingsHelper.SystemSettingName.WebPlusMarkbookDisplay.ToString();
            // The licence check runs only after the permission check passes, and it tests the
            // Markbook product together with the WebPlusMarkbookDisplay system setting.
            if (!SecurityHelper.CheckLicenceProductOk(objHttpContext, this, strMethodName, licenceProduct, strSettingName))
            {
                return Json(SecurityHelper.LicenceRedirectURL(this, (TC.DAL.Utils.OGWPermission.Products.Markbook), intPermType));
            }
            // Every path below sets IsSuccess one way or the other, and the final if reads only
            // that flag.
            BaseViewModel baseViewModel = new BaseViewModel();



            var MarkbookMaintCourseElementViewModel = new BaseViewModel();
            var listMarkbookMaintGroupElementsViewModel = new List<MarkbookMaintGroupElementsViewModel>();

            TeachingGroupsMGR teachingGroupsMGR = new TeachingGroupsMGR(SessionHelper.GetSessionParams(objHttpContext));
            List<CourseDTO> courseDTOList = null;
            // A null or empty year ends with an error before the cache is touched, so
            // courseDTOList stays null.
            if (string.IsNullOrEmpty(academicYearID))
            {
                baseViewModel.IsSuccess = false;
                baseViewModel.ErrorMsg = "AcademicYearID is Missing";
                baseViewModel.FriendlyMsg = "AcademicYearID is Missing";
            }
            else
            {

                // A null list from the cache counts as a failed load, but an empty list is still a
                // success and is reported as "Loaded 0 Courses".
                courseDTOList = DataCache.Courses.LoadCoursesForYear(objHttpContext, academicYearID, true);
                if (courseDTOList != null)
                {
                    baseViewModel.IsSuccess = true;
                    baseViewModel.SuccessMsg = string.Format("Loaded {0} Courses", courseDTOList.Count);
                }
                else
                {
                    baseViewModel.IsSuccess = false;
                    baseViewModel.ErrorMsg = "CourseList not Loaded";
                    baseViewModel.FriendlyMsg = "CourseList not Loaded";
                }


            }





            if (baseViewModel.IsSuccess)
            {
                TraceHelper.TraceNonError(objHttpContext, strMethodName, "Success: " + baseViewModel.SuccessMsg);
                // The success reply wraps the courses in an object with Success = true and the
                // list under TheCourse, so the client tests Success before reading the list.
                var jsonResult = Json(new { Success = true, TheCourse = courseDTOList });
                // Lifts the serializer's default length limit so that a large course list is not
                // rejected during serialization.
                jsonResult.MaxJsonLength = int.MaxValue;
                return jsonResult;
            }
            else
            {
                TraceHelper.TraceError(objHttpContext, strMethodName, "Error: " + baseViewModel.ErrorMsg);
                // Failure replies carry Success = false with the technical and friendly messages
                // and no list.
                var jsonResult = Json(new { Success = false, ErrMsg = baseViewModel.ErrorMsg, FriendlyMsg = baseViewModel.FriendlyMsg });
                jsonResult.MaxJsonLength = int.MaxValue;
                return jsonResult;
            }

        }

        /// <summary>
        /// This GET variant returns a bare course list, as a data source read expects, and can
        /// leave one course out.
        /// </summary>
        [HttpGet]
        public ActionResult MarkbookMaint_LoadCoursesForYear_AjaxRead([DataSourceRequest] DataSourceRequest request
            , string academicYearID, int excludeCourseID)
        ///-----------------------------------------------------------------------------------------
        /// <summary>
        ///     Get's the Courses for a particular Academic Year. </summary>
        /// <param name="academicYearID">
        ///     ID of the Academic Year to load. </param>
        /// <param name="excludeCourseID">
        ///     Optional ID of a Course just to exclude from the list. </param>
        ///-----------------------------------------------------------------------------------------
        {

            string strMethodName = this.PathGet(_ClassName);

            System.Web.HttpContext objHttpContext = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, strMethodName, true);

            TC.DAL.Utils.OGWPermission.CallType intPermType = TC.DAL.Utils.OGWPermission.CallType.Staff;
            if (!SecurityHelper.CheckUserAndPermission(objHttpContext, this, strMethodName, _StaffPermission))
            {
                // MVC refuses to return JSON to a GET request unless AllowGet is passed, and this
                // holds for the redirect replies as well as for the data.
                return Json(SecurityHelper.PermissionRedirectURL(this, _StaffPermission, intPermType), JsonRequestBehavior.AllowGet);
            }

            TC.DAL.Utils.OGWPermission.Products licenceProduct = TC.DAL.Utils.OGWPermission.Products.Markbook;
            String strSettingName = BrileDor.Helpers.SystemSettingsHelper.SystemSettingName.WebPlusMarkbookDisplay.ToString();
            if (!SecurityHelper.CheckLicenceProductOk(objHttpContext, this, strMethodName, licenceProduct, strSettingName))
            {
                return Json(SecurityHelper.LicenceRedirectURL(this, (TC.DAL.Utils.OGWPermission.Products.Markbook), intPermType), JsonRequestBehavior.AllowGet);
            }
            BaseViewModel baseViewModel = new BaseViewModel();



            var MarkbookMaintCourseElementViewModel = new BaseViewModel();
            var listMarkbookMaintGroupElementsViewModel = new List<MarkbookMaintGroupElementsViewModel>();

            // The list starts empty rather than null, so every reply below, the failure one
            // included, is a valid JSON array.
            List<CourseDTO> courseDTOList = new List<CourseDTO>();
            TeachingGroupsMGR teachingGroupsMGR = new TeachingGroupsMGR(SessionHelper.GetSessionParams(objHttpContext));
            if (string.IsNullOrEmpty(academicYearID))
            {
                baseViewModel.IsSuccess = false;
                baseViewModel.ErrorMsg = "AcademicYearID is Missing";
                baseViewModel.FriendlyMsg = "AcademicYearID is Missing";
            }
            else
            {

                var fullListCourseDTOList = DataCache.Courses.LoadCoursesForYear(objHttpContext, academicYearID, true);
                if (fullListCourseDTOList != null)
                {
                    foreach (var item in fullListCourseDTOList)
                    {
                        bool add = false;
                        // An excludeCourseID of zero or less keeps every course; otherwise only
                        // the course with that ID is dropped. For example, with courses 10, 12 and
                        // 15 and excludeCourseID 12, the reply holds 10 and 15.
                        if (excludeCourseID <= 0)
                        {
                            add = true;
                        }
                        else if (excludeCourseID == item.ID)
                        {
                            add = false;
                        }
                        else
                        {
                            add = true;
                        }

                        if (add)
                        {
                            courseDTOList.Add(item);
                        }
                    }

                    baseViewModel.IsSuccess = true;
                    // The count in this message is taken after the excluded course has been
                    // removed.
                    baseViewModel.SuccessMsg = string.Format("Loaded {0} Courses", courseDTOList.Count);
                }
                else
                {
                    baseViewModel.IsSuccess = false;
                    baseViewModel.ErrorMsg = "CourseList not Loaded";
                    baseViewModel.FriendlyMsg = "CourseList not Loaded";
                }


            }





            if (baseViewModel.IsSuccess)
            {
                TraceHelper.TraceNonError(objHttpContext, strMethodName, "Success: " + baseViewModel.SuccessMsg);
                return Json(courseDTOList, JsonRequestBehavior.AllowGet);
            }
            else
            {
                TraceHelper.TraceError(objHttpContext, strMethodName, "Error: " + baseViewModel.ErrorMsg);
                // A failure returns the same empty array as a success would, so the grid shows no
                // rows, and the error appears only in the trace.
                return Json(courseDTOList, JsonRequestBehavior.AllowGet);
            }

        }

        //01160  **************************************************************
        //01170  *              Enrolment Elements                             *
        //01190  **************************************************************
        //01200  **************************************************************
        //01210  *         LoadEnrolmentElementStudents
        //01220  **************************************************************
        [HttpPost]
        public ActionResult MarkbookMaint_EnrolmentElementStudents_AjaxRead(
              [DataSourceRequest] DataSourceRequest request
            , int selectedGroupID
            , int groupElementID
            , bool completedChecked, bool continuingChecked
            , bool withdrawnChecked, bool tempWithdrawnChecked, bool transferredChecked
            )
        ///-----------------------------------------------------------------------------------------
        /// <summary>
        ///     Get's Data for GridView of the GroupElement Students, filtered by completion status. </summary>
        /// <param name="selectedGroupID">
        ///     ID of the Group to load. </param>
        /// <param name="groupElementID">
        ///     ID of the GroupElement to load. </param>
        ///-----------------------------------------------------------------------------------------
        {

            string strMethodName = this.PathGet(_ClassName);

            System.Web.HttpContext objHttpContext = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, strMethodName, true);

            // Grid reads use CallType.AJAX, and their redirect replies go back as JavaScript
            // rather than JSON.
            TC.DAL.Utils.OGWPermission.CallType intPermType = TC.DAL.Utils.OGWPermission.CallType.AJAX;
            if (!SecurityHelper.CheckUserAndPermission(objHttpContext, this, strMethodName, _StaffPermission))
            {
                return JavaScript(SecurityHelper.PermissionRedirectURL(this, _StaffPermission, intPermType));
            }

            TC.DAL.Utils.OGWPermission.Products licenceProduct = TC.DAL.Utils.OGWPermission.Products.Markbook;
            String strSettingName = BrileDor.Helpers.SystemSettingsHelper.SystemSettingName.WebPlusMarkbookDisplay.ToString();
            if (!SecurityHelper.CheckLicenceProductOk(objHttpContext, this, strMethodName, licenceProduct, strSettingName))
            {
                return JavaScript(SecurityHelper.LicenceRedirectURL(this, (TC.DAL.Utils.OGWPermission.Products.Markbook), intPermType));
            }
            BaseViewModel baseViewModel = new BaseViewModel();

            var list = new List<MarkbookMaintGroupElementStudentDTO>();

            // Student data is loaded only when SystemCache has a selected academic year.
            if (string.IsNullOrEmpty(SystemCache.GetSelectedYear()))
            {
                baseViewModel.IsSuccess = false;
                baseViewModel.ErrorMsg = baseViewModel.FriendlyMsg = _MissingAcademicYearMsg;
            }
            else
            {

                var sessionParams = SessionHelper.GetSessionParams(objHttpContext);

                // groupElementID is tested before selectedGroupID, so when both are missing only
                // the GroupElement message is reported.
                if (groupElementID <= 0)
                {
                    baseViewModel.IsSuccess = false;
                    baseViewModel.ErrorMsg = baseViewModel.FriendlyMsg = "GroupElement ID is Missing";
                }

                else if (selectedGroupID <= 0)
                {
                    baseViewModel.IsSuccess = false;
                    baseViewModel.ErrorMsg = baseViewModel.FriendlyMsg = "Group ID is Missing";
                }

                else
                {
                    // The manager loads all students of the element for the group, and the
                    // completion-status filtering is done here rather than in the query.
                    MarkbookMaintGroupElementStudentListDTO dto = (new MarkBookMaintMGR(sessionParams)).LoadGroupElementStudentData(selectedGroupID, groupElementID);

                    // On failure, the manager's own error and friendly messages are passed through
                    // unchanged.
                    if (dto.Success)
                    {
                        foreach (var item in dto.DTOlist)
                        {

                            bool add = false;

                            // The status is upper-cased and trimmed so that the comparisons below
                            // ignore case and padding. Statuses containing COMPLETE or TRANSFER
                            // match by substring, while the others must match exactly; for
                            // example, "Completed " becomes "COMPLETED" and is kept when
                            // completedChecked is true.
                            string tmpStatus = item.CompletionDescription.ToUpper().Trim();
                            // Each branch tests the status and its checkbox together. A row is
                            // therefore kept only when its status matches a branch whose box is
                            // ticked, and with every box unticked the list comes back empty.
                            if (tmpStatus.Contains("COMPLETE") & completedChecked)
                            {
                                add = true;
                            }
                            else if (tmpStatus == "CONTINUING" & continuingChecked)
                            {
                                add = true;
                            }
                            else if (tmpStatus == "WITHDRAWN" & withdrawnChecked)
                            {
                                add = true;
                            }
                            else if (tmpStatus == "TEMP WITHDRAWN" & tempWithdrawnChecked)
                            {
                                add = true;
                            }
                            else if (tmpStatus.Contains("TRANSFER") & transferredChecked)
                            {
                                add = true;
                            }
                            else
                            {
                                add = false;
                            }
                            if (add)
                            {
                                list.Add(item);
                            }
                        }


                        baseViewModel.IsSuccess = true;
                        // This count is dto.DTOlist.Count, the number of rows the manager returned
                        // before the status filter.
                        baseViewModel.SuccessMsg = string.Format("Loaded {0} GroupElementStudent records", dto.DTOlist.Count);
                    }
                    else
                    {
                        baseViewModel.IsSuccess = false;
                        baseViewModel.ErrorMsg = dto.ErrMsg;
                        baseViewModel.FriendlyMsg = dto.FriendlyMsg;
                    }
                }
            }

            if (baseViewModel.IsSuccess)
            {
                TraceHelper.TraceNonError(objHttpContext, strMethodName, "Success: " + baseViewModel.SuccessMsg);
                // ToDataSourceResult applies the grid's paging, sorting and filtering from request
                // to the list that has already been filtered by status.
                var jsonResult = Json(list.ToDataSourceResult(request));
                jsonResult.MaxJsonLength = int.MaxValue;
                return jsonResult;
            }
            else
            {

                TraceHelper.TraceError(objHttpContext, strMethodName, "Error: " + baseViewModel.ErrorMsg);
                // Errors go back as KEY=value strings inside DataSourceResult.Errors, which the
                // Kendo data source raises as an error event instead of binding rows.
                List<string> lstErrors = new List<string>() { "ERRORTYPE=AJAXWARNING", $"PROCNAME={strMethodName}", $"FriendlyMsg={baseViewModel.FriendlyMsg}", $"ERRORMSG={baseViewModel.ErrorMsg}" };
                DataSourceResult result = new DataSourceResult() { Errors = lstErrors };
                return Json(result);
            }

        }

        /// <summary>
        /// Builds one row for each other group on the selected group's course, saying whether the
        /// posted element values can be copied there and, if not, why. The posted dates and staff
        /// ID are the source group's values, and a field is listed for copying only where the
        /// target's value is empty.
        /// </summary>
        [HttpPost]
        public ActionResult MarkbookMaint_CopyToAllGroups_AjaxRead(
              [DataSourceRequest] DataSourceRequest request
            , int selectedGroupID
            , int rowID
            , DateTime? dateSet
            , DateTime? dateExpected
            , DateTime? resubmissionLaunch
            , DateTime? resubmissionHandIn
            , DateTime? retakeLaunch
            , DateTime? retakeHandIn
            , int staffID
            )
        ///-----------------------------------------------------------------------------------------
        /// <summary>
        ///     Get's the other Groups of the selected Group's Course and whether the Element values can be copied to each. </summary>
        /// <param name="selectedGroupID">
        ///     ID of the Group the values are copied from. </param>
        /// <param name="rowID">
        ///     ID of the Course Element to copy. </param>
        ///-----------------------------------------------------------------------------------------
        {

            string strMethodName = this.PathGet(_ClassName);

            System.Web.HttpContext objHttpContext = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, strMethodName, true);

            TC.DAL.Utils.OGWPermission.CallType intPermType = TC.DAL.Utils.OGWPermission.CallType.AJAX;
            if (!SecurityHelper.CheckUserAndPermission(objHttpContext, this, strMethodName, _StaffPermission))
            {
                return JavaScript(SecurityHelper.PermissionRedirectURL(this, _StaffPermission, intPermType));
            }

            TC.DAL.Utils.OGWPermission.Products licenceProduct = TC.DAL.Utils.OGWPermission.Products.Markbook;
            String strSettingName = BrileDor.Helpers.SystemSettingsHelper.SystemSettingName.WebPlusMarkbookDisplay.ToString();
            if (!SecurityHelper.CheckLicenceProductOk(objHttpContext, this, strMethodName, licenceProduct, strSettingName))
            {
                return JavaScript(SecurityHelper.LicenceRedirectURL(this, (TC.DAL.Utils.OGWPermission.Products.Markbook), intPermType));
            }
            
            BaseViewModel baseViewModel = new BaseViewModel();

            var list = new List<MarkbookMaintCopyToGroupViewModel>();

            if (string.IsNullOrEmpty(SystemCache.GetSelectedYear()))
            {
                baseViewModel.IsSuccess = false;
                baseViewModel.ErrorMsg = baseViewModel.FriendlyMsg = _MissingAcademicYearMsg;
            }
            else
            {


                var markBookMaintMGR = new MarkBookMaintMGR(SessionHelper.GetSessionParams(objHttpContext));


                // The logged-on staff ID is checked below against each group's staff assignment.
                var loggedOnStaffID = DataHelper.GetLoggedOnStaffId(objHttpContext);

                bool canEditAll = false;
                // Markbook administrators may copy to any group of the course; other staff may
                // copy only to groups they are assigned to.
                if (CanAdministerMarkbook(objHttpContext))
                {
                    canEditAll = true;
                }

                // Each flag is true when its posted value is absent, meaning null or
                // DateTime.MinValue, or a staff ID of zero or less. A false flag means the source
                // group supplies a value for that field.
                bool hasDateSet = !dateSet.HasValue || dateSet == DateTime.MinValue;
                bool hasDateExpected = !dateExpected.HasValue || dateExpected == DateTime.MinValue;
                bool hasResubmisLaunch = !resubmissionLaunch.HasValue || resubmissionLaunch == DateTime.MinValue;
                bool hasResubmisHandIn = !resubmissionHandIn.HasValue || resubmissionHandIn == DateTime.MinValue;
                bool hasRetakeLaunch = !retakeLaunch.HasValue || retakeLaunch == DateTime.MinValue;
                bool hasRetakeHandIn = !retakeHandIn.HasValue || retakeHandIn == DateTime.MinValue;
                bool hasStaffID = staffID <= 0;

                int courseID = 0;

                // courseID stays 0 when no group is selected or when the group DTO reports
                // failure, and that leads to the "Course not found for Group" error.
                if (selectedGroupID > 0)
                {
                    TeachingGroupDTO group = SessionHelper.GetGroupDTO(objHttpContext, selectedGroupID);
                    if (group.Success)
                    {
                        courseID = group.CourseID;
                    }
                }

                if (courseID > 0)
                {

                    // Every group of the course is loaded; rows are then built for all of them
                    // except the selected one.
                    List<TeachingGroupDTO> groupsList = DataHelper.LoadGroupsForCourse(objHttpContext, courseID);

                    foreach (var groupDTO in groupsList)
                    {
                        if (groupDTO.GroupID != selectedGroupID) //this current group
                        {
                            var listItem = new MarkbookMaintCopyToGroupViewModel();
                            listItem.ID = groupDTO.GroupID;
                            listItem.GroupCode = groupDTO.GroupCode;

                            // The assignment is looked up for each group, and the | then grants
                            // access through either administration rights or that assignment.
                            bool hasEditAccess = DataHelper.IsStaffAssignedToGroup(objHttpContext, groupDTO.GroupID, loggedOnStaffID);

                            if (canEditAll | hasEditAccess)
                            {

                                // IsGroupEditable starts as false, and only the field comparison
                                // below can set it to true. If no element of the group has the ID
                                // rowID, the row keeps false with no reason text.
                                listItem.IsGroupEditable = false;

                                //load all elements for the group
                                var courseElementDTOList = markBookMaintMGR.LoadGroupElementData(courseID, groupDTO.GroupID);




                                // The group's elements are searched for the course element rowID.
                                // A GroupElementID above zero marks the element as allocated to
                                // that group.
                                foreach (var item in courseElementDTOList.DTOlist)
                                {
                                    if (item.ID == rowID)
                                    {



                                        if (item.GroupElementID > 0) //assigned to this group
                                        {
                                            bool elementHasChanges = false;

                                            // A target element counts as having changes when at
                                            // least one of its six dates is DateTime.MinValue or
                                            // it has no staff ID above zero. An element with all
                                            // seven fields filled is reported as complete.
                                            if (item.DateSet == DateTime.MinValue ||
                                                item.DateExpected == DateTime.MinValue ||
                                                item.ResubmissionLaunch == DateTime.MinValue ||
                                                item.ResubmissionHandIn == DateTime.MinValue ||
                                                item.RetakeLaunch == DateTime.MinValue ||
                                                item.RetakeHandIn == DateTime.MinValue ||
                                                item.StaffID <= 0)
                                            {
                                                elementHasChanges = true;
                                            }

                                            if (elementHasChanges)
                                            {
                                                // Only staff, DateSet and DateExpected decide the
                                                // "no values" case. When none of those three is
                                                // posted, the row is not editable even if
                                                // resubmission or retake dates were posted.
                                                if (hasStaffID & hasDateSet & hasDateExpected)
                                                {
                                                    listItem.IsGroupEditable = false;
                                                    listItem.ReasonNotEditable = "There are no Values to Copy";
                                                }
                                                else
                                                {
                                                    // A field is listed when the target's value is empty
                                                    // and the source posted one. For example, if the
                                                    // source posts DateSet only and the target has
                                                    // DateSet MinValue and StaffID 5, only the DateSet
                                                    // check passes, giving an editable row with "Fields
                                                    // to be updated: DateSet ".
                                                    bool hasSingleChange = false;
                                                    string fieldsToBeCopied = "";
                                                    if (item.DateSet == DateTime.MinValue && hasDateSet == false)
                                                    {
                                                        hasSingleChange = true;
                                                        fieldsToBeCopied += "DateSet ";
                                                    }
                                                    if (item.DateExpected == DateTime.MinValue && hasDateExpected == false)
                                                    {
                                                        hasSingleChange = true;
                                                        fieldsToBeCopied += "DateExpected ";
                                                    }
                                                    if (item.ResubmissionLaunch == DateTime.MinValue && hasResubmisLaunch == false)
                                                    {
                                                        hasSingleChange = true;
                                                        fieldsToBeCopied += "ResubmissionLaunch ";
                                                    }
                                                    if (item.ResubmissionHandIn == DateTime.MinValue && hasResubmisHandIn == false)
                                                    {
                                                        hasSingleChange = true;
                                                        fieldsToBeCopied += "ResubmissionHandIn ";
                                                    }
                                                    if (item.RetakeLaunch == DateTime.MinValue && hasRetakeLaunch == false)
                                                    {
                                                        hasSingleChange = true;
                                                        fieldsToBeCopied += "RetakeLaunch ";
                                                    }
                                                    if (item.RetakeHandIn == DateTime.MinValue && hasRetakeHandIn == false)
                                                    {
                                                        hasSingleChange = true;
                                                        fieldsToBeCopied += "RetakeHandIn ";
                                                    }
                                                    if (item.StaffID <= 0 & hasStaffID == false)
                                                    {
                                                        hasSingleChange = true;
                                                        fieldsToBeCopied += "Staff ";
                                                    }
                                                    // If no posted value lands on an empty target field,
                                                    // copying would change nothing, so the row is not
                                                    // editable.
                                                    if (hasSingleChange)
                                                    {
                                                        listItem.IsGroupEditable = true;
                                                        listItem.ReasonNotEditable = "Fields to be updated: " + fieldsToBeCopied;
                                                    }
                                                    else
                                                    {
                                                        listItem.IsGroupEditable = false;
                                                        listItem.ReasonNotEditable = "There are no empty values for this Group";
                                                    }
                                                }

                                            }
                                            else
                                            {
                                                listItem.IsGroupEditable = false;
                                                listItem.ReasonNotEditable = "All values are entered for this Group";
                                            }
                                        }
                                        else
                                        {
                                            listItem.IsGroupEditable = false;
                                            listItem.ReasonNotEditable = "The Element is not Allocated to this Group";
                                        }




                                        // Only the first element with ID rowID is examined,
                                        // because the loop stops here.
                                        break;
                                    }
                                }






                            }
                            else
                            {
                                listItem.IsGroupEditable = false;
                                listItem.ReasonNotEditable = "You are Not assigned to this Group";
                            }
                            // Each group other than the selected one gets a row, editable or not,
                            // so the client can show why a group is excluded.
                            list.Add(listItem);
                        }
                    }
                    // Reaching this point counts as success even when the course has no other
                    // groups, in which case the list is empty.
                    baseViewModel.IsSuccess = true;
                    baseViewModel.ErrorMsg = baseViewModel.FriendlyMsg = string.Format("{0} CopyTo Groups Loaded", list.Count);



                }
                else
                {
                    baseViewModel.IsSuccess = false;
                    baseViewModel.ErrorMsg = baseViewModel.FriendlyMsg = "Course not found for Group";
                }
            }





            if (baseViewModel.IsSuccess)
            {
                TraceHelper.TraceNonError(objHttpContext, strMethodName, "Success: " + baseViewModel.SuccessMsg);
                var jsonResult = Json(list.ToDataSourceResult(request));
                jsonResult.MaxJsonLength = int.MaxValue;
                return jsonResult;
            }
            else
            {
                TraceHelper.TraceError(objHttpContext, strMethodName, "Error: " + baseViewModel.ErrorMsg);
                List<string> lstErrors = new List<string>() { "ERRORTYPE=AJAXWARNING", $"PROCNAME={strMethodName}", $"FriendlyMsg={baseViewModel.FriendlyMsg}", $"ERRORMSG={baseViewModel.ErrorMsg}" };
                DataSourceResult result = new DataSourceResult() { Errors = lstErrors };
                return Json(result);
            }

        }

        /// <summary>
        /// Serves the element tree view one level at a time. A call without id loads the whole
        /// course tree and caches it in session, and each later call with a node id reads that
        /// cache to return the node's children.
        /// </summary>
        [HttpGet]
        public JsonResult MarkbookMaint_LoadElementTreeview_AjaxRead(int? id, int courseID, bool includeInactive)
        {

            string strMethodName = this.PathGet(_ClassName);

            System.Web.HttpContext objHttpContext = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, strMethodName, true);

            MarkbookMaintCourseElementListDTO dto = null;

            // A call without id is the top-level read, and it is the only one that queries the
            // manager. It stores the full course element list under MARKBOOKMAINT_TREEVIEW_DATA
            // for the child reads that follow.
            if (!id.HasValue)
            {
                dto = (new MarkBookMaintMGR(SessionHelper.GetSessionParams(objHttpContext))).LoadCourseElementTreeData(courseID, includeInactive);
                objHttpContext.Session["MARKBOOKMAINT_TREEVIEW_DATA"] = dto;
            }
            else
            {
                // Child reads depend on an earlier top-level read in the same session. A missing
                // entry gives null here, which GetMarkbookMaintTreeviewData treats as an empty
                // list, so the node shows no children. Because the key is fixed, a top-level read
                // for another course replaces the data for all later child reads.
                dto = (MarkbookMaintCourseElementListDTO)objHttpContext.Session["MARKBOOKMAINT_TREEVIEW_DATA"];
            }

            // One URL is built here with a placeholder, and GetMarkbookMaintTreeviewData puts each
            // node's element type ID in place of ELEMENT_TYPE_TOKEN, so Url.Action runs once
            // rather than once per node.
            string imageURL = Url.Action("MarkbookMaint_ElementTypesImage_AjaxRead", "MarkbookMaint", new { extraParams = "ELEMENT_TYPE_TOKEN" });
            // The nodes are the direct children of id, or, for the top level, the elements whose
            // DirectParentID is zero or less, each named by its code and description. HasChildren
            // is sent as false and Expanded and Selected as true for every node, while the
            // computed child flag travels as HasChildren2.
            var list = GetMarkbookMaintTreeviewData(dto, id, imageURL)
                .Select(item => new
                {
                    //original int   ID AS CourseElementID,
                    ID = item.ID,
                    //original ,varchar(50) ElemName
                    Name = item.Name,
                    //original ,varchar(50) ElemType
                    //original, int ElemLevel
                    ElementTypeName = item.ElementTypeName,
                    ElementLevel = item.ElementLevel,
                    //original ,varchar(50) ParentElement
                    ParentElementTypeName = item.ParentElementTypeName,
                    HasChildren = false,
                    Expanded = true,
                    Selected = true,
                    ImageUrl = item.ImageUrl,
                    HasChildren2 = item.HasChildren
                });


            // AllowGet is required because this read is an HTTP GET.
            return Json(list, JsonRequestBehavior.AllowGet);
        }
    }
}
