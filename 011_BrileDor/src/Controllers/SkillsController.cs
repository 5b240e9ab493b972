/*
 * Serves the Kendo grids of a skills screen over Ajax: a list of students with skills data for a
 * group, course, learning aim, student or department; the skills questions and answer choices for
 * one student and period; period details with the student's courses; and the saving of answers.
 * Every action first resolves a trace name from _ClassName and runs
 * SessionHelper.PerformInitFunctions. Most actions then read the selected academic year from
 * SystemCache and build data managers from the session parameters. Grid reads report failure as a
 * DataSourceResult whose Errors hold ERRORTYPE, PROCNAME, FriendlyMsg and ERRORMSG entries, while
 * the answer-list helpers throw MissingDataException instead. Question rows carry the period ID,
 * student OGP ID and course ID back to the update actions. Those actions check every row with
 * IsSkillsPeriodAccessOk before writing any row, then save the rows one by one through
 * SkillsQuestionsMGR.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Web.Mvc;
using TC.DAL.DataMGT;
using TC.DAL.DataMGT.DTO;
using BrileDor.Models;
using System.Web;
using Kendo.Mvc.UI;
using Kendo.Mvc.Extensions;
using TC.DAL.Exceptions;
using TC.DAL.Utils;
using TC.DAL;
using TC.DAL.Extensions;
using TC.DALHelpers;
using BrileDor.BL.Extensions;
using System.Diagnostics;

namespace BrileDor.Controllers
{
    /// <summary>
    /// The controller keeps no state between requests; its fields are fixed messages and permission
    /// levels that the actions share.
    /// </summary>
    public class SkillsController : Controller
    {
        #region Private Fields

        /// <summary>
        /// These messages go into both ErrorMsg and FriendlyMsg when a check fails, so the client
        /// sees the same text in the FriendlyMsg and ERRORMSG entries of the error list.
        /// </summary>
        private string _MissingAcademicYearMsg = "Academic Year is missing";
        private string _MissingGroupIDMsg = "Group ID not found";
        private string _MissingStaffIdMsg = "Staff ID is missing";
        private string _InvalidEnrolmentID = "Enrolment ID is invalid";
        private string _SkillPeriodNotFound = "Skill Period not found";
        /// <summary>
        /// The {SEQ} placeholder is replaced with the requested period sequence, so a periodSeq of
        /// 3 gives "Access to Skill Period(3) is Denied".
        /// </summary>
        private string _SkillPeriodAccessDenied = "Access to Skill Period({SEQ}) is Denied";

        /// <summary>
        /// StackFrame here is created inside the static initializer, so GetMethod().DeclaringType
        /// is this controller; its full name is passed through ShortenFullNamespace and combined
        /// with each action through PathGet or PathPost to form procName.
        /// </summary>
        private static string _ClassName = new StackFrame().GetMethod().DeclaringType.FullName.ShortenFullNamespace();
        /// <summary>
        /// Permission levels passed to SecurityHelper.CheckUserAndPermission: staff for grid reads
        /// outside student mode and for answer saves, student for student-mode grid reads, admin
        /// for copying course questions.
        /// </summary>
        private static OGWPermission.Permission _StaffPermission = OGWPermission.Permission.StaffUser;
        private static OGWPermission.Permission _StudentPermission = OGWPermission.Permission.StudentUser;
        private static OGWPermission.Permission _AdminPermission = OGWPermission.Permission.AdminUser;

        #endregion

        #region Action Methods

        /// <summary>
        /// Returns the students-with-skills grid for a selection chosen by mode and cargoValue. The
        /// method checks permissions first, then resolves session placeholders and maps cargoValue
        /// onto a group, course, learning aim, student or department key. It then verifies that the
        /// key exists, calls the VA or EM loader of the matching manager, and converts the DTO list
        /// to view models. A success returns the paged Kendo result; any failure returns the error
        /// list instead.
        /// </summary>
        [AcceptVerbs(HttpVerbs.Post)]
        public ActionResult SkillsGrid_AjaxRead([DataSourceRequest]DataSourceRequest request, string productType, string mode, int groupID, string cargoValue)
        {
            // The context returned here is the one whose Session is read for the USE_CURRENT
            // values and passed to every helper below.
            string procName = this.PathGet(_ClassName);
            HttpContext context = Helpers.SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, procName);

            // The null guard is needed because mode is only normalised further down; a null mode
            // counts as not being a student mode here and later becomes "GROUP".
            bool isStudentMode = mode != null && Helpers.SystemHelper.IsStudentMode(mode);
            // Helper-recognised student modes and a literal "STUDENT" in any case both force
            // productType to "ALL", so the EM loader in the student branch receives "ALL" for
            // these requests.
            if (isStudentMode || (mode != null && mode.ToUpper() == "STUDENT"))
            {
                productType = "ALL";
            }

            //security checking
            if (isStudentMode)
            {
                // The flag starts true and each failed check below clears it; the checks do not
                // stop early, and one redirect at the end covers every failure.
                bool redirectLogin = true;

                // A failed student permission check only clears the flag; the student details are
                // still read, but the request is redirected anyway.
                if (!Helpers.SecurityHelper.CheckUserAndPermission(context, this, procName, _StudentPermission))
                {
                    redirectLogin = false;
                }

                // A null result means no student is logged in on this context, which also ends in
                // the login redirect.
                StudentDetsDTO student = Helpers.SecurityHelper.GetStudentLoginDetails(context);

                if (student != null)
                {
                    // For a VA or EM student, the posted cargoValue is replaced by the logged-in
                    // student's own ref, so the student lookup later uses that ref and not the
                    // value sent by the client.
                    if (student.IsVAStudent || student.IsEMStudent)
                    {
                        cargoValue = student.StudentRef;
                    }
                    else
                    {
                        redirectLogin = false;
                    }
                }
                else
                {
                    redirectLogin = false;
                }

                // This also catches a VA or EM student whose StudentRef is empty, because that
                // empty ref has just replaced cargoValue.
                if (string.IsNullOrEmpty(cargoValue))
                {
                    redirectLogin = false;
                }

                // The redirect goes to the Index action of the Login controller instead of
                // returning grid data.
                if (!redirectLogin)
                {
                    return RedirectToAction("Index", "Login");
                }
            }
            else if (!Helpers.SecurityHelper.CheckUserAndPermission(context, this, procName, _StaffPermission))
            {
                // Outside student mode, the caller needs staff permission; on failure a JavaScript
                // result carrying the permission redirect URL is returned in place of JSON.
                return JavaScript(Helpers.SecurityHelper.PermissionRedirectURL(this, _StaffPermission));
            }
            //-- END security checking

            BaseViewModel result = new BaseViewModel();
            
            // The list stays empty unless a load succeeds, so an error path never serialises
            // partial rows.
            List<SkillsGridViewModel> VMlist = new List<SkillsGridViewModel>();

            // An empty or missing mode defaults to "GROUP"; any other value is upper-cased, so all
            // the mode comparisons below ignore case.
            if (string.IsNullOrEmpty(mode))
            {
                mode = "GROUP";
            }
            else
            {
                mode = mode.ToUpper();
            }

            // "USE_CURRENT" takes the mode stored in session under STUDENTS_MODE_EMVA; when
            // nothing is stored, the mode stays "USE_CURRENT" and matches none of the branches
            // below.
            if (mode == "USE_CURRENT")
            {
                object students = context.Session["STUDENTS_MODE_EMVA"];
                if (students != null)
                {
                    mode = students.ToString();
                }
            }

            // The transform runs after the session value is resolved, so a mode read from session
            // is transformed in the same way as a posted one.
            mode = Helpers.SystemHelper.TransformStudentMode(mode);

            // Like the mode, a cargoValue of "USE_CURRENT" takes the session value under
            // STUDENTS_CARGO_EMVA and is left unchanged when that entry is null.
            if ((cargoValue == "USE_CURRENT"))
            {
                object students = context.Session["STUDENTS_CARGO_EMVA"];
                if (students != null)
                {
                    cargoValue = students.ToString();
                }
            }

            // The token is turned back into a literal ampersand; for example "A
            // TRANSFORMED_AMPERSAND B" becomes "A & B".
            while (cargoValue != null && cargoValue.Contains("TRANSFORMED_AMPERSAND"))
            {
                cargoValue = cargoValue.Replace("TRANSFORMED_AMPERSAND", "&");
            }

            // At most one of these keys receives cargoValue, chosen by the switch below; the
            // others stay empty. groupCode, groupName, courseName and recStatus are later
            // overwritten from the loaded records.
            string groupCode = "";
            string groupName = "";
            string courseCode = "";
            string learnRef = "";
            string courseName = "";
            string studentRef = "";
            string deptName = "";
            string recStatus = "";


            // The switch maps cargoValue onto the key for the mode; for example mode "LEARN" with
            // cargo "X1" sets learnRef to "X1". A mode matching no case sets no key.
            switch (mode)
            {
                case "COURSE":
                    courseCode = cargoValue;
                    break;
                case "STUDENT" :
                    studentRef = cargoValue;
                    break;
                default :
                    // The default case checks the helper's student modes before the fixed names,
                    // so any mode the helper treats as a student mode is keyed by studentRef.
                    if (Helpers.SystemHelper.IsStudentMode(mode))
                    {
                        studentRef = cargoValue;
                    }
                    else
                    {
                        if (mode == "LEARN")
                        {
                            learnRef = cargoValue;
                        }
                        else
                        {
                            if (mode == "DEPT")
                            {
                                deptName = cargoValue;
                            }
                            else
                            {
                                if (mode == "GROUP")
                                {
                                    groupCode = cargoValue;
                                }
                            }
                        }
                    }
                    break;
            }

            string staffID = Helpers.SecurityHelper.GetUserLoginDetails(context).StaffID;
            if (!string.IsNullOrEmpty(staffID))
            {
                Convert.ToInt32(staffID);
            }
            string selectedYear;


            this.GetConnectionString();
            // The selected academic year from the system cache scopes every manager call below.
            selectedYear = Cache.SystemCache.GetSelectedYear();
            // Without a selected year nothing is loaded and the request ends on the error path
            // with the missing-year message.
            if (string.IsNullOrEmpty(selectedYear))
            {
                result.IsSuccess = false;
                result.ErrorMsg = result.FriendlyMsg =  _MissingAcademicYearMsg;
            }
            else
            {
                // One set of session parameters with the Summary timeout is shared by all five
                // managers created here.
                MGRHelper.SessionParams sp = Helpers.SessionHelper.GetSessionParams(context, MGRHelper.TimeoutTypes.Summary);
                TeachingGroupsMGR tgMGR = new TeachingGroupsMGR(sp);
                CourseMGR cMGR = new CourseMGR(sp);
                LearningAimMGR lMGR = new LearningAimMGR(sp);
                DepartmentMGR dMGR = new DepartmentMGR(sp);
                StudentMGR sMGR = new StudentMGR(sp);

                // Because courseID starts at -1, the COURSE branch always resolves the course by
                // its code before loading it by ID.
                int courseID = -1;
                // The configured maximum number of students is passed to every skills loader
                // below.
                int maxStudentLoad = Helpers.SystemSettingsHelper.GetMaxStudentsAllowed();

                // The list starts empty so the student branch can append the VA and EM rows to its
                // DTOlist; every other branch replaces it with the loader's result.
                StudentListDTO studentlist = new StudentListDTO();

                // GROUP mode looks the group up by the posted groupID; the group code used for
                // loading comes from that record, not from cargoValue.
                if (mode == "GROUP")
                {
                    // Only a positive groupID is looked up; otherwise the missing-group message is
                    // set and groupCode keeps the cargo value.
                    if (groupID > 0)
                    {
                        TeachingGroupDTO tgdto = tgMGR.LoadGroupForID(selectedYear, groupID);
                        groupCode = tgdto.GroupCode;
                        groupName = tgdto.GroupTitle;
                        recStatus = tgdto.RecordStatus;
                    }
                    else
                    {
                        result.IsSuccess = false;
                        result.ErrorMsg = result.FriendlyMsg = _MissingGroupIDMsg;
                    }

                    // A record status containing "IMPORT" in any case gives a plain title; any
                    // other status, including empty, adds "[Manually Created]". For example,
                    // productType "VA" with group "G1" gives "VA Group: G1 ".
                    if (recStatus.ToUpper().Contains("IMPORT"))
                    {
                        ViewBag.Title = string.Format("{0} Group: {1} ", productType, groupCode);
                    }
                    else
                    {
                        ViewBag.Title = string.Format("{0} Group: {1} [Manually Created] ", productType, groupCode);
                    }

                    ViewBag.Title2 = string.Format("({0})", groupName);

                    // A "VA" product type in any case uses the VA loader, which takes no product
                    // type; every other value goes to the EM loader together with productType.
                    if (productType.ToUpper() == "VA")
                    {
                        studentlist = tgMGR.LoadSkillsForGroupVA(selectedYear, groupCode, groupID, maxStudentLoad);
                    }
                    else
                    {
                        studentlist = tgMGR.LoadSkillsForGroupEM(selectedYear, productType, groupCode, groupID, maxStudentLoad);
                    }

                    // The loader's Success decides the request outcome; on failure its ErrMsg and
                    // FriendlyMsg are copied for the error list.
                    if (studentlist.Success)
                    {
                        result.IsSuccess = true;
                    }
                    else
                    {
                        result.IsSuccess = false;
                        result.ErrorMsg = studentlist.ErrMsg;
                        result.FriendlyMsg = studentlist.FriendlyMsg;
                    }
                }
                else
                {
                    // COURSE mode first resolves courseCode to an ID and then loads the course by
                    // that ID to get its canonical code and title for the grid titles.
                    if (mode == "COURSE")
                    {
                        CourseDTO courseDTO = new CourseDTO();
                        // This is always true here because courseID starts at -1; an unsuccessful
                        // code lookup leaves courseID at -1.
                        if (courseID <= 0)
                        {
                            CourseDTO cDTO = cMGR.LoadCourseForCode(selectedYear, courseCode);
                            if (cDTO.Success)
                            {
                                courseID = cDTO.ID;
                            }
                        }

                        // With no positive ID, a failed course DTO is built locally so the shared
                        // check below reports "Course Code Not Found".
                        if (courseID > 0)
                        {
                            courseDTO = cMGR.LoadCourseForID(selectedYear, courseID);
                            courseCode = courseDTO.CourseCode;
                            courseName = courseDTO.CourseTitle;
                        }
                        else
                        {
                            courseDTO.Success = false;
                            courseDTO.ErrMsg = courseDTO.FriendlyMsg = "Course Code Not Found";
                        }

                        // Only a found course leads to the skills load; otherwise the course DTO's
                        // messages become the result.
                        if (courseDTO.Success)
                        {
                            ViewBag.Title = "Course: " + courseCode;
                            ViewBag.Title2 = "(" + courseName + ")";

                            // VA and EM are split in the same way as for groups, with courseCode
                            // and courseID passed to both loaders.
                            if (productType.ToUpper() == "VA")
                            {
                                studentlist = cMGR.LoadSkillsForCourseVA(selectedYear, courseCode, courseID, maxStudentLoad);
                            }
                            else
                            {
                                studentlist = cMGR.LoadSkillsForCourseEM(selectedYear, productType, courseCode, courseID, maxStudentLoad);
                            }

                            if (studentlist.Success)
                            {
                                result.IsSuccess = true;
                            }
                            else
                            {
                                result.IsSuccess = false;
                                result.ErrorMsg = studentlist.ErrMsg;
                                result.FriendlyMsg = studentlist.FriendlyMsg;
                            }
                        }
                        else
                        {
                            result.IsSuccess = false;
                            result.ErrorMsg = courseDTO.ErrMsg;
                            result.FriendlyMsg = courseDTO.FriendlyMsg;
                        }
                    }
                    else
                    {
                        // LEARN mode needs a non-empty learning aim ref; a missing ref fails
                        // before any database call.
                        if (mode == "LEARN")
                        {
                            if (string.IsNullOrEmpty(learnRef))
                            {
                                result.IsSuccess = false;
                                result.ErrorMsg = result.FriendlyMsg = "Learning Aim Ref is Missing";
                            }
                            else
                            {
                                // The learning aim is loaded only to confirm that it exists for
                                // the year; its ref, not its ID, is what the skills loaders take.
                                LearningAimDTO learnDTO = lMGR.LoadLearningAimForRef(selectedYear, learnRef);
                                if (learnDTO.Success)
                                {
                                    ViewBag.Title = "Learning Aim: " + learnRef;

                                    // VA and EM are split in the same way as in the other modes,
                                    // keyed only by learnRef and the year.
                                    if (productType.ToUpper() == "VA")
                                    {
                                        studentlist = lMGR.LoadSkillsForForLearningAimVA(selectedYear, learnRef, maxStudentLoad);
                                    }
                                    else
                                    {
                                        studentlist = lMGR.LoadSkillsForForLearningAimEM(selectedYear, productType, learnRef, maxStudentLoad);
                                    }

                                    if (studentlist.Success)
                                    {
                                        result.IsSuccess = true;
                                    }
                                    else
                                    {
                                        result.IsSuccess = false;
                                        result.ErrorMsg = studentlist.ErrMsg;
                                        result.FriendlyMsg = studentlist.FriendlyMsg;
                                    }
                                }
                                else
                                {
                                    result.IsSuccess = false;
                                    result.ErrorMsg = learnDTO.ErrMsg;
                                    result.FriendlyMsg = learnDTO.FriendlyMsg;
                                }
                            }
                        }
                        else
                        {
                            // Student modes merge two loads: the VA rows and then the EM rows are
                            // appended to one list in that order.
                            if (mode == "STUDENT" || Helpers.SystemHelper.IsStudentMode(mode))
                            {
                                ViewBag.Title = "Student Ref: " + studentRef;

                                // Success starts true and is only ever set to false, so one failed
                                // load marks the whole request as failed even if the other load
                                // succeeds.
                                studentlist.Success = true;

                                // The VA student load has no product type; the EM load that
                                // follows receives productType, which is "ALL" for the student
                                // modes.
                                StudentListDTO skillsStudent = sMGR.LoadSkillsForStudentVA(selectedYear, studentRef, maxStudentLoad);

                                if (skillsStudent.Success)
                                {
                                    foreach (var student in skillsStudent.DTOlist)
                                    {
                                        studentlist.DTOlist.Add(student);
                                    }
                                }
                                else
                                {
                                    studentlist.Success = skillsStudent.Success;
                                    studentlist.FriendlyMsg = skillsStudent.FriendlyMsg;
                                    studentlist.ErrMsg = skillsStudent.ErrMsg;
                                }

                                // When both loads fail, the EM messages overwrite the VA ones;
                                // when only the VA load fails, its messages remain and Success
                                // stays false after a good EM load.
                                StudentListDTO skillsStudentEM = sMGR.LoadSkillsForStudentEM(selectedYear, productType, studentRef, maxStudentLoad);

                                if (skillsStudentEM.Success)
                                {
                                    foreach (var student in skillsStudentEM.DTOlist)
                                    {
                                        studentlist.DTOlist.Add(student);
                                    }
                                }
                                else
                                {
                                    studentlist.Success = skillsStudentEM.Success;
                                    studentlist.FriendlyMsg = skillsStudentEM.FriendlyMsg;
                                    studentlist.ErrMsg = skillsStudentEM.ErrMsg;
                                }
                                // For example, 3 VA rows and 2 EM rows from successful loads give
                                // a 5-row list and a successful result.
                                if (studentlist.Success)
                                {
                                    result.IsSuccess = true;
                                }
                                else
                                {
                                    result.IsSuccess = false;
                                    result.ErrorMsg = studentlist.ErrMsg;
                                    result.FriendlyMsg = studentlist.FriendlyMsg;
                                }
                            }
                            else
                            {
                                // DEPT and DEPARTMENT share this branch, but the switch above
                                // fills deptName only for "DEPT".
                                if (mode == "DEPT" || mode == "DEPARTMENT")
                                {
                                    // A missing department name fails before any database call.
                                    if (string.IsNullOrEmpty(deptName))
                                    {
                                        result.IsSuccess = false;
                                        result.ErrorMsg = result.FriendlyMsg = "Dept Name is Missing";
                                    }
                                    else
                                    {
                                        string modeTitle = "";
                                        // The department is looked up by name only to confirm that
                                        // it exists for the year before its skills are loaded.
                                        DepartmentDTO depDTO = dMGR.GetDepartmentForName(selectedYear, deptName);
                                        if (depDTO.Success)
                                        {
                                            // modeTitle is empty here, so productType "EM" with
                                            // department "Maths" gives the title "EM : Maths".
                                            ViewBag.Title = productType + " " + modeTitle + ": " + deptName;

                                            if (productType.ToUpper() == "VA")
                                            {
                                                studentlist = dMGR.LoadSkillsForDepartmentVA(selectedYear, deptName, maxStudentLoad);
                                            }
                                            else
                                            {
                                                studentlist = dMGR.LoadSkillsForDepartmentEM(selectedYear, productType, deptName, maxStudentLoad);
                                            }

                                            if (studentlist.Success)
                                            {
                                                result.IsSuccess = true;
                                            }
                                            else
                                            {
                                                result.IsSuccess = false;
                                                result.ErrorMsg = studentlist.ErrMsg;
                                                result.FriendlyMsg = studentlist.FriendlyMsg;
                                            }
                                        }
                                        else
                                        {
                                            result.IsSuccess = false;
                                            result.ErrorMsg = depDTO.ErrMsg;
                                            result.FriendlyMsg = depDTO.FriendlyMsg;
                                        }
                                    }
                                }
                            }
                        }

                    }
                }

                // Conversion to view models happens only after a successful load, so a failed load
                // returns an empty grid list.
                if (result.IsSuccess)
                {
                    VMlist = SkillsGridViewModel.CopyDatabaseToViewModel(studentlist.DTOlist);
                }
            }

            // result.IsSuccess set by the branch above decides between the grid data and the error
            // list below.
            if (result.IsSuccess)
            {
                Helpers.TraceHelper.TraceNonError(context, procName, "Success: " + result.SuccessMsg);
                // ToDataSourceResult applies the Kendo request's paging, sorting, filtering and
                // grouping on the server, over the full converted list.
                JsonResult jr = Json(VMlist.ToDataSourceResult(request));
                jr.MaxJsonLength = int.MaxValue; //allows for the return of big amounts of data
                return jr;
            }

            // On failure the message is traced and returned as a DataSourceResult whose Errors
            // hold "KEY=value" strings, with ERRORTYPE=AJAX marking a read.
            Helpers.TraceHelper.TraceNonError(context, procName, "Error: " + result.ErrorMsg);
            List<string> errors = new List<string>()
            {
                "ERRORTYPE=AJAX",
                "PROCNAME=" + procName,
                "FriendlyMsg=" + result.FriendlyMsg,
                "ERRORMSG=" + result.ErrorMsg
            };
            DataSourceResult dsr = new DataSourceResult { Errors = errors };
            return Json(dsr);
        }



        /// <summary>
        /// Returns one student's cross-college skills questions and answers for one skills period
        /// as grid rows. The method resolves the student from the enrolment, finds the period from
        /// its sequence in the year's period list, checks read access, and then filters and shapes
        /// each question. Each failure stage sets its own message and ends on the error list.
        /// </summary>
        [AcceptVerbs(HttpVerbs.Post)]
        public ActionResult SkillsQuestions_AjaxRead([DataSourceRequest]DataSourceRequest request, string productType, int periodSeq, int enrolmentID, string studentRef, int courseID)
        {
            string procName = this.PathGet(_ClassName);
            HttpContext context = Helpers.SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, procName);

            BaseViewModel result = new BaseViewModel();
            List<SkillsQuestionsViewModel> VMlist = new List<SkillsQuestionsViewModel>();

            this.GetConnectionString();
            // The staff ID from the login details must be non-empty; a user without one gets the
            // missing-staff message and no data.
            UserDetsDTO user = Helpers.SecurityHelper.GetUserLoginDetails(context);
            string staffID = user.StaffID;
            bool IsAdmin = user.IsAdmin;

            if (string.IsNullOrEmpty(staffID))
            {
                result.IsSuccess = false;
                result.ErrorMsg = _MissingStaffIdMsg;
                result.FriendlyMsg = _MissingStaffIdMsg;
            }
            else
            {
                Convert.ToInt32(staffID);
                // staffRef1 holds the selected academic year, not a staff value; it scopes the
                // period list and the success message.
                string staffRef1 = Cache.SystemCache.GetSelectedYear();

                if (string.IsNullOrEmpty(staffRef1))
                {
                    result.IsSuccess = false;
                    result.ErrorMsg = result.FriendlyMsg = _MissingAcademicYearMsg;
                }
                else
                {
                    // Whether the selected year is the current one decides which unanswered
                    // questions are kept in the loop below.
                    bool IsCurrentYear = Cache.SystemCache.IsCurrentYear(staffRef1);

                    MGRHelper.SessionParams sp = Helpers.SessionHelper.GetSessionParams(context, MGRHelper.TimeoutTypes.Summary);
                    SkillsQuestionsMGR sMGR = new SkillsQuestionsMGR(sp);
                    StudentMGR stuMGR = new StudentMGR(sp);

                    int studentOGPID = 0;

                    // An enrolmentID of zero or less skips the lookup, so studentOGPID stays 0 and
                    // the request ends with the invalid-enrolment message.
                    if (enrolmentID > 0)
                    {
                        studentOGPID = stuMGR.GetOGPStudentID(enrolmentID);
                    }

                    if (studentOGPID > 0)
                    {
                        //Determine PeriodID
                        int skillPeriodID = 0;
                        bool IsPeriodEditable = false;

                        // The year's skills periods are fetched through DataHelper; both the
                        // sequence lookup and the access check use this same list.
                        SkillsPeriodsListDTO periodDTO = Helpers.DataHelper.RetrieveSkillsPeriods(context, staffRef1);

                        if (periodDTO.Success)
                        {
                            // A sequence with no matching period returns null, which leaves
                            // skillPeriodID at 0 and leads to the period-not-found message.
                            SkillsPeriodDTO dto = periodDTO.GetPeriodBySeq(periodSeq);

                            if (dto != null)
                            {
                                skillPeriodID = dto.ID;
                                IsPeriodEditable = dto.IsPeriodEditable;
                            }

                            if (skillPeriodID > 0)
                            {
                                // Passing false asks only that the period exists and that skills
                                // are allowed; editability is checked on save and is carried to
                                // the client through IsPeriodEditable.
                                if (IsSkillsPeriodAccessOk(periodDTO, skillPeriodID, false))
                                {
                                    SkillsQuestionsListDTO dtolist = sMGR.LoadStudentSkillsQuestions(studentOGPID, skillPeriodID);
                                    if (dtolist.Success)
                                    {
                                        foreach (SkillsQuestionDTO dto2 in dtolist.DTOlist)
                                        {
                                            // For the current year, a row is kept if it has a
                                            // positive AnswerID or if its question is not
                                            // obsolete; for an earlier year only answered rows are
                                            // kept. For example, an unanswered obsolete question
                                            // is dropped in both years, while an unanswered live
                                            // question shows only in the current year.
                                            bool Include = false;

                                            if (IsCurrentYear)
                                            {
                                                if (dto2.AnswerID != null)
                                                {
                                                    if (dto2.AnswerID > 0)
                                                    {
                                                        Include = true;
                                                    }
                                                }

                                                //Obsolete questions are only included when an answer has been supplied
                                                if (!dto2.QuestionIsObsolete)
                                                {
                                                    Include = true;
                                                }
                                            }
                                            else
                                            {
                                                if (dto2.AnswerID != null)
                                                {
                                                    if (dto2.AnswerID > 0)
                                                    {
                                                        Include = true;
                                                    }
                                                }
                                            }

                                            // Each kept row becomes a view model carrying the IDs
                                            // that SkillsQuestions_AjaxUpdate sends back to
                                            // UpdateQuestionAnswer.
                                            if (Include)
                                            {
                                                SkillsQuestionsViewModel VM = new SkillsQuestionsViewModel();
                                                VM.StudentAnswerID = dto2.StudentAnswerID;
                                                VM.AnswerTypeID = dto2.AnswerTypeID;
                                                VM.AnswerTypeDescription = dto2.AnswerTypeDescription;
                                                // Every row gets the period's IsPeriodEditable
                                                // value, so all rows in one response share the same
                                                // editability.
                                                VM.IsPeriodEditable = IsPeriodEditable;
                                                VM.PeriodID = skillPeriodID;
                                                VM.QuestionID = dto2.QuestionID;
                                                VM.QuestionDescription = dto2.QuestionDescription;
                                                VM.AnswerDescription = dto2.AnswerDescription;
                                                VM.AnswerID = dto2.AnswerID;
                                                VM.AnswerComment = dto2.AnswerText;
                                                // The last-updated text is empty when UpdatedBy is
                                                // empty; otherwise it combines the updater, an
                                                // optional name and the date and time.
                                                VM.LastUpdated = GetLastUpdatedMsg(dto2.UpdatedBy, dto2.UpdatedWhen, dto2.UpdatedName);
                                                // StudentOGPID and CourseID are echoed from this
                                                // request so that the update action can save the row
                                                // without further lookups.
                                                VM.StudentOGPID = studentOGPID;
                                                VM.CourseID = courseID;

                                                // The obsolete suffixes change only the display
                                                // text; the IDs and the IsObsolete flag below stay
                                                // separate from them.
                                                if (dto2.QuestionIsObsolete)
                                                {
                                                    VM.QuestionDescription = VM.QuestionDescription + " [Obsolete]";
                                                }
                                                if (dto2.AnswerIsObsolete)
                                                {
                                                    VM.AnswerDescription = VM.AnswerDescription + " [Obsolete]";
                                                }

                                                // GradeOb1 is the object the grid edits through the
                                                // answer drop-down; SkillsAnswers_AjaxRead supplies
                                                // its choices.
                                                StudentGradeViewModel sg = new StudentGradeViewModel();

                                                // A row with no stored student answer starts with
                                                // grade 0 and a blank name, which the update
                                                // validation treats as no grade.
                                                if (dto2.StudentAnswerID == null)
                                                {
                                                    sg.GradeID = 0;
                                                    sg.GradeName = "";
                                                }
                                                else
                                                {
                                                    // This relies on AnswerID being set whenever
                                                    // StudentAnswerID is, because Nullable.Value throws
                                                    // when it has no value.
                                                    sg.GradeID = dto2.AnswerID.Value;
                                                    sg.GradeName = VM.AnswerDescription;
                                                }
                                                VM.GradeOb1 = sg;

                                                // A row counts as obsolete when either its answer
                                                // type or its question is obsolete; an obsolete
                                                // answer alone does not set the flag.
                                                if (!dto2.AnswerTypeIsObsolete && !dto2.QuestionIsObsolete)
                                                {
                                                    VM.IsObsolete = false;
                                                }
                                                else
                                                {
                                                    VM.IsObsolete = true;
                                                }

                                                VMlist.Add(VM);
                                            }
                                        }

                                        // The success message counts the rows kept after
                                        // filtering, not the rows the manager returned.
                                        result.IsSuccess = true;
                                        result.SuccessMsg = string.Format("{0} Quals Loaded (Year={1})", VMlist.Count(), staffRef1);
                                    }
                                    else
                                    {
                                        result.IsSuccess = false;
                                        result.ErrorMsg = dtolist.ErrMsg;
                                        result.FriendlyMsg = dtolist.FriendlyMsg;
                                    }
                                }
                                else
                                {
                                    // The requested sequence, not the resolved period ID, is put
                                    // into the denial message.
                                    result.IsSuccess = false;
                                    result.ErrorMsg = result.FriendlyMsg = _SkillPeriodAccessDenied.Replace("{SEQ}", periodSeq.ToString());
                                }
                            }
                            else
                            {
                                result.IsSuccess = false;
                                result.ErrorMsg = _SkillPeriodNotFound;
                                result.FriendlyMsg = _SkillPeriodNotFound;
                            }
                        }
                        else
                        {
                            result.IsSuccess = false;
                            result.ErrorMsg = periodDTO.ErrMsg;
                            result.FriendlyMsg = periodDTO.FriendlyMsg;
                        }
                    }
                    else
                    {
                        result.IsSuccess = false;
                        result.ErrorMsg = _InvalidEnrolmentID;
                        result.FriendlyMsg = _InvalidEnrolmentID;
                    }
                }
            }

            // Unlike the group grid, this result keeps the default JSON length limit.
            if (result.IsSuccess)
            {
                Helpers.TraceHelper.TraceNonError(context, procName, "Success: " + result.SuccessMsg);
                return Json(VMlist.ToDataSourceResult(request));
            }

            Helpers.TraceHelper.TraceNonError(context, procName, "Error: " + result.ErrorMsg);
            // The error list has the same shape as in the group grid, with ERRORTYPE=AJAX.
            List<string> errors = new List<string>()
            {
                "ERRORTYPE=AJAX",
                "PROCNAME=" + procName,
                "FriendlyMsg=" + result.FriendlyMsg,
                "ERRORMSG=" + result.ErrorMsg
            };
            DataSourceResult dsr = new DataSourceResult { Errors = errors };
            return Json(dsr);
        }

        /// <summary>
        /// Course Questions section
        /// </summary>
        /// <param name="request"></param>
        /// <param name="productType"></param>
        /// <param name="periodSeq"></param>
        /// <param name="enrolmentID"></param>
        /// <param name="studentRef"></param>
        /// <returns></returns>
        [AcceptVerbs(HttpVerbs.Post)]
        public ActionResult SkillsCourseQuestions_AjaxRead([DataSourceRequest]DataSourceRequest request, string productType, int courseID, int periodSeq, int enrolmentID, string studentRef)
        {
            // Follows the same stages as SkillsQuestions_AjaxRead, with the same year filter and
            // row shaping, but loads the course-specific questions for the posted courseID.
            string procName = this.PathGet(_ClassName);
            HttpContext context = Helpers.SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, procName);

            BaseViewModel result = new BaseViewModel();
            List<SkillsQuestionsViewModel> VMlist = new List<SkillsQuestionsViewModel>();

            this.GetConnectionString();
            // As in the cross-college read, a user whose login details have no staff ID receives
            // the missing-staff message and no rows.
            UserDetsDTO user = Helpers.SecurityHelper.GetUserLoginDetails(context);
            string staffID = user.StaffID;
            bool IsAdmin = user.IsAdmin;

            if (string.IsNullOrEmpty(staffID))
            {
                result.IsSuccess = false;
                result.ErrorMsg = _MissingStaffIdMsg;
                result.FriendlyMsg = _MissingStaffIdMsg;
            }
            else
            {
                Convert.ToInt32(staffID);
                string staffRef1 = Cache.SystemCache.GetSelectedYear();

                if (string.IsNullOrEmpty(staffRef1))
                {
                    result.IsSuccess = false;
                    result.ErrorMsg = result.FriendlyMsg = _MissingAcademicYearMsg;
                }
                else
                {
                    bool IsCurrentYear = Cache.SystemCache.IsCurrentYear(staffRef1);

                    MGRHelper.SessionParams sp = Helpers.SessionHelper.GetSessionParams(context, MGRHelper.TimeoutTypes.Summary);
                    SkillsQuestionsMGR sMGR = new SkillsQuestionsMGR(sp);
                    StudentMGR stuMGR = new StudentMGR(sp);

                    int studentOGPID = 0;

                    // The enrolment is resolved to the student's OGP ID in the same way as for
                    // cross-college questions; zero or less means the enrolment is invalid.
                    if (enrolmentID > 0)
                    {
                        studentOGPID = stuMGR.GetOGPStudentID(enrolmentID);
                    }

                    if (studentOGPID > 0)
                    {
                        //Determine PeriodID
                        int skillPeriodID = 0;
                        bool IsPeriodEditable = false;
                        // The period list for the selected year serves both the sequence lookup
                        // and the read access check.
                        SkillsPeriodsListDTO periodDTO = Helpers.DataHelper.RetrieveSkillsPeriods(context, staffRef1);

                        if (periodDTO.Success)
                        {
                            SkillsPeriodDTO dto = periodDTO.GetPeriodBySeq(periodSeq);

                            if (dto != null)
                            {
                                skillPeriodID = dto.ID;
                                IsPeriodEditable = dto.IsPeriodEditable;
                            }

                            if (skillPeriodID > 0)
                            {
                                if (IsSkillsPeriodAccessOk(periodDTO, skillPeriodID, false))
                                {
                                    // The courseID is passed to the manager here as well as being
                                    // copied onto every row, so the course update action saves
                                    // against the same course.
                                    SkillsQuestionsListDTO dtolist = sMGR.LoadStudentSkillsCourseQuestions(courseID, studentOGPID, skillPeriodID);
                                    if (dtolist.Success)
                                    {
                                        foreach (SkillsQuestionDTO dto2 in dtolist.DTOlist)
                                        {
                                            bool Include = false;

                                            // The filter is the same as in the cross-college read:
                                            // in the current year, unanswered live questions are
                                            // shown; in other years only answered rows are shown.
                                            if (IsCurrentYear)
                                            {
                                                if (dto2.AnswerID != null)
                                                {
                                                    if (dto2.AnswerID > 0)
                                                    {
                                                        Include = true;
                                                    }
                                                }

                                                //Obsolete questions are only included when an answer has been supplied
                                                if (!dto2.QuestionIsObsolete)
                                                {
                                                    Include = true;
                                                }
                                            }
                                            else
                                            {
                                                if (dto2.AnswerID != null)
                                                {
                                                    if (dto2.AnswerID > 0)
                                                    {
                                                        Include = true;
                                                    }
                                                }
                                            }

                                            if (Include)
                                            {
                                                SkillsQuestionsViewModel VM = new SkillsQuestionsViewModel();
                                                VM.StudentAnswerID = dto2.StudentAnswerID;
                                                VM.AnswerTypeID = dto2.AnswerTypeID;
                                                VM.AnswerTypeDescription = dto2.AnswerTypeDescription;
                                                // Every row carries the period's editability and ID
                                                // so that the course update action can check access
                                                // before writing.
                                                VM.IsPeriodEditable = IsPeriodEditable;
                                                VM.PeriodID = skillPeriodID;
                                                VM.QuestionID = dto2.QuestionID;
                                                VM.QuestionDescription = dto2.QuestionDescription;
                                                VM.AnswerDescription = dto2.AnswerDescription;
                                                VM.AnswerID = dto2.AnswerID;
                                                VM.AnswerComment = dto2.AnswerText;
                                                VM.LastUpdated = GetLastUpdatedMsg(dto2.UpdatedBy, dto2.UpdatedWhen, dto2.UpdatedName);
                                                VM.StudentOGPID = studentOGPID;
                                                VM.CourseID = courseID;

                                                if (dto2.QuestionIsObsolete)
                                                {
                                                    VM.QuestionDescription = VM.QuestionDescription + " [Obsolete]";
                                                }
                                                if (dto2.AnswerIsObsolete)
                                                {
                                                    VM.AnswerDescription = VM.AnswerDescription + " [Obsolete]";
                                                }

                                                StudentGradeViewModel sg = new StudentGradeViewModel();

                                                // Rows without a stored student answer start with
                                                // grade 0, which passes validation on save only if
                                                // no comment is entered.
                                                if (dto2.StudentAnswerID == null)
                                                {
                                                    sg.GradeID = 0;
                                                    sg.GradeName = "";
                                                }
                                                else
                                                {
                                                    sg.GradeID = dto2.AnswerID.Value;
                                                    sg.GradeName = VM.AnswerDescription;
                                                }
                                                VM.GradeOb1 = sg;

                                                // The obsolete flag combines answer type and
                                                // question, in the same way as in the cross-college
                                                // read.
                                                if (!dto2.AnswerTypeIsObsolete && !dto2.QuestionIsObsolete)
                                                {
                                                    VM.IsObsolete = false;
                                                }
                                                else
                                                {
                                                    VM.IsObsolete = true;
                                                }

                                                VMlist.Add(VM);
                                            }
                                        }

                                        result.IsSuccess = true;
                                        result.SuccessMsg = string.Format("{0} Quals Loaded (Year={1})", VMlist.Count(), staffRef1);
                                    }
                                    else
                                    {
                                        result.IsSuccess = false;
                                        result.ErrorMsg = dtolist.ErrMsg;
                                        result.FriendlyMsg = dtolist.FriendlyMsg;
                                    }
                                }
                                else
                                {
                                    result.IsSuccess = false;
                                    result.ErrorMsg = result.FriendlyMsg = _SkillPeriodAccessDenied.Replace("{SEQ}", periodSeq.ToString());
                                }
                            }
                            else
                            {
                                result.IsSuccess = false;
                                // A sequence that matches no period ends here with the
                                // period-not-found message in both fields.
                                result.ErrorMsg = result.FriendlyMsg = _SkillPeriodNotFound;
                            }
                        }
                        else
                        {
                            result.IsSuccess = false;
                            result.ErrorMsg = periodDTO.ErrMsg;
                            result.FriendlyMsg = periodDTO.FriendlyMsg;
                        }
                    }
                    else
                    {
                        result.IsSuccess = false;
                        result.ErrorMsg = _InvalidEnrolmentID;
                        result.FriendlyMsg = _InvalidEnrolmentID;
                    }
                }
            }

            // Success returns the Kendo result for the filtered rows; failure returns the AJAX
            // error list built below.
            if (result.IsSuccess)
            {
                Helpers.TraceHelper.TraceNonError(context, procName, "Success: " + result.SuccessMsg);
                return Json(VMlist.ToDataSourceResult(request));
            }

            Helpers.TraceHelper.TraceNonError(context, procName, "Error: " + result.ErrorMsg);
            List<string> errors = new List<string>()
            {
                "ERRORTYPE=AJAX",
                "PROCNAME=" + procName,
                "FriendlyMsg=" + result.FriendlyMsg,
                "ERRORMSG=" + result.ErrorMsg
            };
            DataSourceResult dsr = new DataSourceResult { Errors = errors };
            return Json(dsr);
        }

        // END: Course Questions

        [AcceptVerbs(HttpVerbs.Get)]
        public ActionResult SkillsAnswers_AjaxRead(string rowType, string gridType, int questionID, int answerTypeID, int answerID)
        {
            // Supplies the drop-down choices for one question's answer. A questionID of zero or
            // less returns an empty list; otherwise the helpers return the list or throw
            // MissingDataException, which is not caught here.
            string procName = this.PathGet(_ClassName);
            HttpContext context = Helpers.SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, procName);

            if (questionID > 0)
            {
                // gridType "GLOBAL" in exact case selects the cross-college answers; any other
                // value, including null, selects the course answers.
                if (gridType == "GLOBAL")
                {
                    // answerID is passed so that an obsolete answer stays selectable when it is
                    // the row's current answer.
                    return Json(RetrieveGlobalSkillsAnswers(context, questionID, answerTypeID, answerID), JsonRequestBehavior.AllowGet);
                }

                return Json(RetrieveCourseSkillsAnswers(context, questionID, answerTypeID, answerID), JsonRequestBehavior.AllowGet);
            }
            // An empty list is returned as JSON rather than an error, so the drop-down simply
            // shows no choices.
            var errorList = new List<StudentGradeViewModel>();
            return Json(errorList, JsonRequestBehavior.AllowGet);
        }

        /// <summary>
        /// Update grid based on a Skills Period (date-dependant)
        /// </summary>
        /// <param name="request"></param>
        /// <param name="studentRef"></param>
        /// <returns></returns>
        [AcceptVerbs(HttpVerbs.Post)]
        public ActionResult SkillsPeriodData_AjaxPost([DataSourceRequest]DataSourceRequest request, int periodSeq, string studentRef, int? courseID, string typeOfData)
        {
            // Returns the skills period for a sequence in the selected year, with the student's
            // courses for that period attached, as one DTO. Not-found and failure states are
            // marked by the DTO's ID of -999 and by its messages, not by an error list.
            string procName = this.PathGet(_ClassName);
            HttpContext context = Helpers.SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, procName);

            // The ID starts at -1 and is replaced either by the found period or by the -999 marker
            // below.
            SkillsPeriodDTO dto = new SkillsPeriodDTO();
            dto.ID = -1;

            string staffRef1 = Cache.SystemCache.GetSelectedYear();

            // An empty selected year is passed on as it is; no missing-year check is made in this
            // action.
            SkillsPeriodsListDTO dtoList = Helpers.DataHelper.RetrieveSkillsPeriods(context, staffRef1);

            if (dtoList.Success)
            {
                dto = dtoList.GetPeriodBySeq(periodSeq);

                // A sequence not in the list gives a new DTO with ID -999; for example, periodSeq
                // 7 gives "Period Seq (7) Not Found" as its description.
                if (dto == null)
                {
                    dto = new SkillsPeriodDTO();
                    dto.ID = -999;
                    dto.DefaultDescription = string.Format("Period Seq ({0}) Not Found", periodSeq);
                }
            }
            else
            {
                // When the period list itself fails, the same -999 marker is used with the list's
                // friendly message as the description.
                dto.ID = -999;
                dto.DefaultDescription = dtoList.FriendlyMsg;
            }
            

            // Success here depends only on the period list; an unmatched sequence still reaches
            // this branch and ends as a successful DTO with ID -999.
            if (dtoList.Success)
            {
                MGRHelper.SessionParams sp = Helpers.SessionHelper.GetSessionParams(context, MGRHelper.TimeoutTypes.Summary);
                
                CourseMGR cmgr = new CourseMGR(sp);
                // The courses are loaded for the year, studentRef and periodSeq; if the load
                // fails, Courses is simply left unset and the DTO still reports success.
                CourseListDTO clist = cmgr.LoadCoursesforStudent(staffRef1, studentRef, periodSeq, true, true);
                if (clist.Success)
                {
                    dto.Courses = clist.DTOlist;
                }

                dto.Success = true;
                // There is no space in the format, so periodSeq 2 gives "Period2 Loaded".
                dto.FriendlyMsg = string.Format("Period{0} Loaded", periodSeq);
            }
            else
            {
                dto.Success = false;
                dto.ErrMsg = dtoList.ErrMsg;
                dto.FriendlyMsg = dtoList.FriendlyMsg;
            }

            if (dto.Success)
            {
                Helpers.TraceHelper.TraceNonError(context, procName, "Success: " + dto.FriendlyMsg);
            }
            else
            {
                // Failures are written both to the non-error trace and to the error trace with the
                // same text.
                string errMsg = dto.FriendlyMsg + " Error=" + dto.ErrMsg;
                Helpers.TraceHelper.TraceNonError(context, procName, errMsg);
                Helpers.TraceHelper.TraceError(context, procName, errMsg);
            }

            // JSON GET is allowed on the result even though the action accepts POST.
            return Json(dto, JsonRequestBehavior.AllowGet);
        }

        /// <summary>
        /// Copies course questions for the year selected in the cache together with the posted
        /// copyFromYear, and returns the manager's count DTO as JSON. The request must carry a
        /// valid anti-forgery token, and the caller needs admin permission.
        /// </summary>
        [ValidateAntiForgeryToken]
        [HttpPost]
        public ActionResult SkillsCopyCourseQuestions_AjaxPost(string copyFromYear)
        {
            string procName = this.PathGet(_ClassName);
            HttpContext context = Helpers.SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, procName);

            // Without admin permission, a JavaScript redirect result is returned and nothing is
            // copied.
            if (!Helpers.SecurityHelper.CheckUserAndPermission(context, this, procName, _AdminPermission))
            {
                return JavaScript(Helpers.SecurityHelper.PermissionRedirectURL(this, _AdminPermission));
            }

            string staffRef1 = Cache.SystemCache.GetSelectedYear();
            // The Maintenance timeout type is used here, as in the answer saves, rather than the
            // Summary type used by the reads.
            MGRHelper.SessionParams sp = Helpers.SessionHelper.GetSessionParams(context, MGRHelper.TimeoutTypes.Maintenance);
            SkillsQuestionsMGR sqm = new SkillsQuestionsMGR(sp);
            // The DTO is returned to the client whether or not the copy succeeded; its Success and
            // messages tell the two apart.
            SkillsCourseQuestionsCountDTO dto = sqm.CopySkillCourseQuestion(staffRef1, copyFromYear);

            if (dto.Success)
            {
                Helpers.TraceHelper.TraceNonError(context, procName, "Success: " + dto.FriendlyMsg);
            }
            else
            {
                string errMsg = dto.FriendlyMsg + " Error=" + dto.ErrMsg;
                Helpers.TraceHelper.TraceNonError(context, procName, errMsg);
                Helpers.TraceHelper.TraceError(context, procName, errMsg);
            }

            return Json(dto, JsonRequestBehavior.AllowGet);
        }

        /// <summary>
        /// GLOBAL Skills Qualification Updates
        /// </summary>
        /// <param name="request"></param>
        /// <param name="questions"></param>
        /// <returns>string</returns>
        [AcceptVerbs(HttpVerbs.Post)]
        public ActionResult SkillsQuestions_AjaxUpdate([DataSourceRequest] DataSourceRequest request, [Bind(Prefix = "models")] IEnumerable<SkillsQuestionsViewModel> questions)
        {
            // Saves the edited cross-college answers sent as Kendo batch "models". A validation
            // pass over every row runs before any write, so one rejected row stops the whole
            // batch. The write pass then saves the rows in order and stops at the first failed
            // save. On success, the delta for one student is refreshed and the
            // students-being-edited session keys are cleared.
            string procName = this.PathPost(_ClassName);
            HttpContext context = Helpers.SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, procName);

            // Staff permission is required to save; failure returns a JavaScript redirect result
            // before anything else runs.
            if (!Helpers.SecurityHelper.CheckUserAndPermission(context, this, procName, _StaffPermission))
            {
                return JavaScript(Helpers.SecurityHelper.PermissionRedirectURL(this, _StaffPermission));
            }

            BaseViewModel result = new BaseViewModel();
            // The result starts as a success, and each check below can clear it; later steps test
            // the flag so that the first failure's message is kept.
            result.IsSuccess = true;

            this.GetConnectionString();
            string sessionID = Helpers.SessionHelper.GetSessionId(context);
            int timeout = Helpers.ConfigHelper.GetDataLoadTimeoutSeconds();

            int userID = -1;
            if (result.IsSuccess)
            {
                // UserId, not StaffID, identifies the user for this save; zero or less fails with
                // the missing-staff message.
                userID = Helpers.SecurityHelper.GetUserLoginDetails(context).UserId;
                if (userID <= 0)
                {
                    result.IsSuccess = false;
                    result.FriendlyMsg = result.ErrorMsg = _MissingStaffIdMsg;
                }
            }

            string selectedYear = "";
            if (result.IsSuccess)
            {
                // The selected year is read only if the user check passed; it is needed to fetch
                // the periods used in the access check.
                selectedYear = Cache.SystemCache.GetSelectedYear();
                if (string.IsNullOrEmpty(selectedYear))
                {
                    result.IsSuccess = false;
                    result.ErrorMsg = result.FriendlyMsg =  _MissingAcademicYearMsg;
                }
            }

            // With no posted rows there is nothing to save, and the batch is reported as an error.
            if (questions == null)
            {
                result.IsSuccess = false;
                result.ErrorMsg = result.FriendlyMsg = "There are no Updates to Save";
            }
            else
            {
                SkillsPeriodsListDTO periodDTO = Helpers.DataHelper.RetrieveSkillsPeriods(context, selectedYear);

                //verify period editable (security)
                foreach (SkillsQuestionsViewModel VM in questions)
                {
                    // Passing true requires each row's period to be found and both editable flags
                    // to be set; the first row that fails stops validation, and nothing is
                    // written.
                    if (!IsSkillsPeriodAccessOk(periodDTO, VM.PeriodID, true))
                    {
                        result.IsSuccess = false;
                        result.ErrorMsg = result.FriendlyMsg = "Access to Skill Period is Denied";
                        break;
                    }
                    int studentAnswerID = -1;

                    if (VM.StudentAnswerID != null)
                    {
                        studentAnswerID = VM.StudentAnswerID.Value;
                    }

                    //verify answer supplied if comment is supplied
                    if (studentAnswerID > 0 )
                    {
                        // A comment without a grade is rejected, whether the row updates an
                        // existing answer or creates one. A GradeID of zero, or the -999 blank
                        // choice, counts as no grade, so it passes only with an empty comment.
                        if (VM.GradeOb1.GradeID <= 0 && !string.IsNullOrEmpty(VM.AnswerComment))
                        {
                            result.IsSuccess = false;
                            result.ErrorMsg = result.FriendlyMsg = "Answer is Missing for '" + VM.QuestionDescription + "'";
                            break;
                        }
                    }
                    else //CREATING...
                    {
                        if (VM.GradeOb1.GradeID <= 0 && !string.IsNullOrEmpty(VM.AnswerComment))
                        {
                            result.IsSuccess = false;
                            result.ErrorMsg = result.FriendlyMsg = "Answer is Missing for '" + VM.QuestionDescription + "'";
                            break;
                        }
                    }
                }

                // Writes start only if every row passed validation.
                if (result.IsSuccess)
                {
                    MGRHelper.SessionParams sp = Helpers.SessionHelper.GetSessionParams(context, MGRHelper.TimeoutTypes.Maintenance);
                    SkillsQuestionsMGR sMGR = new SkillsQuestionsMGR(sp);

                    string msg = "";
                    int cnt = 0;
                    // Only the first student saved is kept, since a batch from this grid holds one
                    // student's rows.
                    int last_OGP_updated = 0;
                    foreach (SkillsQuestionsViewModel VM in questions)
                    {
                        // A row with no stored answer is sent with -1 as its student answer ID.
                        int student_answerID = -1;

                        if (VM.StudentAnswerID != null)
                        {
                            student_answerID = VM.StudentAnswerID.Value;
                        }

                        // A null comment is sent as an empty string, so the manager never receives
                        // null here.
                        string cm = VM.AnswerComment;
                        if (cm == null)
                        {
                            cm = "";
                        }

                        // The first argument, false, selects cross-college questions; the course
                        // update passes true.
                        BaseDTO dto = sMGR.UpdateQuestionAnswer(false, userID, student_answerID, VM.StudentOGPID, VM.PeriodID, VM.QuestionID, VM.GradeOb1.GradeID, cm, VM.CourseID);
                        if (dto.Success)
                        {
                            if (last_OGP_updated <= 0)
                            {
                                last_OGP_updated = VM.StudentOGPID; //just record it so that we can update the delta information
                            }
                            // Only the last non-empty friendly message is kept; it is used when
                            // exactly one row was saved.
                            if (!string.IsNullOrEmpty(dto.FriendlyMsg))
                            {
                                msg = dto.FriendlyMsg;
                            }
                            cnt = cnt + 1;
                        }
                        else
                        {
                            // A failed save stops the loop at that row; rows saved earlier in this
                            // loop are not undone by this code.
                            result.IsSuccess = false;
                            result.ErrorMsg = dto.ErrMsg;
                            result.FriendlyMsg = dto.FriendlyMsg;
                            break;
                        }
                    }

                    if (result.IsSuccess)
                    {
                        // The delta refresh runs once, for the first student saved, and only when
                        // every row saved.
                        if (last_OGP_updated > 0)
                        {
                            sMGR.UpdateDeltaSkills(last_OGP_updated);
                        }
                        
                        // The session keys come from GroupsController; setting them to null drops
                        // the cached copies of the student being edited.
                        string keyVA = GroupsController._SessionKeyStudentBeingEditedVA;
                        string keyEM = GroupsController._SessionKeyStudentBeingEditedEM;

                        context.Session[keyVA] = null;
                        context.Session[keyEM] = null;

                        // For one saved row, the manager's own message is used if it gave one,
                        // otherwise "1 Cross-College Question Updated"; for three rows the message
                        // is "3 Cross-College Questions Updated".
                        if (cnt == 1)
                        {
                            if (!string.IsNullOrEmpty(msg))
                            {
                                result.SuccessMsg = msg; // this contains additional information (e.g. calc skill there)
                            }
                            else
                            {
                                result.SuccessMsg = string.Format("{0} Cross-College Question Updated", cnt);
                            }
                        }
                        else
                        {
                            result.SuccessMsg = string.Format("{0} Cross-College Questions Updated", cnt);
                        }
                    }
                }
            }
            
            // A success returns the message as a plain JSON string, not as a DataSourceResult.
            if (result.IsSuccess)
            {
                Helpers.TraceHelper.TraceNonError(context, procName, "Success: " + result.SuccessMsg);
                return Json(result.SuccessMsg);
            }

            // The failure is traced to both logs and returned as an error list with
            // ERRORTYPE=UPDATE.
            string errMsg1 = result.FriendlyMsg + " Error=" + result.ErrorMsg;
            Helpers.TraceHelper.TraceNonError(context, procName, errMsg1);
            Helpers.TraceHelper.TraceError(context, procName, errMsg1);
            List<string> errors = new List<string>()
            {
                "ERRORTYPE=UPDATE",
                "PROCNAME=" + procName,
                "FriendlyMsg=" + result.FriendlyMsg,
                "ERRORMSG=" + result.ErrorMsg
            };
            DataSourceResult dsr = new DataSourceResult { Errors = errors };
            return Json(dsr);
        }

        #region Course Questions

        /// <summary>
        /// COURSE Skills Qualification Updates
        /// </summary>
        /// <param name="request"></param>
        /// <param name="questions"></param>
        /// <returns>string</returns>
        [AcceptVerbs(HttpVerbs.Post)]
        public ActionResult SkillsCourseQuestions_AjaxUpdate([DataSourceRequest] DataSourceRequest request, [Bind(Prefix = "models")] IEnumerable<SkillsQuestionsViewModel> questions)
        {
            // Saves edited course-specific answers in the same two passes as
            // SkillsQuestions_AjaxUpdate, passing true to UpdateQuestionAnswer and using "Course
            // Question" in the success text.
            string procName = this.PathPost(_ClassName);
            HttpContext context = Helpers.SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, procName);

            if (!Helpers.SecurityHelper.CheckUserAndPermission(context, this, procName, _StaffPermission))
            {
                return JavaScript(Helpers.SecurityHelper.PermissionRedirectURL(this, _StaffPermission));
            }

            BaseViewModel result = new BaseViewModel();
            result.IsSuccess = true;

            this.GetConnectionString();
            string sessionID = Helpers.SessionHelper.GetSessionId(context);
            int timeout = Helpers.ConfigHelper.GetDataLoadTimeoutSeconds();

            int userID = -1;
            if (result.IsSuccess)
            {
                // UserId identifies the saving user; zero or less ends the request with the
                // missing-staff message.
                userID = Helpers.SecurityHelper.GetUserLoginDetails(context).UserId;
                if (userID <= 0)
                {
                    result.IsSuccess = false;
                    result.FriendlyMsg = result.ErrorMsg = _MissingStaffIdMsg;
                }
            }

            string selectedYear = "";
            if (result.IsSuccess)
            {
                // The selected year is needed for the period list used in the access check.
                selectedYear = Cache.SystemCache.GetSelectedYear();
                if (string.IsNullOrEmpty(selectedYear))
                {
                    result.IsSuccess = false;
                    result.ErrorMsg = result.FriendlyMsg = _MissingAcademicYearMsg;
                }
            }

            if (result.IsSuccess)
            {
                // Here the check for no posted rows runs only after the user and year checks have
                // passed, so an earlier message is never overwritten.
                if (questions == null)
                {
                    result.IsSuccess = false;
                    result.ErrorMsg = result.FriendlyMsg = "There are no Updates to Save";
                }
                else
                {
                    SkillsPeriodsListDTO periodDTO = Helpers.DataHelper.RetrieveSkillsPeriods(context, selectedYear);

                    //verify period editable (security)
                    foreach (SkillsQuestionsViewModel VM in questions)
                    {
                        // Every row's period must be found, editable and in an editable period
                        // before any course answer is written.
                        if (!IsSkillsPeriodAccessOk(periodDTO, VM.PeriodID, true))
                        {
                            result.IsSuccess = false;
                            result.ErrorMsg = result.FriendlyMsg = "Access to Skill Period is Denied";
                            break;
                        }
                        int studentAnswerID = -1;

                        if (VM.StudentAnswerID != null)
                        {
                            studentAnswerID = VM.StudentAnswerID.Value;
                        }

                        //verify answer supplied if comment is supplied
                        if (studentAnswerID > 0)
                        {
                            // A comment without a grade blocks the whole batch, whether the row
                            // updates an existing answer or creates one.
                            if (VM.GradeOb1.GradeID <= 0 && !string.IsNullOrEmpty(VM.AnswerComment))
                            {
                                result.IsSuccess = false;
                                result.ErrorMsg = result.FriendlyMsg = "Answer is Missing for '" + VM.QuestionDescription + "'";
                                break;
                            }
                        }
                        else //CREATING...
                        {
                            if (VM.GradeOb1.GradeID <= 0 && !string.IsNullOrEmpty(VM.AnswerComment))
                            {
                                result.IsSuccess = false;
                                result.ErrorMsg = result.FriendlyMsg = "Answer is Missing for '" + VM.QuestionDescription + "'";
                                break;
                            }
                        }
                    }

                    if (result.IsSuccess)
                    {
                        // A Maintenance timeout is used for the writes, as in the cross-college
                        // save.
                        MGRHelper.SessionParams sp = Helpers.SessionHelper.GetSessionParams(context, MGRHelper.TimeoutTypes.Maintenance);
                        SkillsQuestionsMGR sMGR = new SkillsQuestionsMGR(sp);

                        string msg = "";
                        int cnt = 0;
                        int last_OGP_updated = 0;
                        foreach (SkillsQuestionsViewModel VM in questions)
                        {
                            // A missing StudentAnswerID is sent as -1 to UpdateQuestionAnswer.
                            int studentAnswerID = -1;

                            if (VM.StudentAnswerID != null)
                            {
                                studentAnswerID = VM.StudentAnswerID.Value;
                            }

                            // A null comment is sent as an empty string.
                            string cm = VM.AnswerComment;
                            if (cm == null)
                            {
                                cm = "";
                            }

                            // The first argument, true, marks a course question; VM.CourseID comes
                            // back from the course read.
                            BaseDTO dto = sMGR.UpdateQuestionAnswer(true, userID, studentAnswerID, VM.StudentOGPID, VM.PeriodID, VM.QuestionID, VM.GradeOb1.GradeID, cm, VM.CourseID);
                            if (dto.Success)
                            {
                                if (last_OGP_updated <= 0)
                                {
                                    // The first saved row's student is kept for the single delta
                                    // refresh after the loop.
                                    last_OGP_updated = VM.StudentOGPID; //just record it so that we can update the delta information
                                }
                                if (!string.IsNullOrEmpty(dto.FriendlyMsg))
                                {
                                    msg = dto.FriendlyMsg;
                                }
                                cnt = cnt + 1;
                            }
                            else
                            {
                                // The loop stops at the first failed save, and that save's
                                // messages become the result.
                                result.IsSuccess = false;
                                result.ErrorMsg = dto.ErrMsg;
                                result.FriendlyMsg = dto.FriendlyMsg;
                                break;
                            }
                        }

                        if (result.IsSuccess)
                        {
                            if (last_OGP_updated > 0)
                            {
                                // The delta refresh runs only when every row has saved and at
                                // least one save succeeded.
                                sMGR.UpdateDeltaSkills(last_OGP_updated);
                            }

                            string keyVA = GroupsController._SessionKeyStudentBeingEditedVA;
                            string keyEM = GroupsController._SessionKeyStudentBeingEditedEM;

                            // The cached students-being-edited entries are cleared after a
                            // successful course save, as after a cross-college save.
                            context.Session[keyVA] = null;
                            context.Session[keyEM] = null;

                            // For example, one saved row without a manager message gives "1 Course
                            // Question Updated", and four rows give "4 Course Questions Updated".
                            if (cnt == 1)
                            {
                                if (!string.IsNullOrEmpty(msg))
                                {
                                    result.SuccessMsg = msg; // this contains additional information (e.g. calc skill there)
                                }
                                else
                                {
                                    result.SuccessMsg = string.Format("{0} Course Question Updated", cnt);
                                }
                            }
                            else
                            {
                                result.SuccessMsg = string.Format("{0} Course Questions Updated", cnt);
                            }
                        }
                    }
                }
            }

            // A success returns the message string as JSON.
            if (result.IsSuccess)
            {
                Helpers.TraceHelper.TraceNonError(context, procName, "Success: " + result.SuccessMsg);
                return Json(result.SuccessMsg);
            }

            // A failure is traced to both logs and returned with ERRORTYPE=UPDATE.
            string errMsg1 = result.FriendlyMsg + " Error=" + result.ErrorMsg;
            Helpers.TraceHelper.TraceNonError(context, procName, errMsg1);
            Helpers.TraceHelper.TraceError(context, procName, errMsg1);
            List<string> errors = new List<string>()
            {
                "ERRORTYPE=UPDATE",
                "PROCNAME=" + procName,
                "FriendlyMsg=" + result.FriendlyMsg,
                "ERRORMSG=" + result.ErrorMsg
            };
            DataSourceResult dsr = new DataSourceResult { Errors = errors };
            return Json(dsr);
        }

        #endregion

        #endregion

        #region Private Methods

        /// <summary>
        /// Builds the answer choices for a cross-college question. When addBlank is true, a blank
        /// choice comes first; live answers follow, plus an obsolete answer only when it is the
        /// row's current answerID. Failure is traced and then thrown as MissingDataException
        /// carrying the friendly message.
        /// </summary>
        private List<StudentGradeViewModel> RetrieveGlobalSkillsAnswers(HttpContext context, int questionID, int answerTypeID, int? answerID, bool addBlank = true)
        {
            string procName = this.PathGet(_ClassName);

            BaseViewModel result = new BaseViewModel();
            List<StudentGradeViewModel> VMlist = new List<StudentGradeViewModel>();

            // A questionID of zero or less fails with "Missing ID Value" and throws without a
            // database call.
            if (questionID > 0)
            {
                this.GetConnectionString();
                string staffRef1 = Cache.SystemCache.GetSelectedYear();

                // The year is checked before loading, although the answers are fetched by
                // questionID alone; the year appears only in the success message.
                if (string.IsNullOrEmpty(staffRef1))
                {
                    result.IsSuccess = false;
                    result.ErrorMsg = "Missing Academic Year";
                    result.FriendlyMsg = "Missing Academic Year";
                }
                else
                {
                    MGRHelper.SessionParams sp = Helpers.SessionHelper.GetSessionParams(context, MGRHelper.TimeoutTypes.Summary);
                    SkillsQuestionsMGR smgr = new SkillsQuestionsMGR(sp);
                    SkillsAnswersListDTO dtolist = smgr.LoadSkillsAnswers(questionID);

                    if (dtolist.Success)
                    {
                        // The blank choice uses GradeID -999, so selecting it without a comment
                        // sends -999 to UpdateQuestionAnswer, and selecting it with a comment is
                        // rejected by the update validation.
                        if (addBlank) //this is to handle delete values => See *DB notes
                        {
                            StudentGradeViewModel sg = new StudentGradeViewModel();
                            sg.GradeID = -999; // changed from 0 (See DB notes) is to handle the deletion
                            sg.GradeName = "";
                            sg.DisplayGradeName = "";
                            sg.Points = 0;
                            sg.L2Points = "";
                            VMlist.Add(sg);
                        }

                        foreach (SkillsAnswerDTO dto in dtolist.DTOlist)
                        {
                            bool Include = false;

                            // An obsolete answer is kept only when it equals the non-null,
                            // positive answerID. For example, with answers 5 (obsolete) and 6,
                            // answerID 5 gives blank, "5 [Obsolete]" and 6, while answerID 6 gives
                            // blank and 6.
                            if (dto.IsObsolete)
                            {
                                if (answerID != null && answerID > 0 && answerID == dto.ID)
                                {
                                    Include = true;
                                }
                            }
                            else
                            {
                                Include = true;
                            }

                            if (Include)
                            {
                                StudentGradeViewModel sg = new StudentGradeViewModel();
                                sg.GradeID = dto.ID;
                                sg.GradeName = dto.Description;
                                sg.DisplayGradeName = dto.Description;
                                // Both the stored name and the display name get the suffix, so the
                                // drop-down and the selected value show the same text.
                                if (dto.IsObsolete)
                                {
                                    sg.GradeName = sg.GradeName + " [Obsolete]";
                                    sg.DisplayGradeName = sg.DisplayGradeName + " [Obsolete]";
                                }
                                VMlist.Add(sg);
                            }
                        }

                        result.IsSuccess = true;
                        result.SuccessMsg = string.Format("{0} StudentGrades Loaded (Year={1})", VMlist.Count(), staffRef1);
                    }
                    else
                    {
                        result.IsSuccess = false;
                        result.ErrorMsg = dtolist.ErrMsg;
                        result.FriendlyMsg = dtolist.FriendlyMsg;
                    }
                }
            }
            else
            {
                result.IsSuccess = false;
                result.ErrorMsg = result.FriendlyMsg = "Missing ID Value";
            }

            // Every failure path ends here with a trace and then a MissingDataException, so
            // callers get either a list or an exception.
            if (!result.IsSuccess)
            {
                Helpers.TraceHelper.TraceNonError(context, procName, "Error: " + result.ErrorMsg);
                throw new MissingDataException(result.FriendlyMsg);
            }

            return VMlist;
        }

        /// <summary>
        /// Works in the same way as RetrieveGlobalSkillsAnswers, but takes its choices from
        /// LoadSkillsCourseAnswers for course questions.
        /// </summary>
        private List<StudentGradeViewModel> RetrieveCourseSkillsAnswers(HttpContext context, int questionID, int answerTypeID, int? answerID, bool addBlank = true)
        {
            string procName = this.PathGet(_ClassName);

            BaseViewModel result = new BaseViewModel();
            List<StudentGradeViewModel> VMlist = new List<StudentGradeViewModel>();

            if (questionID > 0)
            {
                this.GetConnectionString();
                string staffRef1 = Cache.SystemCache.GetSelectedYear();

                if (string.IsNullOrEmpty(staffRef1))
                {
                    result.IsSuccess = false;
                    result.ErrorMsg = "Missing Academic Year";
                    result.FriendlyMsg = "Missing Academic Year";
                }
                else
                {
                    MGRHelper.SessionParams sp = Helpers.SessionHelper.GetSessionParams(context, MGRHelper.TimeoutTypes.Summary);
                    SkillsQuestionsMGR smgr = new SkillsQuestionsMGR(sp);
                    // The course answers are loaded by questionID alone, in the same way as the
                    // cross-college answers.
                    SkillsAnswersListDTO dtolist = smgr.LoadSkillsCourseAnswers(questionID);

                    if (dtolist.Success)
                    {
                        if (addBlank )//this is to handle delete values => See *DB notes
                        {
                            StudentGradeViewModel sg = new StudentGradeViewModel();
                            sg.GradeID = -999; // changed from 0 (See DB notes) is to handle the deletion
                            sg.GradeName = "";
                            sg.DisplayGradeName = "";
                            sg.Points = 0;
                            sg.L2Points = "";
                            VMlist.Add(sg);
                        }

                        foreach (SkillsAnswerDTO dto in dtolist.DTOlist)
                        {
                            bool Include = false;

                            // The obsolete rule is the same: an obsolete course answer appears
                            // only when it is the row's current positive answerID.
                            if (dto.IsObsolete)
                            {
                                if (answerID != null && answerID > 0 && answerID == dto.ID)
                                {
                                    Include = true;
                                }
                            }
                            else
                            {
                                Include = true;
                            }

                            if (Include)
                            {
                                StudentGradeViewModel sg = new StudentGradeViewModel();
                                sg.GradeID = dto.ID;
                                sg.GradeName = dto.Description;
                                sg.DisplayGradeName = dto.Description;
                                if (dto.IsObsolete)
                                {
                                    sg.GradeName = sg.GradeName + " [Obsolete]";
                                    sg.DisplayGradeName = sg.DisplayGradeName + " [Obsolete]";
                                }
                                VMlist.Add(sg);
                            }
                        }

                        result.IsSuccess = true;
                        result.SuccessMsg = string.Format("{0} StudentGrades Loaded (Year={1})", VMlist.Count(), staffRef1);
                    }
                    else
                    {
                        result.IsSuccess = false;
                        result.ErrorMsg = dtolist.ErrMsg;
                        result.FriendlyMsg = dtolist.FriendlyMsg;
                    }
                }
            }
            else
            {
                result.IsSuccess = false;
                result.ErrorMsg = result.FriendlyMsg = "Missing ID Value";
            }

            if (!result.IsSuccess)
            {
                Helpers.TraceHelper.TraceNonError(context, procName, "Error: " + result.ErrorMsg);
                // As in the cross-college helper, a failure is traced and then thrown as
                // MissingDataException carrying the friendly message.
                throw new MissingDataException(result.FriendlyMsg);
            }

            return VMlist;
        }

        /// <summary>
        /// Builds the "Last Updated by" text for a question row. An empty updatedBy gives an empty
        /// string; a missing time gives only the updater; otherwise the date comes from
        /// ToOnegradeDateString and the time from ToShortTimeString. For example, updater "u1" with
        /// name "N" gives "Last Updated by: u1 (N) &lt;date&gt; &lt;time&gt;".
        /// </summary>
        private static string GetLastUpdatedMsg(string updatedBy, DateTime? updatedWhen, string updatedName)
        {
            string result = "";

            if (!string.IsNullOrEmpty(updatedBy))
            {
                // Without a timestamp, the updater's name is left out even when it is known.
                if (updatedWhen == null)
                {
                    result = "Last Updated by: " + updatedBy;
                }
                else
                {
                    // Convert.ToDateTime receives the boxed non-null value and returns the same
                    // DateTime.
                    DateTime d = Convert.ToDateTime(updatedWhen);

                    // An empty updatedName drops the parentheses, giving "Last Updated by: u1
                    // <date> <time>".
                    if (string.IsNullOrEmpty(updatedName))
                    {
                        result = "Last Updated by: " + updatedBy + " " + d.ToOnegradeDateString() + " " + d.ToShortTimeString();
                    }
                    else
                    {
                        result = "Last Updated by: " + updatedBy + " (" + updatedName + ") " + d.ToOnegradeDateString() + " " + d.ToShortTimeString();
                    }
                }
            }

            return result;
        }

        /// <summary>
        /// Decides whether a period may be read, or edited when checkEditable is true. The result
        /// is false whenever skills are not allowed in the data cache. For a positive ID, the
        /// period must be found in periodDTO; a null periodDTO or an ID not in the list gives
        /// false.
        /// </summary>
        private static bool IsSkillsPeriodAccessOk(SkillsPeriodsListDTO periodDTO, int periodID, bool checkEditable)
        {
            bool result = false;
            // The skills-allowed switch is checked first, so disabling skills denies every read
            // and save that goes through this method.
            if (Cache.DataCache.Skills.IsSkillsAllowed())
            {
                if (periodID > 0)
                {
                    if (periodDTO != null)
                    {
                        // The list is scanned in order and the first period with the matching ID
                        // decides the result.
                        foreach (SkillsPeriodDTO dto in periodDTO.DTOlist)
                        {
                            if (dto.ID == periodID)
                            {
                                // For edits, the period needs both IsEditable and IsPeriodEditable
                                // to be true; either flag being false denies the save.
                                if (checkEditable)
                                {
                                    if (dto.IsEditable && dto.IsPeriodEditable)
                                    {
                                        result = true;
                                    }
                                }
                                else
                                {
                                    result = true;
                                }

                                // The loop stops at the first match, so a later period with a
                                // duplicate ID is never examined.
                                break;
                            }
                        }
                    }
                }
                else
                {
                    result = true;
                }
            }

            return result;
        }

        #endregion
    }
}
