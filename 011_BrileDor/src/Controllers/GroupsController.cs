/*
 * Serves the staff-groups pages and the course lookups behind them. Each action first runs
 * SessionHelper's init and permission checks. The chosen group is kept in the session key
 * SELECTED_STAFFGROUPS_ID: Index clears it, StaffGroupIDs and GroupIDSelected set it, and every
 * one of them then redirects to StaffGroups. StaffGroups reads that key to build the grid model
 * and the ViewBag lists for the view. GroupSelected turns a group code into an ID and hands it to
 * GroupIDSelected, and the two Ajax reads return course lists as JSON for drop-downs.
 */
using Kendo.Mvc;
using Kendo.Mvc.Extensions;
using Newtonsoft.Json;
using BrileDor.BL.Extensions;
using BrileDor.Cache;
using BrileDor.Helpers;
using BrileDor.Models;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Web;
using System.Web.Configuration;
using System.Web.Mvc;
using TC.DAL.DataMGT;
using TC.DAL.DataMGT.DTO;
using static TC.DAL.Utils.OGWPermission;
using TC.DALHelpers;
using static TC.DALHelpers.MGRHelper;
using static BrileDor.Helpers.SessionHelper;

namespace BrileDor.Controllers
{
    public partial class GroupsController : Controller
    {
        #region Actions Results and Data Reads


        [HttpGet]

        public ActionResult Index()
        {

            #region Permission Checks

            //1. Set and Check for Security
            var thisPath = this.PathGet(_ClassName);
            // Init has to run before the permission check, because the check works on the
            // HttpContext that this call returns.
            HttpContext currentHttpContext = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, thisPath);
            if (!currentHttpContext.CheckUserAndPermission(this, thisPath, _StaffPermission))
            {
                // A failed check on a page request sends the user to the login page. The
                // Ajax-style actions below return a JavaScript redirect instead.
                return RedirectToAction("Index", "Login");
            }

            #endregion
            //All Staff Groups. 

            currentHttpContext.Session["SELECTED_STAFFGROUPS_ID"] = null;

            // Clearing the session selection first means StaffGroups finds no stored ID and falls
            // back to its id argument, which is absent here, so it stores an empty string.
            return RedirectToAction("StaffGroups", "groups", new { typeOfData = "ALL" });


        }

        /// <summary>
        ///  StaffGroupIDs : Stores the selected Group IDs and shows all Staff Groups.
        /// </summary>
        /// <param name="groupIDs"></param>
        /// <returns></returns>
        [HttpGet]

        public ActionResult StaffGroupIDs(string groupIDs)
        {
            #region Permission Checks

            //1. Set and Check for Security
            var thisPath = this.PathGet(_ClassName);
            // The stored value is the raw groupIDs string, taken as given. It is not split, parsed
            // or checked here, and StaffGroups later hands it on with ToString.
            HttpContext currentHttpContext = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, thisPath, false, "VAStaffGroups");
            currentHttpContext.Session["SELECTED_STAFFGROUPS_ID"] = groupIDs;


            // StaffGroups runs the user and licence checks on arrival, so access is still gated
            // before the grid is shown.
            return RedirectToAction("StaffGroups", "groups", new { typeOfData = "ALL" });
            #endregion

        }


        [HttpGet]
        public ActionResult StaffGroups(string typeOfData, int? id)
        {
            #region Permission Checks
            //1. Set and Check for Security
            var thisPath = this.PathGet(_ClassName);
            HttpContext currentHttpContext = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, thisPath);

            // This stays Unknown and only feeds the licence redirect URL below.
            var callType = CallType.Unknown;

            if (!currentHttpContext.CheckUserAndPermission(this, thisPath, _StaffPermission))
            {
                return RedirectToAction("Index", "Login");
            }

            //2. Check That a product/service has been selected (poss should use the staff type selected)
            // get producttype
            var productType = SecurityHelper.ConvertToProduct(typeOfData);
            //set licence 
            if (!currentHttpContext.CheckLicenceProductOk(this, thisPath, productType))
            {
                // The licence check runs after the permission check, so a user without staff
                // permission goes to login before any licence redirect is built.
                return Redirect(SecurityHelper.LicenceRedirectURL(this, productType, callType));
            }
            #endregion

            #region Starting Settings

            var gridModel = new GroupGridViewModel();
            // The checks run in order: missing type, then unknown type. Only the first failure
            // sets the message, and either failure skips all data loading.
            if (string.IsNullOrEmpty(typeOfData))
            {
                gridModel.IsSuccess = false;
                gridModel.ErrorMsg = gridModel.FriendlyMsg = "Missing TypeOfData parameter";
            }
            else
            if (!_ValidTypes.Contains(typeOfData.ToUpper()))
            {
                gridModel.IsSuccess = false;
                gridModel.ErrorMsg = gridModel.FriendlyMsg = $"Invalid TypeOfData Parameter ({typeOfData})";
            }
            else
            {
                gridModel.IsSuccess = true;
                var idStr = "";

                // A stored selection takes priority over the id argument. For example, session
                // "12,15" with id=3 gives idStr "12,15". With no session value and id=3 it gives
                // "3", and with neither it gives "".
                var selectedGroupID = currentHttpContext.Session["SELECTED_STAFFGROUPS_ID"];
                if (selectedGroupID != null)
                {
                    idStr = selectedGroupID.ToString();
                }
                else if (id.HasValue)
                {
                    idStr = id.ToString();
                }

                // The resolved value is written back, so a later StaffGroups request with no id
                // still finds the same selection.
                currentHttpContext.Session["SELECTED_STAFFGROUPS_ID"] = idStr;
                currentHttpContext.Session["SELECTED_STAFFGROUPS_TYPE"] = typeOfData;

                if (typeOfData.ToUpper() == "ALL")
                {
                    ViewBag.Title = "My Groups";
                }
                else
                {
                    ViewBag.Title = $"{typeOfData} Groups";
                }

                // Both managers and the cached list loads below share these application-timeout
                // session parameters, including the staff ID and the academic year.
                var appSessionParams = GetSessionParams(currentHttpContext, TimeoutTypes.Application);
                TeachingGroupsMGR tfMgr = new TeachingGroupsMGR(appSessionParams);
                DepartmentMGR dMgr = new DepartmentMGR(appSessionParams);

                var userStaffID = appSessionParams.StaffID;

                var courseList = DataCache.Courses.LoadCoursesForYear(currentHttpContext, appSessionParams.AcademicYear, true, true);

                ViewBag.Courses = courseList;

                var staffList = DataCache.Staff.LoadAllStaff(currentHttpContext, appSessionParams.AcademicYear, true, "Please Select Staff...");

                ViewBag.Staff = staffList;

                // The raw department DTOs are converted into grid view-model rows for the current
                // staff ID before they go to the view.
                var deptList = DeptsGridViewModel.CopyDatabaseToViewModel(dMgr.LoadAllDepartments(appSessionParams.AcademicYear,
                                  userStaffID).DTOlist, userStaffID);

                ViewBag.Depts = deptList;

                var rowTypeList = DataCache.RowTypes.LoadRowTypes(currentHttpContext, false);

                ViewBag.RowTypes = rowTypeList;

                gridModel.StaffID = userStaffID;
                gridModel.IsUserAdmin = appSessionParams.IsAdmin;
                gridModel.OnlyAdministratorsCreateAdhocGroups = IsOnlyAdministratorsCreateAdhocGroups();
                gridModel.IsSuccess = true;
                gridModel.GroupTypeProduct = typeOfData;
                gridModel.FieldTitles = FileHelper.GetGroupGridFieldInfoValues(currentHttpContext);
                // The value is taken from the current time, so it differs on each load of the
                // page.
                ViewBag.OneGradeQueryStringTicks = DateTime.Now.Ticks.ToString(); //may still need

            }



            #endregion

            // On failure the user goes to the error page rather than the view, with the action
            // path as the page title and both messages passed along.
            if (gridModel.IsSuccess)
            {
                TraceHelper.TraceNonError(currentHttpContext, thisPath, "Successfully Loaded View");
                return View(gridModel);
            }
            else
            {
                TraceHelper.TraceNonError(currentHttpContext, thisPath, $"{ gridModel.FriendlyMsg } Error={gridModel.ErrorMsg }");
                return RedirectToAction("MissingDataError", "Error",
                    new { pageTitle = thisPath, friendlyMsgStr = gridModel.FriendlyMsg, msgStr = gridModel.ErrorMsg });

            }

        }


        /// <summary>
        /// ShowNotImplemented (For testing/debugging unwritten code/features)
        /// </summary>
        /// <returns></returns>
        [HttpGet]
        public ActionResult NotImplemented()
        {

            // Renders the default view with no model and no permission check.
            return View();
        }

        /// <summary>
        /// GroupIDSelected is called from Jquery function loadForProduct when user select one on the controls in row1
        /// </summary>
        /// <param name="typeOfData"></param>
        /// <param name="groupID"></param>
        /// <returns></returns>
        [HttpGet]
        public ActionResult GroupIDSelected(string typeOfData, int groupID)
        {

            #region Permission Checks
            //1. Set and Check for Security
            var thisPath = this.PathGet(_ClassName);
            HttpContext currentHttpContext = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, thisPath, false, "VAStaffGroups");
            if (!currentHttpContext.CheckUserAndPermission(this, thisPath, _StaffPermission))
            {
                // A failed check returns a JavaScript redirect, since this action is reached from
                // client script rather than by direct navigation.
                return JavaScript(SecurityHelper.PermissionRedirectURL(this, _StaffPermission));
            }
            #endregion

            BaseViewModel outputModel = new BaseViewModel();

            var selectedYear = "";

            // An ID of zero or less counts as missing. It is checked before the type, so its
            // message wins when both are wrong.
            if (groupID <= 0)
            {
                outputModel.IsSuccess = false;
                outputModel.ErrorMsg = outputModel.FriendlyMsg = "Group ID is Missing";
            }
            else
            if (string.IsNullOrEmpty(typeOfData))
            {
                outputModel.IsSuccess = false;
                outputModel.ErrorMsg = outputModel.FriendlyMsg = "Missing TypeOfData parameter";
            }
            else
            if (!_ValidTypes.Contains(typeOfData.ToUpper()))
            {
                outputModel.IsSuccess = false;
                outputModel.ErrorMsg = outputModel.FriendlyMsg = $"Invalid TypeOfData Parameter ({typeOfData})";
            }
            else
            {
                // The connection string is fetched here but not used later in this method.
                var associatedConnString = this.GetConnectionString();

                // The year comes from SystemCache, not from the session parameters, and an empty
                // year stops the method with the missing-year message.
                selectedYear = SystemCache.GetSelectedYear();

                if (string.IsNullOrEmpty(selectedYear))
                {
                    outputModel.IsSuccess = false;
                    outputModel.ErrorMsg = outputModel.FriendlyMsg = _MissingAcademicYearMsg;
                }
                else
                {
                    outputModel.IsSuccess = true;
                }

            }
            //this needs to be after for Known reasons!



            if ((outputModel.IsSuccess) && (string.IsNullOrEmpty(currentHttpContext.GetUserLoginDetails().StaffID)))
            {
                outputModel.IsSuccess = false;
                outputModel.FriendlyMsg = outputModel.ErrorMsg = _MissingStaffIdMsg;
            }



            // These lines run even when validation has already failed. In that case the group
            // lookup may get an empty year, and a failed lookup replaces the messages set earlier.
            var appSessionParams = GetSessionParams(currentHttpContext, TimeoutTypes.Application);

            TeachingGroupsMGR tfMgr = new TeachingGroupsMGR(appSessionParams);

            var groupCheck = tfMgr.LoadGroupForID(selectedYear, groupID);
            if (!groupCheck.Success)
            {
                outputModel.IsSuccess = false;
                outputModel.ErrorMsg = groupCheck.ErrMsg;
                outputModel.FriendlyMsg = groupCheck.FriendlyMsg;
            }

            // The raw int is stored in the session. StaffGroups reads it back with ToString, so 42
            // becomes "42".
            if (outputModel.IsSuccess)
            {
                //Save the Group Selected
                currentHttpContext.Session["SELECTED_STAFFGROUPS_ID"] = groupID;

                // These comparisons are case-sensitive, while validation upper-cased the type. So
                // "va" passes validation but matches no branch and goes to Home/Index. All four
                // branches redirect the same way, passing the type on.
                if (typeOfData == "VA")
                {
                    return RedirectToAction("StaffGroups", "Groups", new { typeOfData });
                }
                else if (typeOfData == "ENGLISH")
                {
                    return RedirectToAction("StaffGroups", "Groups", new { typeOfData });
                }
                else if (typeOfData == "MATHS")
                {
                    return RedirectToAction("StaffGroups", "Groups", new { typeOfData });
                }
                else if (typeOfData == "PASTORAL")
                {
                    return RedirectToAction("StaffGroups", "Groups", new { typeOfData });
                }


                // Any valid type other than the four listed, such as ALL, also ends here.
                return RedirectToAction("Index", "Home");

            }
            else
            {
                TraceHelper.TraceNonError(currentHttpContext, thisPath, $"{ outputModel.FriendlyMsg } Error={outputModel.ErrorMsg }");
                // The same error page and parameters as StaffGroups are used, and the trace
                // records both messages first.
                return RedirectToAction("MissingDataError", "Error",
                    new { pageTitle = thisPath, friendlyMsgStr = outputModel.FriendlyMsg, msgStr = outputModel.ErrorMsg });

            }
        }

        [HttpGet]
        public ActionResult GroupSelected(string typeOfData, string itemName)
        {

            #region Permission Checks
            //1. Set and Check for Security
            var thisPath = this.PathGet(_ClassName);
            HttpContext currentHttpContext = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, thisPath, false, "VAStaffGroups");

            if (!currentHttpContext.CheckUserAndPermission(this, thisPath, _StaffPermission))
            {
                return JavaScript(SecurityHelper.PermissionRedirectURL(this, _StaffPermission));
            }


            #endregion




            #region Input Validation And Other Dependency Check

            BaseViewModel outputModel = new BaseViewModel();

            var selectedYear = "";

            // Validation mirrors GroupIDSelected. The difference is that the item name is required
            // instead of a positive ID, and the invalid-type message does not echo the value.
            if (string.IsNullOrEmpty(itemName))
            {
                outputModel.IsSuccess = false;
                outputModel.ErrorMsg = outputModel.FriendlyMsg = "Missing itemName Parameter";
            }
            else
            if (string.IsNullOrEmpty(typeOfData))
            {
                outputModel.IsSuccess = false;
                outputModel.ErrorMsg = outputModel.FriendlyMsg = "Missing TypeOfData parameter";
            }
            else
            if (!_ValidTypes.Contains(typeOfData.ToUpper()))
            {
                outputModel.IsSuccess = false;
                outputModel.ErrorMsg = outputModel.FriendlyMsg = "Type of Data is Invalid";
            }
            else
            {
                var associatedConnString = this.GetConnectionString();

                selectedYear = SystemCache.GetSelectedYear();

                if (string.IsNullOrEmpty(selectedYear))
                {
                    outputModel.IsSuccess = false;
                    outputModel.ErrorMsg = outputModel.FriendlyMsg = _MissingAcademicYearMsg;
                }
                else
                {
                    outputModel.IsSuccess = true;
                }

            }
            //this needs to be after for Known reasons!
            if ((outputModel.IsSuccess) && (string.IsNullOrEmpty(currentHttpContext.GetUserLoginDetails().StaffID)))
            {
                outputModel.IsSuccess = false;
                outputModel.FriendlyMsg = outputModel.ErrorMsg = _MissingStaffIdMsg;
            }
            #endregion

            var appSessionParams = GetSessionParams(currentHttpContext, TimeoutTypes.Application);

            TeachingGroupsMGR tfMgr = new TeachingGroupsMGR(appSessionParams);

            // The lookup runs even when validation failed, just as in GroupIDSelected. Only a
            // failed lookup returns early from here.
            var groupCheck = tfMgr.LoadGroupForCode(selectedYear, itemName);
            if (!groupCheck.Success)
            {
                outputModel.IsSuccess = false;
                outputModel.ErrorMsg = groupCheck.ErrMsg;
                outputModel.FriendlyMsg = groupCheck.FriendlyMsg;
                TraceHelper.TraceNonError(currentHttpContext, thisPath, $"{ outputModel.FriendlyMsg } Error={outputModel.ErrorMsg }");
                return RedirectToAction("MissingDataError", "Error",
                    new { pageTitle = thisPath, friendlyMsgStr = outputModel.FriendlyMsg, msgStr = outputModel.ErrorMsg });
            }

            int gID = groupCheck.GroupID;
            // This is a direct method call, not a redirect. GroupIDSelected repeats the init, the
            // permission check and the validation, then loads the group again by its ID before
            // saving it to the session.
            return GroupIDSelected(typeOfData, gID);

        }

        /// <summary>
        /// Returns Course List. for AjaxRead
        ///     Mainly Used by Kendo to Popultat the Course Drop Down List
        /// </summary>
        /// <param name="groupType"></param>
        /// <returns></returns> 
        public JsonResult GroupCourses_AjaxRead(string groupType)
        {
            var thisPath = this.PathGet(GroupsController._ClassName);
            // The ajaxCall flag marks this as an Ajax request for the init routine. This method
            // makes no permission check of its own.
            HttpContext currentHttpContext = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, thisPath, ajaxCall: true);

            string selectedYear = SystemCache.GetSelectedYear();


            // 1. Get Courses
            List<CourseDTO> courses = new List<CourseDTO>();
            // With no group type, no lookup is made, and the list holds a single prompt entry with
            // ID -1.
            if (!string.IsNullOrEmpty(groupType))
            {
                var appSessionParams = GetSessionParams(currentHttpContext, TimeoutTypes.Application);
                // The type is upper-cased before the lookup, so "va" and "VA" fetch the same
                // courses.
                var tgListdto = new CourseMGR(appSessionParams).LoadCoursesForProduct(selectedYear, groupType.ToUpper());

                // A failed load leaves the list empty, so the caller gets only the placeholder.
                if (tgListdto.Success)
                {
                    courses = tgListdto.DTOlist;
                }


                // The placeholder goes in only when no item already has ID -1. This keeps the list
                // to one -1 entry even if the manager returned one.
                if (courses.Find(contactType => contactType.ID == -1) == null)
                {
                    courses.Insert(0, new CourseDTO { ID = -1, CourseCode = "Please Select Course...", CourseTitle = "" });
                }

            }
            else
            {
                courses.Insert(0, new CourseDTO { ID = -1, CourseCode = "To see Courses, first Select a Group Type", CourseTitle = "" });
            }
            // AllowGet is needed because MVC refuses to return JSON to a GET request by default.
            return Json(courses, JsonRequestBehavior.AllowGet);

        }

        /// <summary>
        /// Returns Course List for AjaxRead
        ///     Mainly Used by Kendo to Populate the Course-Controled Group change, and also a filter on the Group window
        /// </summary>
        /// <param name="groupType"></param>
        /// <param name="excludeCourseID"></param>
        /// <returns></returns> 
        [HttpGet]
        public JsonResult GroupCoursesQuestions_AjaxRead(string groupType, int excludeCourseID)
        {
            var thisPath = this.PathGet(GroupsController._ClassName);
            HttpContext currentHttpContext = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, thisPath, ajaxCall: true);


            string selectedYear = SystemCache.GetSelectedYear();

            List<CourseCourseQueCountDTO> courses = new List<CourseCourseQueCountDTO>();

            // Unlike GroupCourses_AjaxRead, an empty type returns at once with a single ID -1
            // message item.
            if (string.IsNullOrEmpty(groupType))
            {
                courses.Insert(0, new CourseCourseQueCountDTO { ID = -1, CourseCode = "Group type can't be nothing" });

                return Json(courses, JsonRequestBehavior.AllowGet);
            }


            var appSessionParams = GetSessionParams(currentHttpContext, TimeoutTypes.Application);

            // The exclude ID is passed straight through to the manager, and any filtering it does
            // happens there.
            var tgListdto = new CourseMGR(appSessionParams).LoadCoursesCourseQuestionCountForProduct(selectedYear, groupType.ToUpper(), excludeCourseID);

            // No placeholder is added on this path. A failed load returns an empty JSON array, and
            // a successful one returns the manager's list unchanged.
            if (tgListdto.Success)
            {
                courses = tgListdto.DTOlist;
            }

            return Json(courses, JsonRequestBehavior.AllowGet);


        }
        #endregion
    }
}
