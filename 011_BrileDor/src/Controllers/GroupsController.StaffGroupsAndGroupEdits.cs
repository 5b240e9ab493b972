/*
 * Serves the staff groups grid and the ad hoc group create, modify, copy and delete actions behind
 * it as Ajax endpoints. Each action first initialises the session and checks the staff permission.
 * Create and copy may also require the admin permission. Each action then passes one BaseViewModel
 * through a chain of steps that run only while IsSuccess is still true, so the first failure's
 * message is the one returned. Reads come from the per-user group cache in DataCache.Groups or
 * from TeachingGroupsMGR, and every successful write calls ClearAllgroups on that same cache. The
 * selected academic year from SystemCache scopes every load, create, modify and copy.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Web;
using System.Web.Mvc;
using Kendo.Mvc.UI;
using Kendo.Mvc.Extensions;
using Newtonsoft.Json;
using TC.DAL.DataMGT;
using TC.DAL.DataMGT.DTO;
using static TC.DAL.Utils.OGWPermission;
using TC.DALHelpers;

using BrileDor.BL.Extensions;
using BrileDor.Helpers;
using BrileDor.Models;
using BrileDor.Cache;

namespace BrileDor.Controllers
{
    public partial class GroupsController : Controller
    {
        //
        // POST: Used when page loads
        [HttpPost]
        public ActionResult StaffGroups_AjaxRead([DataSourceRequest] DataSourceRequest request)
        {
            // pathName identifies this action for tracing and permission checks;
            // PerformInitFunctions returns the HttpContext whose Session holds the grid selections
            // read below.
            string pathName = this.PathGet(_ClassName);
            HttpContext session = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, pathName, true);
            CallType callType = CallType.READ;
            // The READ call type makes the redirect for a missing staff permission match a read
            // request; in that case the action returns a JavaScript result instead of grid data.
            if (!SecurityHelper.CheckUserAndPermission(session, this, pathName, _StaffPermission))
            {
                return JavaScript(SecurityHelper.PermissionRedirectURL(this, _StaffPermission, callType));
            }

            BaseViewModel resultsVM = new BaseViewModel();
            // The group type filter defaults to "VA" when the page has stored no selection; "ALL"
            // in any casing turns the filter off further down.
            string groupTypeProduct = "VA";
            if (session.Session["SELECTED_STAFFGROUPS_TYPE"] is object objSelectedStaffGroupsType)
            {
                // The stored value is cast straight to string, so only a string may be kept under
                // this key.
                groupTypeProduct = (string)objSelectedStaffGroupsType;
            }

            List<GroupGridViewModel> listOfGroups = new List<GroupGridViewModel>();

            //Get Database Params
            string conStr = this.GetConnectionString();

            // Get Current User ID
            UserDetsDTO userDetailsDTO = SecurityHelper.GetUserLoginDetails(session);
            // Stays -1 unless a logged-in staff ID is present; the view model conversion only runs
            // once that ID has been parsed.
            int currentUserStaffID = -1;
            string loggedInStaffID = userDetailsDTO.StaffID;
            bool adminUser = userDetailsDTO.IsAdmin;

            string academicYear = SystemCache.GetSelectedYear();
            // Without a selected year nothing is loaded and the grid receives the missing-year
            // error.
            if (string.IsNullOrEmpty(academicYear))
            {
                resultsVM.IsSuccess = false;
                resultsVM.ErrorMsg = resultsVM.FriendlyMsg = _MissingAcademicYearMsg;
            }
            else
            {
                // Built with the default session params, without the WRITE timeout type that the
                // edit actions pass.
                TeachingGroupsMGR teachingGroupsMGR = new TeachingGroupsMGR(SessionHelper.GetSessionParams(session));

                TeachingGroupListDTO teachingGroupListDTO = new TeachingGroupListDTO();

                // Get the cached groups of the current user
                List<TeachingGroupDTO> allMyGroups = DataCache.Groups.GetAllMyGroups(session);

                string selectedGroupIDs = "";
                if (session.Session["SELECTED_STAFFGROUPS_ID"] is object objSelectedStaffGroupsID1)
                {
                    selectedGroupIDs = objSelectedStaffGroupsID1.ToString();
                }
                // Cleared straight after reading, so an explicit ID list drives only this one grid
                // read and the next read falls back to the user's own groups.
                session.Session["SELECTED_STAFFGROUPS_ID"] = null;

                // When explicit IDs are given, the group type filter is not applied and the cache
                // is not used as the source.
                if (!string.IsNullOrEmpty(selectedGroupIDs))
                {
                    // Each token is parsed and loaded on its own for the selected year, e.g.
                    // "12,,0,15" loads groups 12 and 15 while the empty token and the 0 are
                    // skipped. A non-numeric token makes Convert.ToInt32 throw. Groups that fail
                    // to load are left out, and the list counts as a success if at least one
                    // loaded.
                    foreach (string oneGroupID in selectedGroupIDs.Split(','))
                    {
                        if (!string.IsNullOrEmpty(oneGroupID))
                        {
                            int oneRowID = Convert.ToInt32(oneGroupID);
                            if (oneRowID > 0)
                            {
                                TeachingGroupDTO teachingGroupDTO = teachingGroupsMGR.LoadGroupForID(academicYear, oneRowID);
                                if (teachingGroupDTO.Success)
                                {
                                    teachingGroupListDTO.DTOlist.Add(teachingGroupDTO);
                                    teachingGroupListDTO.Success = true;
                                }
                            }
                        }
                    }
                }
                else
                {
                    // Set only when the cache holds groups; a null or empty cache sends the read
                    // to the database instead.
                    bool goForStaffGroups = false;
                    if ((allMyGroups != null) && (allMyGroups.Count > 0))
                    {
                        if (groupTypeProduct.ToUpper() == "ALL")
                        {
                            teachingGroupListDTO.DTOlist = allMyGroups;
                        }
                        else
                        {
                            // Case-insensitive match on GroupTypeProduct. If the cache holds
                            // groups but none of this type, the list is empty yet still counts as
                            // a success, so the database is not queried.
                            teachingGroupListDTO.DTOlist = allMyGroups.Where(w => w.GroupTypeProduct.ToUpper() == groupTypeProduct.ToUpper()).ToList();
                        }
                        teachingGroupListDTO.Success = true;
                        goForStaffGroups = true;
                    }

                    // The database fallback receives the same type value, including "ALL", passed
                    // through as is.
                    if (!goForStaffGroups)
                    {
                        // Go to the Database
                        teachingGroupListDTO = teachingGroupsMGR.LoadGroupsForStaff(academicYear, Convert.ToInt32(loggedInStaffID), groupTypeProduct);
                    }
                }


                // Success here comes from whichever source filled teachingGroupListDTO: the per-ID
                // loads, the cache, or LoadGroupsForStaff.
                if (teachingGroupListDTO.Success)
                {
                    // With no logged-in staff ID the grid list stays empty and the call still
                    // reports success with a count of 0.
                    if (!string.IsNullOrEmpty(loggedInStaffID))
                    {
                        currentUserStaffID = Convert.ToInt32(loggedInStaffID);

                        // The caller's staff ID and admin flag go into the conversion along with
                        // the DTOs.
                        listOfGroups = GroupGridViewModel.CopyDatabaseToViewModel(teachingGroupListDTO.DTOlist, currentUserStaffID, adminUser);
                    }

                    // Go through all groups - is this one of my assigned groups
                    foreach (var viewRow in listOfGroups)
                    {
                        // A row is flagged as assigned when its GroupID appears in the cached
                        // group list; with a null cache no row is flagged, and groups loaded by
                        // explicit ID that are absent from the cache stay unflagged.
                        foreach (var item in allMyGroups ?? new List<TeachingGroupDTO>())
                        {
                            if (viewRow.GroupID == item.GroupID)
                            {
                                viewRow.IsGroupAssignedToMe = true;
                                break;
                            }
                        }
                    }

                    resultsVM.IsSuccess = true;
                    // E.g. three groups give "3 Groups Loaded (Year=" followed by the selected
                    // year and ")".
                    resultsVM.SuccessMsg = string.Format("{0} Groups Loaded (Year={1})", listOfGroups.Count(), academicYear);
                }
                else
                {
                    resultsVM.IsSuccess = false;
                    resultsVM.ErrorMsg = teachingGroupListDTO.ErrMsg;
                    resultsVM.FriendlyMsg = teachingGroupListDTO.FriendlyMsg;
                }
            }

            if (resultsVM.IsSuccess)
            {
                int sessionCount = session.Session.Count;
                // Keys under the two student-grades prefixes are collected first and removed in a
                // second loop, because removing entries while enumerating the session would change
                // the collection being iterated. These entries are dropped each time the group
                // list loads successfully.
                List<string> keysToBeRemoved = new List<string>();
                foreach (var key in session.Session)
                {
                    string oneKey = key.ToString();
                    if (oneKey.StartsWith(_SessionKeyStudentGradesVA))
                    {
                        keysToBeRemoved.Add(oneKey);
                    }
                    if (oneKey.StartsWith(_SessionKeyStudentGradesEM))
                    {
                        keysToBeRemoved.Add(oneKey);
                    }
                }

                foreach (var item in keysToBeRemoved)
                {
                    session.Session.Remove(item);
                }

                sessionCount = session.Session.Count;
            }

            if (resultsVM.IsSuccess)
            {
                TraceHelper.TraceNonError(session, pathName, "Success: " + resultsVM.SuccessMsg);
                // ToDataSourceResult applies the grid request's paging, sorting and filtering to
                // the in-memory list.
                return Json(listOfGroups.ToDataSourceResult(request));
            }
            else
            {
                TraceHelper.TraceNonError(session, pathName, "Error: " + resultsVM.ErrorMsg);
                // On failure the grid gets a DataSourceResult with no data, carrying the error
                // type, action path, friendly message and raw error as KEY=value strings in
                // Errors.
                var errorsAjax = new[]
                {
                            "ERRORTYPE=AJAX",
                            "PROCNAME=" + pathName,
                            "FriendlyMsg=" + resultsVM.FriendlyMsg,
                            "ERRORMSG=" + resultsVM.ErrorMsg
                        };
                DataSourceResult result = new DataSourceResult
                {
                    Errors = errorsAjax
                };
                return Json(result);
            }
        }


        //
        // POST:
        [ValidateAntiForgeryToken]
        [HttpPost]
        public ActionResult CreateNewGroup_AjaxPost(string typeOfData, int ownerID, string groupCode, string groupTitle, int courseID, int[] deptIDs)
        {
            // Same start as the grid read, but with the WRITE call type for the permission
            // redirect.
            string pathName = this.PathGet(_ClassName);
            HttpContext session = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, pathName, true);
            CallType callType = CallType.WRITE;
            if (!SecurityHelper.CheckUserAndPermission(session, this, pathName, _StaffPermission))
            {
                return JavaScript(SecurityHelper.PermissionRedirectURL(this, _StaffPermission, callType));
            }

            // When IsOnlyAdministratorsCreateAdhocGroups returns true, the admin permission is
            // checked as well, after the staff permission has passed.
            if (IsOnlyAdministratorsCreateAdhocGroups())
            {
                if (!SecurityHelper.CheckUserAndPermission(session, this, pathName, _AdminPermission))
                {
                    return JavaScript(SecurityHelper.PermissionRedirectURL(this, _AdminPermission, callType));
                }
            }

            BaseViewModel resultsVM = new BaseViewModel();
            //Get Database Params
            string conStr = this.GetConnectionString();

            // The suffix is added before validation, so the 50-character limit includes it: a
            // 45-character code becomes 51 characters and is rejected.
            if (!string.IsNullOrEmpty(groupCode))
            {
                groupCode += "_Adhoc";
            }

            // This upper-cased copy is used only for the type check, and the manager receives
            // typeOfData in its original casing. The null guard keeps ToUpper from failing before
            // the missing-type check runs.
            string groupTypeProduct = (typeOfData ?? "").ToUpper();

            // Checks run in order and only the first failure sets the message; a valid type ("VA",
            // "ENGLISH", "MATHS" or "PASTORAL", in any casing) is the only branch that sets
            // IsSuccess to true.
            if (string.IsNullOrEmpty(typeOfData))
            {
                resultsVM.IsSuccess = false;
                resultsVM.ErrorMsg = resultsVM.FriendlyMsg = "Type of Data is Missing";
            }
            else if (string.IsNullOrEmpty(groupCode))
            {
                resultsVM.IsSuccess = false;
                resultsVM.ErrorMsg = resultsVM.FriendlyMsg = "Please enter a value for 'Group Code'";
            }
            else if (groupCode.Length > 50)
            {
                resultsVM.IsSuccess = false;
                resultsVM.ErrorMsg = resultsVM.FriendlyMsg = "'Group Code' is too long (max 50 characters)";
            }
            else if (string.IsNullOrEmpty(groupTitle))
            {
                resultsVM.IsSuccess = false;
                resultsVM.ErrorMsg = resultsVM.FriendlyMsg = "Please enter a value for 'Group Title'";
            }
            else if (groupTitle.Length > 250)
            {
                resultsVM.IsSuccess = false;
                resultsVM.ErrorMsg = resultsVM.FriendlyMsg = "'Group Title' is too long (max 250 characters)";
            }
            else if (courseID <= 0)
            {
                resultsVM.IsSuccess = false;
                resultsVM.ErrorMsg = resultsVM.FriendlyMsg = "Please select a 'Course'";
            }
            else if (ownerID <= 0)
            {
                resultsVM.IsSuccess = false;
                resultsVM.ErrorMsg = resultsVM.FriendlyMsg = "Please select an 'Owner'";
            }
            else if (groupTypeProduct == "VA" || groupTypeProduct == "ENGLISH" || groupTypeProduct == "MATHS" || groupTypeProduct == "PASTORAL")
            {
                resultsVM.IsSuccess = true;
            }
            else
            {
                resultsVM.IsSuccess = false;
                resultsVM.ErrorMsg = resultsVM.FriendlyMsg = "Type of Data is Invalid";
            }

            // Runs after the validation chain and overrides its outcome: any code starting with
            // TEST_ERROR, in any casing, forces the error response.
            if (!string.IsNullOrEmpty(groupCode) && groupCode.ToUpper().StartsWith("TEST_ERROR"))
            {
                resultsVM.IsSuccess = false;
                resultsVM.ErrorMsg = resultsVM.FriendlyMsg = "Test Error from CreateNewGroup";
            }

            string academicYear = "";
            if (resultsVM.IsSuccess)
            {
                // The year is read only once validation has passed; an empty year stops the
                // create.
                academicYear = SystemCache.GetSelectedYear();
                if (string.IsNullOrEmpty(academicYear))
                {
                    resultsVM.IsSuccess = false;
                    resultsVM.ErrorMsg = resultsVM.FriendlyMsg = _MissingAcademicYearMsg;
                }
            }

            string loggedInStaffID = "";
            int currentUserStaffID = -1;
            if (resultsVM.IsSuccess)
            {
                // Get the Staff ID
                UserDetsDTO userDetailsDTO = SecurityHelper.GetUserLoginDetails(session);
                loggedInStaffID = userDetailsDTO.StaffID;

                // A missing staff ID fails the request; otherwise the ID string is parsed, and a
                // non-numeric value would throw from Convert.ToInt32.
                if (string.IsNullOrEmpty(loggedInStaffID))
                {
                    resultsVM.IsSuccess = false;
                    resultsVM.FriendlyMsg = resultsVM.ErrorMsg = _MissingStaffIdMsg;
                }
                else
                {
                    currentUserStaffID = Convert.ToInt32(loggedInStaffID);
                }
            }

            if (resultsVM.IsSuccess)
            {
                // Department IDs travel as a comma-joined string, e.g. {3, 7} becomes "3,7"; a
                // null array becomes an empty string.
                string deptIDsStr = "";
                if (deptIDs != null)
                {
                    deptIDsStr = string.Join(",", deptIDs);
                }

                // The WRITE timeout params are passed for the database writes in these edit
                // actions.
                TeachingGroupsMGR teachingGroupsMGR = new TeachingGroupsMGR(SessionHelper.GetSessionParams(session, MGRHelper.TimeoutTypes.WRITE));
                // The last argument gives the new group the Adhoc status, which
                // ModifyGroup_AjaxPost later requires before it allows edits.
                BaseDTO results = teachingGroupsMGR.CreateNewGroup(academicYear, currentUserStaffID, typeOfData, courseID, ownerID, groupCode, groupTitle, deptIDsStr, "Adhoc");
                if (results.Success)
                {
                    resultsVM.IsSuccess = true;
                    resultsVM.ResultID = results.ResultID;        // New Group ID
                }
                else
                {
                    resultsVM.IsSuccess = false;
                    resultsVM.FriendlyMsg = results.FriendlyMsg;
                    resultsVM.ErrorMsg = results.ErrMsg;
                }
            }

            if (resultsVM.IsSuccess)
            {
                // Clears the same DataCache.Groups store that StaffGroups_AjaxRead reads, so the
                // grid's next load is not built from the group list held before this create.
                DataCache.Groups.ClearAllgroups(session);

                // A confirmation message is queued in the session, and ResultID in the JSON
                // carries the new group ID back to the page.
                SessionHelper.AddMsgToSession(session, "Group Created");


                TraceHelper.TraceNonError(session, pathName, "Success: " + resultsVM.SuccessMsg);
                return Json(resultsVM, JsonRequestBehavior.AllowGet);
            }
            else
            {
                // Both outcomes return the view model as JSON, so the client must check IsSuccess.
                // Failures are written to both the non-error and the error trace.
                string errMsg = resultsVM.FriendlyMsg + " Error=" + resultsVM.ErrorMsg;
                TraceHelper.TraceNonError(session, pathName, errMsg);
                TraceHelper.TraceError(session, pathName, errMsg);

                return Json(resultsVM, JsonRequestBehavior.AllowGet);
            }
        }


        //
        // POST:
        [ValidateAntiForgeryToken]
        [HttpPost]
        public ActionResult ModifyGroup_AjaxPost(string typeOfData, int ownerID, int groupID, string groupCode, string groupTitle, int courseID, int[] deptIDs)
        {
            // No admin-only check here, unlike create and copy: the staff permission alone reaches
            // the validation.
            string pathName = this.PathGet(_ClassName);
            HttpContext session = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, pathName, true);
            CallType callType = CallType.WRITE;
            if (!SecurityHelper.CheckUserAndPermission(session, this, pathName, _StaffPermission))
            {
                return JavaScript(SecurityHelper.PermissionRedirectURL(this, _StaffPermission, callType));
            }

            BaseViewModel resultsVM = new BaseViewModel();
            //Get Database Params
            string conStr = this.GetConnectionString();

            // Same field checks and limits as the create action, except that the type check sits
            // in the final else and groupCode is checked before any suffix is added.
            if (string.IsNullOrEmpty(typeOfData))
            {
                resultsVM.IsSuccess = false;
                resultsVM.ErrorMsg = resultsVM.FriendlyMsg = "Type of Data is Missing";
            }
            else if (string.IsNullOrEmpty(groupCode))
            {
                resultsVM.IsSuccess = false;
                resultsVM.ErrorMsg = resultsVM.FriendlyMsg = "Please enter a value for 'Group Code'";
            }
            else if (groupCode.Length > 50)
            {
                resultsVM.IsSuccess = false;
                resultsVM.ErrorMsg = resultsVM.FriendlyMsg = "'Group Code' is too long (max 50 characters)";
            }
            else if (string.IsNullOrEmpty(groupTitle))
            {
                resultsVM.IsSuccess = false;
                resultsVM.ErrorMsg = resultsVM.FriendlyMsg = "Please enter a value for 'Group Title'";
            }
            else if (groupTitle.Length > 250)
            {
                resultsVM.IsSuccess = false;
                resultsVM.ErrorMsg = resultsVM.FriendlyMsg = "'Group Title' is too long (max 250 characters)";
            }
            else if (courseID <= 0)
            {
                resultsVM.IsSuccess = false;
                resultsVM.ErrorMsg = resultsVM.FriendlyMsg = "Please select a 'Course'";
            }
            else if (ownerID <= 0)
            {
                resultsVM.IsSuccess = false;
                resultsVM.ErrorMsg = resultsVM.FriendlyMsg = "Please select an 'Owner'";
            }
            else
            {
                string groupTypeProduct = typeOfData.ToUpper();
                if (groupTypeProduct == "VA" || groupTypeProduct == "ENGLISH" || groupTypeProduct == "MATHS" || groupTypeProduct == "PASTORAL")
                {
                    resultsVM.IsSuccess = true;
                }
                else
                {
                    resultsVM.IsSuccess = false;
                    resultsVM.ErrorMsg = resultsVM.FriendlyMsg = "Type of Data is Invalid";
                }
            }

            string academicYear = "";
            if (resultsVM.IsSuccess)
            {
                academicYear = SystemCache.GetSelectedYear();
                if (string.IsNullOrEmpty(academicYear))
                {
                    resultsVM.IsSuccess = false;
                    resultsVM.ErrorMsg = resultsVM.FriendlyMsg = _MissingAcademicYearMsg;
                }
            }

            string loggedInStaffID = "";
            int loggedInStaffIdInt = -1;
            bool adminUser = false;
            if (resultsVM.IsSuccess)
            {
                // Get the Staff ID
                UserDetsDTO userDetailsDTO = SecurityHelper.GetUserLoginDetails(session);
                loggedInStaffID = userDetailsDTO.StaffID;
                adminUser = userDetailsDTO.IsAdmin;
                if (string.IsNullOrEmpty(loggedInStaffID))
                {
                    resultsVM.IsSuccess = false;
                    resultsVM.FriendlyMsg = resultsVM.ErrorMsg = _MissingStaffIdMsg;
                }
                else
                {
                    loggedInStaffIdInt = Convert.ToInt32(loggedInStaffID);
                }
            }

            // Built before the success check because both the group load and the ModifyGroup call
            // below use it.
            TeachingGroupsMGR teachingGroupsMGR = new TeachingGroupsMGR(SessionHelper.GetSessionParams(session, MGRHelper.TimeoutTypes.WRITE));
            if (resultsVM.IsSuccess)
            {
                TeachingGroupDTO listDTO = teachingGroupsMGR.LoadGroupForID(academicYear, groupID);	// Load the Group
                // A failed load is reported with the missing group ID message.
                if (listDTO.Success)
                {
                    // Only groups whose RecordStatus is ADHOC, in any casing, may be edited; any
                    // other status is refused.
                    if (listDTO.RecordStatus.ToUpper() != "ADHOC")
                    {
                        resultsVM.IsSuccess = false;
                        resultsVM.FriendlyMsg = resultsVM.ErrorMsg = "This type of group cannot be Edited";
                    }
                    else
                    {
                        // The suffix is added only once the group is known to be ad hoc, giving
                        // the same form used when such groups are created.
                        if (!string.IsNullOrEmpty(groupCode))
                        {
                            groupCode += "_Adhoc";
                        }

                        // The ownership rule applies only when the requested owner differs from
                        // the stored one: an admin or the current owner may reassign, and anyone
                        // else gets the authorisation error. E.g. stored owner 12, requested 20: a
                        // non-admin caller 12 is allowed, caller 15 is refused.
                        if (listDTO.GroupOwnerStaffID != ownerID)
                        {
                            // Owner has been changed - are we the Owner/Admin?
                            if (adminUser)
                            {
                                // Admin - OK to change
                                resultsVM.IsSuccess = true;
                            }
                            else if (listDTO.GroupOwnerStaffID == loggedInStaffIdInt)
                            {
                                // Owner - OK to change
                                resultsVM.IsSuccess = true;
                            }
                            else
                            {
                                // Not OK to change
                                resultsVM.IsSuccess = false;
                                resultsVM.FriendlyMsg = resultsVM.ErrorMsg = "You are not Authorised to change the Owner";
                            }
                        }
                    }
                }
                else
                {
                    resultsVM.IsSuccess = false;
                    resultsVM.FriendlyMsg = resultsVM.ErrorMsg = _MissingGroupIDMsg;
                }
            }

            if (resultsVM.IsSuccess)
            {
                string deptIDsStr = "";
                if (deptIDs != null)
                {
                    deptIDsStr = string.Join(",", deptIDs);
                }

                // The caller's staff ID is passed alongside the new values and the comma-joined
                // department list.
                BaseDTO results = teachingGroupsMGR.ModifyGroup(academicYear, loggedInStaffIdInt, typeOfData, groupID, courseID, ownerID, groupCode, groupTitle, deptIDsStr);
                if (results.Success)
                {
                    resultsVM.IsSuccess = true;
                }
                else
                {
                    resultsVM.IsSuccess = false;
                    resultsVM.FriendlyMsg = results.FriendlyMsg;
                    resultsVM.ErrorMsg = results.ErrMsg;
                }
            }

            if (resultsVM.IsSuccess)
            {
                // Unlike create, copy and delete, no session message is queued on success.
                DataCache.Groups.ClearAllgroups(session);

                TraceHelper.TraceNonError(session, pathName, "Success: " + resultsVM.SuccessMsg);
                return Json(resultsVM, JsonRequestBehavior.AllowGet);
            }
            else
            {
                string errMsg = resultsVM.FriendlyMsg + " Error=" + resultsVM.ErrorMsg;
                TraceHelper.TraceNonError(session, pathName, errMsg);
                TraceHelper.TraceError(session, pathName, errMsg);

                return Json(resultsVM, JsonRequestBehavior.AllowGet);
            }
        }


        //
        // POST:
        [ValidateAntiForgeryToken]
        [HttpPost]
        public ActionResult CopyGroup_AjaxPost(string typeOfData, int ownerID, int groupID, string groupCode, string groupTitle, int courseID, int[] deptIDs, bool copyStudents)
        {
            // Same permission sequence as the create action, including the admin check when
            // IsOnlyAdministratorsCreateAdhocGroups returns true.
            string pathName = this.PathGet(_ClassName);
            HttpContext session = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, pathName, true);
            CallType callType = CallType.WRITE;
            if (!SecurityHelper.CheckUserAndPermission(session, this, pathName, _StaffPermission))
            {
                return JavaScript(SecurityHelper.PermissionRedirectURL(this, _StaffPermission, callType));
            }

            if (IsOnlyAdministratorsCreateAdhocGroups())
            {
                if (!SecurityHelper.CheckUserAndPermission(session, this, pathName, _AdminPermission))
                {
                    return JavaScript(SecurityHelper.PermissionRedirectURL(this, _AdminPermission, callType));
                }
            }

            BaseViewModel resultsVM = new BaseViewModel();
            //Get Database Params
            string conStr = this.GetConnectionString();

            // As in create, the suffix is added before the 50-character check.
            if (!string.IsNullOrEmpty(groupCode))
            {
                groupCode += "_Adhoc";
            }

            // Adds a check that the source groupID is positive; it runs after the missing-type
            // check and before the code checks.
            if (string.IsNullOrEmpty(typeOfData))
            {
                resultsVM.IsSuccess = false;
                resultsVM.ErrorMsg = resultsVM.FriendlyMsg = "Type of Data is Missing";
            }
            else if (groupID <= 0)
            {
                resultsVM.IsSuccess = false;
                resultsVM.ErrorMsg = resultsVM.FriendlyMsg = "Missing Group ID";
            }
            else if (string.IsNullOrEmpty(groupCode))
            {
                resultsVM.IsSuccess = false;
                resultsVM.ErrorMsg = resultsVM.FriendlyMsg = "Please enter a value for 'Group Code'";
            }
            else if (groupCode.Length > 50)
            {
                resultsVM.IsSuccess = false;
                resultsVM.ErrorMsg = resultsVM.FriendlyMsg = "'Group Code' is too long (max 50 characters)";
            }
            else if (string.IsNullOrEmpty(groupTitle))
            {
                resultsVM.IsSuccess = false;
                resultsVM.ErrorMsg = resultsVM.FriendlyMsg = "Please enter a value for 'Group Title'";
            }
            else if (groupTitle.Length > 250)
            {
                resultsVM.IsSuccess = false;
                resultsVM.ErrorMsg = resultsVM.FriendlyMsg = "'Group Title' is too long (max 250 characters)";
            }
            else if (courseID <= 0)
            {
                resultsVM.IsSuccess = false;
                resultsVM.ErrorMsg = resultsVM.FriendlyMsg = "Please select a 'Course'";
            }
            else if (ownerID <= 0)
            {
                resultsVM.IsSuccess = false;
                resultsVM.ErrorMsg = resultsVM.FriendlyMsg = "Please select an 'Owner'";
            }
            else
            {
                string groupTypeProduct = typeOfData.ToUpper();
                if (groupTypeProduct == "VA" || groupTypeProduct == "ENGLISH" || groupTypeProduct == "MATHS" || groupTypeProduct == "PASTORAL")
                {
                    resultsVM.IsSuccess = true;
                }
                else
                {
                    resultsVM.IsSuccess = false;
                    resultsVM.ErrorMsg = resultsVM.FriendlyMsg = "Type of Data is Invalid";
                }
            }

            string academicYear = "";
            if (resultsVM.IsSuccess)
            {
                academicYear = SystemCache.GetSelectedYear();
                if (string.IsNullOrEmpty(academicYear))
                {
                    resultsVM.IsSuccess = false;
                    resultsVM.ErrorMsg = resultsVM.FriendlyMsg = _MissingAcademicYearMsg;
                }
            }

            string loggedInStaffID = "";
            int loggedInStaffIdInt = -1;
            if (resultsVM.IsSuccess)
            {
                // Get the Staff ID
                UserDetsDTO userDetailsDTO = SecurityHelper.GetUserLoginDetails(session);
                loggedInStaffID = userDetailsDTO.StaffID;
                bool adminUser = userDetailsDTO.IsAdmin;
                if (string.IsNullOrEmpty(loggedInStaffID))
                {
                    resultsVM.IsSuccess = false;
                    resultsVM.FriendlyMsg = resultsVM.ErrorMsg = _MissingStaffIdMsg;
                }
                else
                {
                    loggedInStaffIdInt = Convert.ToInt32(loggedInStaffID);
                }
            }

            // Shared by the source group load, the create and the optional student copy.
            TeachingGroupsMGR teachingGroupsMGR = new TeachingGroupsMGR(SessionHelper.GetSessionParams(session, MGRHelper.TimeoutTypes.WRITE));
            if (resultsVM.IsSuccess)
            {
                TeachingGroupDTO listDTO = teachingGroupsMGR.LoadGroupForID(academicYear, groupID);	// Load the Group
                if (listDTO.Success)
                {
                    // Only a source whose RecordStatus contains IMPORT, in any casing, can be
                    // copied, so a group created here with Adhoc status cannot itself be copied.
                    if (!listDTO.RecordStatus.ToUpper().Contains("IMPORT"))
                    {
                        resultsVM.IsSuccess = false;
                        resultsVM.FriendlyMsg = resultsVM.ErrorMsg = "This type of group cannot be Copied";
                    }
                }
                else
                {
                    resultsVM.IsSuccess = false;
                    resultsVM.FriendlyMsg = resultsVM.ErrorMsg = _MissingGroupIDMsg;
                }
            }

            if (resultsVM.IsSuccess)
            {
                string deptIDsStr = "";
                if (deptIDs != null)
                {
                    deptIDsStr = string.Join(",", deptIDs);
                }

                // The copy is a new Adhoc group built from the submitted code, title, course,
                // owner and departments, not from the source's stored values; the source supplies
                // only its status check and, optionally, its students.
                BaseDTO results = teachingGroupsMGR.CreateNewGroup(academicYear, loggedInStaffIdInt, typeOfData, courseID, ownerID, groupCode, groupTitle, deptIDsStr, "Adhoc");
                if (results.Success)
                {
                    // Students move from groupID into the new group only when the create returned
                    // a positive ID and copyStudents is set; the response's IsSuccess and ResultID
                    // come from the create call.
                    if (results.ResultID > 0)            // New Group ID
                    {
                        if (copyStudents)
                        {
                            teachingGroupsMGR.CopyGroupStudents(academicYear, loggedInStaffIdInt, groupID, results.ResultID);
                        }
                    }

                    resultsVM.IsSuccess = true;
                    resultsVM.ResultID = results.ResultID;      // New Group ID
                }
                else
                {
                    resultsVM.IsSuccess = false;
                    resultsVM.FriendlyMsg = results.FriendlyMsg;
                    resultsVM.ErrorMsg = results.ErrMsg;
                }
            }

            if (resultsVM.IsSuccess)
            {
                DataCache.Groups.ClearAllgroups(session);

                SessionHelper.AddMsgToSession(session, "Group Copied");

                TraceHelper.TraceNonError(session, pathName, "Success: " + resultsVM.SuccessMsg);
                return Json(resultsVM, JsonRequestBehavior.AllowGet);
            }
            else
            {
                string errMsg = resultsVM.FriendlyMsg + " Error=" + resultsVM.ErrorMsg;
                TraceHelper.TraceNonError(session, pathName, errMsg);
                TraceHelper.TraceError(session, pathName, errMsg);

                return Json(resultsVM, JsonRequestBehavior.AllowGet);
            }
        }


        //
        // POST:
        [ValidateAntiForgeryToken]
        [HttpPost]
        public ActionResult DeleteGroup_AjaxPost(int groupID)
        {
            // Same start as the other write actions, with no admin-only check.
            string pathName = this.PathGet(_ClassName);
            HttpContext session = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, pathName, true);
            CallType callType = CallType.WRITE;
            if (!SecurityHelper.CheckUserAndPermission(session, this, pathName, _StaffPermission))
            {
                return JavaScript(SecurityHelper.PermissionRedirectURL(this, _StaffPermission, callType));
            }

            BaseViewModel resultsVM = new BaseViewModel();
            //Get Database Params
            string conStr = this.GetConnectionString();

            // Only the group ID and the caller's staff ID are checked; no academic year is read
            // and the delete call takes none.
            if (groupID <= 0)
            {
                resultsVM.IsSuccess = false;
                resultsVM.ErrorMsg = resultsVM.FriendlyMsg = "Group ID is Invalid";
            }
            else
            {
                resultsVM.IsSuccess = true;
            }

            string loggedInStaffID = "";
            int loggedInStaffIdInt = -1;
            if (resultsVM.IsSuccess)
            {
                // Get the Staff ID
                UserDetsDTO userDetailsDTO = SecurityHelper.GetUserLoginDetails(session);
                loggedInStaffID = userDetailsDTO.StaffID;
                if (string.IsNullOrEmpty(loggedInStaffID))
                {
                    resultsVM.IsSuccess = false;
                    resultsVM.FriendlyMsg = resultsVM.ErrorMsg = _MissingStaffIdMsg;
                }
                else
                {
                    loggedInStaffIdInt = Convert.ToInt32(loggedInStaffID);
                }
            }

            if (resultsVM.IsSuccess)
            {
                TeachingGroupsMGR teachingGroupsMGR = new TeachingGroupsMGR(SessionHelper.GetSessionParams(session, MGRHelper.TimeoutTypes.WRITE));
                // Any further rules about which groups may be deleted come from DeleteGroup; its
                // FriendlyMsg and ErrMsg are passed back on failure.
                BaseDTO results = teachingGroupsMGR.DeleteGroup(loggedInStaffIdInt, groupID);
                if (results.Success)
                {
                    resultsVM.IsSuccess = true;
                }
                else
                {
                    resultsVM.IsSuccess = false;
                    resultsVM.FriendlyMsg = results.FriendlyMsg;
                    resultsVM.ErrorMsg = results.ErrMsg;
                }
            }

            if (resultsVM.IsSuccess)
            {
                // Clears the group cache and queues the confirmation message, as after create and
                // copy.
                DataCache.Groups.ClearAllgroups(session);

                SessionHelper.AddMsgToSession(session, "Group Deleted");

                TraceHelper.TraceNonError(session, pathName, "Success: " + resultsVM.SuccessMsg);
                return Json(resultsVM, JsonRequestBehavior.AllowGet);
            }
            else
            {
                string errMsg = resultsVM.FriendlyMsg + " Error=" + resultsVM.ErrorMsg;
                TraceHelper.TraceNonError(session, pathName, errMsg);
                TraceHelper.TraceError(session, pathName, errMsg);

                return Json(resultsVM, JsonRequestBehavior.AllowGet);
            }
        }

    }
}
