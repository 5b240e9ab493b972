/*
 * Builds the English or Maths students page for a group, course, learning aim, student or
 * department in one controller action. The request's product, mode and cargo are normalised, then
 * compared with four values kept in session from the last load. When all four match and a student
 * list is already stored, that list is reused for the refresh instead of being reloaded.
 * Student-mode requests need a logged-in EM student, whose own ref replaces the cargo; other modes
 * need the staff permission, and both need a licence for the product. One of a chain of mode
 * branches loads the students, counts them by completion status into the grid view model, stores
 * the list under the shared session key and renders the view; failures redirect to the error,
 * login or staff groups page.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Web;
using System.Web.Mvc;
using System.Data;
using TC.DAL.DataMGT;
using TC.DAL.DataMGT.DTO;
using TC.DALHelpers;
using TC.DAL.Utils;
using TC.DAL.Extensions;
using Kendo.Mvc.Extensions;
using Kendo.Mvc.UI;
using BrileDor.BL.Extensions;
using BrileDor.Models;
using BrileDor.Helpers;
using BrileDor.Cache;

namespace BrileDor.Controllers
{
    public partial class GroupsController : Controller
    {

        #region Methods - Groups and Students for E & M

        //=============================================================================
        // Groups page (English & Maths)
        //-----------------------------------------------------------------------------
        // Query maps to - engMatType=ENGLISH or engMatType=MATHS, mode=COURSE or mode=GROUP or mode=LEARN or mode=STUDENT or mode=DEPT, groupID=number, cargoValue=LearningAimRef or course or Id etc., tab=tab which is opened
        //-----------------------------------------------------------------------------
        private ActionResult EMGroupStudents(string engMatType, string mode="GROUP", int groupID=0, string cargoValue="", string tab="")
        {

            // This method loads the respective Group/Course/LearningAim/Student/Department with its students

            #region Initialise

            // Must call as early as possible
            string pcn = this.PathGet(_ClassName);
            // PerformInitFunctions returns the HttpContext whose Session every later step reads
            // and writes. pcn, taken from PathGet, is passed to every security and trace call
            // below.
            HttpContext ctx = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, pcn, false, "", "");

            // Holds the upper-cased product, so "maths" becomes "MATHS". This form goes to the
            // licence check, the view model and the data loaders. engMatType keeps the caller's
            // casing for titles and for the stored session comparison.
            string productLessStudentRef = "";

            // Get Product Info
            if (String.IsNullOrEmpty(engMatType)) engMatType = "English";
            // An empty engMatType has already defaulted to "English", so this becomes "ENGLISH".
            // The value is written to STUDENTS_PRODUCT_EMVA, which is a different key from the
            // STUDENTS_PROD_EMVA used in the refresh comparison below.
            productLessStudentRef = engMatType.ToUpper();  
            ctx.Session["STUDENTS_PRODUCT_EMVA"] = productLessStudentRef;


            // Mode is upper-cased before any comparison, so "group", "Group" and "GROUP" all reach
            // the same branch. An empty mode becomes "GROUP", the same as the parameter default.
            if (String.IsNullOrEmpty(mode))
            {
                mode = "GROUP";
            }
            else
            {
                mode = mode.ToUpper();
            }

            // Clear any pending deltas
            ctx.Session["STUDENTS_DELTA_ENROL_EM"] = null;
            ctx.Session["STUDENTS_DELTA_STUDENT_EM"] = null;

            // USE_CURRENT asks for the mode of the last stored load. If nothing is stored yet, the
            // literal "USE_CURRENT" is kept and goes through TransformStudentMode like any other
            // value. Because mode was upper-cased first, the lower-case form matches too.
            if (mode == "USE_CURRENT")
            {
                var sessionMode = ctx.Session["STUDENTS_MODE_EMVA"];
                if (sessionMode != null) mode = sessionMode.ToString();
            }

            // Mode values are compared with the branch names and passed to IsStudentMode only
            // after this transform. The refresh comparison and the stored STUDENTS_MODE_EMVA
            // therefore both use the transformed form.
            mode = SystemHelper.TransformStudentMode(mode);

            // Unlike the mode test, this test is case-sensitive: only the exact text USE_CURRENT
            // pulls the cargo from STUDENTS_CARGO_EMVA. If that entry is empty, the literal text
            // stays as the cargo.
            if (cargoValue == "USE_CURRENT")
            {
                var sessionCargo = ctx.Session["STUDENTS_CARGO_EMVA"];
                if (sessionCargo != null) cargoValue = sessionCargo.ToString();
            }

            // In case its come from a Javascript bounce page then & is transformed to avoid issues
            while (cargoValue.Contains("TRANSFORMED_AMPERSAND")) cargoValue = cargoValue.Replace("TRANSFORMED_AMPERSAND", "&");

            // Initialise controls and ViewModel
            BaseViewModel vm = new BaseViewModel();
            // vm carries only the success flag and the error texts and drives the error redirect
            // at the end. The page itself renders the separate grid view model built later.
            vm.IsSuccess = true;

            
            #endregion
                    

            #region Extra Session Info
            
            // Starts true, meaning a fresh load: the four keys are stored and each branch fetches
            // its students from the database. It turns false only for a refresh whose four keys
            // match the last load. In that case every mode branch reads the list back from
            // _SessionKeyStudentBeingEditedEM instead, and leaves the stored ID and record status
            // untouched.
            bool handledAccessControl = true; 

            // Year must have been selected
            string yearRef = SystemCache.GetSelectedYear();
            // Without a selected year, the request still goes through the licence check and reads
            // the login details. It then skips all security checks and loading and ends in the
            // MissingDataError redirect with the missing-year message.
            if (String.IsNullOrEmpty(yearRef))
            {
                vm.IsSuccess = false;
                vm.ErrorMsg = vm.FriendlyMsg = this._MissingAcademicYearMsg;
            }
            else
            {
                // A stored list is the precondition for reuse. handledAccessControl can only turn
                // false inside this test, so the later casts from the session key always read an
                // entry that was present when the request started.
                if (ctx.Session[_SessionKeyStudentBeingEditedEM] !=null)
                {

                    // If page refreshed, (i.e. only after  first pass), Get the session from last successful instanciation, if one
                    // It may not be last successful (could be last-1) (could be none) depending on how many postbacks there have been since the first instanciation...
                    object key_Product = ctx.Session["STUDENTS_PROD_EMVA"];
                    object key_Year = ctx.Session["STUDENTS_YEAR_EMVA"];
                    object key_Mode = ctx.Session["STUDENTS_MODE_EMVA"];
                    object key_Cargo = ctx.Session["STUDENTS_CARGO_EMVA"];
                    // All four values must match. They are compared in upper case, except that the
                    // stored product is compared against engMatType as given. Example: after
                    // loading GROUP with cargo "ABC" for a year, a second request with the same
                    // product, year, mode and cargo "abc" reuses the stored list. Changing any one
                    // value forces a reload.
                    if (key_Mode != null &&
                        key_Product.ToString().ToUpper() == engMatType &&
                        key_Year.ToString().ToUpper() == yearRef.ToUpper() &&
                        key_Mode.ToString().ToUpper() == mode.ToUpper() &&
                        key_Cargo.ToString().ToUpper() == cargoValue.ToUpper())
                    {
                        handledAccessControl = false;
                    }
                }

                // On a fresh load the keys are written before any data is fetched. A load that
                // fails still leaves the keys recorded, but the cleared list entry below blocks
                // any reuse until a later load succeeds and stores its list.
                if (handledAccessControl)
                {
                    // Store these 4 Values in Case Session is Lost and respect in cases of refreshed page
                    ctx.Session["STUDENTS_PROD_EMVA"] = engMatType;
                    ctx.Session["STUDENTS_YEAR_EMVA"] = yearRef;
                    ctx.Session["STUDENTS_MODE_EMVA"] = mode;
                    ctx.Session["STUDENTS_CARGO_EMVA"] = cargoValue;
                    // The list from an earlier load no longer matches these keys until this load succeeds
                    ctx.Session[_SessionKeyStudentBeingEditedEM] = null;
                }
            }
            #endregion

                        
            #region Security Low-Level

            // Security runs only when the year check passed. A missing year bypasses both the
            // student and staff checks.
            if (vm.IsSuccess)
            {

                // Get and Check Logged In Category
                if (SystemHelper.IsStudentMode(mode))
                {

                    // Do student checks
                    bool studentLevelChecksOk = true;
                    // A failed permission check does not return at once. The flag collects every
                    // failure, so the single login redirect below covers permission, missing login
                    // details, non-EM status and an empty ref.
                    if (!SecurityHelper.CheckUserAndPermission(ctx, this, pcn, _StudentPermission))
                    {
                        studentLevelChecksOk = false;
                    }


                    StudentDetsDTO studentDetsDTO = SecurityHelper.GetStudentLoginDetails(ctx);
                    // For a student login, the cargo is replaced by the logged-in student's own
                    // ref, so the ref that arrived in the query is not used to load data.
                    // STUDENTS_CARGO_EMVA still holds the cargo as it was received, and that is
                    // what the next refresh comparison uses.
                    if (studentDetsDTO != null)
                    {
                        // Check EM student
                        if (studentDetsDTO.IsEMStudent)
                        {
                            // Ok
                            cargoValue = studentDetsDTO.StudentRef;
                        }
                        else
                        {
                            studentLevelChecksOk = false;
                        }
                    }
                    else
                    {
                        studentLevelChecksOk = false;
                    }

                    // Common checks
                    if (String.IsNullOrEmpty(cargoValue)) studentLevelChecksOk = false;

                    // If wrong user or no permission, redirect to login
                    if (!studentLevelChecksOk)
                    {
                        // Any failed student check sends the user to the login page rather than
                        // the error page. No view model or session value from later steps is
                        // written.
                        return RedirectToAction("Index", "Login");
                    }
                }
                else
                {
                    // Do staff checks
                    bool staffLevelChecksOk = SecurityHelper.CheckUserAndPermission(ctx, this, pcn, _StaffPermission);

                    // If wrong user or no permission, redirect to login
                    if (!staffLevelChecksOk)
                    {
                        // Staff and any mode other than student mode need only the staff
                        // permission. A failure also goes to the login page.
                        return RedirectToAction("Index", "Login");
                    }
                }
            }
            #endregion

                        
            #region Licence

            // The licence check runs whether or not the year was found and uses the upper-cased
            // product. A failure redirects to the URL built for that product and call type, not to
            // the error page.
            OGWPermission.Products licenceToCheck = SecurityHelper.ConvertToProduct(productLessStudentRef);

            if (!SecurityHelper.CheckLicenceProductOk(ctx, this, pcn, licenceToCheck, ""))
            {
                string url = SecurityHelper.LicenceRedirectURL(this, licenceToCheck, OGWPermission.CallType.NotSet);
                return Redirect(url);
            }
                    
            string connectionString = this.GetConnectionString();
            #endregion


            #region Get Login Details - and One Specific Attribute for Staff Meta-Data
            
            // The login details are used without a success check. IsAdmin feeds the view model,
            // and the user's names appear in the student-mode title.
            UserDetsDTO userDets = SecurityHelper.GetUserLoginDetails(ctx);

            int staffID = -1;
            string tmpStaffID = userDets.StaffID;
            bool userIsAdmin = userDets.IsAdmin;

            // Convert.ToInt32 throws a FormatException for a non-numeric staff ID, so the value
            // must be a whole number or empty. An empty value leaves staffID at -1, which matches
            // no group owner below.
            if (!String.IsNullOrEmpty(tmpStaffID)) staffID = Convert.ToInt32(tmpStaffID);

            #endregion

            
            #region Get Max Students Allowed
            
            // The cap is passed to the group, course, learning aim and department loaders. The
            // single-student load does not take it.
            int maxStudentsAllowed = SystemSettingsHelper.GetMaxStudentsAllowed();

            #endregion
            

            #region View Model Defaults

            if (vm.IsSuccess)
            {

                // dvm is the model the grid view renders on success. From here on vm only records
                // failure.
                GroupGridViewModel dvm = new GroupGridViewModel();
                dvm.Tab = tab;
                if (SystemHelper.IsStudentMode(mode))  // Now in decoded form
                {
                    // A student login is shown under the fixed decoded student-mode name, whatever
                    // transformed value IsStudentMode accepted. Staff modes pass through as they
                    // are.
                    dvm.Mode = SystemHelper._DecodedSTUDENTMODE;
                }
                else
                {
                    dvm.Mode = mode;
                }

                dvm.GroupTypeProduct = productLessStudentRef;
                // For display, engMatType is lower-cased and then title-cased, so "MATHS" and
                // "maths" display the same. GroupTypeProduct keeps the upper-case product for the
                // data calls.
                dvm.GroupTypeForDisplay = engMatType.ToLower().ToTitleCase();
                dvm.GroupID = groupID;
                // In student mode this is already the logged-in student's ref from the security
                // step, not the query value.
                dvm.CargoValue = cargoValue;
                // Stays -1: nothing in this method sets a staff teaching group.
                dvm.StaffTeachingGroupID = -1;
                dvm.StaffID = staffID;

                // Get field names
                dvm.FieldTitles = FileHelper.GetVAStudentGridFieldInfoValues(ctx);
                dvm.IsUserAdmin = userDets.IsAdmin;
                dvm.OnlyAdministratorsCreateAdhocGroups = IsOnlyAdministratorsCreateAdhocGroups();

                dvm.IsSuccess = true;
                dvm.SuccessMsg = "";
                // All three titles start empty, and each mode branch fills the ones it uses.
                // Title2 stays empty for student and department pages, and for a learning aim
                // whose details do not load.
                ViewBag.Title = "";
                ViewBag.Title2 = "";
                ViewBag.Intro = "";

                #endregion

                if (String.IsNullOrEmpty(yearRef))
                {
                    vm.IsSuccess = false;
                    vm.ErrorMsg = vm.FriendlyMsg = this._MissingAcademicYearMsg;
                }
                else
                {
                    // Every manager is built from the same session parameters with the normal
                    // timeout. Each mode branch uses only the managers it needs.
                    MGRHelper.SessionParams sessionParams = SessionHelper.GetSessionParams(ctx, MGRHelper.TimeoutTypes.Normal);
                    TeachingGroupsMGR teachingGroupsMGR = new TeachingGroupsMGR(sessionParams);
                    StudentMGR studentMGR = new StudentMGR(sessionParams);
                    CourseMGR courseMGR = new CourseMGR(sessionParams);
                    DepartmentMGR departmentMGR = new DepartmentMGR(sessionParams);
                    LearningAimMGR learningAimMGR = new LearningAimMGR(sessionParams);
                    ReportingMGR reportingMGR = new ReportingMGR(sessionParams);
                    GradesMGR gradesMGR = new GradesMGR(sessionParams);

                    #region Load Group

                    // Get Value for building query based on user input
                    TC.DAL.DataMGT.DTO.TeachingGroupDTO groupdto = new TeachingGroupDTO();
                    // Only GROUP mode falls back to a group code carried in the cargo. If
                    // LoadGroupForCode fails, groupID stays at or below zero, and the else branch
                    // below treats the request as having no group.
                    if ((groupID <= 0) && (mode == "GROUP") && (cargoValue != ""))
                    {
                        // Group ref passed in the cargo instead of an ID
                        TC.DAL.DataMGT.DTO.TeachingGroupDTO tmpGroupDTO = teachingGroupsMGR.LoadGroupForCode(yearRef, cargoValue);
                        if (tmpGroupDTO.Success)
                        {
                            groupID = tmpGroupDTO.GroupID;
                        }
                    }

                    // When the ID is positive but LoadGroupForID fails, groupdto.Success is false.
                    // The method then skips all mode loading and goes to the group error handling
                    // at the end, which redirects either to StaffGroups or to the error page.
                    if (groupID > 0)
                    {
                        groupdto = teachingGroupsMGR.LoadGroupForID(yearRef, groupID);
                        if (groupdto.Success)
                        {
                            dvm.GroupID = groupID;
                            dvm.GroupCode = groupdto.GroupCode;
                            dvm.GroupTitle = groupdto.GroupTitle;
                            dvm.CourseID = groupdto.CourseID;
                            dvm.CourseCode = groupdto.CourseCode;
                            dvm.CourseTitle = groupdto.CourseTitle;
                            // Example: code "ENG1" and title "English One" give "ENG1 (English
                            // One)".
                            dvm.CourseCodeTitle = groupdto.CourseCode + " (" + groupdto.CourseTitle + ")";
                            dvm.RecordStatus = groupdto.RecordStatus;
                                                        
                            // Loop through my staff groups assigned to find this group -- to check if assigned to me and (following test) if I own it
                            IEnumerable<TC.DAL.DataMGT.DTO.TeachingGroupDTO> 
                            myGroupsDTO = DataCache.Groups.GetAllMyGroups(ctx);

                            // Assignment comes from the cached list of the current user's groups.
                            // Ownership is tested only on the matching entry, so IsGroupOwnedByMe
                            // is never set without IsGroupAssignedToMe. The loop stops at the
                            // first match.
                            foreach (TC.DAL.DataMGT.DTO.TeachingGroupDTO thisGroupDTO in myGroupsDTO)
                            {
                                if (thisGroupDTO.GroupID == dvm.GroupID)
                                {
                                    dvm.IsGroupAssignedToMe = true;
                                    if (thisGroupDTO.GroupOwnerStaffID == staffID) dvm.IsGroupOwnedByMe = true;
                                    break;
                                }
                            }                            
                        }


                    }
                    else
                    {
                        // With no group to load, an empty DTO with ID -1 is marked successful.
                        // COURSE, LEARN, STUDENT and DEPT requests, which carry no group ID, can
                        // then go on to their own loading.
                        groupdto.GroupID = -1;
                        groupdto.Success = true;
                    }
                    #endregion

                    if (groupdto.Success)
                    {

                        #region Load Generic Dropdown Ancillary Data

                        // Effort
                        ViewData["EffortGrades"] = DataHelper.RetrieveEffortGrades(ctx, gradesMGR, true);

                        // Grouped Grouping Data
                        ViewData["GroupedReportingGroupingData"] = DataHelper.RetrieveGroupedGroupingData(ctx, reportingMGR, true).Where(x => x.FieldName != "");

                        // Grouped Filter Data
                        ViewData["GroupedReportingFilterData"] = DataHelper.RetrieveGroupedFilterData(ctx, reportingMGR, true);

                        #endregion


                        #region Year Dropdown

                        if (vm.IsSuccess)
                        {

                            // ViewBag.StudentNationalDataYears is set to an empty list of years.
                            List<YearViewModel> yearViewModels = new List<YearViewModel>();
                            YearViewModel selectedYear = new YearViewModel();
                            ViewBag.StudentNationalDataYears = yearViewModels;
                        }
                        #endregion


                        #region Combo Lists

                        if (vm.IsSuccess)
                        {

                            string tmpProduct = productLessStudentRef;
                            // A PASTORAL mode widens the course and group dropdowns to every
                            // product by asking for "ALL" instead of the upper-case product.
                            if (mode.ToUpper()=="PASTORAL") tmpProduct = "ALL"; 

                            // Courses Dropdown
                            TC.DAL.DataMGT.DTO.CourseListDTO courseList = courseMGR.LoadCoursesForProduct(yearRef, tmpProduct);
                            // The ID -1 entry is inserted at the top only if the list has none, so
                            // the dropdown opens on "Select Course to Search..." exactly once.
                            if (courseList.DTOlist.Find(f => f.ID == -1) == null)
                            {
                                courseList.DTOlist.Insert(0, new CourseDTO { ID = -1, CourseCode = "Select Course to Search...", CourseTitle = "", GroupType = "" });
                            }
                            ViewBag.Courses = courseList.DTOlist;

                            // Groups Dropdown
                            TC.DAL.DataMGT.DTO.TeachingGroupListDTO groupList = teachingGroupsMGR.LoadGroupsAllForProduct(yearRef, tmpProduct, true, false);

                            // Same rule for groups: a single ID -1 "Select Group to Search..."
                            // entry is placed first.
                            if (groupList.DTOlist.Find(f => f.GroupID == -1) == null)
                            {
                                groupList.DTOlist.Insert(0, new TeachingGroupDTO { GroupID = -1, GroupCode = "Select Group to Search...", GroupTitle = "", GroupTypeProduct = "" });
                            }

                            ViewBag.Groups = groupList.DTOlist;
                        }
                        #endregion


                        #region Load Page With Appropriate Set of Data - Genrate ViewModel

                        // Starts as an empty list object. The chosen branch replaces it with a
                        // fresh load or the stored list, and on success it is passed to
                        // UpdateViewbagData.
                        StudentListDTO studentList = new StudentListDTO();

                        // Page Title and rebuild the detail list
                        int CountStudentTotal = 0;
                        // The six counters are shared by all branches. Only one branch runs, so
                        // each counter ends holding that branch's tally.
                        int CountContinuer = 0;
                        int CountComplete = 0;
                        int CountWithdrawn = 0;
                        int CountTempWithdrawn = 0;
                        int CountTransfer = 0;

                        // Branches are tested in this order: GROUP, COURSE, LEARN, STUDENT or
                        // student mode, then DEPT or DEPARTMENT. Anything else gets
                        // _InvalidModeMsg.
                        if (mode == "GROUP")
                        {
                            // Show Header Title Etc.

                            if (dvm.RecordStatus.ToUpper().Contains("IMPORT"))
                            {
                                // A record status containing IMPORT gets a plain title, for
                                // example "English Group: ENG1". Any other status adds "
                                // [Manually Created]" after the code.
                                ViewBag.Title = String.Concat(engMatType, " Group: ", dvm.GroupCode);
                            }
                            else
                            {
                                ViewBag.Title = String.Concat(engMatType, " Group: ", dvm.GroupCode, "  [Manually Created]");
                            }
                            ViewBag.Title2 = String.Concat("(", dvm.GroupTitle, ")");

                            // On a fresh load, the group ID and record status are stored and the
                            // students are loaded by group code and ID. On a matching refresh,
                            // these stored values remain from the earlier load, which had the same
                            // four keys.
                            if (handledAccessControl)
                            {
                                ctx.Session["STUDENTS_IDREF_EMVA"] = groupID;
                                ctx.Session["STUDENTS_RECORDSTATUS_EMVA"] = dvm.RecordStatus;

                                studentList = teachingGroupsMGR.LoadStudentsForGroupEM(yearRef, productLessStudentRef, groupdto.GroupCode, groupID, maxStudentsAllowed); 
                            }
                            else
                            {
                                // Same as previous result but just refreshes the page - its just been sorted so resend it
                                studentList = (StudentListDTO)ctx.Session[_SessionKeyStudentBeingEditedEM];
                            }

                            if (studentList.Success)
                            {
                                #region Get CountOf various types to put on screen (independent of filter)
                                // Each student is counted in the total and in at most one status,
                                // tested in this order: contains COMPLETE, equals CONTINUING,
                                // equals WITHDRAWN, equals TEMP WITHDRAWN, contains TRANSFER.
                                // Example: "Completed" counts as complete, "Transfer Out" as
                                // transfer, and "On Break" only in the total, so the status counts
                                // can add up to less than the total.
                                foreach (StudentDTO dto in studentList.DTOlist)
                                {
                                    CountStudentTotal++;
                                    if (dto.CompletionDescription.ToUpper().Contains("COMPLETE"))
                                    {
                                        CountComplete++;
                                    }
                                    else
                                    {
                                        if (dto.CompletionDescription.ToUpper() == "CONTINUING")
                                        {
                                            CountContinuer++;
                                        }
                                        else
                                        {
                                            if (dto.CompletionDescription.ToUpper() == "WITHDRAWN")
                                            {
                                                CountWithdrawn++;
                                            }
                                            else
                                            {
                                                if (dto.CompletionDescription.ToUpper() == "TEMP WITHDRAWN")
                                                {
                                                    CountTempWithdrawn++;
                                                }
                                                else
                                                {
                                                    if (dto.CompletionDescription.ToUpper().Contains("TRANSFER"))
                                                    {
                                                        CountTransfer++;
                                                    }
                                                }
                                            }
                                        }
                                    }
                                }

                                // The tallies are handed to the view as strings.
                                dvm.TotalStudentCount = CountStudentTotal.ToString();
                                dvm.CountOfContinuer = CountContinuer.ToString();
                                dvm.CountOfComplete = CountComplete.ToString();
                                dvm.CountOfWithdrawn = CountWithdrawn.ToString();
                                dvm.CountOfTempWithdrawn = CountTempWithdrawn.ToString();
                                dvm.CountOfTransfer = CountTransfer.ToString();

                                // Save this detail list in the session for sorting and other postbacks and deltas
                                ctx.Session[_SessionKeyStudentBeingEditedEM] = studentList;

                                // Only successful loads are traced here. Failures are traced once
                                // by the result section, just before its redirect.
                                TraceHelper.TraceNonError(ctx, pcn,
                                 String.Format("Successfully Loaded Students View (Product={0} GroupID={1})",
                                 productLessStudentRef, groupID
                                 ));

                                #endregion
                            }
                            else
                            {
                                // A failed load copies the loader's messages into vm so the error
                                // page shows them. No list is stored, so the session key keeps the
                                // null set during the fresh-load step.
                                vm.IsSuccess = false;
                                vm.ErrorMsg = studentList.ErrMsg;
                                vm.FriendlyMsg = studentList.FriendlyMsg;
                            }
                        }
                        else
                            if (mode == "COURSE")
                            {
                                // Show Header Title Etc.
                                TC.DAL.DataMGT.DTO.CourseDTO courseDTO = new CourseDTO();

                                // The course comes from the cargo code when one is given.
                                // Otherwise dvm.CourseID keeps any value copied from a group
                                // loaded above. If neither gives a positive ID, the branch reports
                                // "Course Code Not Found".
                                string tmpCourseRef = dvm.CargoValue;

                                if (!String.IsNullOrEmpty(tmpCourseRef))
                                {
                                    // Look up the course ID from the course code
                                    TC.DAL.DataMGT.DTO.CourseDTO tmpCourseDTO = courseMGR.LoadCourseForCode(yearRef, tmpCourseRef);
                                    if (tmpCourseDTO.Success)
                                    {
                                        dvm.CourseID = tmpCourseDTO.ID;
                                    }
                                }

                                if (dvm.CourseID > 0)
                                {
                                    courseDTO = courseMGR.LoadCourseForID(yearRef, dvm.CourseID);
                                }
                                else
                                {
                                    courseDTO.Success = false;
                                    courseDTO.ErrMsg = courseDTO.FriendlyMsg = "Course Code Not Found";
                                }

                                if (courseDTO.Success)
                                {
                                    // If its not ENG or MAT go to the other students page
                                    string tmpCType = courseDTO.GroupType.ToUpper();
                                    // A course whose group type is neither ENGLISH nor MATHS is
                                    // sent to VAStudents with its own type as engMatType and the
                                    // other query values unchanged. This happens before any title
                                    // or session value is set here.
                                    if ((tmpCType != "ENGLISH") && (tmpCType != "MATHS"))
                                    {
                                        return RedirectToAction("VAStudents", "Groups", new { engMatType = tmpCType, mode = mode, groupID = groupID, cargoValue = cargoValue, tab = tab });
                                    }
                                }

                                if (courseDTO.Success)
                                {
                                    dvm.CourseCode = courseDTO.CourseCode;
                                    dvm.CourseTitle = courseDTO.CourseTitle;
                                    dvm.CourseCodeTitle = courseDTO.CourseCode + " (" + courseDTO.CourseTitle + ")";

                                    ViewBag.Title = "Course: " + dvm.CourseCode;
                                    ViewBag.Title2 = "(" + dvm.CourseTitle + ")";

                                    // A fresh load records the course ID with an empty record
                                    // status. A refresh reuses the stored list.
                                    if (handledAccessControl)
                                    {

                                        ctx.Session["STUDENTS_IDREF_EMVA"] = dvm.CourseID;
                                        ctx.Session["STUDENTS_RECORDSTATUS_EMVA"] = "";
                                    
                                        // Loaded by both course code and ID, with the upper-case
                                        // product and the student cap.
                                        studentList = courseMGR.LoadStudentsForCourseEM(yearRef, productLessStudentRef, dvm.CourseCode, dvm.CourseID, maxStudentsAllowed);
                                    }
                                    else
                                    {
                                        // Same as previous result but just refreshes the page - its just been sorted so resend it
                                        studentList = (StudentListDTO)ctx.Session[_SessionKeyStudentBeingEditedEM];
                                    }

                                    if (studentList.Success)
                                    {

                                        // Get Detail Counts
                                        foreach (StudentDTO dto in studentList.DTOlist)
                                        {
                                            CountStudentTotal++;
                                            if (dto.CompletionDescription.ToUpper().Contains("COMPLETE"))
                                            {
                                                CountComplete++;
                                            }
                                            else
                                            {
                                                if (dto.CompletionDescription.ToUpper() == "CONTINUING")
                                                {
                                                    CountContinuer++;
                                                }
                                                else
                                                {
                                                    if (dto.CompletionDescription.ToUpper() == "WITHDRAWN")
                                                    {
                                                        CountWithdrawn++;
                                                    }
                                                    else
                                                    {
                                                        if (dto.CompletionDescription.ToUpper() == "TEMP WITHDRAWN")
                                                        {
                                                            CountTempWithdrawn++;
                                                        }
                                                        else
                                                        {
                                                            if (dto.CompletionDescription.ToUpper().Contains("TRANSFER"))
                                                            {
                                                                CountTransfer++;
                                                            }
                                                        }
                                                    }
                                                }
                                            }

                                        }

                                        dvm.TotalStudentCount = CountStudentTotal.ToString();
                                        dvm.CountOfContinuer = CountContinuer.ToString();
                                        dvm.CountOfComplete = CountComplete.ToString();
                                        dvm.CountOfWithdrawn = CountWithdrawn.ToString();
                                        dvm.CountOfTempWithdrawn = CountTempWithdrawn.ToString();
                                        dvm.CountOfTransfer = CountTransfer.ToString();

                                        // Save this detail list in the session for sorting and other postbacks and deltas
                                        ctx.Session[_SessionKeyStudentBeingEditedEM] = studentList;

                                        TraceHelper.TraceNonError(ctx, pcn, String.Format("Successfully Loaded Students View (CourseID={0})", dvm.CourseID));
                                    }
                                    else
                                    {
                                        vm.IsSuccess = false;
                                        vm.ErrorMsg = studentList.ErrMsg;
                                        vm.FriendlyMsg = studentList.FriendlyMsg;
                                    }
                                }
                                else
                                {
                                    // Reached when no positive course ID was found or
                                    // LoadCourseForID failed. The course's messages go to the
                                    // error page.
                                    vm.IsSuccess = false;
                                    vm.ErrorMsg = courseDTO.ErrMsg;
                                    vm.FriendlyMsg = courseDTO.FriendlyMsg;
                                }
                            }
                            else
                                if (mode == "LEARN")
                                {

                                    // The learning aim ref is taken from the cargo as given, and
                                    // it appears in the title even before the empty check.
                                    string la = dvm.CargoValue;

                                    // Show Header Title Etc.
                                    ViewBag.Title = "Learning Aim: " + la;

                                    if (String.IsNullOrEmpty(la))
                                    {
                                        vm.IsSuccess = false;
                                        vm.ErrorMsg = vm.FriendlyMsg = "Learning Aim Ref is Missing";
                                    }
                                    else
                                    {

                                        if (handledAccessControl)
                                        {

                                            // On a fresh load, the ref string itself, not a
                                            // numeric ID, is stored as STUDENTS_IDREF_EMVA.
                                            ctx.Session["STUDENTS_IDREF_EMVA"] = la;
                                            ctx.Session["STUDENTS_RECORDSTATUS_EMVA"] = "";

                                            studentList = learningAimMGR.LoadStudentsForLearningAimEM(yearRef, productLessStudentRef, la, maxStudentsAllowed);
                                        }
                                        else
                                        {
                                            // Same as previous result but just refreshes the page - its just been sorted so resend it
                                            studentList = (StudentListDTO)ctx.Session[_SessionKeyStudentBeingEditedEM];
                                        }

                                        if (studentList.Success)
                                        {

                                            dvm.LearningAimRef = la;
                                            // The aim's details are loaded only after the students
                                            // load succeeds. If this lookup fails, the page still
                                            // renders, with the aim fields and Title2 left empty.
                                            TC.DAL.DataMGT.DTO.LearningAimDTO laDTO = learningAimMGR.LoadLearningAimForRef(yearRef, la);
                                            if (laDTO.Success)
                                            {
                                                dvm.LearningAimTitle = laDTO.LearningAimRefTitle;
                                                dvm.LearningAimType = laDTO.LearningAimRefType;
                                                dvm.LearningAimBody = laDTO.AwardBodyCode;
                                                dvm.LearningAimNVQ = laDTO.NotionalNVQLevel;

                                                ViewBag.Title2 = "(" + dvm.LearningAimTitle + ")";
                                            }

                                            // Get Detail Counts
                                            foreach (StudentDTO dto in studentList.DTOlist)
                                            {
                                                CountStudentTotal++;
                                                if (dto.CompletionDescription.ToUpper().Contains("COMPLETE"))
                                                {
                                                    CountComplete++;
                                                }
                                                else
                                                {
                                                    if (dto.CompletionDescription.ToUpper() == "CONTINUING")
                                                    {
                                                        CountContinuer++;
                                                    }
                                                    else
                                                    {
                                                        if (dto.CompletionDescription.ToUpper() == "WITHDRAWN")
                                                        {
                                                            CountWithdrawn++;
                                                        }
                                                        else
                                                        {
                                                            if (dto.CompletionDescription.ToUpper() == "TEMP WITHDRAWN")
                                                            {
                                                                CountTempWithdrawn++;
                                                            }
                                                            else
                                                            {
                                                                if (dto.CompletionDescription.ToUpper().Contains("TRANSFER"))
                                                                {
                                                                    CountTransfer++;
                                                                }
                                                            }
                                                        }
                                                    }
                                                }

                                            }

                                            dvm.TotalStudentCount = CountStudentTotal.ToString();
                                            dvm.CountOfContinuer = CountContinuer.ToString();
                                            dvm.CountOfComplete = CountComplete.ToString();
                                            dvm.CountOfWithdrawn = CountWithdrawn.ToString();
                                            dvm.CountOfTempWithdrawn = CountTempWithdrawn.ToString();
                                            dvm.CountOfTransfer = CountTransfer.ToString();

                                            // Save this detail list in the session for sorting and other postbacks and deltas
                                            ctx.Session[_SessionKeyStudentBeingEditedEM] = studentList;

                                            TraceHelper.TraceNonError(ctx, pcn, "Successfully Loaded Students View (LearningAimRef=" + la + ")");
                                        }
                                        else
                                        {
                                            vm.IsSuccess = false;
                                            vm.ErrorMsg = studentList.ErrMsg;
                                            vm.FriendlyMsg = studentList.FriendlyMsg;
                                        }
                                    }
                                }
                                else
                                    if ((mode == "STUDENT") || SystemHelper.IsStudentMode(mode))
                                    {
                                        // Page Title
                                        string schref = cargoValue;

                                        // For a student login, the intro label comes from the UDF
                                        // display field name, and the title joins the user's
                                        // forename, surname and ref, as in "Forename Surname
                                        // (S123)". Staff see "Student Ref: " followed by the
                                        // cargo.
                                        if (SystemHelper.IsStudentMode(mode))
                                        {
                                            ViewBag.Intro = BrileDor.Cache.ScriptCache.GetUDFDisplayFieldname("StudentIntroLabel");

                                            ViewBag.Title = userDets.UserForename + " " + userDets.UserSurname + " (" + cargoValue + ")"; 
                                        }
                                        else
                                        {
                                            ViewBag.Title = "Student Ref: " + schref;
                                        }

                                        
                                        // Get indicators for page
                                        TC.DAL.DataMGT.DTO.StudentIndDTO indDTO = GetStudentIndicators( ctx, yearRef, schref);
                                        // Indicators are fetched on every request, including
                                        // refreshes that reuse the stored list.
                                        dvm.StudentInd = indDTO;

                                        if (handledAccessControl)
                                        {
                                            ctx.Session["STUDENTS_IDREF_EMVA"] = schref;
                                            ctx.Session["STUDENTS_RECORDSTATUS_EMVA"] = "";

                                            // This loader receives engMatType as given rather than
                                            // the upper-case product, and it takes no student cap.
                                            studentList = studentMGR.LoadStudentsForStudentEM(engMatType, yearRef, schref);
                                        }
                                        else
                                        {
                                            // Same as previous result but just refreshes the page - its just been sorted so resend it
                                            studentList = (StudentListDTO)ctx.Session[_SessionKeyStudentBeingEditedEM];
                                        }

                                        if (studentList.Success)
                                        {

                                            // Get Detail Counts
                                            foreach (StudentDTO dto in studentList.DTOlist)
                                            {
                                                CountStudentTotal++;
                                                if (dto.CompletionDescription.ToUpper().Contains("COMPLETE"))
                                                {
                                                    CountComplete++;
                                                }
                                                else
                                                {
                                                    if (dto.CompletionDescription.ToUpper() == "CONTINUING")
                                                    {
                                                        CountContinuer++;
                                                    }
                                                    else
                                                    {
                                                        if (dto.CompletionDescription.ToUpper() == "WITHDRAWN")
                                                        {
                                                            CountWithdrawn++;
                                                        }
                                                        else
                                                        {
                                                            if (dto.CompletionDescription.ToUpper() == "TEMP WITHDRAWN")
                                                            {
                                                                CountTempWithdrawn++;
                                                            }
                                                            else
                                                            {
                                                                if (dto.CompletionDescription.ToUpper().Contains("TRANSFER"))
                                                                {
                                                                    CountTransfer++;
                                                                }
                                                            }
                                                        }
                                                    }
                                                }

                                            }

                                            dvm.TotalStudentCount = CountStudentTotal.ToString();
                                            dvm.CountOfContinuer = CountContinuer.ToString();
                                            dvm.CountOfComplete = CountComplete.ToString();
                                            dvm.CountOfWithdrawn = CountWithdrawn.ToString();
                                            dvm.CountOfTempWithdrawn = CountTempWithdrawn.ToString();
                                            dvm.CountOfTransfer = CountTransfer.ToString();

                                            // Save this detail list in the session for sorting and other postbacks and deltas
                                            ctx.Session[_SessionKeyStudentBeingEditedEM] = studentList;

                                            TraceHelper.TraceNonError(ctx, pcn, "Successfully Loaded Students View (StudentRef=" + schref + ")");
                                        }
                                        else
                                        {
                                            vm.IsSuccess = false;
                                            vm.ErrorMsg = studentList.ErrMsg;
                                            vm.FriendlyMsg = studentList.FriendlyMsg;
                                        }

                                    }
                                    else
                                        if ((mode == "DEPT") || (mode == "DEPARTMENT"))
                                        {

                                            // Page Title
                                            string dname = dvm.CargoValue;
                                            // The department label comes from the script cache.
                                            // The title joins engMatType, that label and the
                                            // department name from the cargo.
                                            string deptTitleStr = BrileDor.Cache.ScriptCache.GetDepartmentName();

                                            // Show Header Title Etc.
                                            ViewBag.Title = engMatType + " " + deptTitleStr + ": " + dname;

                                            // Validity Check
                                            if (String.IsNullOrEmpty(dname))
                                            {
                                                vm.IsSuccess = false;
                                                vm.ErrorMsg = vm.FriendlyMsg = "Dept Name is Missing";
                                            }
                                            else
                                            {

                                                if (handledAccessControl)
                                                {
                                                    ctx.Session["STUDENTS_IDREF_EMVA"] = dname;
                                                    ctx.Session["STUDENTS_RECORDSTATUS_EMVA"] = "";

                                                    // dvm.GroupTypeProduct holds the same upper-case
                                                    // product that the other loaders receive.
                                                    studentList = departmentMGR.LoadStudentsForDepartment(yearRef, dvm.GroupTypeProduct, dname, maxStudentsAllowed);
                                                }
                                                else
                                                {
                                                    // Same as previous result but just refreshes the page - its just been sorted so resend it
                                                    studentList = (StudentListDTO)ctx.Session[_SessionKeyStudentBeingEditedEM];
                                                }

                                                if (studentList.Success)
                                                {

                                                    dvm.DepartmentName = dname;

                                                    // Get Detail Counts
                                                    foreach (StudentDTO dto in studentList.DTOlist)
                                                    {
                                                        CountStudentTotal++;
                                                        if (dto.CompletionDescription.ToUpper().Contains("COMPLETE"))
                                                        {
                                                            CountComplete++;
                                                        }
                                                        else
                                                        {
                                                            if (dto.CompletionDescription.ToUpper() == "CONTINUING")
                                                            {
                                                                CountContinuer++;
                                                            }
                                                            else
                                                            {
                                                                if (dto.CompletionDescription.ToUpper() == "WITHDRAWN")
                                                                {
                                                                    CountWithdrawn++;
                                                                }
                                                                else
                                                                {
                                                                    if (dto.CompletionDescription.ToUpper() == "TEMP WITHDRAWN")
                                                                    {
                                                                        CountTempWithdrawn++;
                                                                    }
                                                                    else
                                                                    {
                                                                        if (dto.CompletionDescription.ToUpper().Contains("TRANSFER"))
                                                                        {
                                                                            CountTransfer++;
                                                                        }
                                                                    }
                                                                }
                                                            }
                                                        }

                                                    }

                                                    dvm.TotalStudentCount = CountStudentTotal.ToString();
                                                    dvm.CountOfContinuer = CountContinuer.ToString();
                                                    dvm.CountOfComplete = CountComplete.ToString();
                                                    dvm.CountOfWithdrawn = CountWithdrawn.ToString();
                                                    dvm.CountOfTempWithdrawn = CountTempWithdrawn.ToString();
                                                    dvm.CountOfTransfer = CountTransfer.ToString();

                                                    // Save this detail list in the session for sorting and other postbacks and deltas
                                                    ctx.Session[_SessionKeyStudentBeingEditedEM] = studentList;

                                                    TraceHelper.TraceNonError(ctx, pcn, "Successfully Loaded Students View (DepartmentName=" + dname + ")");
                                                }
                                                else
                                                {
                                                    vm.IsSuccess = false;
                                                    vm.ErrorMsg = studentList.ErrMsg;
                                                    vm.FriendlyMsg = studentList.FriendlyMsg;
                                                }
                                            }

                                        }
                                        else
                                        {
                                            // Any mode not matched above, after transformation,
                                            // ends here and reaches the error page.
                                            vm.IsSuccess = false;
                                            vm.ErrorMsg = vm.FriendlyMsg = _InvalidModeMsg;
                                        }


                        if (vm.IsSuccess)
                        {
                            // On success the view receives the grid model dvm, after
                            // UpdateViewbagData adds ViewBag data built from the year, the
                            // learning aim manager and the loaded list.
                            UpdateViewbagData(yearRef, learningAimMGR, studentList);

                            return View(dvm);
                        }

                        #endregion
                    }
                    else
                    {
                        // Group Error
                        vm.IsSuccess = false;
                        // Only a group failure with no error text and zero results counts as a
                        // missing group. A message is queued in session for the StaffGroups page,
                        // and the user is sent there for this product. Any other group failure
                        // falls through to the error redirect below.
                        if (String.IsNullOrEmpty(groupdto.ErrMsg) && 
                            String.IsNullOrEmpty(groupdto.FriendlyMsg) && 
                            groupdto.ResultCount == 0)
                        {
                            // Define a message to show on the StaffGroups Page [not the other unfriendly ErrorMsg]
                            SessionHelper.AddMsgToSession(ctx, _MissingGroupIDMsg);
                            TraceHelper.TraceNonError(ctx, pcn, "Error: " + _MissingGroupIDMsg);

                            return RedirectToAction("StaffGroups", "Groups", new { typeOfData = productLessStudentRef });
                        }
                       
                    }
                }
            }
            
            #region Result Section

            // Every failure not redirected earlier ends here. The friendly and technical messages
            // are traced together and passed to the MissingDataError page along with pcn.
            if (vm.IsSuccess)
            {
                return View(vm);
            }
            else
            {
                TraceHelper.TraceNonError(ctx, pcn, vm.FriendlyMsg + " Error=" + vm.ErrorMsg);

                return RedirectToAction("MissingDataError", "Error", new { pname = pcn, friendlyMessage = vm.FriendlyMsg, errorMessage = vm.ErrorMsg });
            }

            #endregion

        }
        #endregion
    }
}
