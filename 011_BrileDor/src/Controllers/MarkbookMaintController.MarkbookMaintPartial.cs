/*
 * Builds the markbook maintenance partial view for a posted teaching group. It starts the session
 * and runs permission and licence checks, returning a JavaScript redirect when either fails. It
 * may also refuse non-administrators with a 403 status. When the group resolves to a course and a
 * year is selected, it fills ViewBag and ViewData with the data the view needs: course codes, the
 * names and colours of each element level, element levels, staff, sibling groups, courses,
 * add-element options, the element count, the auto-complete flag and two filtered academic year
 * lists. Otherwise the view renders with the defaults set near the start.
 */
using System;
using System.Linq;
using System.Net;
using System.Web;
using System.Web.Mvc;
using System.Web.Security;
using BrileDor.Helpers;
using BrileDor.BL.Extensions;
using BrileDor.Models;
using BrileDor.Cache;
using Newtonsoft.Json;
using TC.DAL.DataMGT;
using TC.DAL.DataMGT.DTO;
using System.Collections.Generic;
using TC.DAL.Utils;
using System.Data.SqlClient;
using static BrileDor.Helpers.SessionHelper;
using Kendo.Mvc.UI;
using Kendo.Mvc.Extensions;
using System.Security.Cryptography;
using System.Web.Mvc.Filters;

namespace BrileDor.Controllers
{
    public partial class MarkbookMaintController : Controller
    {
        /// <summary>
        /// Everything loaded here depends on selectedGroupID; a value of zero or below skips all
        /// course loading and returns the view with default values.
        /// </summary>
        [HttpPost]
        public ActionResult MarkbookMaint_Partial(Int32 selectedGroupID, string mode, string modeID)
        {

            /*** Begin Security Checks ***/
            string CurrentPath = this.PathGet(_ClassName);

            // Start the Session
            HttpContext currentContext = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, CurrentPath, false, "", "");

            // The same Domestic call type is passed to both the permission redirect and the
            // licence redirect below.
            OGWPermission.CallType callType = OGWPermission.CallType.Domestic;
            // No Permission to View ? 
            if (!SecurityHelper.CheckUserAndPermission(currentContext, this, CurrentPath, this._StaffPermission))
            {
                // The redirect URL goes back as a JavaScript result, so the caller receives script
                // rather than the partial view.
                return JavaScript(SecurityHelper.PermissionRedirectURL(this, _StaffPermission, callType));
            }

            OGWPermission.Products licenceProduct = OGWPermission.Products.Markbook;
            // The licence check is given the enum member's name as a string, not the setting's
            // value.
            string DisplayKey = SystemSettingsHelper.SystemSettingName.WebPlusMarkbookDisplay.ToString();
            if (!SecurityHelper.CheckLicenceProductOk(currentContext, this, CurrentPath, licenceProduct, DisplayKey))
            {
                return JavaScript(SecurityHelper.LicenceRedirectURL(this, licenceProduct, callType));
            }

            // Get the UserDets from the Session
            UserDetsDTO userDets = SecurityHelper.GetUserLoginDetails(currentContext);

            // Either the general admin flag or the markbook administrator flag is enough; this one
            // value drives both the build restriction below and ViewBag.IsStaffAdmin.
            bool isMarkbookAdmin = userDets.IsAdmin || userDets.IsMarkbookAdministrator;

            // When the system restricts markbook creation to administrators, a non-admin is
            // refused here before any data is loaded.
            if (OnlyMarkbookAdministratorsCanCreateMarkbook() == true && isMarkbookAdmin == false)
            {
                return new HttpStatusCodeResult(HttpStatusCode.Forbidden, "Only Markbook Administrators can build a markbook");
            }

            var selectedYear = SystemCache.GetSelectedYear();
            // SET If the associated pages must use the AutoComplete on load
            ViewBag.CourseID = 0;
            // These defaults are what the view sees when the group is not positive, the group
            // lookup fails, or no year is selected.
            ViewBag.GroupCode = "";
            ViewBag.CourseCode = "";
            ViewBag.CourseCodeAndTitle = "";
            ViewBag.IsAutoCompleteStatusHidden = true;          // default to TRUE - hide AutoComplete message

            string connectionstring = this.GetConnectionString();  // the name of the connectionstring!
            ConfigHelper.GetDataLoadTimeoutSeconds();
            string sSessionId = SessionHelper.GetSessionId(currentContext);

            var CourseID = 0;

            // CourseID stays 0 unless a positive group ID resolves successfully, and 0 bypasses
            // the whole loading block below.
            if (selectedGroupID > 0)
            {
                // try to derive the Course ID for the selected Group!
                TeachingGroupDTO group = SessionHelper.GetGroupDTO(currentContext, selectedGroupID);
                // A failed group lookup leaves CourseID at 0 and the ViewBag defaults unchanged.
                if (group.Success == true)
                {
                    CourseID = group.CourseID;
                    ViewBag.CourseID = CourseID;
                    ViewBag.GroupCode = group.GroupCode;

                }
            }


            if (CourseID > 0)
            {
                // The staff assignment flags are set before the year check, so the view has them
                // even when no year is selected.
                var staffId = DataHelper.GetLoggedOnStaffId(currentContext);
                bool isStaffAssignedToGroup = DataHelper.IsStaffAssignedToGroup(currentContext, selectedGroupID, staffId);
                ViewBag.IsStaffAssignedToGroup = isStaffAssignedToGroup;


                bool isStaffAssignedToCouse = DataHelper.IsStaffAssignedToCourse(currentContext, CourseID, staffId);
                ViewBag.IsStaffAssignedToCourse = isStaffAssignedToCouse;

                // IsStaffAdmin simply mirrors isMarkbookAdmin, so it is only set when a course was
                // resolved.
                if (isMarkbookAdmin == true)
                {
                    ViewBag.IsStaffAdmin = true;
                }
                else
                {
                    ViewBag.IsStaffAdmin = false;
                }



                // Without a selected year, only the assignment and admin flags are added to the
                // defaults.
                if (!string.IsNullOrEmpty(selectedYear))
                {
                    // Get the Tiemout Params
                    TC.DALHelpers.MGRHelper.SessionParams sessionParams = SessionHelper.GetSessionParams(currentContext, TC.DALHelpers.MGRHelper.TimeoutTypes.AdHoc);

                    // The same AdHoc timeout parameters are reused later for MarkBookMaintMGR.
                    CourseMGR mgr = new CourseMGR(sessionParams);
                    var course = mgr.LoadCourseForID(selectedYear, CourseID);
                    // If the course fails to load, CourseCode and CourseCodeAndTitle keep their
                    // empty-string defaults.
                    if (course.Success)
                    {
                        ViewBag.CourseCode = course.CourseCode;
                        ViewBag.CourseCodeAndTitle = course.CourseCodeAndTitle;
                    }
                    MarkBookMaintElementTypeListDTO markbookMaintElementTypes = DataHelper.RetrieveMarkbookStructureLevels(currentContext);
                    if (markbookMaintElementTypes.Success)
                    {
                        List<MarkbookMaintTypeViewModel> MarkbookTypes = new List<MarkbookMaintTypeViewModel>();
                        // Each element type is added to the list, but only descriptions matching
                        // UNIT, ASSESSMENT or CRITERIA, compared upper-cased, set the level 1, 2
                        // or 3 name and colour. Any other description sets no level values, and a
                        // later duplicate overwrites an earlier one.
                        foreach (MarkbookMaintElementTypeDTO markbookElementType in markbookMaintElementTypes.DTOlist)
                        {
                            MarkbookMaintTypeViewModel markbookType = new MarkbookMaintTypeViewModel();
                            markbookType.ElementTypeID = markbookElementType.ID;
                            markbookType.ElementType = markbookElementType.Description; // unit, assessment, criteria
                            markbookType.ElementBackgroundColour = markbookElementType.BackgroundColour;
                            // these types can be customised!
                            if (!string.IsNullOrEmpty(markbookElementType.AltName))
                            {
                                // A non-empty AltName replaces only the display name. For example,
                                // AltName "Module" on Description "Unit" gives a level 1 name of
                                // "Module" while ElementType stays "Unit", so the level match
                                // still works.
                                markbookType.ElementTypeName = markbookElementType.AltName;
                            }
                            else
                            {
                                markbookType.ElementTypeName = markbookElementType.Description;
                            }
                            if (markbookType.ElementType.ToUpper() == "UNIT")
                            {
                                ViewBag.MarkbookMaintLevel1TypeName = markbookType.ElementTypeName;
                                ViewBag.MarkbookMaintLevel1Colour = markbookType.ElementBackgroundColour;
                            }
                            else if (markbookType.ElementType.ToUpper() == "ASSESSMENT")
                            {
                                ViewBag.MarkbookMaintLevel2TypeName = markbookType.ElementTypeName;
                                ViewBag.MarkbookMaintLevel2Colour = markbookType.ElementBackgroundColour;
                            }
                            else if (markbookType.ElementType.ToUpper() == "CRITERIA")
                            {
                                ViewBag.MarkbookMaintLevel3TypeName = markbookType.ElementTypeName;
                                ViewBag.MarkbookMaintLevel3Colour = markbookType.ElementBackgroundColour;
                            }

                            // add the mark book element type
                            MarkbookTypes.Add(markbookType);
                        }
                        ViewData["MarkbookMaintTypes"] = MarkbookTypes;
                        // Element levels are loaded only when the type lookup succeeded, so
                        // MarkbookMaintLevels is missing from ViewData otherwise.
                        var markbookMaintElementLevels = GetNVQElementLevels(currentContext, true);
                        List<MarkbookMaintElementLevelsViewModel> MarkbookMaintElementLevelsCollection = new List<MarkbookMaintElementLevelsViewModel>();
                        foreach (MarkbookMaintElementLevelDTO element in markbookMaintElementLevels.DTOlist)
                        {
                            MarkbookMaintElementLevelsViewModel markbookMaintElementLevelType = new MarkbookMaintElementLevelsViewModel();
                            markbookMaintElementLevelType.ID = element.ID;
                            markbookMaintElementLevelType.ElementLevel = element.ElementLevel;
                            markbookMaintElementLevelType.ElementNameDescription = element.ElementNameDescription;
                            markbookMaintElementLevelType.OrderBy = element.OrderBy;
                            // add the mark book element type
                            MarkbookMaintElementLevelsCollection.Add(markbookMaintElementLevelType);

                        }
                        ViewData["MarkbookMaintLevels"] = MarkbookMaintElementLevelsCollection;

                    }

                    // Staff, groups, courses and options are loaded whether or not the element
                    // type lookup succeeded.
                    List<StaffViewModel> StaffForSelectedCourse = DataCache.Staff.LoadStaffForCourse(currentContext, selectedYear, CourseID, true);

                    // reset the associated staff
                    ViewData["MarkbookMaintStaff"] = StaffForSelectedCourse;

                    // add the list of Groups attached to this course
                    List<TeachingGroupDTO> CourseGroupsList = DataHelper.LoadGroupsForCourse(currentContext, CourseID);
                    ViewData["MarkbookMaintCourseGroupsList"] = CourseGroupsList;
                    string CourseGroupsText = "";
                    // The group codes are joined with ", ". For example, groups A1 and B2 give
                    // "A1, B2", and an empty list leaves the text as "".
                    foreach (TeachingGroupDTO group in CourseGroupsList)
                    {
                        if (string.IsNullOrEmpty(CourseGroupsText))
                        {
                            CourseGroupsText += group.GroupCode;
                        }
                        else
                        {
                            CourseGroupsText = CourseGroupsText + ", " + group.GroupCode;
                        }
                    }
                    ViewData["MarkbookMaintCourseGroupsText"] = CourseGroupsText;

                    // reset the courses for this year
                    List<CourseDTO> Courses = DataCache.Courses.LoadCoursesForYear(currentContext, selectedYear, true, "--- No Course Selected ---");
                    ViewData["MarkbookMaintCourses"] = Courses;

                    // reset AddElement Options
                    List<ListItemViewModel> addElementOptions = LoadActiveGroupsOptions(ViewBag.GroupCode);
                    ViewData["MarkbookMaintAddElementsOptions"] = addElementOptions;


                    ViewBag.NumberOfCourseElements = 0;
                    MarkBookMaintMGR mgr1 = new MarkBookMaintMGR(sessionParams);
                    // The element count from the manager replaces the 0 assigned just above.
                    ViewBag.NumberOfCourseElements = mgr1.CountCourseElementData(CourseID);
                    string autoCompleteMode = mgr1.GetCourseAutoCompleteType(CourseID);
                    // The auto-complete message stays hidden when the course has no auto-complete
                    // type; any non-empty type shows it.
                    ViewBag.IsAutoCompleteStatusHidden = string.IsNullOrEmpty(autoCompleteMode);


                    // Each year's GetYearNumber result is compared against this value to filter
                    // the two year lists.
                    int SelectedYearIsAfter = GetYearNumber(selectedYear);

                    // create a list of years - cannot be greater than the selected year!
                    List<SystemYear> AcademicYears = DataHelper.LoadAcademicYears(currentContext, addPleaseSelect: true, pleaseSelectCaption: "Select Academic Year...");
                    List<SystemYear> AcademicYears_SpecificGroup = new List<SystemYear>();
                    List<SystemYear> AcademicYears_currentAndBeyond = new List<SystemYear>();

                    // The loop sorts the years into two lists. The placeholder (ID -1) goes only
                    // into the first list. Years numbered at or below the selected year go into
                    // the second list, and those strictly below also go into the first. Later
                    // years are dropped. For example, with a selected number of 7 and years 5, 7
                    // and 8, the first list holds the placeholder and 5, and the second list holds
                    // 5 and 7.
                    foreach (var item in AcademicYears)
                    {
                        if (item.ID == -1)
                        {
                            AcademicYears_SpecificGroup.Add(item);
                        }
                        else
                        {
                            int CompareYear = GetYearNumber(item.YearValue);
                            if (CompareYear <= SelectedYearIsAfter)
                            {
                                AcademicYears_currentAndBeyond.Add(item);
                                if (CompareYear < SelectedYearIsAfter)
                                {
                                    AcademicYears_SpecificGroup.Add(item);
                                }
                            }
                        }
                    }

                    // The first list holds only earlier years plus the placeholder; the second
                    // includes the selected year itself but no placeholder.
                    ViewData["MarkbookMaintAcademicYears"] = AcademicYears_SpecificGroup;
                    ViewData["MarkbookMaintAcademicYears2"] = AcademicYears_currentAndBeyond;
                }

            }

            // This point is reached whenever all checks pass, whether or not any course data was
            // loaded.
            return View();
        }
    }
}
