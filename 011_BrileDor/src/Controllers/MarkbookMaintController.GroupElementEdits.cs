/*
 * Handles the AJAX posts the markbook maintenance screen makes to change group elements. These
 * cover editing a group element's dates, student-view flag and staff; allocating or deallocating
 * an element to a group; copying a row's dates to the other groups of the same course; adding or
 * removing a related group; and setting whether an enrolled student does an element. Every action
 * first checks user permission, then the product licence for the markbook display setting, then
 * whether the user administers the markbook or is assigned to the group (the copy action checks
 * each target group instead). Any failed check returns a JSON redirect. The work itself is done by
 * a MarkBookMaintMGR built from session parameters, and the controller turns its BaseDTO result
 * into a traced message returned as JSON. The four actions after the first also require a selected
 * academic year from SystemCache.
 */
using Kendo.Mvc.Extensions;
using Kendo.Mvc.UI;
using Newtonsoft.Json;
using BrileDor.BL.Extensions;
using BrileDor.Cache;
using BrileDor.Helpers;
using BrileDor.Models;
using TC.DAL.DataMGT;
using TC.DAL.DataMGT.DTO;
using static TC.DAL.Utils.OGWPermission;
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Linq;
using System.Web;
using System.Web.Mvc;
using static TC.DALHelpers.MGRHelper;
using static BrileDor.Helpers.SystemSettingsHelper;

namespace BrileDor.Controllers
{
    public partial class MarkbookMaintController : Controller
    {
        /// <summary>
        /// Saves the edited dates, student-view flag and optional row staff of one group element
        /// from the grid. Success returns just the message string. A failure returns a Kendo
        /// DataSourceResult whose Errors hold ERRORTYPE, PROCNAME, FRIENDLYMSG and ERRORMSG as
        /// KEY=value strings, so the grid's error handler receives them.
        /// </summary>
        [ValidateAntiForgeryToken]
        [HttpPost]
        public ActionResult MarkbookMaint_GroupElements_AjaxUpdate([DataSourceRequest]DataSourceRequest request, MarkbookMaintGroupElementsViewModel markbookDataVM, string mode, string modeID, string levelType, int? parentGridRowID, int selectedGroupID)
        {
            String procName = this.PathPost(_ClassName);
            HttpContext context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, procName, true, "", "");
            //Security Functions
            CallType callType = CallType.OTHER;
            // The three checks run in order: user permission, then licence, then admin-or-group
            // access. The first one that fails ends the request with its own JSON redirect.
            if (!SecurityHelper.CheckUserAndPermission(context, this, procName, _StaffPermission))
            {
                return Json(SecurityHelper.PermissionRedirectURL(this, _StaffPermission, callType));
            }
            Products product = Products.ONEGRADEWEB;
            string sysSetting = SystemSettingName.WebPlusMarkbookDisplay.ToString();
            if (!SecurityHelper.CheckLicenceProductOk(context, this, procName, product, sysSetting))
            {
                return Json(SecurityHelper.LicenceRedirectURL(this, Products.ONEGRADEWEB, callType));
            }

            // Get the security values
            bool canAdministerMarkbook = CanAdministerMarkbook(context);
            // loggedOnStaffId from DataHelper is used only for the group check; the save below
            // records the StaffID from the login details instead.
            int loggedOnStaffId = DataHelper.GetLoggedOnStaffId(context);
            bool isStaffAssignedToGroup = DataHelper.IsStaffAssignedToGroup(context, selectedGroupID, loggedOnStaffId);

            // Either right is enough: an administrator may edit any group, while other staff may
            // edit only a group they are assigned to.
            if (!canAdministerMarkbook && !isStaffAssignedToGroup)
            {
                return Json(SecurityHelper.AdminOrGroupPermissionRedirectURL(this, CallType.OTHER), JsonRequestBehavior.AllowGet);
            }

            // baseVM carries the success flag and the messages through every later step; each step
            // runs only while IsSuccess is still true.
            BaseViewModel baseVM = new BaseViewModel();
            baseVM.IsSuccess = true;

            SessionParams sv = SessionHelper.GetSessionParams(context, TimeoutTypes.LONGRUNNING);
            TC.DAL.DataMGT.DTO.UserDetsDTO userDetails = SecurityHelper.GetUserLoginDetails(context);  //Gets logged on user
            MarkBookMaintMGR mgr = new MarkBookMaintMGR(sv);

            // Look for Logged in user's Staff_ID
            int loggedInStaffID = -1;
            // A null or empty StaffID fails the request with the missing-staff message; otherwise
            // the converted number is passed as the user making the change.
            if (baseVM.IsSuccess)
            {
                string userStaffID = userDetails.StaffID;
                if (String.IsNullOrEmpty(userStaffID))
                {
                    baseVM.IsSuccess = false;
                    baseVM.FriendlyMsg = baseVM.ErrorMsg = this._MissingStaffIdMsg;
                }
                else
                {
                    loggedInStaffID = Convert.ToInt32(userStaffID);
                    string loggedInUserName = userDetails.UserName;
                }
            }

            if (baseVM.IsSuccess)
            {    
                try
                {
                    // Only pass a valid Staff id
                    int? loggedInStaffIDParam = null;
                    // A row StaffID of zero or less means no staff is chosen, so null is passed
                    // instead; for example, 0 gives null and 42 gives 42.
                    if(markbookDataVM.StaffID > 0)
                    {
                        loggedInStaffIDParam = markbookDataVM.StaffID;
                    }

                    // Convert the Date Strings to Date Objects
                    markbookDataVM.DateSet = UnConvertSpecialDateString(markbookDataVM.DateSetString);
                    markbookDataVM.DateExpected = UnConvertSpecialDateString(markbookDataVM.DateExpectedString);
                    markbookDataVM.ResubmissionLaunch = UnConvertSpecialDateString(markbookDataVM.ResubmissionLaunchString);
                    markbookDataVM.ResubmissionHandIn = UnConvertSpecialDateString(markbookDataVM.ResubmissionHandInString);
                    markbookDataVM.RetakeLaunch = UnConvertSpecialDateString(markbookDataVM.RetakeLaunchString);
                    markbookDataVM.RetakeHandIn = UnConvertSpecialDateString(markbookDataVM.RetakeHandInString);
                    
                    // DateExpected cannot be before StartDate
                    if (markbookDataVM.DateSet != null && markbookDataVM.DateExpected != null && markbookDataVM.DateExpected > DateTime.MinValue)
                    {
                        if (markbookDataVM.DateSet > DateTime.MinValue && 
                            markbookDataVM.DateSet > markbookDataVM.DateExpected) {
                            baseVM.IsSuccess = false;
                            baseVM.ErrorMsg = baseVM.FriendlyMsg = "Date Set cannot be later than Date Expected";       
                        }                 
                    }

                    if (baseVM.IsSuccess)
                    {
                        // loggedInStaffID is the user making the change; loggedInStaffIDParam is
                        // the staff chosen on the row, or null.
                        BaseDTO saveResults = mgr.SaveGroupElementData(loggedInStaffID, markbookDataVM.GroupElementID, markbookDataVM.DateSet, 
                            markbookDataVM.DateExpected, markbookDataVM.ResubmissionLaunch, markbookDataVM.ResubmissionHandIn, markbookDataVM.RetakeLaunch,
                            markbookDataVM.RetakeHandIn, markbookDataVM.DisplayInStudentView, loggedInStaffIDParam);
                        // On failure the manager's FriendlyMsg and ErrMsg are both copied, so the
                        // error list built below carries both.
                        if (saveResults.Success)
                        {
                            baseVM.SuccessMsg = "Group Element '" + markbookDataVM.ElementCode + "' Updated";
                        }
                        else
                        {
                            baseVM.IsSuccess = false;
                            baseVM.FriendlyMsg = saveResults.FriendlyMsg;
                            baseVM.ErrorMsg = saveResults.ErrMsg;
                        }
                    }
                }
                catch (SqlException ex)
                {
                    baseVM.IsSuccess = false;
                    baseVM.FriendlyMsg = "A SQL error occured Updating the Markbook GroupElement";
                    baseVM.ErrorMsg = ex.Message;
                }
            }

            if (baseVM.IsSuccess)
            {
                TraceHelper.TraceNonError(context, procName, "Success: " + baseVM.SuccessMsg);                
                return Json(baseVM.SuccessMsg);
            }
            else
            {
                // The combined text is written both as a non-error trace and as an error trace
                // before the error list is built.
                string friendlyErrorMsg = baseVM.FriendlyMsg + " Error=" + baseVM.ErrorMsg;
                TraceHelper.TraceNonError(context, procName, friendlyErrorMsg);
                TraceHelper.TraceError(context, procName, friendlyErrorMsg);

                var list = new List<string>
                {
                    "ERRORTYPE=UPDATE",
                    "PROCNAME=" + procName,
                    "FRIENDLYMSG=" + baseVM.FriendlyMsg,
                    "ERRORMSG=" + baseVM.ErrorMsg,
                };

                var result = new Kendo.Mvc.UI.DataSourceResult
                {
                    Errors = list
                };

                return Json(result);
            }
        }


        /// <summary>
        /// Allocates (isSelected true) or deallocates (false) one element for the selected group in
        /// the selected academic year. The reply is always a plain JSON string: the allocation
        /// message, the manager's friendly error, or an empty string when no year is selected,
        /// because the missing-year message is kept only in baseVM.
        /// </summary>
        [ValidateAntiForgeryToken]
        [HttpPost]
        public ActionResult MarkbookMaint_UpdateGroupSelected_AjaxPost([DataSourceRequest]DataSourceRequest request, int selectedGroupID, int elementID, string elementCode, bool isSelected)
        {
            String procName = this.PathGet(_ClassName);
            HttpContext context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, procName, true, "", "");
            //Security Functions
            CallType callType = CallType.OTHER;
            if (!SecurityHelper.CheckUserAndPermission(context, this, procName, _StaffPermission))
            {
                return Json(SecurityHelper.PermissionRedirectURL(this, _StaffPermission, callType));
            }
            Products product = Products.ONEGRADEWEB;
            string sysSetting = SystemSettingName.WebPlusMarkbookDisplay.ToString();
            if (!SecurityHelper.CheckLicenceProductOk(context, this, procName, product, sysSetting))
            {
                return Json(SecurityHelper.LicenceRedirectURL(this, Products.ONEGRADEWEB, callType));
            }

            // Get the security values
            bool canAdministerMarkbook = CanAdministerMarkbook(context);
            int loggedOnStaffId = DataHelper.GetLoggedOnStaffId(context);
            bool isStaffAssignedToGroup = DataHelper.IsStaffAssignedToGroup(context, selectedGroupID, loggedOnStaffId);

            if(!canAdministerMarkbook && !isStaffAssignedToGroup)
            {
                return Json(SecurityHelper.AdminOrGroupPermissionRedirectURL(this, CallType.OTHER), JsonRequestBehavior.AllowGet);
            }

            BaseViewModel baseVM = new BaseViewModel();
            String resultMessage = "";

            // Uses the ten-minute timeout, which differs from the LONGRUNNING timeout used by the
            // other actions.
            SessionParams sv = SessionHelper.GetSessionParams(context, TimeoutTypes.TEN_MINUTES);
            TC.DAL.DataMGT.DTO.UserDetsDTO userDetails = SecurityHelper.GetUserLoginDetails(context);  //Gets logged on user
            MarkBookMaintMGR mgr = new MarkBookMaintMGR(sv);


            // Look for Logged in user's Staff_ID
            int loggedInStaffID = -1;
            // Without a StaffID the call still goes ahead, passing -1 as the staff id.
            string userStaffID = userDetails.StaffID;
            if (!String.IsNullOrEmpty(userStaffID))
            {
                loggedInStaffID = Convert.ToInt32(userStaffID);
            }

            // An empty selected year stops the action before any manager call is made.
            string selectedYear = SystemCache.GetSelectedYear();
            if (String.IsNullOrEmpty(selectedYear))
            {
                baseVM.IsSuccess = false;
                baseVM.ErrorMsg = baseVM.FriendlyMsg = this._MissingAcademicYearMsg;
            }
            else
            {
                // isSelected is passed straight to the manager and also picks the wording of the
                // reply below.
                BaseDTO saveResults = mgr.UpdateGroupSelected(selectedYear, loggedInStaffID, selectedGroupID, elementID, isSelected);
                if (saveResults.Success)
                {
                    if (isSelected)
                    {
                        resultMessage = "'" + elementCode + "' is Allocated to Group";
                    }
                    else
                    {
                        resultMessage = "'" + elementCode + "' is DeAllocated from Group";
                    }
                    TraceHelper.TraceNonError(context, procName, "Success: " + resultMessage);
                }
                else
                {
                    resultMessage = saveResults.FriendlyMsg;
                    TraceHelper.TraceNonError(context, procName, "Error: " + saveResults.ErrMsg);
                }
            }

            return Json(resultMessage, JsonRequestBehavior.AllowGet);
        }


        /// <summary>
        /// Copies one element row's dates and staff to every other group of the selected group's
        /// course. The access check is made for each target group: an administrator writes to all
        /// of them, while other staff write only to groups they are assigned to.
        /// </summary>
        [ValidateAntiForgeryToken]
        [HttpPost]
        public ActionResult MarkbookMaint_CopyToAllGroups_AjaxPost([DataSourceRequest]DataSourceRequest request, int selectedGroupID, int rowID, int rowGroupElementID,
            DateTime? rowDateSet, DateTime? rowDateExpected, DateTime? rowResubmissionLaunch, DateTime? rowResubmissionHandIn, DateTime? rowRetakeLaunch, DateTime? rowRetakeHandIn
            , int? rowStaffID)
        {
            String procName = this.PathGet(_ClassName);
            HttpContext context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, procName, true, "", "");
            //Security Functions
            CallType callType = CallType.OTHER;
            if (!SecurityHelper.CheckUserAndPermission(context, this, procName, _StaffPermission))
            {
                return Json(SecurityHelper.PermissionRedirectURL(this, _StaffPermission, callType));
            }
            Products product = Products.ONEGRADEWEB;
            string sysSetting = SystemSettingName.WebPlusMarkbookDisplay.ToString();
            if (!SecurityHelper.CheckLicenceProductOk(context, this, procName, product, sysSetting))
            {
                return Json(SecurityHelper.LicenceRedirectURL(this, Products.ONEGRADEWEB, callType));
            }

            // Get the security values
            bool canAdministerMarkbook = CanAdministerMarkbook(context);
            int loggedOnStaffId = DataHelper.GetLoggedOnStaffId(context);

            BaseViewModel baseVM = new BaseViewModel();
            String resultMessage = "";


            /* Security is User must be able to administer markbook OR user must be a staff member of current course*/

            SessionParams sv = SessionHelper.GetSessionParams(context, TimeoutTypes.LONGRUNNING);
            SecurityHelper.GetUserLoginDetails(context);  //Gets logged on user
            MarkBookMaintMGR mgr = new MarkBookMaintMGR(sv);

            string selectedYear = SystemCache.GetSelectedYear();
            if (String.IsNullOrEmpty(selectedYear))
            {
                baseVM.IsSuccess = false;
                baseVM.ErrorMsg = baseVM.FriendlyMsg = this._MissingAcademicYearMsg;
            }
            else
            {
                // The course comes from the selected group. If the id is zero or less, or the
                // group lookup fails, selectedCourseID stays 0, nothing is copied and the reply is
                // an empty string.
                int selectedCourseID = 0;
                if(selectedGroupID > 0)
                {
                    // Currently using courseID for all Groups.  needs to be done this way as may be used in Group or Course Views
                    TC.DAL.DataMGT.DTO.TeachingGroupDTO selectedTGDTO = SessionHelper.GetGroupDTO(context, selectedGroupID);
                    if (selectedTGDTO.Success)
                    {
                        selectedCourseID = selectedTGDTO.CourseID;
                    }
                }

                if (selectedCourseID > 0)
                {
                    // Load all the groups For the selected Course
                    List<TeachingGroupDTO> teachingGroups = DataHelper.LoadGroupsForCourse(context, selectedCourseID);

                    // This message stays as the reply when every other group is either skipped for
                    // access or reports a ResultID of 0.
                    resultMessage = "No Changes to Save";

                    int numGroupsAffected = 0; 
                    // Iterate through the Groups
                    foreach (TeachingGroupDTO tgDTO in teachingGroups)
                    {
                        // Groups are compared by GroupID, so the selected group is passed over
                        // even though LoadGroupsForCourse may include it.
                        if (tgDTO.GroupID != selectedGroupID)
                        {
                            // Don't copy to the current Group as we already have
                            // Security Check here for Current logged on user and does he allow Group Update.
                            bool isStaffAssignedToGroup = DataHelper.IsStaffAssignedToGroup(context, tgDTO.GroupID, loggedOnStaffId);
                            if (canAdministerMarkbook || isStaffAssignedToGroup)
                            {
                                // Here the staff id passed is loggedOnStaffId from DataHelper, not
                                // the StaffID from the login details that the other actions pass.
                                BaseDTO saveResults = mgr.CopyToAllGroups(loggedOnStaffId, tgDTO.GroupID, rowID, rowDateSet, rowDateExpected, rowResubmissionLaunch,
                                    rowResubmissionHandIn, rowRetakeLaunch, rowRetakeHandIn, rowStaffID);
                                if (saveResults.Success)
                                {

                                    // Only saves with a ResultID above zero are counted. The
                                    // message is rebuilt after each one so it matches the count:
                                    // one updated group gives '1 Group Updated', two give '2
                                    // Groups Updated'.
                                    if(saveResults.ResultID > 0)    // ResultID = 1 if a record was inserted or updated
                                    {
                                        numGroupsAffected++;

                                        if (numGroupsAffected == 1)
                                        {
                                            resultMessage = String.Format("{0} Group Updated", numGroupsAffected);
                                        }
                                        else
                                        {
                                            resultMessage = String.Format("{0} Groups Updated", numGroupsAffected);
                                        }
                                        
                                    }

                                }
                                else
                                {
                                    // The first failed save replaces any count message with its
                                    // friendly error and ends the loop. This method does not undo
                                    // saves already made for earlier groups, and later groups are
                                    // not tried.
                                    resultMessage = saveResults.FriendlyMsg;
                                    break;
                                }
                            }

                        }
                    }

                }


            }

            return Json(resultMessage, JsonRequestBehavior.AllowGet);
        }



        /// <summary>
        /// Adds or removes modifiedGroupID as a related group of selectedGroupID for the selected
        /// year, using the long timeout because the manager call can be slow. For the reply
        /// wording, only the exact, case-sensitive value 'ADD' gives 'Group Added'; any other value
        /// that saves successfully reports 'Group Removed'.
        /// </summary>
        [ValidateAntiForgeryToken]
        [HttpPost]
        public ActionResult MarkbookMaint_SaveRelatedGroup_AjaxPost([DataSourceRequest]DataSourceRequest request, string addOrRemove, int selectedGroupID, int modifiedGroupID)
        {
            String procName = this.PathGet(_ClassName);
            HttpContext context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, procName, true, "", "");
            //Security Functions
            CallType callType = CallType.OTHER;
            if (!SecurityHelper.CheckUserAndPermission(context, this, procName, _StaffPermission))
            {
                return Json(SecurityHelper.PermissionRedirectURL(this, _StaffPermission, callType));
            }
            Products product = Products.ONEGRADEWEB;
            string sysSetting = SystemSettingName.WebPlusMarkbookDisplay.ToString();
            if (!SecurityHelper.CheckLicenceProductOk(context, this, procName, product, sysSetting))
            {
                return Json(SecurityHelper.LicenceRedirectURL(this, Products.ONEGRADEWEB, callType));
            }

            // Get the security values
            bool canAdministerMarkbook = CanAdministerMarkbook(context);
            int loggedOnStaffId = DataHelper.GetLoggedOnStaffId(context);
            bool isStaffAssignedToGroup = DataHelper.IsStaffAssignedToGroup(context, selectedGroupID, loggedOnStaffId);

            if(!canAdministerMarkbook && !isStaffAssignedToGroup)
            {
                return Json(SecurityHelper.AdminOrGroupPermissionRedirectURL(this, CallType.OTHER), JsonRequestBehavior.AllowGet);
            }


            BaseViewModel baseVM = new BaseViewModel();
            String resultMessage = "";

            SessionParams sv = SessionHelper.GetSessionParams(context, TimeoutTypes.LONGRUNNING);  //This can be a slow procedure - use long timeout
            TC.DAL.DataMGT.DTO.UserDetsDTO userDetails = SecurityHelper.GetUserLoginDetails(context);  //Gets logged on user
            MarkBookMaintMGR mgr = new MarkBookMaintMGR(sv);


            // Look for Logged in user's Staff_ID
            int loggedInStaffID = -1;
            string userStaffID = userDetails.StaffID;
            // As in the allocation action, an empty StaffID leaves -1 as the staff id passed to
            // the manager.
            if (!String.IsNullOrEmpty(userStaffID))
            {
                loggedInStaffID = Convert.ToInt32(userStaffID);
            }

            string selectedYear = SystemCache.GetSelectedYear();
            if (String.IsNullOrEmpty(selectedYear))
            {
                baseVM.IsSuccess = false;
                baseVM.ErrorMsg = baseVM.FriendlyMsg = this._MissingAcademicYearMsg;
            }
            else
            {
                // addOrRemove is passed to the manager unchanged; the manager decides what each
                // value does.
                BaseDTO saveResults = mgr.SaveRelatedGroup(selectedYear, loggedInStaffID, addOrRemove, selectedGroupID, modifiedGroupID);
                if (saveResults.Success)
                {
                    if(addOrRemove == "ADD")
                    {
                        resultMessage = "Group Added";
                    }
                    else
                    {
                        resultMessage = "Group Removed";
                    }
                    TraceHelper.TraceNonError(context, procName, "Success: " + resultMessage);
                }
                else
                {
                    resultMessage = saveResults.FriendlyMsg;
                    TraceHelper.TraceNonError(context, procName, "Error: " + saveResults.ErrMsg);
                }
            }

            return Json(resultMessage, JsonRequestBehavior.AllowGet);
        }





        /// <summary>
        /// Records whether one enrolled student does an element in the selected year, using
        /// studentDoesElement.
        /// </summary>
        [ValidateAntiForgeryToken]
        [HttpPost]
        public ActionResult MarkbookMaint_SaveEnrolmentElement_AjaxPost([DataSourceRequest]DataSourceRequest request, int selectedGroupID, int enrolmentID, int elementID, bool studentDoesElement, string groupElementCode)
        {
            String procName = this.PathGet(_ClassName);
            HttpContext context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, procName, true, "", "");
            //Security Functions
            CallType callType = CallType.OTHER;
            if (!SecurityHelper.CheckUserAndPermission(context, this, procName, _StaffPermission))
            {
                return Json(SecurityHelper.PermissionRedirectURL(this, _StaffPermission, callType));
            }
            Products product = Products.ONEGRADEWEB;
            string sysSetting = SystemSettingName.WebPlusMarkbookDisplay.ToString();
            if (!SecurityHelper.CheckLicenceProductOk(context, this, procName, product, sysSetting))
            {
                return Json(SecurityHelper.LicenceRedirectURL(this, Products.ONEGRADEWEB, callType));
            }

            // This is the same admin-or-assigned rule as the other actions, written as one
            // condition. Because && stops early, the group lookup runs only when the user is not
            // an administrator.
            if (!CanAdministerMarkbook(context) && !DataHelper.IsStaffAssignedToGroup(context, selectedGroupID, DataHelper.GetLoggedOnStaffId(context)))
            {
                return Json(SecurityHelper.AdminOrGroupPermissionRedirectURL(this, CallType.OTHER), JsonRequestBehavior.AllowGet);
            }

            BaseViewModel baseVM = new BaseViewModel();
            String resultMessage = "";


            SessionParams sv = SessionHelper.GetSessionParams(context, TimeoutTypes.LONGRUNNING);  //This can be a slow procedure - use long timeout
            TC.DAL.DataMGT.DTO.UserDetsDTO userDetails = SecurityHelper.GetUserLoginDetails(context);  //Gets logged on user
            MarkBookMaintMGR mgr = new MarkBookMaintMGR(sv);


            // Look for Logged in user's Staff_ID
            int loggedInStaffID = -1;
            string userStaffID = userDetails.StaffID;
            if (!String.IsNullOrEmpty(userStaffID))
            {
                loggedInStaffID = Convert.ToInt32(userStaffID);
            }

            string selectedYear = SystemCache.GetSelectedYear();
            if (String.IsNullOrEmpty(selectedYear))
            {
                baseVM.IsSuccess = false;
                baseVM.ErrorMsg = baseVM.FriendlyMsg = this._MissingAcademicYearMsg;
            }
            else
            {
                BaseDTO saveResults = mgr.SaveEnrolmentElementData(selectedYear, loggedInStaffID, enrolmentID, elementID, studentDoesElement);
                if (saveResults.Success)
                {
                    // A null or empty code falls back to 'Element' in the message only; for
                    // example, an empty code with studentDoesElement true gives: Updated student
                    // to Do element: 'Element'.
                    if(String.IsNullOrEmpty(groupElementCode))
                    {
                        groupElementCode = "Element";
                    }
                    if (studentDoesElement)
                    {
                        resultMessage = "Updated student to Do element: '" + groupElementCode + "'";
                    }
                    else
                    {
                        resultMessage = "Updated student to Not do element: '" + groupElementCode + "'";
                    }
                    TraceHelper.TraceNonError(context, procName, "Success: " + resultMessage);
                }
                else
                {
                    // The reply gets the friendly text and the trace gets the technical ErrMsg,
                    // both prefixed with 'Error: '.
                    String friendlyErrorMsg = "Error: " + saveResults.FriendlyMsg;
                    String errorMsg = "Error: " + saveResults.ErrMsg;
                    resultMessage = friendlyErrorMsg;
                    TraceHelper.TraceNonError(context, procName, errorMsg);
                }
            }

            return Json(resultMessage, JsonRequestBehavior.AllowGet);
        }



    }
}
