/*
 * Builds the VA student grid page for one selection in the current academic year: a teaching
 * group, course, learning aim, student or department, picked by the mode and cargo value. The
 * selection (product, year, mode and cargo) is kept in session next to the loaded StudentListDTO.
 * A request whose four parts match the stored ones reuses that list, and any change clears it and
 * loads again. The caller is first checked as a student or as staff, and the VA licence is
 * checked; failures redirect to login or to the licence page. The chosen mode's loader fills the
 * list, header counts by completion status are tallied, and the grid model goes to the view;
 * ENGLISH or MATHS courses go to EMStudents instead, and other failures end at the
 * MissingDataError action.
 */
using System.Collections.Generic;
using static TC.DAL.Utils.OGWPermission;
using System;
using System.Linq;
using System.Web;
using System.Web.Mvc;
using Newtonsoft.Json;
using BrileDor.BL.Extensions;
using BrileDor.Cache;
using BrileDor.Helpers;
using BrileDor.Models;
using TC.DAL.DataMGT;
using TC.DAL.DataMGT.DTO;
using TC.DAL.Utils;

using TC.DALHelpers;
using static TC.DALHelpers.MGRHelper;
using static BrileDor.Helpers.SystemHelper;
using Newtonsoft.Json.Linq;

using Group = TC.DAL.DataMGT.DTO.TeachingGroupDTO;

namespace BrileDor.Controllers
{
    public partial class GroupsController : Controller
    {
        #region VA
        /// <summary>
        /// mode picks the kind of selection, cargoValue carries its key (a group code, course code,
        /// learning aim ref, student ref or department name), groupID can name a teaching group
        /// directly, and tab is passed through to the view model unchanged. The defaults give GROUP
        /// mode with no group and an empty cargo.
        /// </summary>
        private ActionResult VAGroupStudents(string mode = "GROUP", int groupID = 0, string cargoValue = "", string tab = "")
        {
            // controllerName is reused for every permission check, licence check and trace message
            // below, so all of them report the same controller path.
            string controllerName = this.PathGet(_ClassName);
            HttpContext context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, controllerName);
            string product = "VA";
            // The product key is written on every call, before any check, so it holds "VA" even
            // when this request later redirects to login or to an error page.
            context.Session["STUDENTS_PRODUCT_EMVA"] = product;

            // Determine the mode from the request
            // (it will either be MODE or USE_CURRENT)
            if (string.IsNullOrEmpty(mode))
            {
                // An empty or null mode falls back to GROUP, the same as the parameter default.
                mode = "GROUP";
            }
            else
            {
                // Upper-casing here lets every later exact comparison ("GROUP", "COURSE", "LEARN"
                // and so on) match whatever case the request used; for example "course" becomes
                // "COURSE".
                mode = mode.ToUpper();
            }

            // Clear the delta product record details for the core calls
            context.Session["STUDENTS_DELTA_ENROL_VA"] = null;
            // Both delta keys are cleared on every request, including one that later reuses the
            // cached student list.
            context.Session["STUDENTS_DELTA_STUDENT_VA"] = null;

            // USE_CURRENT is compared after upper-casing, so "use_current" also matches. When the
            // session holds no mode yet, mode keeps the literal value USE_CURRENT and goes on to
            // TransformStudentMode as it is.
            if (mode == "USE_CURRENT")
            {
                object currentMode = context.Session["STUDENTS_MODE_EMVA"];

                if (currentMode != null)
                {
                    mode = currentMode.ToString();
                }
            }

            // The transform runs after any USE_CURRENT swap, so the stored session mode also
            // passes through it. The value saved to session further down is the transformed one,
            // so a later USE_CURRENT request feeds an already-transformed mode through this call
            // again.
            mode = TransformStudentMode(mode);

            // Unlike mode, the cargo is not upper-cased first, so only the exact text USE_CURRENT
            // pulls the stored cargo from session. With no stored cargo the literal text stays as
            // the cargo value.
            if (cargoValue == "USE_CURRENT")
            {
                object currentCargo = context.Session["STUDENTS_CARGO_EMVA"];

                if (currentCargo != null)
                {
                    cargoValue = currentCargo.ToString();
                }
            }

            // Restore any ampersands that were transformed for the URL
            while (cargoValue.Contains("TRANSFORMED_AMPERSAND"))
            {
                // Replace swaps every occurrence in one pass and the "&" it inserts cannot rebuild
                // the token, so the body runs once when the token is present. For example "A
                // TRANSFORMED_AMPERSAND B" becomes "A & B".
                cargoValue = cargoValue.Replace("TRANSFORMED_AMPERSAND", "&");
            }

            // Assuming everything is ok to start with ....
            BaseViewModel vm = new BaseViewModel();
            // vm.IsSuccess drives the rest of the method: once it is false, the grid block is
            // skipped and the call ends in the MissingDataError redirect at the bottom.
            vm.IsSuccess = true;

            // Do the session mode/idref/cargo differ
            // from the current request parameters? 
            bool selectionChanged = true;

            // Select the current academic year
            string year = SystemCache.GetSelectedYear();

            // With no selected year, the security checks below are skipped, but the licence check
            // still runs before the call falls through to the error redirect.
            if (string.IsNullOrEmpty(year))
            {
                // Abort processing - App is not configured
                vm.IsSuccess = false;
                vm.ErrorMsg = vm.FriendlyMsg = _MissingAcademicYearMsg;
            }
            else
            {
                // The cached list can only be reused if a student list is already in session.
                // Otherwise selectionChanged stays true and a fresh load follows.
                if (context.Session[_SessionKeyStudentBeingEditedVA] != null)
                {
                    // Check the criteria for getting the session data
                    object sessionProduct = context.Session["STUDENTS_PROD_EMVA"];
                    // These four keys are written together when the selection changes, so they
                    // describe the selection that the cached student list was loaded for.
                    object sessionYear = context.Session["STUDENTS_YEAR_EMVA"];
                    object sessionMode = context.Session["STUDENTS_MODE_EMVA"];
                    object sessionCargo = context.Session["STUDENTS_CARGO_EMVA"];

                    // All four parts of the selection must match, ignoring case, before the
                    // session list is reused. A change to any one of product, year, mode or cargo
                    // makes selectionChanged true and forces a reload.
                    if (sessionMode != null && sessionProduct.ToString().ToUpper() == "VA" && sessionYear.ToString().ToUpper() == year.ToUpper()
                        && sessionMode.ToString().ToUpper() == mode.ToUpper()
                        && sessionCargo.ToString().ToUpper() == cargoValue.ToUpper())
                    {
                        // Nothing has changed so the session data is used
                        selectionChanged = false;
                    }
                }

                // On a change the new selection is saved before any data is loaded. If the load
                // then fails, the next identical request still sees a match on all four keys, but
                // the list key is null, so selectionChanged stays true and it loads again.
                if (selectionChanged)
                {
                    // The selection has changed so ...
                    // Store the reporting period for use in other pages
                    context.Session["STUDENTS_PROD_EMVA"] = "VA";
                    context.Session["STUDENTS_YEAR_EMVA"] = year;
                    context.Session["STUDENTS_MODE_EMVA"] = mode;
                    context.Session["STUDENTS_CARGO_EMVA"] = cargoValue;
                    // The list from the previous selection no longer matches the saved selection
                    context.Session[_SessionKeyStudentBeingEditedVA] = null;
                }
            }

            // Security checks run only when the year was found; student modes need the student
            // permission and a VA student login, and every other mode needs the staff permission.
            if (vm.IsSuccess == true)
            {
                // Validate the session settings of the ADMIN / TEACHER / STUDENT interface
                if (IsStudentMode(mode))
                {
                    // Do the session checks and redirect if not
                    bool ok = true;

                    // Treat as a student
                    if (SecurityHelper.CheckUserAndPermission(context, this, controllerName, _StudentPermission) == false)
                    {
                        // There has been an error so fallback to the login screen
                        ok = false;
                    }

                    // The three student checks (permission, login details present, VA student) all
                    // feed the single ok flag, so any one failure leads to one redirect to the
                    // login page. For example, a passing permission check with IsVAStudent false
                    // still ends at Login.
                    StudentDetsDTO studDets = SecurityHelper.GetStudentLoginDetails(context);

                    if (studDets != null)
                    {
                        // From here on the logged-in StudentRef replaces whatever cargo the
                        // request supplied, so a student can only see their own record. The
                        // session cargo written earlier still holds the request's value, because
                        // the override comes after it was saved.
                        if (studDets.IsVAStudent == true)
                        {
                            // Override the cargo value so that the logged in values are used
                            cargoValue = studDets.StudentRef;
                        }
                        else
                        {
                            ok = false;
                        }
                    }
                    else
                    {
                        ok = false;
                    }

                    // Checked after the override, so an empty StudentRef on a VA student login
                    // also sends the user to the login page.
                    if (string.IsNullOrEmpty(cargoValue))
                    {
                        // Make sure the data exists
                        ok = false;
                    }

                    if (ok == false)
                    {
                        return RedirectToAction("Index", "Login");
                    }
                }
                else
                {
                    // Validate the login details
                    if (SecurityHelper.CheckUserAndPermission(context, this, controllerName, _StaffPermission) == false)
                    {
                        // There has been an error so fallback to the login screen
                        return RedirectToAction("Index", "Login");
                    }
                }
            }

            // Validate the Approved module
            OGWPermission.Products product1 = SecurityHelper.ConvertToProduct(product);

            // The licence check runs whether or not the year was found, and a failed check sends
            // the browser to the URL the helper builds for the VA product.
            if (SecurityHelper.CheckLicenceProductOk(context, this, controllerName, product1) == false)
            {
                return Redirect(SecurityHelper.LicenceRedirectURL(this, product1));
            }

            // Retrieve the connection string
            string connString = this.GetConnectionString();

            // Retrieve the user settings and make them available to the viewbag
            UserDetsDTO userDets = SecurityHelper.GetUserLoginDetails(context);

            // Staff ID is needed in the view for DnD
            int staffID = -1;
            // StaffID arrives as a string; it only becomes the numeric staffID when it is not
            // empty.
            string staffRef = userDets.StaffID;
            bool isAdmin = userDets.IsAdmin;

            if (string.IsNullOrEmpty(staffRef) == false)
            {
                // Convert.ToInt32 throws FormatException for text that is not a whole number; an
                // empty StaffID leaves staffID at -1, which the group ownership test below then
                // compares against.
                staffID = Convert.ToInt32(staffRef);
            }

            // Generate the count of max students, the UI needs to know
            int numMaxStudents = SystemSettingsHelper.GetMaxStudentsAllowed();

            // This block is entered only when the year and security checks passed; numMaxStudents
            // goes to the group, course, learning aim and department loaders, but not to the
            // single-student loader.
            if (vm.IsSuccess == true)
            {
                // Prepare the grid data
                GroupGridViewModel vm1 = new GroupGridViewModel();
                

                // Student modes send _DecodedSTUDENTMODE to the view instead of the mode used for
                // routing, so the page title shows the student form while the branches below still
                // test the original mode.
                if (IsStudentMode(mode))
                {
                    // Send the overriden value so that the Title is correct
                    vm1.Mode = _DecodedSTUDENTMODE;
                }
                else
                {
                    vm1.Mode = mode;
                }

                vm1.Tab = tab;

                vm1.GroupTypeProduct = product;

                vm1.GroupID = groupID;
                vm1.CargoValue = cargoValue;
                // StaffTeachingGroupID is always -1 for this page; staffID carries the numeric
                // staff value the view needs.
                vm1.StaffTeachingGroupID = -1;
                vm1.StaffID = staffID;

                vm1.FieldTitles = FileHelper.GetVAStudentGridFieldInfoValues(context);

                vm1.IsUserAdmin = userDets.IsAdmin;

                // The admin flag and the ad hoc group setting are copied so the view can decide
                // what group actions to offer this user.
                vm1.OnlyAdministratorsCreateAdhocGroups = IsOnlyAdministratorsCreateAdhocGroups();

                vm1.IsSuccess = true;
                vm1.SuccessMsg = "";

                // Pass the key headings as ViewBag variables so they are accessible to the VIEW
                ViewBag.Title = "";
                // The titles and intro start empty so each mode branch sets only the parts that
                // apply; for example, a learning aim whose details fail to load keeps Title2
                // empty.
                ViewBag.Title2 = "";

                ViewBag.Intro = "";

                if (string.IsNullOrEmpty(year))
                {
                    // Abort processing - App is not configured
                    vm.IsSuccess = false;
                    vm.ErrorMsg = vm.FriendlyMsg = _MissingAcademicYearMsg;
                }
                else
                {
                    // Retrieve valid data for the specified parameters ....

                    // Create the necessary core DAL managers
                    SessionParams session = SessionHelper.GetSessionParams(context, TimeoutTypes.LongOperation);
                    // Every manager is built from the same SessionParams, requested with the
                    // long-operation timeout, so all loads in this request share those settings.
                    TeachingGroupsMGR tgManager = new TeachingGroupsMGR(session);
                    CourseMGR cManager = new CourseMGR(session);
                    StudentMGR sManager = new StudentMGR(session);
                    DepartmentMGR deptManager = new DepartmentMGR(session);
                    LearningAimMGR laManager = new LearningAimMGR(session);

                    ReportingMGR rManager = new ReportingMGR(session);
                    GradesMGR gManager = new GradesMGR(session);

                    // Setup the overall resultset class
                    Group tgDTO = new Group();

                    // Replace the code with ID
                    if ((groupID <= 0) && (mode == "GROUP"))
                    {
                        // In GROUP mode with no numeric ID, the cargo is treated as a group code
                        // and resolved to an ID for the selected year. For example, groupID 0 with
                        // a cargo code that resolves to group 42 loads group 42 below. A failed
                        // lookup leaves groupID at 0.
                        if ((cargoValue != ""))
                        {
                            Group tg = tgManager.LoadGroupForCode(year, cargoValue);

                            if (tg.Success == true)
                            {
                                groupID = tg.GroupID;
                            }
                        }
                    }

                    // A positive groupID loads the group in any mode, not only GROUP, so a COURSE
                    // request that passes a groupID also gets that group's CourseID copied onto
                    // the view model.
                    if (groupID > 0)
                    {
                        // Retrieve the specified teaching group record
                        tgDTO = tgManager.LoadGroupForID(year, groupID);

                        if ((tgDTO.Success == true))
                        {
                            // Transfer the data onto the view model
                            vm1.GroupID = groupID;
                            vm1.GroupCode = tgDTO.GroupCode;
                            vm1.GroupTitle = tgDTO.GroupTitle;
                            vm1.CourseID = tgDTO.CourseID;
                            vm1.CourseCode = tgDTO.CourseCode;
                            vm1.CourseTitle = tgDTO.CourseTitle;
                            vm1.CourseCodeTitle = tgDTO.CourseCode + " (" + tgDTO.CourseTitle + ")";
                            vm1.RecordStatus = tgDTO.RecordStatus;

                            // Retrieve the user's personnel records  ...
                            List<Group> groups = DataCache.Groups.GetAllMyGroups(context);

                            // Is this one of my groups? or one assigned to me - this overrides the previous assignment
                        
                                foreach (Group group in groups)
                                {
                                    // Only the first cached group with a matching ID is used.
                                    // Ownership also requires its owner staff ID to equal staffID,
                                    // so a user with no staff ID (staffID -1) can be marked
                                    // assigned but not owner, unless an owner ID of -1 is stored.
                                    if (group.GroupID == groupID)
                                    {
                                        vm1.IsGroupAssignedToMe = true;

                                        if (group.GroupOwnerStaffID == staffID)
                                        {
                                            vm1.IsGroupOwnedByMe = true;
                                        }

                                        // Leaving at the first match keeps a later duplicate entry
                                        // from changing the flags.
                                        break;
                                    }
                                }
                           
                        }
                    }
                    else
                    {
                        // With no group to load, an empty placeholder group is marked successful
                        // so that COURSE, LEARN, STUDENT and DEPT requests, and GROUP requests
                        // whose code did not resolve, still reach the loading steps below.
                        tgDTO.GroupID = -1;
                        tgDTO.Success = true;
                    }

                    // Only a failed LoadGroupForID can make this false; that path is handled in
                    // the else branch at the end.
                    if (tgDTO.Success == true)
                    {
                        // Retrieve the Effort Grades for the tutorial comments screen
                        ViewData["EffortGrades"] = DataHelper.RetrieveEffortGrades(context, gManager, true);

                        // Reporting Grouping Data
                        var gs = DataHelper.RetrieveGroupedGroupingData(context, rManager, true).Where(x => x.FieldName != "");
                        // Where is a deferred LINQ query, so the FieldName filter runs when the
                        // view enumerates the stored sequence, not at this line.
                        ViewData["GroupedReportingGroupingData"] = gs;

                        // Reporting Filter Data
                        ViewData["GroupedReportingFilterData"] = DataHelper.RetrieveGroupedFilterData(context, rManager, true);

                        if ((vm.IsSuccess == true))
                        {
                            // The national data years list stays empty; the view receives it as
                            // is.
                            List<YearViewModel> years = new List<YearViewModel>();
                            YearViewModel rYear = new YearViewModel();

                            ViewBag.StudentNationalDataYears = years;

                            // Retrieve the relevant course list for the selected criteria
                            // Filter the list by the selected product
                            // ie. we need all GCSE/ AS and A Levels/ Cambridge, etc (in the system) regardless of the Institution

                            string productFilter = product;

                            // Pastoral selection widens both the course list and the group list to
                            // every product instead of VA only.
                            if (mode.ToUpper() == "PASTORAL")
                            {
                                productFilter = "ALL";
                            }

                            // Retrieve a list of Courses
                            CourseListDTO cdtoList = cManager.LoadCoursesForProduct(year, productFilter);

                            // Insert the initial element if it doesn't exist  ...
                            CourseDTO c = cdtoList.DTOlist.Find(f => f.ID == -1);

                            // The dropdown placeholder is added only if the loaded list has no ID
                            // -1 entry, so repeated calls never add a second one.
                            if ((c == null))
                            {
                                c = new CourseDTO();
                                c.ID = -1;
                                c.CourseCode = "Select Course to Search...";
                                c.CourseTitle = "";
                                c.GroupType = "";

                                // Inserting at index 0 makes the placeholder the first, default
                                // option in the course dropdown.
                                cdtoList.DTOlist.Insert(0, c);
                            }

                            ViewBag.Courses = cdtoList.DTOlist;

                            // Retrieve a list of Groups
                            TeachingGroupListDTO gProdDTOlist = tgManager.LoadGroupsAllForProduct(year, productFilter);

                            // The dropdown requires an empty element at position 0
                            // Need to check that the data is in the list
                            // because it may be a finished year - use the selectedYear as the Academic Year

                            TeachingGroupDTO tg1 = gProdDTOlist.DTOlist.Find(f => f.GroupID == -1);

                            // Same rule as the course list: the group placeholder with GroupID -1
                            // is added at the top only when it is not already there.
                            if ((tg1 == null))
                            {
                                // Insert the PLEASE SELECT option
                                tg1 = new TeachingGroupDTO();
                                tg1.GroupID = -1;
                                tg1.GroupCode = "Select Group to Search...";
                                tg1.GroupTitle = "";
                                tg1.GroupTypeProduct = "";

                                gProdDTOlist.DTOlist.Insert(0, tg1);
                            }

                            ViewBag.Groups = gProdDTOlist.DTOlist;

                            // Setup the default field values
                            StudentListDTO sDTOlist = new StudentListDTO();

                            // Student Count
                            int count = 0;
                            // The six counters start at zero and only one mode branch runs, so
                            // each total describes just the list loaded in this request.
                            int continuerCount = 0;
                            int completedCount = 0;
                            int withdrawnCount = 0;
                            int tempWithdrawnCount = 0;
                            int transferCount = 0;


                            // GROUP mode titles the page from the group's record status, reloads
                            // or reuses the list, and tallies the header counts.
                            if (mode == "GROUP")
                            {
                                // Override the RecordStatus for groups generated in the Import ....
                                if (vm1.RecordStatus.ToUpper().Contains("IMPORT"))
                                {
                                    // A record status containing IMPORT, in any case, gives a
                                    // plain title; for example product "VA" and code "ABC1" give
                                    // "VA Group: ABC1 ", and any other status gives "VA Group:
                                    // ABC1 [Manually Created] ".
                                    ViewBag.Title = vm1.GroupTypeProduct + " Group: " + vm1.GroupCode + " ";
                                }
                                else
                                {
                                    ViewBag.Title = vm1.GroupTypeProduct + " Group: " + vm1.GroupCode + " [Manually Created] ";
                                }

                                ViewBag.Title2 = "(" + vm1.GroupTitle + ")";

                                if (selectionChanged == true)
                                {
                                    // Setup the selection parameters
                                    context.Session["STUDENTS_IDREF_EMVA"] = groupID;
                                    // The ID ref and record status are stored only when the
                                    // selection changed, so they stay paired with the list that is
                                    // about to be cached.
                                    context.Session["STUDENTS_RECORDSTATUS_EMVA"] = vm1.RecordStatus;

                                    // Retrieve the list of students for the selected group ...
                                    sDTOlist = tgManager.LoadStudentsForGroupVA(year, tgDTO.GroupCode, groupID, numMaxStudents);
                                }
                                else
                                {
                                    // Reuse happens only when all four stored selection keys
                                    // matched and a list was in session, so this cast reads the
                                    // list saved by an earlier successful load.
                                    sDTOlist = (StudentListDTO)context.Session[_SessionKeyStudentBeingEditedVA];
                                }

                                // A failed load keeps the selection already saved in session, but
                                // the student list in session stays cleared.
                                if ((sDTOlist.Success == true))
                                {
                                    // Calculate the Counts for the Header
                                    foreach (StudentDTO s in sDTOlist.DTOlist)
                                    {
                                        count += 1;

                                        // The checks run in order and the first match wins.
                                        // "Completed" and "Incomplete" both contain COMPLETE and
                                        // count as completed; WITHDRAWN and TEMP WITHDRAWN need an
                                        // exact match; any text containing TRANSFER counts as a
                                        // transfer. A description matching none of them only adds
                                        // to count, so the five category counts can add up to less
                                        // than the total.
                                        if (s.CompletionDescription.ToUpper().Contains("COMPLETE"))
                                        {
                                            completedCount += 1;
                                        }
                                        else if (s.CompletionDescription.ToUpper() == "CONTINUING")
                                        {
                                            continuerCount += 1;
                                        }
                                        else if (s.CompletionDescription.ToUpper() == "WITHDRAWN")
                                        {
                                            withdrawnCount += 1;
                                        }
                                        else if (s.CompletionDescription.ToUpper() == "TEMP WITHDRAWN")
                                        {
                                            tempWithdrawnCount += 1;
                                        }
                                        else if (s.CompletionDescription.ToUpper().Contains("TRANSFER"))
                                        {
                                            transferCount += 1;
                                        }
                                    }

                                    // The counts go to the view model as strings for the header.
                                    vm1.TotalStudentCount = count.ToString();
                                    vm1.CountOfContinuer = continuerCount.ToString();
                                    vm1.CountOfComplete = completedCount.ToString();
                                    vm1.CountOfWithdrawn = withdrawnCount.ToString();
                                    vm1.CountOfTempWithdrawn = tempWithdrawnCount.ToString();
                                    vm1.CountOfTransfer = transferCount.ToString();

                                    // The list is stored only on success, so the next request with
                                    // the same selection can skip the database call.
                                    context.Session[_SessionKeyStudentBeingEditedVA] = sDTOlist;

                                    {
                                        TraceHelper.TraceNonError(context, controllerName, string.Format("Successfully Loaded Students View (GroupID={0})", groupID));
                                    }
                                }
                                else
                                {
                                    // Log the error and inform the user of what to do
                                    vm.IsSuccess = false;
                                    vm.ErrorMsg = sDTOlist.ErrMsg;
                                    vm.FriendlyMsg = sDTOlist.FriendlyMsg;
                                }
                            }
                            else if (mode == "COURSE")
                            {
                                // Get the course code from the cargo value
                                CourseDTO cDTO = new CourseDTO();
                                // In COURSE mode the cargo is the course code, read from the view
                                // model copy made earlier, which equals cargoValue.
                                string courseCode = vm1.CargoValue;

                                // Replace the course code with the course ID
                                if (string.IsNullOrEmpty(courseCode) == false)
                                {
                                    // See if there is a Course ID for the supplied Course Code
                                    CourseDTO c12 = cManager.LoadCourseForCode(year, courseCode);

                                    if ((c12.Success == true))
                                    {
                                        // A code that does not resolve leaves vm1.CourseID as it
                                        // was, which is the CourseID from a loaded group when a
                                        // groupID was passed, so that group's course is used
                                        // instead.
                                        vm1.CourseID = c12.ID;
                                    }
                                }

                                // Without a positive course ID the course fails here, and the
                                // error redirect at the bottom shows "Course Code Not Found".
                                if (vm1.CourseID > 0)
                                {
                                    cDTO = cManager.LoadCourseForID(year, vm1.CourseID);
                                }
                                else
                                {
                                    cDTO.Success = false;
                                    cDTO.ErrMsg = cDTO.FriendlyMsg = "Course Code Not Found";
                                }

                                if ((cDTO.Success == true))
                                {
                                    // Two modes here (ENGLISH or MATHS)

                                    string groupCategory = cDTO.GroupType.ToUpper();

                                    // GroupType is upper-cased, so "English" or "maths" also
                                    // match. The request is handed to EMStudents with the same
                                    // mode, groupID, cargo and tab values.
                                    if ((groupCategory == "ENGLISH") || (groupCategory == "MATHS"))
                                    {
                                        // This redirect returns before the student list is loaded
                                        // or counted, so no VA list is stored in session for it.
                                        return RedirectToAction("EMStudents", "Groups", new
                                        {
                                            groupCategory = groupCategory, mode = mode, groupID = groupID, cargoValue = cargoValue, tab = tab
                                        });
                                    }
                                }

                                // The check repeats because ENGLISH and MATHS courses have already
                                // left through the redirect above; only other successful course
                                // types reach this point.
                                if ((cDTO.Success == true))
                                {
                                    vm1.CourseCode = cDTO.CourseCode;
                                    vm1.CourseTitle = cDTO.CourseTitle;
                                    vm1.CourseCodeTitle = cDTO.CourseCode + " (" + cDTO.CourseTitle + ")";

                                    ViewBag.Title = "Course: " + vm1.CourseCode;
                                    ViewBag.Title2 = "(" + vm1.CourseTitle + ")";

                                    if (selectionChanged == true)
                                    {
                                        // Setup the selection parameters
                                        context.Session["STUDENTS_IDREF_EMVA"] = vm1.CourseID;
                                        // Course selections carry no record status, so an empty
                                        // string is stored in its place; the LEARN, STUDENT and
                                        // DEPT branches do the same.
                                        context.Session["STUDENTS_RECORDSTATUS_EMVA"] = "";

                                        // Retrieve the list of students for the selected Course ...
                                        sDTOlist = cManager.LoadStudentsForCourseVA(year, vm1.CourseCode, vm1.CourseID, numMaxStudents);
                                    }
                                    else
                                    {
                                        sDTOlist = (StudentListDTO)context.Session[_SessionKeyStudentBeingEditedVA];
                                    }

                                    if ((sDTOlist.Success == true))
                                    {
                                        // Calculate the Counts for the Header
                                        foreach (StudentDTO s in sDTOlist.DTOlist)
                                        {
                                            count += 1;

                                            if (s.CompletionDescription.ToUpper().Contains("COMPLETE"))
                                            {
                                                completedCount += 1;
                                            }
                                            else if (s.CompletionDescription.ToUpper() == "CONTINUING")
                                            {
                                                continuerCount += 1;
                                            }
                                            else if (s.CompletionDescription.ToUpper() == "WITHDRAWN")
                                            {
                                                withdrawnCount += 1;
                                            }
                                            else if (s.CompletionDescription.ToUpper() == "TEMP WITHDRAWN")
                                            {
                                                tempWithdrawnCount += 1;
                                            }
                                            else if (s.CompletionDescription.ToUpper().Contains("TRANSFER"))
                                            {
                                                transferCount += 1;
                                            }
                                        }

                                        vm1.TotalStudentCount = count.ToString();
                                        vm1.CountOfContinuer = continuerCount.ToString();
                                        vm1.CountOfComplete = completedCount.ToString();
                                        vm1.CountOfWithdrawn = withdrawnCount.ToString();
                                        vm1.CountOfTempWithdrawn = tempWithdrawnCount.ToString();
                                        vm1.CountOfTransfer = transferCount.ToString();

                                        context.Session[_SessionKeyStudentBeingEditedVA] = sDTOlist;

                                        {
                                            TraceHelper.TraceNonError(context, controllerName,
                                             string.Format("Successfully Loaded Students View (CourseID={0})", vm1.CourseID));
                                        }
                                    }
                                    else
                                    {
                                        // Log the error and inform the user of what to do
                                        vm.IsSuccess = false;
                                        vm.ErrorMsg = sDTOlist.ErrMsg;
                                        vm.FriendlyMsg = sDTOlist.FriendlyMsg;
                                    }
                                }
                                else
                                {
                                    vm.IsSuccess = false;
                                    vm.ErrorMsg = cDTO.ErrMsg;
                                    vm.FriendlyMsg = cDTO.FriendlyMsg;
                                }
                            }
                            else if (mode == "LEARN")
                            {
                                // Check the selected value is a valid Learning Aim Ref
                                string learnRef = vm1.CargoValue;


                                // The title is set before the ref is checked, but an empty ref
                                // fails the request, so that title is never shown.
                                ViewBag.Title = "Learning Aim: " + learnRef;

                                if (string.IsNullOrEmpty(learnRef))
                                {
                                    vm.IsSuccess = false;
                                    vm.ErrorMsg = vm.FriendlyMsg = "Learning Aim Ref is Missing";
                                }
                                else
                                {
                                    if (selectionChanged == true)
                                    {
                                        // Setup the selection parameters
                                        context.Session["STUDENTS_IDREF_EMVA"] = learnRef;
                                        context.Session["STUDENTS_RECORDSTATUS_EMVA"] = "";

                                        // Retrieve the list of students for the selected group ...
                                        sDTOlist = laManager.LoadStudentsForLearningAimVA(year, learnRef, numMaxStudents);
                                    }
                                    else
                                    {
                                        sDTOlist = (StudentListDTO)context.Session[_SessionKeyStudentBeingEditedVA];
                                    }

                                    if ((sDTOlist.Success == true))
                                    {
                                        vm1.LearningAimRef = learnRef;

                                        // The aim's details are looked up only after the student
                                        // list loaded, and on every request, including ones that
                                        // reuse the cached list.
                                        LearningAimDTO learnDTO = laManager.LoadLearningAimForRef(year, learnRef);

                                        // A failed detail lookup does not fail the page: the
                                        // student grid still shows, without the aim title, type,
                                        // award body or level.
                                        if (learnDTO.Success == true)
                                        {
                                            vm1.LearningAimTitle = learnDTO.LearningAimRefTitle;
                                            vm1.LearningAimType = learnDTO.LearningAimRefType;
                                            vm1.LearningAimBody = learnDTO.AwardBodyCode;
                                            vm1.LearningAimNVQ = learnDTO.NotionalNVQLevel;

                                            ViewBag.Title2 = "(" + vm1.LearningAimTitle + ")";
                                        }

                                        foreach (StudentDTO s in sDTOlist.DTOlist)
                                        {
                                            count += 1;

                                            if (s.CompletionDescription.ToUpper().Contains("COMPLETE"))
                                            {
                                                completedCount += 1;
                                            }
                                            else if (s.CompletionDescription.ToUpper() == "CONTINUING")
                                            {
                                                continuerCount += 1;
                                            }
                                            else if (s.CompletionDescription.ToUpper() == "WITHDRAWN")
                                            {
                                                withdrawnCount += 1;
                                            }
                                            else if (s.CompletionDescription.ToUpper() == "TEMP WITHDRAWN")
                                            {
                                                tempWithdrawnCount += 1;
                                            }
                                            else if (s.CompletionDescription.ToUpper().Contains("TRANSFER"))
                                            {
                                                transferCount += 1;
                                            }
                                        }

                                        vm1.TotalStudentCount = count.ToString();
                                        vm1.CountOfContinuer = continuerCount.ToString();
                                        vm1.CountOfComplete = completedCount.ToString();
                                        vm1.CountOfWithdrawn = withdrawnCount.ToString();
                                        vm1.CountOfTempWithdrawn = tempWithdrawnCount.ToString();
                                        vm1.CountOfTransfer = transferCount.ToString();

                                        context.Session[_SessionKeyStudentBeingEditedVA] = sDTOlist;

                                        {
                                            TraceHelper.TraceNonError(context, controllerName, "Successfully Loaded Students View (LearningAimRef=" + learnRef + ")");
                                        }
                                    }
                                    else
                                    {
                                        // Log the error and inform the user of what to do
                                        vm.IsSuccess = false;
                                        vm.ErrorMsg = sDTOlist.ErrMsg;
                                        vm.FriendlyMsg = sDTOlist.FriendlyMsg;
                                    }
                                }
                            }
                            else if ((mode == "STUDENT") || (IsStudentMode(mode)))
                            {
                                // Check the selected value is a valid Student Ref
                                string student = cargoValue;

                                if (IsStudentMode(mode))
                                {
                                     // Only the student-facing form gets an intro line, with a
                                     // label read from the script cache.
                                     ViewBag.Intro =  ScriptCache.GetUDFDisplayFieldname("StudentIntroLabel");
                                }

                                // Retrieve all the Student Indicators  ...
                                StudentIndDTO sID = GetStudentIndicators(context, year, student);
                                // Student indicators are loaded on every request for this ref,
                                // even when the student list itself comes from the session cache.
                                vm1.StudentInd = sID;

                                // The single-student loader takes no student limit, unlike the
                                // group, course, learning aim and department loaders.
                                if (selectionChanged == true)
                                {
                                    // Setup the selection parameters
                                    context.Session["STUDENTS_IDREF_EMVA"] = student;
                                    context.Session["STUDENTS_RECORDSTATUS_EMVA"] = "";

                                    // Retrieve the list of students for the selected group ...
                                    sDTOlist = sManager.LoadStudentsForStudentVA(year, student);
                                }
                                else
                                {
                                    sDTOlist = (StudentListDTO)context.Session[_SessionKeyStudentBeingEditedVA];
                                }

                                if ((sDTOlist.Success == true))
                                {
                                    if (IsStudentMode(mode))
                                    {
                                        // A student sees their own name from the login details
                                        // followed by their ref, while staff see "Student Ref: "
                                        // followed by the ref.
                                        ViewBag.Title = userDets.UserForename + " " + userDets.UserSurname + " (" + cargoValue + ")";
                                    }
                                    else
                                    {
                                        ViewBag.Title = "Student Ref: " + cargoValue;
                                    }

                                    // Calculate the Counts for the Header
                                    foreach (StudentDTO s in sDTOlist.DTOlist)
                                    {
                                        count += 1;

                                        if (s.CompletionDescription.ToUpper().Contains("COMPLETE"))
                                        {
                                            completedCount += 1;
                                        }
                                        else if (s.CompletionDescription.ToUpper() == "CONTINUING")
                                        {
                                            continuerCount += 1;
                                        }
                                        else if (s.CompletionDescription.ToUpper() == "WITHDRAWN")
                                        {
                                            withdrawnCount += 1;
                                        }
                                        else if (s.CompletionDescription.ToUpper() == "TEMP WITHDRAWN")
                                        {
                                            tempWithdrawnCount += 1;
                                        }
                                        else if (s.CompletionDescription.ToUpper().Contains("TRANSFER"))
                                        {
                                            transferCount += 1;
                                        }
                                    }

                                    vm1.TotalStudentCount = count.ToString();
                                    vm1.CountOfContinuer = continuerCount.ToString();
                                    vm1.CountOfComplete = completedCount.ToString();
                                    vm1.CountOfWithdrawn = withdrawnCount.ToString();
                                    vm1.CountOfTempWithdrawn = tempWithdrawnCount.ToString();
                                    vm1.CountOfTransfer = transferCount.ToString();

                                    context.Session[_SessionKeyStudentBeingEditedVA] = sDTOlist;

                                    {
                                        TraceHelper.TraceNonError(context, controllerName, "Successfully Loaded Students View (StudentRef=" + student + ")");
                                    }
                                }
                                else
                                {
                                    // Log the error and inform the user of what to do
                                    vm.IsSuccess = false;
                                    vm.ErrorMsg = sDTOlist.ErrMsg;
                                    vm.FriendlyMsg = sDTOlist.FriendlyMsg;
                                }
                            }
                            else if (mode == "DEPT" || mode == "DEPARTMENT")
                            {
                                string deptName = vm1.CargoValue;
                                // The department label is read from the script cache instead of
                                // being a fixed word; for example, with product "VA", label
                                // "Faculty" and cargo "Science" the title reads "VA Faculty:
                                // Science".
                                string deptText = ScriptCache.GetDepartmentName();

                                ViewBag.Title = vm1.GroupTypeProduct + " " + deptText + ": " + deptName;

                                // An empty department name fails the request before any load or
                                // session write for the department.
                                if (string.IsNullOrEmpty(deptName))
                                {
                                    vm.IsSuccess = false;
                                    vm.ErrorMsg = vm.FriendlyMsg = "Dept Name is Missing";
                                }
                                else
                                {
                                    if (selectionChanged == true)
                                    {
                                        // Setup the selection parameters
                                        context.Session["STUDENTS_IDREF_EMVA"] = deptName;
                                        context.Session["STUDENTS_RECORDSTATUS_EMVA"] = "";

                                        // Retrieve the list of students for the selected group ...
                                        sDTOlist = deptManager.LoadStudentsForDepartmentVA(year, deptName, numMaxStudents);
                                    }
                                    else
                                    {
                                        sDTOlist = (StudentListDTO)context.Session[_SessionKeyStudentBeingEditedVA];
                                    }

                                    if ((sDTOlist.Success == true))
                                    {
                                        vm1.DepartmentName = deptName;

                                        foreach (StudentDTO s in sDTOlist.DTOlist)
                                        {
                                            count += 1;

                                            // Students with no completion description still add to
                                            // the total here, but to none of the category counts.
                                            if (s.CompletionDescription != null)
                                            {
                                                if (s.CompletionDescription.ToUpper().Contains("COMPLETE"))
                                                {
                                                    completedCount += 1;
                                                }
                                                else if (s.CompletionDescription.ToUpper() == "CONTINUING")
                                                {
                                                    continuerCount += 1;
                                                }
                                                else if (s.CompletionDescription.ToUpper() == "WITHDRAWN")
                                                {
                                                    withdrawnCount += 1;
                                                }
                                                else if (s.CompletionDescription.ToUpper() == "TEMP WITHDRAWN")
                                                {
                                                    tempWithdrawnCount += 1;
                                                }
                                                else if (s.CompletionDescription.ToUpper().Contains("TRANSFER"))
                                                {
                                                    transferCount += 1;
                                                }
                                            }
                                        }

                                        vm1.TotalStudentCount = count.ToString();
                                        vm1.CountOfContinuer = continuerCount.ToString();
                                        vm1.CountOfComplete = completedCount.ToString();
                                        vm1.CountOfWithdrawn = withdrawnCount.ToString();
                                        vm1.CountOfTempWithdrawn = tempWithdrawnCount.ToString();
                                        vm1.CountOfTransfer = transferCount.ToString();

                                        context.Session[_SessionKeyStudentBeingEditedVA] = sDTOlist;

                                        {
                                            TraceHelper.TraceNonError(context, controllerName,
                                                "Successfully Loaded Students View (DepartmentName=" + deptName + ")");
                                        }
                                    }
                                    else
                                    {
                                        // Log the error and inform the user of what to do
                                        vm.IsSuccess = false;
                                        vm.ErrorMsg = sDTOlist.ErrMsg;
                                        vm.FriendlyMsg = sDTOlist.FriendlyMsg;
                                    }
                                }
                            }
                            else
                            {
                                // Any mode that reaches here matched none of the branches above,
                                // so the request fails with _InvalidModeMsg.
                                vm.IsSuccess = false;
                                vm.ErrorMsg = vm.FriendlyMsg = _InvalidModeMsg;
                            }

                            // On success the ViewBag data is refreshed from the loaded list before
                            // the grid model is returned; on failure control drops to the error
                            // redirect at the end.
                            if (vm.IsSuccess == true)
                            {
                                // Update ViewBag ListDTO for FieldCaption Resolution
                                UpdateViewbagData(year, laManager, sDTOlist);

                                // Pass the Grid view information
                                return View(vm1);
                            }
                        }
                    }
                    else
                    {
                        vm.IsSuccess = false;

                        // Only a silent miss (no messages and no rows) counts as "group not
                        // found". It stores a message in session and sends the user back to the VA
                        // staff groups list. A group load that failed with messages falls through
                        // to the MissingDataError redirect instead.
                        if ((string.IsNullOrEmpty(tgDTO.ErrMsg)) && (string.IsNullOrEmpty(tgDTO.FriendlyMsg)) && (tgDTO.ResultCount == 0))
                        {
                            // No errors but record not found
                            SessionHelper.AddMsgToSession(context, _MissingGroupIDMsg);
                            TraceHelper.TraceNonError(context, controllerName, "Error: " + _MissingGroupIDMsg);

                            // typeOfData "VA" makes the staff groups page open on the VA product.
                            return RedirectToAction("StaffGroups", "Groups", new { typeOfData = "VA" });
                        }
                    }
                }
            }

            if (vm.IsSuccess == true)
            {
                return View(vm);
            }
            else
            {
                // Each failure is traced with both messages before the redirect, so the log
                // records the technical error that the error page may not show.
                TraceHelper.TraceNonError(context, controllerName, vm.FriendlyMsg + " Error=" + vm.ErrorMsg);
                // Both messages and the calling controller path travel as route values, so the
                // error action can show the friendly text and link back to this controller.
                return RedirectToAction("MissingDataError", "Error", new { callingController = controllerName, friendlyMsg = vm.FriendlyMsg, errorMsg = vm.ErrorMsg });
            }
        }
        #endregion
    }



}
