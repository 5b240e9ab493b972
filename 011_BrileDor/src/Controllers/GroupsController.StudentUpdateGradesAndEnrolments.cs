/*
 * Serves the Kendo grid AJAX calls that read and save students' grades and notes: it loads the VA
 * student list for a group, course, learning aim, department or student and saves edited VA rows.
 * It also returns single-student grade rows, start grades, EM per-student reporting rows and EM
 * enrolment rows. Most actions call SessionHelper.PerformInitFunctions first and then check a
 * permission. They collect their outcome in a BaseViewModel and return either grid JSON or a
 * DataSourceResult whose Errors hold key=value strings. The VA student list is cached in session
 * between reads and cleared after a successful save, and the enrolment read filters an EM list
 * that some other action has stored in session.
 */
using Kendo.Mvc.Extensions;
using Kendo.Mvc.UI;

using TC.DAL.DataMGT;
using TC.DAL.DataMGT.DTO;
using static TC.DAL.Utils.OGWPermission;
using TC.DALHelpers;
using static TC.DALHelpers.MGRHelper;
using DTO = TC.DAL.DataMGT.DTO;

using BrileDor.BL.Extensions;
using BrileDor.Cache;
using BrileDor.Helpers;
using BrileDor.Models;


using System;
using System.Collections;
using System.Collections.Generic;
using System.Diagnostics.CodeAnalysis;
using System.Linq;
using System.Web;
using System.Web.Mvc;

namespace BrileDor.Controllers
{
    /// <summary>
    /// IMPORTANT NOTE
    /// Kendo UI Grids are used for data input tables.
    /// The grids need their data incoming to match the code names required by the grid objects - UGHH!!!
    /// </summary>
    public partial class GroupsController : Controller
    {
        #region AJAX - student data
        //----------------------------------------------------------------------
        // VA - AJAX - grades and notes for all the students in a group
        [AcceptVerbs(HttpVerbs.Post)]
        public ActionResult VAGroupStudents_AjaxUpdate([DataSourceRequest] DataSourceRequest request,
                                                        [Bind(Prefix = "models")] IEnumerable<StudentGridViewModel> students, int groupID)
        {

            // procName is built from the controller path and _ClassName; it is the name under
            // which permission checks and trace entries are recorded for this request.
            string procName = ControllerExtensions.PathPost(this, _ClassName);
            // Initialisation has to run before the permission check and any session access,
            // because the HttpContext it returns is what all later steps read from and write to.
            HttpContext context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, procName, true);
            
            // This action saves data, so it requires staff permission no matter which student mode
            // is stored in session.
            if (!SecurityHelper.CheckUserAndPermission(context, this, procName, _StaffPermission))
            {
                // On a permission failure the grid's AJAX call gets a JavaScript result carrying
                // the redirect, not the JSON shapes returned below.
                return JavaScript(SecurityHelper.PermissionRedirectURL(this, _StaffPermission));
            }
            
            // The model starts as successful. The staff-ID and year stages, and then the save
            // stage, run only while IsSuccess is still true, so the first of those stages to fail
            // decides the message.
            BaseViewModel model = new BaseViewModel();
            model.IsSuccess = true;

            // This one manager, built with COURSE timeout session parameters, performs the delete,
            // the per-student saves and the regeneration below.
            TeachingGroupsMGR mgr = new TeachingGroupsMGR(SessionHelper.GetSessionParams(context, MGRHelper.TimeoutTypes.COURSE));

            // These defaults stay in place only if the staff lookup fails, and in that case the
            // save stage never runs.
            int staffID = -1;
            string thisUserName = "";

            if (model.IsSuccess)
            {
                // Get Staff ID and UserName
                DTO.UserDetsDTO userDets = SecurityHelper.GetUserLoginDetails(context);
                // The staff ID comes from the logged-in user's details as a string; an empty value
                // fails the request with _MissingStaffIdMsg.
                string staffIDstring = userDets.StaffID;
                if (String.IsNullOrEmpty(staffIDstring))
                {
                    model.IsSuccess = false;
                    model.ErrorMsg = _MissingStaffIdMsg;
                    model.FriendlyMsg = _MissingStaffIdMsg;
                }
                else
                {
                    // Convert.ToInt32 throws a FormatException if the stored staff ID is not
                    // numeric.
                    staffID = Convert.ToInt32(staffIDstring);
                    thisUserName = userDets.UserName;
                }
            }

            string year = "";
            if (model.IsSuccess)
            {
                // The selected academic year is required here because the regeneration step after
                // saving is scoped to it.
                year = SystemCache.GetSelectedYear();
                if (String.IsNullOrEmpty(year))
                {
                    model.IsSuccess = false;
                    model.ErrorMsg = model.FriendlyMsg = _MissingAcademicYearMsg;
                }
            }

            // Field Size Validation - before checking values in database
            int gradeLen = 20;
            // The maximum lengths are 20 characters for each grade and 1024 for each note. They
            // are checked here so that an oversized value is reported with a readable message
            // before anything reaches the database.
            int notesLen = 1024;
            // The placeholder word is later swapped for the field's label. For example, a
            // 25-character Grade 3 gives "'Grade 3' exceeds maximumm length of 20".
            string errGradeFormat = "GRADE_ID exceeds maximumm length of " + gradeLen.ToString();
            string errNotesFormat = "NOTE_ID exceeds maximumm length of " + notesLen.ToString();

            List<DTO.StudentDTO> editedStudents = new List<DTO.StudentDTO>();
            // students is null when nothing was bound under the "models" prefix of the posted
            // form, and that case fails with "Invalid Student Data".
            if (students != null)
            {
                foreach (BrileDor.Models.StudentGridViewModel student in students)
                {
                    // Validate Param 1
                    string fieldErr = "";
                    // Each grid row is converted to a StudentDTO with "VA" as the first argument,
                    // and the length checks below run on the converted DTO.
                    DTO.StudentDTO dbStudent = StudentGridViewModel.CopyViewModelToDTO("VA", student);

                    // Grade Field Size
                    if (dbStudent.Grade1.Length > gradeLen)
                    {
                        // The else-if chain stops at the first oversized field, in the order Grade
                        // 1 to Grade 12 and then Note 1 to Note 12. So only one error is reported
                        // per student even if several fields are too long.
                        fieldErr = errGradeFormat.Replace("GRADE_ID", "'Grade 1'");
                    }
                    else
                    if (dbStudent.Grade2.Length > gradeLen)
                    {
                        fieldErr = errGradeFormat.Replace("GRADE_ID", "'Grade 2'");
                    }
                    else
                    if (dbStudent.Grade3.Length > gradeLen)
                    {
                        fieldErr = errGradeFormat.Replace("GRADE_ID", "'Grade 3'");
                    }
                    else
                    if (dbStudent.Grade4.Length > gradeLen)
                    {
                        fieldErr = errGradeFormat.Replace("GRADE_ID", "'Grade 4'");
                    }
                    else
                    if (dbStudent.Grade5.Length > gradeLen)
                    {
                        fieldErr = errGradeFormat.Replace("GRADE_ID", "'Grade 5'");
                    }
                    else
                    if (dbStudent.Grade6.Length > gradeLen)
                    {
                        fieldErr = errGradeFormat.Replace("GRADE_ID", "'Grade 6'");
                    }
                    else
                    if (dbStudent.Grade7.Length > gradeLen)
                    {
                        fieldErr = errGradeFormat.Replace("GRADE_ID", "'Grade 7'");
                    }
                    else
                    if (dbStudent.Grade8.Length > gradeLen)
                    {
                        fieldErr = errGradeFormat.Replace("GRADE_ID", "'Grade 8'");
                    }
                    else
                    if (dbStudent.Grade9.Length > gradeLen)
                    {
                        fieldErr = errGradeFormat.Replace("GRADE_ID", "'Grade 9'");
                    }
                    else
                    if (dbStudent.Grade10.Length > gradeLen)
                    {
                        fieldErr = errGradeFormat.Replace("GRADE_ID", "'Grade 10'");
                    }
                    else
                    if (dbStudent.Grade11.Length > gradeLen)
                    {
                        fieldErr = errGradeFormat.Replace("GRADE_ID", "'Grade 11'");
                    }
                    else
                    if (dbStudent.Grade12.Length > gradeLen)
                    {
                        fieldErr = errGradeFormat.Replace("GRADE_ID", "'Grade 12'");
                    }
                    // Notes Field Size
                    else
                    if (dbStudent.Notes1.Length > notesLen)
                    {
                        // Notes are checked only when all twelve grades fit within the grade
                        // limit, because the note checks continue the same else-if chain.
                        fieldErr = errNotesFormat.Replace("NOTE_ID", "'Note 1'");
                    }
                    else
                    if (dbStudent.Notes2.Length > notesLen)
                    {
                        fieldErr = errNotesFormat.Replace("NOTE_ID", "'Note 2'");
                    }
                    else
                    if (dbStudent.Notes3.Length > notesLen)
                    {
                        fieldErr = errNotesFormat.Replace("NOTE_ID", "'Note 3'");
                    }
                    else
                    if (dbStudent.Notes4.Length > notesLen)
                    {
                        fieldErr = errNotesFormat.Replace("NOTE_ID", "'Note 4'");
                    }
                    else
                    if (dbStudent.Notes5.Length > notesLen)
                    {
                        fieldErr = errNotesFormat.Replace("NOTE_ID", "'Note 5'");
                    }
                    else
                    if (dbStudent.Notes6.Length > notesLen)
                    {
                        fieldErr = errNotesFormat.Replace("NOTE_ID", "'Note 6'");
                    }
                    else
                    if (dbStudent.Notes7.Length > notesLen)
                    {
                        fieldErr = errNotesFormat.Replace("NOTE_ID", "'Note 7'");
                    }
                    else
                    if (dbStudent.Notes8.Length > notesLen)
                    {
                        fieldErr = errNotesFormat.Replace("NOTE_ID", "'Note 8'");
                    }
                    else
                    if (dbStudent.Notes9.Length > notesLen)
                    {
                        fieldErr = errNotesFormat.Replace("NOTE_ID", "'Note 9'");
                    }
                    else
                    if (dbStudent.Notes10.Length > notesLen)
                    {
                        fieldErr = errNotesFormat.Replace("NOTE_ID", "'Note 10'");
                    }
                    else
                    if (dbStudent.Notes11.Length > notesLen)
                    {
                        fieldErr = errNotesFormat.Replace("NOTE_ID", "'Note 11'");
                    }
                    else
                    if (dbStudent.Notes12.Length > notesLen)
                    {
                        fieldErr = errNotesFormat.Replace("NOTE_ID", "'Note 12'");
                    }
                    // Fail on Test Error
                    if (dbStudent.Notes1.ToUpper() == "TEST ERROR")
                    {
                        // If Note 1 equals "test error" in any letter case, this message replaces
                        // any size error found above. The request then fails and the save stage is
                        // skipped, so none of the posted rows are written.
                        fieldErr = "This is a test error message - no data has been saved";
                    }

                    // Only rows that passed every check are collected for saving.
                    if (String.IsNullOrEmpty(fieldErr))
                    {
                        editedStudents.Add(dbStudent);
                    }
                    else
                    {
                        model.IsSuccess = false;
                        model.ErrorMsg = model.FriendlyMsg = fieldErr;
                        // The loop stops at the first invalid student. Rows collected before it
                        // are not saved either, because IsSuccess is now false and the save stage
                        // checks it.
                        break;
                    }
                }
            }
            else
            {
                // Null student data fails the request even when the staff and year checks passed.
                model.IsSuccess = false;
                model.ErrorMsg = model.FriendlyMsg = "Invalid Student Data";
            }

            if (model.IsSuccess)
            {
                // An empty posted collection gets past validation but fails here with "No Student
                // data to Save".
                if (editedStudents.Count > 0)
                {
                    // Clear Previous Save for the Staff-Course
                    BaseDTO rsltDelete = mgr.DeleteWebSave("VA", staffID);

                    // Save to Database
                    bool postSaveFunctions = false;
                    // The preceding DeleteWebSave call removes this staff member's earlier VA web
                    // save. After that, each validated student is written one at a time with the
                    // staff ID.
                    foreach (DTO.StudentDTO editedStudent in editedStudents)
                    {
                        // Save Each Grade/Note Update
                        BaseDTO rsltEdit = mgr.SaveStudentGradesNotesVA(staffID, editedStudent);
                        // On the first failed save the loop stops, and that save's messages become
                        // the response. Students saved before it remain saved.
                        if (!rsltEdit.Success)
                        {
                            model.IsSuccess = false;
                            model.ErrorMsg = rsltEdit.ErrMsg;
                            model.FriendlyMsg = rsltEdit.FriendlyMsg;
                            break;
                        }
                        else
                        {
                            // This flag becomes true once at least one student has been saved, and
                            // it stays true even if a later save fails.
                            postSaveFunctions = true;
                        }
                    }

                    // Re-Generate Reporting Data if any changes were made
                    if (postSaveFunctions)
                    {
                        // Regeneration runs whenever any save succeeded, including when a later
                        // save failed. It uses the academic year and the current user's name, and
                        // if it fails, its messages replace any earlier ones.
                        BaseDTO rsltComparedToPreviousB = mgr.RegenerateStudentDataVA(year, thisUserName);
                        if (!rsltComparedToPreviousB.Success)
                        {
                            model.IsSuccess = false;
                            model.ErrorMsg = rsltComparedToPreviousB.ErrMsg;
                            model.FriendlyMsg = rsltComparedToPreviousB.FriendlyMsg;
                        }
                    }

                    // After a fully successful save the cached VA list in session is set to null,
                    // so the next VASkillsStudents_AjaxRead reloads from the database and shows
                    // the saved values.
                    if (model.IsSuccess)
                    {
                        // Successfully Saved so clear Session Cache
                        context.Session[_SessionKeyStudentBeingEditedVA] = null;

                        // The message wording depends on the count: one row gives "1 Record
                        // Updated", and three rows give "3 Record(s) Updated".
                        if (editedStudents.Count == 1)
                        {
                            model.SuccessMsg = $"{editedStudents.Count} Record Updated";
                        }
                        else
                        {
                            model.SuccessMsg = $"{editedStudents.Count} Record(s) Updated";
                        }
                    }
                }
                else
                {
                    model.IsSuccess = false;
                    model.ErrorMsg = model.FriendlyMsg = "No Student data to Save";
                }
            }

            if (model.IsSuccess)
            {
                // On success the JSON body is just the success message string, not a grid data
                // result.
                TraceHelper.TraceNonError(context, procName, $"Success: {model.SuccessMsg}");
                return Json(model.SuccessMsg);
            }
            else
            {
                // The friendly and technical messages are joined for tracing. For example, a null
                // post gives "Invalid Student Data Error=Invalid Student Data".
                string combErrMsg = model.FriendlyMsg + " Error=" + model.ErrorMsg;
                // The same combined text is written both as a non-error trace and as an error
                // trace.
                TraceHelper.TraceNonError(context, procName, combErrMsg);
                TraceHelper.TraceError(context, procName, combErrMsg);

                // The errors are key=value strings. ERRORTYPE=UPDATE marks a failed save, while
                // the read actions below use ERRORTYPE=AJAX.
                List<string> myErrors = new List<string>
                    {
                        "ERRORTYPE=UPDATE",
                        $"PROCNAME={procName}",
                        $"FriendlyMsg={model.FriendlyMsg}",
                        $"ERRORMSG={model.ErrorMsg}",
                    };
                // The strings are placed in DataSourceResult.Errors, where the Kendo data source
                // on the client looks for errors.
                DataSourceResult errResult = new DataSourceResult
                {
                    Errors = myErrors
                };
                return Json(errResult);
            }
        }

        //----------------------------------------------------------------------
        // VA - AJAX - Get control heights that match skills in the group and populate skills header
        public ActionResult VASkillsStudents_AjaxRead([DataSourceRequest] DataSourceRequest request, int groupID)
        {
            // Reads the VA grid rows for the current student mode and caches the loaded list in
            // session so later reads reuse it.
            string procName = ControllerExtensions.PathGet(this, _ClassName);

            HttpContext context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, procName, true);
           
            // The student mode is taken from session. When it is missing it defaults to "GROUP".
            object studentsMode = context.Session["STUDENTS_MODE_EMVA"];
            if (studentsMode == null)
            {
                studentsMode = "GROUP";
            }
            // The mode is upper-cased, so every mode comparison below ignores letter case.
            string modeValue = studentsMode.ToString().ToUpper();
            // Student modes need student permission, and every other mode needs staff permission.
            if (SystemHelper.IsStudentMode(modeValue))
            {
                if (!SecurityHelper.CheckUserAndPermission(context, this, procName, _StudentPermission))
                {
                    return JavaScript(SecurityHelper.PermissionRedirectURL(this, _StudentPermission));
                }
            }
            else
            {
                if (!SecurityHelper.CheckUserAndPermission(context, this, procName, _StaffPermission))
                {
                    return JavaScript(SecurityHelper.PermissionRedirectURL(this, _StaffPermission));
                }
            }


            // IsSuccess is set on each path below, apart from a GROUP-mode request with no group,
            // which only sets it to false.
            BaseViewModel model = new BaseViewModel();
            List<StudentGridViewModel> students = new List<StudentGridViewModel>();
            
            string connStr = ControllerExtensions.GetConnectionString(this);

            string year = SystemCache.GetSelectedYear();
            if (String.IsNullOrEmpty(year))
            {
                model.IsSuccess = false;
                model.ErrorMsg = model.FriendlyMsg = _MissingAcademicYearMsg;
            }
            else
            {
                // All six managers share one set of session parameters built with the ACADEMICYEAR
                // timeout.
                SessionParams sessionParams = SessionHelper.GetSessionParams(context, MGRHelper.TimeoutTypes.ACADEMICYEAR);

                TeachingGroupsMGR mgr = new TeachingGroupsMGR(sessionParams);
                CourseMGR courseMgr = new CourseMGR(sessionParams);
                LearningAimMGR learnMgr = new LearningAimMGR(sessionParams);
                DepartmentMGR deptMgr = new DepartmentMGR(sessionParams);
                StudentMGR stuMgr = new StudentMGR(sessionParams);
                GradesMGR gradesMGR = new GradesMGR(sessionParams);

                // The maximum student count is passed to every loader except the single-student
                // loader.
                int maxStudents = SystemSettingsHelper.GetMaxStudentsAllowed();

                string groupCode = "";
                int courseID = -1;
                DTO.TeachingGroupDTO group = new DTO.TeachingGroupDTO();
                // When a positive group ID is given, the group is loaded, and its code and course
                // ID feed the GROUP and COURSE loaders below.
                if (groupID > 0)
                {
                    group = mgr.LoadGroupForID(year, groupID);
                    groupCode = group.GroupCode;
                    courseID = group.CourseID;
                    string courseCode = group.CourseCode;
                }
                else
                {
                    // With no group ID, a placeholder group with ID -1 is marked successful, so
                    // the non-group modes can still load. courseID stays -1 in this case.
                    group.GroupID = -1; // Course will be loaded if required
                    group.Success = true; // Valid Success - no Group Selected
                    groupCode = ""; // All Groups
                }

                // If loading the group fails, the response uses the missing-academic-year message.
                if (group.Success)
                {
                    DTO.StudentListDTO apiret = null;

                    // Read Student from Session Cache
                    Object thisStudentsV = context.Session[_SessionKeyStudentBeingEditedVA];
                    // A cached list is used whatever the current mode or group ID, until a
                    // successful save clears it. When there is no cached list, the loaded result,
                    // even a null one, is stored back under the same key.
                    if (thisStudentsV == null)
                    {
                        // The cargo string from session (an empty string when missing) is the
                        // selector passed to the course, learning-aim, department and student
                        // loaders.
                        Object thisCargoV = context.Session["STUDENTS_CARGO_EMVA"];
                        if (thisCargoV == null)
                        {
                            thisCargoV = "";
                        }
                        string thisCargo = thisCargoV.ToString();
                        if (modeValue == "GROUP")
                        {
                            // GROUP mode without a real group fails with _MissingGroupIDMsg and
                            // loads nothing, so apiret stays null.
                            if (group.GroupID < 0)
                            {
                                model.IsSuccess = false;
                                model.ErrorMsg = model.FriendlyMsg = _MissingGroupIDMsg;
                            }
                            else
                            {
                                apiret = mgr.LoadStudentsForGroupVA(year, groupCode, groupID, maxStudents);
                            }
                        }
                        else if (modeValue == "COURSE")
                        {
                            // The course loader gets both the cargo string and the course ID taken
                            // from the loaded group, which is -1 when no group was given.
                            apiret = courseMgr.LoadStudentsForCourseVA(year, thisCargo, courseID, maxStudents);
                        }
                        else if (modeValue == "LEARN")
                        {
                            apiret = learnMgr.LoadStudentsForLearningAimVA(year, thisCargo, maxStudents);
                        }
                        else if (modeValue == "DEPT" || modeValue == "DEPARTMENT")
                        {
                            // "DEPT" and "DEPARTMENT" are treated the same, and the department
                            // loader is told explicitly that the product is "VA".
                            apiret = deptMgr.LoadStudentsForDepartment(year, "VA", thisCargo, maxStudents);
                        }
                        else if (modeValue.Contains("STUDENT"))
                        {
                            // Contains matches any mode with "STUDENT" anywhere in it. This branch
                            // is tested last, so a mode equal to one of the earlier values never
                            // reaches it.
                            apiret = stuMgr.LoadStudentsForStudentVA(year, thisCargo);
                        }

                        // Save to Session Cache
                        context.Session[_SessionKeyStudentBeingEditedVA] = apiret;

                    }
                    else
                    {
                        // The session object is cast back to the StudentListDTO that an earlier
                        // read stored.
                        apiret = (DTO.StudentListDTO)thisStudentsV;
                    }

                    if (apiret != null && apiret.Success)
                    {
                        students = StudentGridViewModel.CopyDatabaseToViewModel(apiret.DTOlist);
                        model.IsSuccess = true;
                        // For example, 25 loaded rows give "25 Students Loaded (Year=" followed by
                        // the selected year string and a closing parenthesis.
                        model.SuccessMsg = string.Format("{0} Students Loaded (Year={1})", students.Count(), year);
                    }
                    else if (apiret != null)
                    {
                        model.IsSuccess = false;
                        model.ErrorMsg = apiret.ErrMsg;
                        model.FriendlyMsg = apiret.FriendlyMsg;
                    }
                    else
                    {
                        // A null result, from an unrecognised mode or GROUP mode without a group,
                        // fails with no further message set.
                        model.IsSuccess = false;
                    }
                }
                else
                {
                    model.IsSuccess = false;
                    model.ErrorMsg = model.FriendlyMsg = _MissingAcademicYearMsg;
                }
            }

            if (model.IsSuccess)
            {
                TraceHelper.TraceNonError(context, procName, $"Success: {model.SuccessMsg}");
                // ToDataSourceResult applies the paging, sorting and filtering in the grid's
                // request to the converted rows.
                JsonResult newResult = Json(students.ToDataSourceResult(request));
                // Increase json serialization limit
                newResult.MaxJsonLength = int.MaxValue;
                return newResult;
            }
            else
            {
                // Only the technical message is written to the trace on this path, and no
                // error-level trace is written.
                TraceHelper.TraceNonError(context, procName, $"Error: {model.ErrorMsg}");

                List<string> myErrors = new List<string>
                    {
                        "ERRORTYPE=AJAX",
                        $"PROCNAME={procName}",
                        $"FriendlyMsg={model.FriendlyMsg}",
                        $"ERRORMSG={model.ErrorMsg}",
                    };
                DataSourceResult errResult = new DataSourceResult
                {
                    Errors = myErrors
                };
                return Json(errResult);
            }
        }

        //---------------------------------------------------------------------
        public ActionResult StudentGrades_AjaxRead(string rowType, string gradeType = "", int ID = -1)
        {
            // Returns grade rows for one record, choosing the VA or EM retrieval from rowType.
            string procName = ControllerExtensions.PathGet(this, _ClassName);
            HttpContext context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, procName, true);
            
            // 19Nov21: Return Empty row (to tempory fix "Load More" error because there is no record to update
            if (ID > 0)
            {
                // rowType is compared case-insensitively. Any value other than "VA" goes to the EM
                // retrieval.
                if (rowType.ToUpper() == "VA")
                {
                    // Both retrievals receive the same context, rowType and ID, and true as their
                    // last argument.
                    return Json(RetrieveStudentGradesVA(context, rowType, ID, true), JsonRequestBehavior.AllowGet);
                }
                else
                {
                    return Json(RetrieveStudentGradesEM(context, rowType, ID, true), JsonRequestBehavior.AllowGet);
                }
            }
            else
            {
                // With an ID of zero or less, including the default -1 when none is passed, an
                // empty JSON array is returned.
                List<StudentGradeViewModel>blnk = new List<StudentGradeViewModel>();
                // JsonRequestBehavior.AllowGet is needed because MVC refuses to return JSON to a
                // GET request without it.
                return Json(blnk, JsonRequestBehavior.AllowGet);
            }
        }

        //---------------------------------------------------------------------
        public ActionResult StartGrades_AjaxRead()
        {
            string procName = ControllerExtensions.PathGet(this, _ClassName);
            HttpContext context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, procName, true);
            
            // The start grades come entirely from RetrieveStStartGradesEM, passed true, and are
            // returned to GET requests.
            return Json(RetrieveStStartGradesEM(context, true), JsonRequestBehavior.AllowGet);
        }
        #endregion
        #region AJAX - reporting by student
        //----------------------------------------------------------------------
        // EM - AJAX - populate statements notes etc over all the study programmes for a single student
        //      as a seperate student grid (with no saving) accessed by a dialog
        public ActionResult EMReportingByStudent_AjaxRead([DataSourceRequest] DataSourceRequest request,
                                                            string productType, string mode, int groupID, int courseID,
                                                            string learningAimRef, string deptName)
        {
            // Builds a read-only grid of unique EM students for one product type, across a group,
            // course, learning aim or department chosen by mode.
            string procName = ControllerExtensions.PathGet(this, _ClassName);
            HttpContext context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, procName, true);

            // Staff permission is required here, whatever the student mode stored in session.
            if (!SecurityHelper.CheckUserAndPermission(context, this, procName, _StaffPermission))
            {
                return JavaScript(SecurityHelper.PermissionRedirectURL(this, _StaffPermission));
            }            

            BaseViewModel model = new BaseViewModel();
            List<StudentGridViewModel> students = new List<StudentGridViewModel>();

            string year = SystemCache.GetSelectedYear();
            if (String.IsNullOrEmpty(year))
            {
                model.IsSuccess = false;
                model.ErrorMsg = model.FriendlyMsg = _MissingAcademicYearMsg;
            }
            else
            {
                // A missing academic year stops the loading below and returns an error result.
                model.IsSuccess = true;
            }


            if (model.IsSuccess)
            {

                // These managers share session parameters built with the ACADEMICYEAR timeout.
                SessionParams sessionParams = SessionHelper.GetSessionParams(context, MGRHelper.TimeoutTypes.ACADEMICYEAR);

                TeachingGroupsMGR groupMgr = new TeachingGroupsMGR(sessionParams);
                CourseMGR courseMgr = new CourseMGR(sessionParams);
                DepartmentMGR deptMgr = new DepartmentMGR(sessionParams);
                LearningAimMGR learnMgr = new LearningAimMGR(sessionParams);
                int maxStudents = SystemSettingsHelper.GetMaxStudentsAllowed();


                model.IsSuccess = true;
                if (model.IsSuccess)
                {
                    DTO.StudentListDTO apiret = null;
                    // Unlike the VA read, mode is compared here exactly, with case sensitivity,
                    // and there is no student mode.
                    if (mode == "GROUP")
                    {
                        // The group's code is looked up by ID first, because the unique-student
                        // loader needs both the code and the ID.
                        string groupCode = groupMgr.LoadGroupForID(year, groupID).GroupCode;

                        // Get Unique set of EM Students
                        apiret = groupMgr.LoadUniqueStudentsForGroupEM(year, productType, groupCode, groupID);
                        if (apiret.Success)
                        {
                            TraceHelper.TraceNonError(context, procName, $"Successfully Loaded Unique Students View (Product={productType} GroupID={groupID})");
                        }
                        else
                        {
                            model.IsSuccess = false;
                            model.ErrorMsg = apiret.ErrMsg;
                            model.FriendlyMsg = apiret.FriendlyMsg;
                        }
                    }
                    else if (mode == "COURSE")
                    {
                        // The course's code is looked up by course ID the same way before the
                        // unique EM students are loaded.
                        string courseCode = courseMgr.LoadCourseForID(year, courseID).CourseCode;

                        // Get Unique set of EM Students
                        apiret = courseMgr.LoadUniqueStudentsForCourseEM(year, productType, courseCode, courseID);
                        if (apiret.Success)
                        {
                            TraceHelper.TraceNonError(context, procName, $"Successfully Loaded Unique Students View (Product={productType} CourseID={courseID})");
                        }
                        else
                        {
                            model.IsSuccess = false;
                            model.ErrorMsg = apiret.ErrMsg;
                            model.FriendlyMsg = apiret.FriendlyMsg;
                        }
                    }
                    else if (mode == "LEARN")
                    {
                        // Get Unique set of EM Students
                        apiret = learnMgr.LoadUniqueStudentsForLearningAimEM(year, productType, learningAimRef);
                        // Learning-aim mode uses only the reference string, and no ID lookup comes
                        // first.
                        if (apiret.Success)
                        {
                            TraceHelper.TraceNonError(context, procName, $"Successfully Loaded Unique Students View (Product={productType} LearningAimRef={learningAimRef})");
                        }
                        else
                        {
                            model.IsSuccess = false;
                            model.ErrorMsg = apiret.ErrMsg;
                            model.FriendlyMsg = apiret.FriendlyMsg;
                        }
                    }
                    else if (mode == "DEPT" || mode == "DEPARTMENT")
                    {
                        // Get Unique set of EM Students
                        apiret = deptMgr.LoadUniqueStudentsForDepartmentEM(year, productType, deptName);
                        // Department mode uses the department name directly. "DEPT" and
                        // "DEPARTMENT" are treated alike.
                        if (apiret.Success)
                        {
                            TraceHelper.TraceNonError(context, procName, $"Successfully Loaded Unique Students View (Product={productType} DepartmentName={deptName})");
                        }
                        else
                        {
                            model.IsSuccess = false;
                            model.ErrorMsg = apiret.ErrMsg;
                            model.FriendlyMsg = apiret.FriendlyMsg;
                        }
                    }

                    // An unrecognised mode leaves apiret null while IsSuccess stays true, so the
                    // grid receives an empty successful result.
                    if (model.IsSuccess && apiret != null)
                    {
                        // Convert to View Model
                        students = StudentGridViewModel.CopyDatabaseToViewModel(apiret.DTOlist);
                    }
                }
            }

            // Failures return ERRORTYPE=AJAX strings in the grid's Errors field, the same shape
            // the VA read uses.
            if (!model.IsSuccess)
            {
                // Error Result
                TraceHelper.TraceNonError(context, procName, $"Error: {model.ErrorMsg}");

                List<string> myErrors = new List<string>
                    {
                        "ERRORTYPE=AJAX",
                        $"PROCNAME={procName}",
                        $"FriendlyMsg={model.FriendlyMsg}",
                        $"ERRORMSG={model.ErrorMsg}",
                    };
                DataSourceResult errResult = new DataSourceResult
                {
                    Errors = myErrors
                };
                return Json(errResult);
            }
            else
            {
                // Success
                TraceHelper.TraceNonError(context, procName, $"Success: {model.SuccessMsg}");
                // SuccessMsg is never set on this path, so the success trace carries only the
                // "Success: " prefix.
                JsonResult newResult = Json(students.ToDataSourceResult(request));
                // Increase json serialization limit
                newResult.MaxJsonLength = int.MaxValue;
                return newResult;
            }
        }
        #endregion
        #region AJAX - enrolments
        //----------------------------------------------------------------------
        // EM - AJAX - populate statements notes etc for all the products a single student is enrolled on
        public ActionResult EMStudentEnrolments_AjaxRead([DataSourceRequest] DataSourceRequest request,
                                                            string productType, string mode, string editingStudentRef)
        {
            // Returns the EM rows for one student by filtering the EM student list that is already
            // cached in session. No database read is made.
            string procName = ControllerExtensions.PathGet(this, _ClassName);
            HttpContext context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, procName, true);

            // The check here uses _NonePermission, while the redirect on failure is built with
            // _StaffPermission.
            if (!SecurityHelper.CheckUserAndPermission(context, this, procName, _NonePermission))
            {
                return JavaScript(SecurityHelper.PermissionRedirectURL(this, _StaffPermission));
            }
            
            BaseViewModel model = new BaseViewModel();
            List<StudentGridViewModel> students = new List<StudentGridViewModel>();

            // The login details must carry a staff ID, or the request fails with
            // _MissingStaffIdMsg.
            DTO.UserDetsDTO userDets = SecurityHelper.GetUserLoginDetails(context);
            string staffIDstring = userDets.StaffID;
            bool isThisAdmin = userDets.IsAdmin;
            if (String.IsNullOrEmpty(staffIDstring))
            {
                model.IsSuccess = false;
                model.ErrorMsg = _MissingStaffIdMsg;
                model.FriendlyMsg = _MissingStaffIdMsg;
            }
            else
            {
                // The converted staff ID is not used again here. The conversion throws a
                // FormatException if the stored value is not numeric.
                int staffID = Convert.ToInt32(staffIDstring);

                // The selected year is only checked for presence, because the rows come from the
                // session cache.
                string year = SystemCache.GetSelectedYear();
                if (String.IsNullOrEmpty(year))
                {
                    model.IsSuccess = false;
                    model.ErrorMsg = model.FriendlyMsg = _MissingAcademicYearMsg;
                }
                else
                {
                    if (!String.IsNullOrEmpty(editingStudentRef))
                    {
                        // The EM list is read from session, where another action must already have
                        // stored it. If nothing is cached, nothing is loaded and IsSuccess is not
                        // set on this path.
                        Object valStudentListDTO = context.Session[_SessionKeyStudentBeingEditedEM];
                        if (valStudentListDTO != null)
                        {
                            // Identify Right Object from StudentList
                            DTO.StudentListDTO studentListDTO = (DTO.StudentListDTO)valStudentListDTO;
                            List<DTO.StudentDTO> thisStudentDTOlist = new List<DTO.StudentDTO>();
                            // Every cached row whose StudentRef exactly matches the requested
                            // reference is kept, so one student can return several rows, one for
                            // each matching enrolment.
                            foreach (DTO.StudentDTO dbStudentDTO in studentListDTO.DTOlist)
                            {
                                if (dbStudentDTO.StudentRef == editingStudentRef)
                                {
                                    thisStudentDTOlist.Add(dbStudentDTO);
                                }
                            }

                            // Success is reported even when no cached row matches, and the grid
                            // then gets an empty result.
                            model.IsSuccess = true;
                            // Convert to View Model
                            students = StudentGridViewModel.CopyDatabaseToViewModel(thisStudentDTOlist);
                        }
                    }
                    else
                    {
                        // Missing studentRef - nothing to read
                        model.IsSuccess = true;
                        // A missing student reference is not treated as an error; it returns an
                        // empty grid with this message.
                        model.SuccessMsg = "No data read (missing Studentref)";
                    }
                }

            }

            if (model.IsSuccess)
            {
                TraceHelper.TraceNonError(context, procName, "Success: " + model.SuccessMsg);
                // The filtered rows go through the grid request's paging, sorting and filtering
                // like the other reads.
                JsonResult newResult = Json(students.ToDataSourceResult(request));
                // Increase json serialization limit
                newResult.MaxJsonLength = int.MaxValue;
                return newResult;
            }
            else
            {
                // Error Result
                TraceHelper.TraceNonError(context, procName, "Error: " + model.ErrorMsg);

                // Errors use the same ERRORTYPE=AJAX key=value strings as the other read actions.
                List<string> myErrors = new List<string>
                    {
                        "ERRORTYPE=AJAX",
                        $"PROCNAME={procName}",
                        $"FriendlyMsg={model.FriendlyMsg}",
                        $"ERRORMSG={model.ErrorMsg}",
                    };
                DataSourceResult errResult = new DataSourceResult
                {
                    Errors = myErrors
                };
                return Json(errResult);
            }
        }
        #endregion

    }
}
