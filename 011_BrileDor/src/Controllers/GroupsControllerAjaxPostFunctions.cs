/*
 * Handles the AJAX posts behind a teaching-groups screen: saving a group's staff and student
 * lists, letting the caller toggle their own staff allocation, searching enrolments to add to a
 * group, and loading the staff assigned to a group. Each action first initialises the session
 * context and checks the staff permission, returning a JavaScript redirect when that fails. It
 * then runs a chain of checks and a manager call, each gated on viewModel.IsSuccess, so the first
 * failure fixes the messages and every later step is skipped. The selected academic year comes
 * from SystemCache and the caller's identity from the login details held in that context. The
 * outcome is traced and returned as JSON, whose shape differs between actions.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Data.SqlClient;
using System.Web;
using System.Web.Mvc;

using BrileDor.BL.Extensions;
using Kendo.Mvc.UI;
using BrileDor.Models;
using BrileDor.Helpers;
using BrileDor.Cache;
using System.Web.Routing;
using TC.DAL.DataMGT;
using TC.DAL.DataMGT.DTO;
using static TC.DAL.Utils.OGWPermission;
using TC.DALHelpers;

namespace BrileDor.Controllers
{
    public partial class GroupsController : Controller
    {
        #region Ajax Post Functions

        /// <summary>
        /// Checks, in order, the group ID, the data type, the selected year and the caller's staff
        /// ID. It then passes listOfStaffAssigned to the manager's SaveStaffAllocation as the raw
        /// string, under the login's UserId. On success it returns the refreshed group counters in
        /// Cargo.
        /// </summary>
        [ValidateAntiForgeryToken]
        [HttpPost]
        public ActionResult SaveStaffAllocation_AjaxPost(string typeOfData, int groupID, string listOfStaffAssigned)
        {
            string requestURL = this.PathGet(_ClassName);

            // The context returned here is what the permission check and every later session,
            // login and trace call receive.
            HttpContext hcontext = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, requestURL, true, "", "");
            if (!SecurityHelper.CheckUserAndPermission(hcontext, this, requestURL, _StaffPermission))
            {
                // An Ajax caller gets a JavaScript result built for CallType.Ajax rather than a
                // redirect, so a failed check never reaches the JSON path.
                return JavaScript(SecurityHelper.PermissionRedirectURL(this, _StaffPermission, CallType.Ajax));
            }

            BaseViewModel viewModel = new BaseViewModel();

            string connectionString = this.GetConnectionString();

            // Zero and negative IDs are rejected before typeOfData is read. With a positive ID, a
            // null typeOfData throws NullReferenceException at ToUpper.
            if (groupID <= 0)
            {
                viewModel.IsSuccess = false;
                viewModel.ErrorMsg = viewModel.FriendlyMsg = "Group ID is Missing'";
            }
            else
            {
                // Upper-casing once makes the match case-insensitive, so 'maths' and 'Maths' both
                // become MATHS and pass. Any value outside the five listed ones, such as
                // 'SCIENCE', fails.
                string typeData = typeOfData.ToUpper();
                if (typeData == "ALL" ||
                    typeData == "VA" || typeData == "ENGLISH" || typeData == "MATHS" || typeData == "PASTORAL")
                {
                    viewModel.IsSuccess = true;
                }
                else
                {
                    viewModel.IsSuccess = false;
                    viewModel.ErrorMsg = viewModel.FriendlyMsg = "Type of Data is Invalid";
                }
            }

            // Every later block is gated on IsSuccess, so only the first failure's message
            // survives. For example, an invalid type leaves 'Type of Data is Invalid' and the year
            // is never read.
            if (viewModel.IsSuccess)
            {
                if (string.IsNullOrEmpty(SystemCache.GetSelectedYear()))
                {
                    viewModel.IsSuccess = false;
                    viewModel.ErrorMsg = viewModel.FriendlyMsg = _MissingAcademicYearMsg;
                }
            }

            // userId stays -1 whenever an earlier check failed, but the save block is then
            // skipped, so -1 never reaches the manager.
            int userId = -1;
            if (viewModel.IsSuccess)
            {
                UserDetsDTO loginDets = SecurityHelper.GetUserLoginDetails(hcontext);

                string sStaffID = loginDets.StaffID;
                if (string.IsNullOrEmpty(sStaffID))
                {
                    viewModel.IsSuccess = false;
                    viewModel.FriendlyMsg = viewModel.ErrorMsg = _MissingStaffIdMsg;
                }
                else
                {
                    // The save runs under the login's UserId, not under the staff ID. The staff ID
                    // must still be present and numeric, because Convert.ToInt32 throws
                    // FormatException for text such as 'abc'.
                    userId = loginDets.UserId;
                    int iStaffID = Convert.ToInt32(sStaffID);
                }
            }

            if (viewModel.IsSuccess)
            {
                // Uses the DataSave timeout type for the session parameters, while the reads
                // elsewhere in this controller use DataRead or SearchesFast.
                TeachingGroupsMGR tgMGR = new TeachingGroupsMGR(SessionHelper.GetSessionParams(hcontext, MGRHelper.TimeoutTypes.DataSave));
                BaseDTO dtoResult = tgMGR.SaveStaffAllocation(userId, groupID, listOfStaffAssigned);
                if (dtoResult.Success)
                {
                    viewModel.IsSuccess = true;

                    // Cargo is filled only after a successful save, so the client gets updated
                    // counters in the same response.
                    viewModel.Cargo = UpdateGroupCounters(hcontext);
                }
                else
                {
                    // Manager failure messages are copied across unchanged: FriendlyMsg for
                    // display and ErrMsg for the trace.
                    viewModel.IsSuccess = false;
                    viewModel.FriendlyMsg = dtoResult.FriendlyMsg;
                    viewModel.ErrorMsg = dtoResult.ErrMsg;
                }
            }

            if (viewModel.IsSuccess)
            {
                TraceHelper.TraceNonError(hcontext, requestURL, "Success: " + viewModel.SuccessMsg);
                return Json(viewModel, JsonRequestBehavior.AllowGet);
            }
            else
            {
                // A failure writes the combined text to both the non-error and the error trace,
                // for example 'Type of Data is Invalid Error=Type of Data is Invalid'. The same
                // model shape is returned as on success, so the client decides by IsSuccess.
                string msg = viewModel.FriendlyMsg + " Error=" + viewModel.ErrorMsg;
                TraceHelper.TraceNonError(hcontext, requestURL, msg);
                TraceHelper.TraceError(hcontext, requestURL, msg);

                return Json(viewModel, JsonRequestBehavior.AllowGet);
            }
        }

        /// <summary>
        /// Runs the same chain as the staff save, with two differences. The user ID is the login's
        /// StaffID parsed to an int, and the selected year is passed to SaveGroupStudents along
        /// with the raw listOfStudentsAssigned string.
        /// </summary>
        [ValidateAntiForgeryToken]
        [HttpPost]
        public ActionResult SaveGroupStudents_AjaxPost(string typeOfData, int groupID, string listOfStudentsAssigned)
        {
            string requestURL = this.PathGet(_ClassName);

            HttpContext hcontext = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, requestURL, true, "", "");
            if (!SecurityHelper.CheckUserAndPermission(hcontext, this, requestURL, _StaffPermission))
            {
                return JavaScript(SecurityHelper.PermissionRedirectURL(this, _StaffPermission, CallType.Ajax));
            }

            BaseViewModel viewModel = new BaseViewModel();

            string connectionString = this.GetConnectionString();

            if (groupID <= 0)
            {
                viewModel.IsSuccess = false;
                viewModel.ErrorMsg = viewModel.FriendlyMsg = "Group ID is Missing'";
            }
            else
            {
                string typeData = typeOfData.ToUpper();
                if (typeData == "ALL" ||
                    typeData == "VA" || typeData == "ENGLISH" || typeData == "MATHS" || typeData == "PASTORAL")
                {
                    viewModel.IsSuccess = true;
                }
                else
                {
                    viewModel.IsSuccess = false;
                    viewModel.ErrorMsg = viewModel.FriendlyMsg = "Type of Data is Invalid";
                }
            }

            // The year is kept in a local because the save call needs it. It is still empty only
            // on paths where the save is skipped.
            string academicYear = "";
            if (viewModel.IsSuccess)
            {
                academicYear = SystemCache.GetSelectedYear();
                if (string.IsNullOrEmpty(academicYear))
                {
                    viewModel.IsSuccess = false;
                    viewModel.ErrorMsg = viewModel.FriendlyMsg = _MissingAcademicYearMsg;
                }
            }

            string sStaffID = "";
            int userId = -1;
            if (viewModel.IsSuccess)
            {
                sStaffID = SecurityHelper.GetUserLoginDetails(hcontext).StaffID;
                if (string.IsNullOrEmpty(sStaffID))
                {
                    viewModel.IsSuccess = false;
                    viewModel.FriendlyMsg = viewModel.ErrorMsg = _MissingStaffIdMsg;
                }
                else
                {
                    // Here the user ID is the numeric StaffID, so a StaffID of '1234' gives 1234.
                    // A non-numeric value throws FormatException.
                    userId = Convert.ToInt32(sStaffID);
                }
            }

            if (viewModel.IsSuccess)
            {
                int commandTimeout = ConfigHelper.GetDataSaveTimeoutSeconds();
                string sessionID = SessionHelper.GetSessionId(hcontext);
                string userName = SecurityHelper.GetUserName(hcontext);

                // Convert.ToInt32 on an int returns the same value, so iUserID always equals
                // userId.
                int iUserID = Convert.ToInt32(userId);

                TeachingGroupsMGR tgMGR = new TeachingGroupsMGR(SessionHelper.GetSessionParams(hcontext, MGRHelper.TimeoutTypes.DataSave));
                BaseDTO dtoResult = tgMGR.SaveGroupStudents(academicYear, iUserID, groupID, listOfStudentsAssigned);
                if (dtoResult.Success)
                {
                    //clear the session
                    hcontext.Session[_SessionKeyStudentBeingEditedVA] = null;
                    // Both student-being-edited session entries are cleared only after a
                    // successful save. A failed save leaves them in place.
                    hcontext.Session[_SessionKeyStudentBeingEditedEM] = null;
                    viewModel.IsSuccess = true;
                }
                else
                {
                    viewModel.IsSuccess = false;
                    viewModel.FriendlyMsg = dtoResult.FriendlyMsg;
                    viewModel.ErrorMsg = dtoResult.ErrMsg;
                }
            }

            if (viewModel.IsSuccess)
            {
                TraceHelper.TraceNonError(hcontext, requestURL, "Success: " + viewModel.SuccessMsg);
                return Json(viewModel, JsonRequestBehavior.AllowGet);
            }
            else
            {
                // Failures are traced and returned the same way as in the staff save.
                string msg = viewModel.FriendlyMsg + " Error=" + viewModel.ErrorMsg;
                TraceHelper.TraceNonError(hcontext, requestURL, msg);
                TraceHelper.TraceError(hcontext, requestURL, msg);

                return Json(viewModel, JsonRequestBehavior.AllowGet);
            }
        }

        /// <summary>
        /// Flips the caller's own allocation on a group, and only when four conditions hold. The
        /// posted staffID must equal the caller's parsed StaffID, the group must load, and the
        /// caller must not be its owner. The toggle then has to succeed before the counters are
        /// refreshed into Cargo.
        /// </summary>
        [ValidateAntiForgeryToken]
        [HttpPost]
        public ActionResult ToggleStaffAllocation_AjaxPost(int staffID, int groupID)
        {
            string requestURL = this.PathGet(_ClassName);

            HttpContext hcontext = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, requestURL, true, "", "");
            if (!SecurityHelper.CheckUserAndPermission(hcontext, this, requestURL, _StaffPermission))
            {
                return JavaScript(SecurityHelper.PermissionRedirectURL(this, _StaffPermission, CallType.Ajax));
            }

            BaseViewModel viewModel = new BaseViewModel();

            string connectionString = this.GetConnectionString();

            // This action takes no data type, so a positive group ID alone sets the model to
            // success.
            if (groupID <= 0)
            {
                viewModel.IsSuccess = false;
                viewModel.ErrorMsg = viewModel.FriendlyMsg = "Group ID is Missing'";
            }
            else
            {
                viewModel.IsSuccess = true;
            }

            string academicYear = "";
            if (viewModel.IsSuccess)
            {
                academicYear = SystemCache.GetSelectedYear();
                if (string.IsNullOrEmpty(academicYear))
                {
                    viewModel.IsSuccess = false;
                    viewModel.ErrorMsg = viewModel.FriendlyMsg = _MissingAcademicYearMsg;
                }
            }

            string sStaffID = "";
            int userId = -1;
            if (viewModel.IsSuccess)
            {
                sStaffID = SecurityHelper.GetUserLoginDetails(hcontext).StaffID;
                if (string.IsNullOrEmpty(sStaffID))
                {
                    viewModel.IsSuccess = false;
                    viewModel.FriendlyMsg = viewModel.ErrorMsg = _MissingStaffIdMsg;
                }
                else
                {
                    userId = Convert.ToInt32(sStaffID);
                }
            }

            // Unlike the other checks, this one is not gated on IsSuccess. With staffID 7 and a
            // login StaffID of '7' it passes. With '8' it fails, so the toggle only ever acts on
            // the caller's own allocation.
            if (staffID != userId)
            {
                viewModel.IsSuccess = false;
                viewModel.FriendlyMsg = viewModel.ErrorMsg = _MissingStaffIdMsg;
            }

            if (viewModel.IsSuccess)
            {
                string sessionID = SessionHelper.GetSessionId(hcontext);
                string userName = SecurityHelper.GetUserName(hcontext);

                // The same DataRead parameters serve both the group lookup and the toggle.
                MGRHelper.SessionParams sessionParams =
                    SessionHelper.GetSessionParams(hcontext, MGRHelper.TimeoutTypes.DataRead);

                TeachingGroupsMGR tgMGR = new TeachingGroupsMGR(sessionParams);

                //Note: the Group Owner cannot de-allocate themselves
                TeachingGroupDTO dtoResult = tgMGR.LoadGroupForID(academicYear, groupID);
                if (dtoResult.Success)
                {
                    // The owner check needs the loaded group, so the load must come before the
                    // toggle. A caller whose parsed StaffID equals GroupOwnerStaffID gets an error
                    // instead of a toggle.
                    if (dtoResult.GroupOwnerStaffID == userId)
                    {
                        viewModel.IsSuccess = false;
                        viewModel.FriendlyMsg = viewModel.ErrorMsg = "You cannot de-allocate when you are the Groups Owner";
                    }
                    else
                    {
                        BaseDTO dtoResult2 = tgMGR.ToggleStaffAllocation(userId, groupID);
                        if (dtoResult2.Success)
                        {
                            viewModel.IsSuccess = true;

                            viewModel.Cargo = UpdateGroupCounters(hcontext);
                        }
                        else
                        {
                            viewModel.IsSuccess = false;
                            viewModel.FriendlyMsg = dtoResult2.FriendlyMsg;
                            viewModel.ErrorMsg = dtoResult2.ErrMsg;
                        }
                    }
                }
                else
                {
                    // A failed group load puts the manager's FriendlyMsg into both message fields.
                    viewModel.IsSuccess = false;
                    viewModel.FriendlyMsg = dtoResult.FriendlyMsg;
                    viewModel.ErrorMsg = dtoResult.FriendlyMsg;
                }
            }


            if (viewModel.IsSuccess)
            {
                TraceHelper.TraceNonError(hcontext, requestURL, "Success: " + viewModel.SuccessMsg);
                return Json(viewModel, JsonRequestBehavior.AllowGet);
            }
            else
            {
                string msg = viewModel.FriendlyMsg + " Error=" + viewModel.ErrorMsg;
                TraceHelper.TraceNonError(hcontext, requestURL, msg);
                TraceHelper.TraceError(hcontext, requestURL, msg);

                return Json(viewModel, JsonRequestBehavior.AllowGet);
            }
        }

        /// <summary>
        /// Finds enrolments to add to a group. It turns searchValue into a search string, runs the
        /// enrolment search for the group's type, and filters the rows by the three completion
        /// checkboxes. On success it returns a StudentEnrolmentList instead of the base model.
        /// </summary>
        [ValidateAntiForgeryToken]
        [HttpPost]
        public ActionResult PerformStudentSearchFilter_AjaxPost(string typeOfData, string searchType, int groupID, string searchValue, bool continuingChecked, bool completedChecked, bool othersChecked)
        {
            string requestURL = this.PathGet(_ClassName);

            HttpContext hcontext = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, requestURL, true, "", "");
            if (!SecurityHelper.CheckUserAndPermission(hcontext, this, requestURL, _StaffPermission))
            {
                return JavaScript(SecurityHelper.PermissionRedirectURL(this, _StaffPermission, CallType.Ajax));
            }

            BaseViewModel viewModel = new BaseViewModel();
            // The list starts empty, so a success with no matching rows still serialises an empty
            // VMlistStudents.
            StudentEnrolmentList enrolmentListViewModel = new StudentEnrolmentList();
            enrolmentListViewModel.VMlistStudents = new List<StudentEnrolmentViewModel>();

            string connectionString = this.GetConnectionString();

            // Unlike the save actions, ALL is not accepted here: the type must be VA, ENGLISH,
            // MATHS or PASTORAL. An empty searchValue is rejected before the type is examined.
            if (string.IsNullOrEmpty(typeOfData))
            {
                viewModel.IsSuccess = false;
                viewModel.ErrorMsg = viewModel.FriendlyMsg = "Type of Data is Missing";
            }
            else
            {
                if (string.IsNullOrEmpty(searchValue))
                {
                    viewModel.IsSuccess = false;
                    viewModel.ErrorMsg = viewModel.FriendlyMsg = "Search Value is Missing";
                }
                else
                {
                    string typeData = typeOfData.ToUpper();
                    if (typeData == "VA" || typeData == "ENGLISH" || typeData == "MATHS" || typeData == "PASTORAL")
                    {
                        viewModel.IsSuccess = true;
                    }
                    else
                    {
                        viewModel.IsSuccess = false;
                        viewModel.ErrorMsg = viewModel.FriendlyMsg = "Type of Data is Invalid";
                    }
                }
            }

            string academicYear = "";
            if (viewModel.IsSuccess)
            {
                academicYear = SystemCache.GetSelectedYear();
                if (string.IsNullOrEmpty(academicYear))
                {
                    viewModel.IsSuccess = false;
                    viewModel.ErrorMsg = viewModel.FriendlyMsg = _MissingAcademicYearMsg;
                }
            }

            // The staff ID only has to be present here. It is neither parsed nor passed to the
            // search.
            if (viewModel.IsSuccess)
            {
                UserDetsDTO loginDets = SecurityHelper.GetUserLoginDetails(hcontext);
                string sStaffID = loginDets.StaffID;
                if (string.IsNullOrEmpty(sStaffID))
                {
                    viewModel.IsSuccess = false;
                    viewModel.FriendlyMsg = viewModel.ErrorMsg = _MissingStaffIdMsg;
                }
            }

            // These managers are created whether or not validation passed. SearchMGR takes the
            // session ID, connection string and search timeout directly. CourseMGR and
            // TeachingGroupsMGR share the SearchesFast session parameters.
            MGRHelper.SessionParams sessionParams =
                SessionHelper.GetSessionParams(hcontext, MGRHelper.TimeoutTypes.SearchesFast);

            int commandTimeout = ConfigHelper.GetSearchTimeoutSeconds();
            SearchMGR sMGR = new SearchMGR(SessionHelper.GetSessionId(hcontext), connectionString, commandTimeout);

            CourseMGR cMGR = new CourseMGR(sessionParams);
            TeachingGroupsMGR tgMGR = new TeachingGroupsMGR(sessionParams);

            if (viewModel.IsSuccess)
            {
                string groupType;

                // groupType starts as the target group's GroupTypeProduct. If the target group
                // fails to load, the action ends with the missing-group-ID message.
                TeachingGroupDTO grpDTO = tgMGR.LoadGroupForID(academicYear, groupID);
                if (grpDTO.Success)
                {
                    groupType = grpDTO.GroupTypeProduct;

                    string searchVal = "";
                    // searchType is compared case-sensitively. Only the exact values 'COURSE' and
                    // 'GROUP' select the ID lookups; any other value, such as 'course' or 'NAME',
                    // sends searchValue as typed.
                    if (searchType == "COURSE")
                    {
                        // searchValue must be numeric here, or Convert.ToInt32 throws
                        // FormatException. If the course fails to load, searchVal stays empty,
                        // which the check below turns into the missing-search-value error.
                        int iCourseID = Convert.ToInt32(searchValue);

                        CourseDTO courseDTO = cMGR.LoadCourseForID(academicYear, iCourseID);
                        if (courseDTO.Success)
                        {
                            searchVal = courseDTO.CourseCode;
                        }
                    }
                    else if (searchType == "GROUP")
                    {
                        int iGroupID = Convert.ToInt32(searchValue);

                        // grpDTO is reused for the source group, and on success groupType switches
                        // to that group's type. So searching by a MATHS group searches MATHS even
                        // when the target group is ENGLISH.
                        grpDTO = tgMGR.LoadGroupForID(academicYear, iGroupID);
                        if (grpDTO.Success)
                        {
                            groupType = grpDTO.GroupTypeProduct;
                            searchVal = grpDTO.GroupCode;
                        }
                    }
                    else
                    {
                        searchVal = searchValue;
                    }

                    if (string.IsNullOrEmpty(searchVal))
                    {
                        viewModel.IsSuccess = false;
                        viewModel.FriendlyMsg = viewModel.ErrorMsg = _MissingSearchValueMsg;
                    }
                    else
                    {
                        //now perform the actual search
                        string noStudentsMsg = _MissingStudentsMsg;
                        // PASTORAL widens the search to ALL and removes the {TYPE} placeholder.
                        // Any other type is put in brackets in its place, for example '(MATHS)'.
                        if (groupType.ToUpper() == "PASTORAL")
                        {
                            groupType = "ALL";
                            if (noStudentsMsg.Contains("{TYPE}"))
                            {
                                noStudentsMsg = noStudentsMsg.Replace("{TYPE}", "");
                            }
                        }
                        else
                        {
                            if (noStudentsMsg.Contains("{TYPE}"))
                            {
                                noStudentsMsg = noStudentsMsg.Replace("{TYPE}", "(" + groupType + ")");
                            }

                            // This tip is added only for non-pastoral groups, and only when at
                            // least one of the three completion filters is unticked.
                            if (!continuingChecked || !completedChecked || !othersChecked)
                            {
                                noStudentsMsg += "  -  Tip: try changing the Completion Filters";
                            }
                        }

                        StudentListDTO stuListDTO = sMGR.PerformEnrolmentStudentSearch(academicYear, groupType, searchType, searchVal);
                        if (stuListDTO.Success)
                        {
                            // An empty result still counts as success: the list stays empty and
                            // SuccessMsg carries the no-students text built above.
                            if (stuListDTO.DTOlist.Count <= 0)
                            {
                                viewModel.IsSuccess = true;
                                enrolmentListViewModel.IsSuccess = true;
                                enrolmentListViewModel.SuccessMsg = noStudentsMsg;
                            }
                            else
                            {
                                foreach (StudentDTO item in stuListDTO.DTOlist)
                                {
                                    //prepare the values
                                    string fullName_1 = item.Forenames + " " + item.Surname + " (" + item.DOBstring + ")";
                                    // Both values embed StudentRef and DOBstring, giving
                                    // 'Forenames Surname (Ref:501 DOB:<DOBstring>)' and 'Ref:501
                                    // DOB:<DOBstring>'.
                                    string fullName_2 = item.Forenames + " " + item.Surname + " (Ref:" + item.StudentRef + " DOB:" + item.DOBstring + ")";
                                    string refDOB = "Ref:" + item.StudentRef + " DOB:" + item.DOBstring;

                                    string courseCodeTitle = item.CourseCode + " (" + item.CourseTitle + ")";

                                    string compDesc = item.CompletionDescription;



                                    // The description is upper-cased before each test. A row is
                                    // kept if it contains CONTINUING and that box is ticked, or
                                    // contains COMPLETE and that box is ticked, or matches neither
                                    // word and Others is ticked. 'Completed' with only Others
                                    // ticked is dropped. 'Incomplete' contains COMPLETE, so it
                                    // follows the Completed box.
                                    bool includeRecord = false;

                                    if (continuingChecked && compDesc.ToUpper().Contains("CONTINUING"))
                                    {
                                        includeRecord = true;
                                    }
                                    else if (completedChecked && compDesc.ToUpper().Contains("COMPLETE"))
                                    {
                                        includeRecord = true;
                                    }
                                    else if (othersChecked)
                                    {
                                        if (compDesc.ToUpper().Contains("CONTINUING"))
                                        {
                                            includeRecord = false;
                                        }
                                        else if (compDesc.ToUpper().Contains("COMPLETE"))
                                        {
                                            includeRecord = false;
                                        }
                                        else
                                        {
                                            includeRecord = true;
                                        }
                                    }


                                    //add the items depending on the checkboxes ticked
                                    if (includeRecord)
                                    {
                                        // FullName shows the completion description in brackets
                                        // instead of the DOB. Type comes from the row's own
                                        // GroupType, not from the searched type.
                                        StudentEnrolmentViewModel seroModel = new StudentEnrolmentViewModel
                                        {
                                            ID = item.EnrolmentID,
                                            StudentRef = item.StudentRef.ToString(),
                                            FullName = item.Forenames + " " + item.Surname + " (" + compDesc + ")",
                                            FullNameRefDOB = fullName_2,
                                            RefDOB = refDOB,
                                            CourseCodeTitle = courseCodeTitle,
                                            CourseCode = item.CourseCode,
                                            CompletionDescription = compDesc,
                                            Type = item.GroupType
                                        };

                                        enrolmentListViewModel.VMlistStudents.Add(seroModel);
                                    }
                                }
                                enrolmentListViewModel.IsSuccess = true;
                                // The count is taken after filtering, so 40 rows returned with 25
                                // kept gives '25 Student rows loaded'. Here the tip is appended
                                // whenever any box is unticked, whatever the group type.
                                if (!continuingChecked || !completedChecked || !othersChecked)
                                {
                                    enrolmentListViewModel.SuccessMsg = string.Format("{0} Student rows loaded  -  Tip: try changing the Completion Filters", enrolmentListViewModel.VMlistStudents.Count);
                                }
                                else
                                {
                                    enrolmentListViewModel.SuccessMsg = string.Format("{0} Student rows loaded", enrolmentListViewModel.VMlistStudents.Count);
                                }
                            }
                        }
                        else
                        {
                            viewModel.IsSuccess = false;
                            viewModel.FriendlyMsg = stuListDTO.FriendlyMsg;
                            viewModel.ErrorMsg = stuListDTO.ErrMsg;
                        }
                    }
                }
                else
                {
                    viewModel.IsSuccess = false;
                    viewModel.FriendlyMsg = viewModel.ErrorMsg = _MissingGroupIDMsg;
                }
            }

            // Success returns the StudentEnrolmentList and failure returns the BaseViewModel, so
            // the two outcomes differ in shape. Failures are written only to the non-error trace.
            if (viewModel.IsSuccess)
            {
                TraceHelper.TraceNonError(hcontext, requestURL, "Success: " + enrolmentListViewModel.SuccessMsg);
                return Json(enrolmentListViewModel, JsonRequestBehavior.AllowGet);
            }
            else
            {
                TraceHelper.TraceNonError(hcontext, requestURL, "Error: " + viewModel.ErrorMsg);
                return Json(viewModel, JsonRequestBehavior.AllowGet);
            }
        }

        /// <summary>
        /// Called to load the Group Memebers on the right hand pane
        /// </summary>
        /// <param name="groupID">The ID of the Group</param>
        /// <returns></returns>
        [ValidateAntiForgeryToken]
        [HttpPost]
        public ActionResult LoadGroupMembers_AjaxPost(int groupID)
        {
            string requestURL = this.PathGet(_ClassName);

            HttpContext hcontext = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, requestURL, true, "", "");
            if (!SecurityHelper.CheckUserAndPermission(hcontext, this, requestURL, _StaffPermission))
            {
                return JavaScript(SecurityHelper.PermissionRedirectURL(this, _StaffPermission, CallType.Ajax));
            }

            // Starts as success because this action takes no parameters to validate. On success it
            // returns the bare staff list; on failure it returns a Kendo DataSourceResult carrying
            // an Errors list.
            BaseViewModel viewModel = new BaseViewModel();
            viewModel.IsSuccess = true;

            StaffListDTO teachingGroupStaffList = new StaffListDTO();

            //we MUST always get the latest from the database
            //else people who are logged in at the same time will get the cached version instead of the CurrentStudents version
            string connectionString = this.GetConnectionString();

            string academicYear = "";
            if (viewModel.IsSuccess)
            {
                academicYear = SystemCache.GetSelectedYear();
                if (string.IsNullOrEmpty(academicYear))
                {
                    viewModel.IsSuccess = false;
                    viewModel.ErrorMsg = viewModel.FriendlyMsg = _MissingAcademicYearMsg;
                }
            }

            if (viewModel.IsSuccess)
            {
                //get the login details of the User
                UserDetsDTO loginDets = SecurityHelper.GetUserLoginDetails(hcontext);
            }

            if (viewModel.IsSuccess)
            {
                MGRHelper.SessionParams sessionParams =
                    SessionHelper.GetSessionParams(hcontext, MGRHelper.TimeoutTypes.DataRead);

                TeachingGroupsMGR tgMGR = new TeachingGroupsMGR(sessionParams);
                //Note: Check that teh group exists as it might have been deleted
                BaseDTO dtoResult = tgMGR.LoadGroupForID(academicYear, groupID);
                // A failed load replaces the manager's messages with the fixed 'Teaching Group is
                // Invalid' text. Only a group that loads goes on to the staff query.
                if(!dtoResult.Success)
                {
                    viewModel.IsSuccess = false;
                    viewModel.FriendlyMsg = viewModel.ErrorMsg = "Teaching Group is Invalid";
                }
                else if (viewModel.IsSuccess)
                {
                    // Reads the staff for the selected year using DataRead parameters. A failure
                    // passes the manager's messages through unchanged.
                    teachingGroupStaffList = tgMGR.LoadStaffAssignedToGroup(academicYear, groupID);
                    if (!teachingGroupStaffList.Success)
                    {
                        viewModel.IsSuccess = false;
                        viewModel.FriendlyMsg = teachingGroupStaffList.FriendlyMsg;
                        viewModel.ErrorMsg = teachingGroupStaffList.ErrMsg;
                    }
                }
            }

            if (viewModel.IsSuccess)
            {
                TraceHelper.TraceNonError(hcontext, requestURL, "Success: " + viewModel.SuccessMsg);
                // Only DTOlist is serialised, so the client receives a plain array with no
                // IsSuccess flag.
                return Json(teachingGroupStaffList.DTOlist, JsonRequestBehavior.AllowGet);
            }
            else
            {
                TraceHelper.TraceNonError(hcontext, requestURL, "Error: " + viewModel.ErrorMsg);

                // Errors are sent as KEY=value strings, for example 'PROCNAME=' followed by the
                // request path, inside a DataSourceResult's Errors. This result is serialised with
                // MVC's default DenyGet behaviour.
                List<string> errList = new List<string>();
                errList.Add("ERRORTYPE=AJAX");
                errList.Add("PROCNAME=" + requestURL);
                errList.Add("FriendlyMsg=" + viewModel.FriendlyMsg);
                errList.Add("ERRORMSG=" + viewModel.ErrorMsg);

                DataSourceResult result = new DataSourceResult() { Errors = errList };

                return Json(result);
            }
        }
        #endregion

        #region Private Functions

        /// <summary>
        /// Delegates to the static group cache. That returns true only when the group-size check
        /// passes and the parameter lookup for the selected year succeeds without an Exception.
        /// </summary>
        private bool IsOnlyAdministratorsCreateAdhocGroups()
        {
            return DataCache.Groups.IsOnlyAdministratorsCreateAdhocGroups();
        }

        #endregion
    }
}
