/*
 * Serves the read and update calls of a Kendo grid that shows and edits students' grades, effort
 * grades and notes, in one EM flavour that takes its product from the request and one VA flavour
 * with a fixed product. The two read actions share the Session key "STUDENTS_MODE_EMVA" (which set
 * of students to load) and "STUDENTS_CARGO_EMVA" (the key for that set). Each caches the loaded
 * StudentListDTO in Session under its own key, _SessionKeyStudentBeingEditedEM or
 * _SessionKeyStudentBeingEditedVA, and serves later grid reads from that copy.
 * EMGroupStudents_AjaxUpdate validates the posted rows, deletes the staff member's web-save data,
 * saves each row and regenerates the product data. On success it clears the EM cache, so the next
 * EM read loads from the database again.
 */
using Kendo.Mvc.Extensions;
using Kendo.Mvc.UI;
using BrileDor.BL.Extensions;
using BrileDor.Cache;
using BrileDor.Helpers;
using BrileDor.Models;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Web;
using System.Web.Mvc;
using TC.DAL.DataMGT;
using TC.DAL.DataMGT.DTO;
using static TC.DAL.Utils.OGWPermission;
using static TC.DALHelpers.MGRHelper;

namespace BrileDor.Controllers
{
    public partial class GroupsController : Controller
    {
        /// <summary>
        /// Read handler for the EM grid: checks permission, loads or reuses the student list,
        /// resolves every grade and effort-grade name to its ID, then returns the page Kendo asked
        /// for. groupTypeProduct is upper-cased before the Start and Grade1-12 lookups and passed
        /// unchanged to the MGR loaders. A null groupTypeProduct throws at ToUpper before any check
        /// runs. Every failure path returns a DataSourceResult whose Errors holds KEY=value strings
        /// instead of rows.
        /// </summary>
        public ActionResult EMGroupStudents_AjaxRead([DataSourceRequest]DataSourceRequest request, string groupTypeProduct, int groupID)
        {

            // -------- Save the full path of the current test.
            string currentProcName = this.PathGet(_ClassName);

            // ------- Validates Session + Syslog the start of the test.
            HttpContext myContext = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, currentProcName, true);

            // --------- EM version is for both products
            string thisProductType = groupTypeProduct.ToUpper();

            //------ What mode are we in?  Group or Career?
            object studmode = myContext.Session["STUDENTS_MODE_EMVA"];
            // A missing mode counts as "GROUP", so a fresh session loads by teaching group. The
            // value is upper-cased, so later comparisons match any stored casing.
            if (studmode == null) { studmode = "GROUP"; }
            string studentMode = studmode.ToString().ToUpper();
            // Student-type modes need _StudentPermission and every other mode needs
            // _StaffPermission. On failure the client gets JavaScript from PermissionRedirectURL
            // instead of grid JSON.
            if (SystemHelper.IsStudentMode(studentMode))
            {
                if (!SecurityHelper.CheckUserAndPermission(myContext, this, currentProcName, _StudentPermission))
                {
                    return JavaScript(SecurityHelper.PermissionRedirectURL(this, _StudentPermission));
                }
            }
            else
            {
                if (!SecurityHelper.CheckUserAndPermission(myContext, this, currentProcName, _StaffPermission))
                {
                    return JavaScript(SecurityHelper.PermissionRedirectURL(this, _StaffPermission));
                }
            }

            BaseViewModel returnOb = new BaseViewModel();

            // -------- Empty List to be returned in case of Errors
            List<StudentGridViewModel> returnObList = new List<StudentGridViewModel>();

            // Prepares the connection string before any MGR object below is built.
            this.GetConnectionString();

            // An empty selected year stops the read here with _MissingAcademicYearMsg and no
            // database call.
            string staffYear = SystemCache.GetSelectedYear();

            if (String.IsNullOrEmpty(staffYear))
            {
                returnOb.IsSuccess = false;
                returnOb.ErrorMsg = returnOb.FriendlyMsg = _MissingAcademicYearMsg;
            }
            else
            {
                SessionParams mgrParamsOb1 = SessionHelper.GetSessionParams(myContext, TimeoutTypes.Current);
                TeachingGroupsMGR tgMGR = new TeachingGroupsMGR(mgrParamsOb1);
                CourseMGR cMGR = new CourseMGR(mgrParamsOb1);
                LearningAimMGR lMGR = new LearningAimMGR(mgrParamsOb1);
                DepartmentMGR dMGR = new DepartmentMGR(mgrParamsOb1);
                StudentMGR sMGR = new StudentMGR(mgrParamsOb1);
                GradesMGR gMGR = new GradesMGR(mgrParamsOb1);

                int courseID = -1;
                string groupCode;
                // Upper limit on rows, passed to the group, course, learning-aim and department
                // loaders; the student loader does not take it.
                int maxStudents = SystemSettingsHelper.GetMaxStudentsAllowed();
                TeachingGroupDTO groupOb = new TeachingGroupDTO();

                // Only a positive groupID is looked up. Zero or negative gives a placeholder group
                // with GroupID -1 and Success true, so modes that don't need a group can still
                // load. In that case courseID stays -1 for COURSE mode.
                if (groupID > 0)
                {
                    groupOb = tgMGR.LoadGroupForID(staffYear, groupID);
                    groupCode = groupOb.GroupCode;
                    courseID = groupOb.CourseID;
                }
                else
                {
                    groupOb.GroupID = -1;
                    groupOb.Success = true;
                    groupCode = "";
                }

                if (groupOb.Success)
                {
                    StudentListDTO studentListOb = null;
                    // In a mode starting with "STUDENT" the cached list is dropped on every read,
                    // so those reads always go to the database. Other modes keep reusing the cache
                    // until the update action clears it.
                    if (studentMode.StartsWith("STUDENT"))
                    {
                        myContext.Session[_SessionKeyStudentBeingEditedEM] = null;
                    }
                    // A non-null cached list skips all loading below and is served as it was first
                    // loaded.
                    object studListFromSession = myContext.Session[_SessionKeyStudentBeingEditedEM];

                    if (studListFromSession == null)
                    {
                        //----------- What do we want to load?
                        object cargoOb = myContext.Session["STUDENTS_CARGO_EMVA"];
                        if (cargoOb == null) { cargoOb = ""; }
                        string cargo = cargoOb.ToString();

                        if (studentMode == "GROUP")
                        {
                            // GROUP mode with the placeholder group (groupID <= 0) sets
                            // _MissingGroupIDMsg and loads nothing. The null list is still written
                            // to Session, so the next read tries again.
                            if (groupOb.GroupID < 0)
                            {
                                returnOb.IsSuccess = false;
                                returnOb.ErrorMsg = returnOb.FriendlyMsg = _MissingGroupIDMsg;
                            }
                            else
                            {
                                studentListOb = tgMGR.LoadStudentsForGroupEM(staffYear, groupTypeProduct, groupCode, groupID, maxStudents);
                            }
                        }
                        else if (studentMode == "COURSE")
                        {
                            studentListOb = cMGR.LoadStudentsForCourseEM(staffYear, groupTypeProduct, cargo, courseID, maxStudents);
                        }
                        else if (studentMode == "LEARN")
                        {
                            studentListOb = lMGR.LoadStudentsForLearningAimEM(staffYear, groupTypeProduct, cargo, maxStudents);
                        }
                        else if (studentMode == "DEPT" || studentMode == "DEPARTMENT")
                        {
                            studentListOb = dMGR.LoadStudentsForDepartment(staffYear, groupTypeProduct, cargo, maxStudents);
                        }
                        else if (studentMode.StartsWith("STUDENT"))
                        {
                            studentListOb = sMGR.LoadStudentsForStudentEM(thisProductType, staffYear, cargo);
                        }
                        // The result is cached even when null or unsuccessful. A null entry counts
                        // as empty, so the next read loads again.
                        myContext.Session[_SessionKeyStudentBeingEditedEM] = studentListOb;
                    }
                    else
                    {
                        // The cast assumes only StudentListDTO values are ever stored under this
                        // key.
                        studentListOb = (StudentListDTO)studListFromSession;
                    }

                    // A null list sets IsSuccess false without a message of its own. Any message
                    // already set, such as _MissingGroupIDMsg, is kept.
                    if (studentListOb == null)
                    {
                        returnOb.IsSuccess = false;
                    }
                    else if (studentListOb.Success)
                    {
                        UpdateViewbagData(staffYear, lMGR, studentListOb);
                        // UpdateViewbagData runs first with the learning-aim manager, then the DTO
                        // rows are copied into grid view models. The loop below then adds the IDs
                        // the grid's dropdowns need.
                        returnObList = StudentGridViewModel.CopyDatabaseToViewModel(studentListOb.DTOlist);

                        // -------- now we need to retrieve the EffortGrd details from the Cache
                        List<StudentGradeViewModel> effortGrdList = DataHelper.RetrieveEffortGrades(myContext, gMGR, false);

                        // Each row's names are turned back into IDs: the start grade through
                        // GetStartGradeIDforName, grades 1-12 through GetGradeIDforName (keyed by
                        // product and student ID), and effort grades 1-12 by matching against one
                        // shared effort-grade list.
                        foreach (var studOb in returnObList)
                        {
                            studOb.StartGradeOb.GradeID = GetStartGradeIDforName(myContext, thisProductType, studOb.StartGradeOb.GradeName, studOb.ID);

                            studOb.GradeOb1.GradeID = GetGradeIDforName(myContext, thisProductType, studOb.GradeOb1.GradeName, studOb.ID);
                            studOb.GradeOb2.GradeID = GetGradeIDforName(myContext, thisProductType, studOb.GradeOb2.GradeName, studOb.ID);
                            studOb.GradeOb3.GradeID = GetGradeIDforName(myContext, thisProductType, studOb.GradeOb3.GradeName, studOb.ID);
                            studOb.GradeOb4.GradeID = GetGradeIDforName(myContext, thisProductType, studOb.GradeOb4.GradeName, studOb.ID);
                            studOb.GradeOb5.GradeID = GetGradeIDforName(myContext, thisProductType, studOb.GradeOb5.GradeName, studOb.ID);
                            studOb.GradeOb6.GradeID = GetGradeIDforName(myContext, thisProductType, studOb.GradeOb6.GradeName, studOb.ID);
                            studOb.GradeOb7.GradeID = GetGradeIDforName(myContext, thisProductType, studOb.GradeOb7.GradeName, studOb.ID);
                            studOb.GradeOb8.GradeID = GetGradeIDforName(myContext, thisProductType, studOb.GradeOb8.GradeName, studOb.ID);
                            studOb.GradeOb9.GradeID = GetGradeIDforName(myContext, thisProductType, studOb.GradeOb9.GradeName, studOb.ID);
                            studOb.GradeOb10.GradeID = GetGradeIDforName(myContext, thisProductType, studOb.GradeOb10.GradeName, studOb.ID);
                            studOb.GradeOb11.GradeID = GetGradeIDforName(myContext, thisProductType, studOb.GradeOb11.GradeName, studOb.ID);
                            studOb.GradeOb12.GradeID = GetGradeIDforName(myContext, thisProductType, studOb.GradeOb12.GradeName, studOb.ID);

                            studOb.EffortGradeOb1.GradeID = GetEffortGradeIDforName(effortGrdList, studOb.EffortGradeOb1.GradeName);
                            studOb.EffortGradeOb2.GradeID = GetEffortGradeIDforName(effortGrdList, studOb.EffortGradeOb2.GradeName);
                            studOb.EffortGradeOb3.GradeID = GetEffortGradeIDforName(effortGrdList, studOb.EffortGradeOb3.GradeName);
                            studOb.EffortGradeOb4.GradeID = GetEffortGradeIDforName(effortGrdList, studOb.EffortGradeOb4.GradeName);
                            studOb.EffortGradeOb5.GradeID = GetEffortGradeIDforName(effortGrdList, studOb.EffortGradeOb5.GradeName);
                            studOb.EffortGradeOb6.GradeID = GetEffortGradeIDforName(effortGrdList, studOb.EffortGradeOb6.GradeName);
                            studOb.EffortGradeOb7.GradeID = GetEffortGradeIDforName(effortGrdList, studOb.EffortGradeOb7.GradeName);
                            studOb.EffortGradeOb8.GradeID = GetEffortGradeIDforName(effortGrdList, studOb.EffortGradeOb8.GradeName);
                            studOb.EffortGradeOb9.GradeID = GetEffortGradeIDforName(effortGrdList, studOb.EffortGradeOb9.GradeName);
                            studOb.EffortGradeOb10.GradeID = GetEffortGradeIDforName(effortGrdList, studOb.EffortGradeOb10.GradeName);
                            studOb.EffortGradeOb11.GradeID = GetEffortGradeIDforName(effortGrdList, studOb.EffortGradeOb11.GradeName);
                            studOb.EffortGradeOb12.GradeID = GetEffortGradeIDforName(effortGrdList, studOb.EffortGradeOb12.GradeName);
                        }

                        returnOb.IsSuccess = true;
                        // e.g. 25 rows for year "2023" gives "25 Students Loaded (Year=2023)",
                        // which only goes to the trace log; the client gets the rows.
                        returnOb.SuccessMsg = String.Format("{0} Students Loaded (Year={1})", returnObList.Count(), staffYear);
                    }
                    else
                    {
                        returnOb.IsSuccess = false;
                        returnOb.ErrorMsg = studentListOb.ErrMsg;
                        returnOb.FriendlyMsg = studentListOb.FriendlyMsg;
                    }
                }
                else
                {
                    // Reached when LoadGroupForID returned Success false.
                    returnOb.IsSuccess = false;
                    returnOb.ErrorMsg = returnOb.FriendlyMsg = _MissingAcademicYearMsg;
                }
            }
            if (returnOb.IsSuccess)
            {
                TraceHelper.TraceNonError(myContext, currentProcName, "Success: " + returnOb.SuccessMsg);
                // ToDataSourceResult applies the Kendo request's paging, sorting, filtering and
                // grouping to the full list in memory. The JSON length cap is raised to
                // Int32.MaxValue so a large grid is not rejected by the serializer's default
                // limit.
                JsonResult myResult = Json(returnObList.ToDataSourceResult(request));
                myResult.MaxJsonLength = Int32.MaxValue;
                return myResult;
            }
            else
            {
                TraceHelper.TraceNonError(myContext, currentProcName, "Error: " + returnOb.ErrorMsg);

                // The KEY=value entries go into DataSourceResult.Errors, where the Kendo data
                // source reports them through its error handling. "ERRORTYPE=AJAX" marks a read
                // failure, and the update action uses "ERRORTYPE=UPDATE".
                List<string> errorList = new List<string>
                {
                    "ERRORTYPE=AJAX", "PROCNAME=" + currentProcName, "FriendlyMsg=" + returnOb.FriendlyMsg, "ERRORMSG=" + returnOb.ErrorMsg
                };
                DataSourceResult JsDataSourceResult = new DataSourceResult()
                {
                    Errors = errorList
                };
                return Json(JsDataSourceResult);
            }
        }

        /// <summary>
        /// POST-only save for the EM grid's batch edits. Kendo posts changed rows under the
        /// "models" prefix. The action checks _StaffPermission, gets the staff ID, validates every
        /// row, and saves only if all of them pass. Saving deletes the staff member's web-save
        /// data, saves rows one by one, regenerates product data if at least one row saved, and
        /// clears the EM read cache. It answers with a JSON success string, or with a
        /// DataSourceResult carrying "ERRORTYPE=UPDATE" errors.
        /// </summary>
        [AcceptVerbsAttribute(HttpVerbs.Post)]
        public ActionResult EMGroupStudents_AjaxUpdate([DataSourceRequest]DataSourceRequest request, [Bind(Prefix = "models")]IEnumerable<StudentGridViewModel> students, string groupTypeProduct, int groupID)
        {

            // -------- Save the full path of the current test.
            string currentProcName = this.PathPost(_ClassName);

            // ------- Validates Session + Syslog the start of the test.
            HttpContext myContext = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, currentProcName, true);
            // Unlike the reads, saving always needs staff permission, whatever the Session mode.
            if (!SecurityHelper.CheckUserAndPermission(myContext, this, currentProcName, _StaffPermission))
            {
                return JavaScript(SecurityHelper.PermissionRedirectURL(this, _StaffPermission));
            }

            BaseViewModel returnOb = new BaseViewModel();
            returnOb.IsSuccess = true;

            // Uses TimeoutTypes.Max, whereas the read actions use TimeoutTypes.Current.
            SessionParams mgrParamsOb = SessionHelper.GetSessionParams(myContext, TimeoutTypes.Max);
            TeachingGroupsMGR prodMGR = new TeachingGroupsMGR(mgrParamsOb);

            // -------- get user details from Session object
            string sStaffID;
            int intStaffID = -1;
            string currentLoggedInUser = "";
            // IsSuccess was set true just above, so the staff details are always read. A missing
            // StaffID sets IsSuccess false, but the validation below still runs and its own
            // failure message can replace _MissingStaffIdMsg.
            if (returnOb.IsSuccess)
            {
                UserDetsDTO userOb = SecurityHelper.GetUserLoginDetails(myContext);
                sStaffID = userOb.StaffID;
                if (String.IsNullOrEmpty(sStaffID))
                {
                    returnOb.IsSuccess = false;
                    returnOb.FriendlyMsg = returnOb.ErrorMsg = _MissingStaffIdMsg;
                }
                else
                {
                    // Convert.ToInt32 throws FormatException on a StaffID that is not numeric, and
                    // this is not caught here.
                    intStaffID = Convert.ToInt32(sStaffID);
                    currentLoggedInUser = userOb.UserName;
                }
            }

            // -------- Generate List of StudentDTO objects to update with
            List<StudentDTO> studList = new List<StudentDTO>();

            // Only "ENGLISH" or "MATHS" (any casing) gets past this point; any other product,
            // including null-free values like "VA", ends with "Invalid Product Type".
            if (groupTypeProduct.ToUpper() == "ENGLISH" || groupTypeProduct.ToUpper() == "MATHS")
            {
                // Limits are counted in characters. Each check stops at the first long field
                // because of the else-if chain, and grades are checked before notes. e.g. a
                // 25-character Grade 3 gives "'Grade 3' exceeds maximumm length of 20", and any
                // longer field after it on that row goes unreported.
                int maxGrdChars = 20;
                int maxNoteChars = 1024;
                string gErr = "GRADE_ID exceeds maximumm length of " + maxGrdChars;
                string nErr = "NOTE_ID exceeds maximumm length of " + maxNoteChars;
                if (students != null)
                {
                    foreach (var studOb in students)
                    {
                        string err = "";
                        StudentDTO thisStudOb = StudentGridViewModel.CopyViewModelToDTO(groupTypeProduct, studOb);
                        // Count() here is the LINQ element count of the string, that is its number
                        // of characters.
                        if (thisStudOb.Grade1.Count() > maxGrdChars)
                        {
                            err = gErr.Replace("GRADE_ID", "'Grade 1'");
                        }
                        else if (thisStudOb.Grade2.Count() > maxGrdChars)
                        {
                            err = gErr.Replace("GRADE_ID", "'Grade 2'");
                        }
                        else if (thisStudOb.Grade3.Count() > maxGrdChars)
                        {
                            err = gErr.Replace("GRADE_ID", "'Grade 3'");
                        }
                        else if (thisStudOb.Grade4.Count() > maxGrdChars)
                        {
                            err = gErr.Replace("GRADE_ID", "'Grade 4'");
                        }
                        else if (thisStudOb.Grade5.Count() > maxGrdChars)
                        {
                            err = gErr.Replace("GRADE_ID", "'Grade 5'");
                        }
                        else if (thisStudOb.Grade6.Count() > maxGrdChars)
                        {
                            err = gErr.Replace("GRADE_ID", "'Grade 6'");
                        }
                        else if (thisStudOb.Grade7.Count() > maxGrdChars)
                        {
                            err = gErr.Replace("GRADE_ID", "'Grade 7'");
                        }
                        else if (thisStudOb.Grade8.Count() > maxGrdChars)
                        {
                            err = gErr.Replace("GRADE_ID", "'Grade 8'");
                        }
                        else if (thisStudOb.Grade9.Count() > maxGrdChars)
                        {
                            err = gErr.Replace("GRADE_ID", "'Grade 9'");
                        }
                        else if (thisStudOb.Grade10.Count() > maxGrdChars)
                        {
                            err = gErr.Replace("GRADE_ID", "'Grade 10'");
                        }
                        else if (thisStudOb.Grade11.Count() > maxGrdChars)
                        {
                            err = gErr.Replace("GRADE_ID", "'Grade 11'");
                        }
                        else if (thisStudOb.Grade12.Count() > maxGrdChars)
                        {
                            err = gErr.Replace("GRADE_ID", "'Grade 12'");
                        }
                        else if (thisStudOb.Notes1.Count() > maxNoteChars)
                        {
                            err = nErr.Replace("NOTE_ID", "'Note 1'");
                        }
                        else if (thisStudOb.Notes2.Count() > maxNoteChars)
                        {
                            err = nErr.Replace("NOTE_ID", "'Note 2'");
                        }
                        else if (thisStudOb.Notes3.Count() > maxNoteChars)
                        {
                            err = nErr.Replace("NOTE_ID", "'Note 3'");
                        }
                        else if (thisStudOb.Notes4.Count() > maxNoteChars)
                        {
                            err = nErr.Replace("NOTE_ID", "'Note 4'");
                        }
                        else if (thisStudOb.Notes5.Count() > maxNoteChars)
                        {
                            err = nErr.Replace("NOTE_ID", "'Note 5'");
                        }
                        else if (thisStudOb.Notes6.Count() > maxNoteChars)
                        {
                            err = nErr.Replace("NOTE_ID", "'Note 6'");
                        }
                        else if (thisStudOb.Notes7.Count() > maxNoteChars)
                        {
                            err = nErr.Replace("NOTE_ID", "'Note 7'");
                        }
                        else if (thisStudOb.Notes8.Count() > maxNoteChars)
                        {
                            err = nErr.Replace("NOTE_ID", "'Note 8'");
                        }
                        else if (thisStudOb.Notes9.Count() > maxNoteChars)
                        {
                            err = nErr.Replace("NOTE_ID", "'Note 9'");
                        }
                        else if (thisStudOb.Notes10.Count() > maxNoteChars)
                        {
                            err = nErr.Replace("NOTE_ID", "'Note 10'");
                        }
                        else if (thisStudOb.Notes11.Count() > maxNoteChars)
                        {
                            err = nErr.Replace("NOTE_ID", "'Note 11'");
                        }
                        else if (thisStudOb.Notes12.Count() > maxNoteChars)
                        {
                            err = nErr.Replace("NOTE_ID", "'Note 12'");
                        }
                        if (thisStudOb.Notes1.ToUpper() == "TEST ERROR")
                        {
                            err = "This is a test error message - no data has been saved";
                        }

                        // A row is queued only when it has no error. The first bad row stops
                        // validation of the rest, and rows already queued are dropped because
                        // IsSuccess is now false.
                        if (String.IsNullOrEmpty(err))
                        {
                            studList.Add(thisStudOb);
                        }
                        else
                        {
                            returnOb.IsSuccess = false;
                            returnOb.ErrorMsg = returnOb.FriendlyMsg = err;
                            break;
                        }
                    }
                }
                else
                {
                    returnOb.IsSuccess = false;
                    returnOb.ErrorMsg = returnOb.FriendlyMsg = "Invalid Student Data";
                }
            }
            else
            {
                returnOb.IsSuccess = false;
                returnOb.ErrorMsg = returnOb.FriendlyMsg = "Invalid Product Type";
            }

            // -------- Carry on if we can
            if (returnOb.IsSuccess)
            {
                // A null or empty posted batch ends in "No Student data to Save".
                if (studList.Count > 0)
                {
                    // Web-save data for this product and staff ID is deleted once, before the
                    // first row is saved. A failed save below does not restore it.
                    prodMGR.DeleteWebSave(groupTypeProduct, intStaffID);
                    bool dataSaved = false;
                    // Rows are saved in posted order. The first failure stops the loop and takes
                    // its ErrMsg and FriendlyMsg, while rows saved before it stay saved.
                    foreach (var iStud in studList)
                    {
                        BaseDTO ob = prodMGR.SaveStudentGradesNotesEM(intStaffID, groupTypeProduct, iStud);
                        if (!ob.Success)
                        {
                            returnOb.IsSuccess = false;
                            returnOb.ErrorMsg = ob.ErrMsg;
                            returnOb.FriendlyMsg = ob.FriendlyMsg;
                            break;
                        }
                        dataSaved = true;
                    }
                    // Regeneration runs if at least one row saved, even when a later row failed,
                    // so it reflects a partial save. If the first save fails, it does not run.
                    if (dataSaved)
                    {
                        prodMGR.RegenerateStudentDataEM(groupTypeProduct, currentLoggedInUser);
                    }

                    if (returnOb.IsSuccess)
                    {
                        // Clearing the EM cache here makes the next EM read load the saved values
                        // from the database instead of the pre-edit copy. After a failed save the
                        // cache is left as it was.
                        myContext.Session[_SessionKeyStudentBeingEditedEM] = null;
                        // One row gives "1 Record Updated"; e.g. three rows give "3 Record(s)
                        // Updated".
                        if (studList.Count == 1)
                        {
                            returnOb.SuccessMsg = String.Format("{0} Record Updated", studList.Count);
                        }
                        else
                        {
                            returnOb.SuccessMsg = String.Format("{0} Record(s) Updated", studList.Count);
                        }
                    }
                }
                else
                {
                    returnOb.IsSuccess = false;
                    returnOb.ErrorMsg = returnOb.FriendlyMsg = "No Student data to Save";
                }
            }

            // ------- Return Data as appropriate
            if (returnOb.IsSuccess)
            {
                TraceHelper.TraceNonError(myContext, currentProcName, "Success: " + returnOb.SuccessMsg);
                // The success reply is the message string alone, not grid rows.
                return Json(returnOb.SuccessMsg);
            }
            else
            {
                //----- Used to make logging a little easier
                string logStr = returnOb.FriendlyMsg + " Error=" + returnOb.ErrorMsg;
                TraceHelper.TraceNonError(myContext, currentProcName, logStr);
                // Failures are written to both the non-error and the error trace. logStr puts the
                // friendly text first, then " Error=" and the technical message.
                TraceHelper.TraceError(myContext, currentProcName, logStr, null);

                List<string> errorList = new List<string>
                {
                    "ERRORTYPE=UPDATE", "PROCNAME=" + currentProcName, "FriendlyMsg=" + returnOb.FriendlyMsg, "ERRORMSG=" + returnOb.ErrorMsg
                };
                DataSourceResult JsDataSourceResult = new DataSourceResult()
                {
                    Errors = errorList
                };
                return Json(JsDataSourceResult);
            }
        }

        /// <summary>
        /// Read handler for the VA grid, with the product fixed as "VA". It shares the mode and
        /// cargo Session keys with the EM read but caches under _SessionKeyStudentBeingEditedVA. It
        /// differs from the EM read in three ways: it does not clear the cache in student modes, it
        /// matches student modes with Contains rather than StartsWith, and it has no start-grade
        /// lookup. Permission checks, error payloads and JSON output are the same as the EM read.
        /// </summary>
        public ActionResult VAGroupStudents_AjaxRead([DataSourceRequest]DataSourceRequest request, int groupID)
        {

            // --------------- single-product items for now
            string thisProductType = "VA";
            // -------- Save the full path of the current test.
            string currentProcName = this.PathGet(_ClassName);

            // ------- Validates Session + Syslog the start of the test.
            HttpContext myContext = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, currentProcName, true);

            //------ What mode are we in?  Group or Career?
            object studmode = myContext.Session["STUDENTS_MODE_EMVA"];
            // As in the EM read, a missing mode means "GROUP" and the value is upper-cased before
            // comparing.
            if (studmode == null) { studmode = "GROUP"; }
            string studentMode = studmode.ToString().ToUpper();
            if (SystemHelper.IsStudentMode(studentMode))
            {
                if (!SecurityHelper.CheckUserAndPermission(myContext, this, currentProcName, _StudentPermission))
                {
                    return JavaScript(SecurityHelper.PermissionRedirectURL(this, _StudentPermission));
                }
            }
            else
            {
                if (!SecurityHelper.CheckUserAndPermission(myContext, this, currentProcName, _StaffPermission))
                {
                    return JavaScript(SecurityHelper.PermissionRedirectURL(this, _StaffPermission));
                }
            }

            BaseViewModel returnOb = new BaseViewModel();

            // -------- Empty List to be returned in case of Errors
            List<StudentGridViewModel> returnObList = new List<StudentGridViewModel>();

            this.GetConnectionString();

            string staffYear = SystemCache.GetSelectedYear();

            if (String.IsNullOrEmpty(staffYear))
            {
                returnOb.IsSuccess = false;
                returnOb.ErrorMsg = returnOb.FriendlyMsg = _MissingAcademicYearMsg;
            }
            else
            {
                SessionParams mgrParamsOb1 = SessionHelper.GetSessionParams(myContext, TimeoutTypes.Current);
                TeachingGroupsMGR tgMGR = new TeachingGroupsMGR(mgrParamsOb1);
                CourseMGR cMGR = new CourseMGR(mgrParamsOb1);
                LearningAimMGR lMGR = new LearningAimMGR(mgrParamsOb1);
                DepartmentMGR dMGR = new DepartmentMGR(mgrParamsOb1);
                StudentMGR sMGR = new StudentMGR(mgrParamsOb1);
                GradesMGR gMGR = new GradesMGR(mgrParamsOb1);

                int maxStudents = SystemSettingsHelper.GetMaxStudentsAllowed();
                string groupCode;
                int courseID = -1;
                string courseCode = "";

                TeachingGroupDTO groupOb = new TeachingGroupDTO();

                if (groupID > 0)
                {
                    groupOb = tgMGR.LoadGroupForID(staffYear, groupID);
                    groupCode = groupOb.GroupCode;
                    courseID = groupOb.CourseID;
                    // CourseCode is read from the group here, but only courseID is passed to the
                    // course loader below.
                    courseCode = groupOb.CourseCode;
                }
                else
                {
                    groupOb.GroupID = -1;
                    groupOb.Success = true;
                    groupCode = "";
                }

                if (groupOb.Success)
                {
                    StudentListDTO studentListOb = null;

                    // A cached VA list is reused in every mode, student modes included, until the
                    // Session entry is cleared. The update action in this file clears only the EM
                    // key.
                    object studListFromSession = myContext.Session[_SessionKeyStudentBeingEditedVA];
                    if (studListFromSession == null)
                    {
                        //----------- What do we want to load?
                        object cargoOb = myContext.Session["STUDENTS_CARGO_EMVA"];
                        if (cargoOb == null) { cargoOb = ""; }
                        string cargo = cargoOb.ToString();

                        if (studentMode == "GROUP")
                        {
                            if (groupOb.GroupID < 0)
                            {
                                returnOb.IsSuccess = false;
                                returnOb.ErrorMsg = returnOb.FriendlyMsg = _MissingGroupIDMsg;
                            }
                            else
                            {
                                studentListOb = tgMGR.LoadStudentsForGroupVA(staffYear, groupCode, groupID, maxStudents);
                            }
                        }
                        else if (studentMode == "COURSE")
                        {
                            studentListOb = cMGR.LoadStudentsForCourseVA(staffYear, cargo, courseID, maxStudents); ;
                        }
                        else if (studentMode == "LEARN")
                        {
                            studentListOb = lMGR.LoadStudentsForLearningAimVA(staffYear, cargo, maxStudents);
                        }
                        else if (studentMode == "DEPT" || studentMode == "DEPARTMENT")
                        {
                            // Department loading uses the shared department loader with a literal
                            // "VA" product, while the other modes call VA-specific loaders.
                            studentListOb = dMGR.LoadStudentsForDepartment(staffYear, "VA", cargo, maxStudents);
                        }
                        else if (studentMode.Contains("STUDENT"))
                        {
                            // Contains matches "STUDENT" anywhere in the mode, so a mode such as
                            // "XSTUDENT" would also take this branch, which the EM read's
                            // StartsWith would not.
                            studentListOb = sMGR.LoadStudentsForStudentVA(staffYear, cargo);
                        }
                        myContext.Session[_SessionKeyStudentBeingEditedVA] = studentListOb;
                    }
                    else
                    {
                        //-------- get student data out of the session - so the data value for the student is the same as
                        //--------     when we saved it.
                        studentListOb = (StudentListDTO)studListFromSession;
                    }

                    // As in the EM read, a null list is a failure with no message of its own. That
                    // covers GROUP mode without a group and any unmatched mode.
                    if (studentListOb == null)
                    {
                        returnOb.IsSuccess = false;
                    }
                    else if (studentListOb.Success)
                    {
                        UpdateViewbagData(staffYear, lMGR, studentListOb);
                        returnObList = StudentGridViewModel.CopyDatabaseToViewModel(studentListOb.DTOlist);

                        // -------- now we need to retrieve the EffortGrd details from the Cache
                        List<StudentGradeViewModel> effortGrdList = DataHelper.RetrieveEffortGrades(myContext, gMGR, false);

                        // No start-grade lookup here, only grades 1-12 under product "VA" and
                        // effort grades 1-12 against the shared effort-grade list.
                        foreach (var studOb in returnObList)
                        {
                            studOb.GradeOb1.GradeID = GetGradeIDforName(myContext, thisProductType, studOb.GradeOb1.GradeName, studOb.ID);
                            studOb.GradeOb2.GradeID = GetGradeIDforName(myContext, thisProductType, studOb.GradeOb2.GradeName, studOb.ID);
                            studOb.GradeOb3.GradeID = GetGradeIDforName(myContext, thisProductType, studOb.GradeOb3.GradeName, studOb.ID);
                            studOb.GradeOb4.GradeID = GetGradeIDforName(myContext, thisProductType, studOb.GradeOb4.GradeName, studOb.ID);
                            studOb.GradeOb5.GradeID = GetGradeIDforName(myContext, thisProductType, studOb.GradeOb5.GradeName, studOb.ID);
                            studOb.GradeOb6.GradeID = GetGradeIDforName(myContext, thisProductType, studOb.GradeOb6.GradeName, studOb.ID);
                            studOb.GradeOb7.GradeID = GetGradeIDforName(myContext, thisProductType, studOb.GradeOb7.GradeName, studOb.ID);
                            studOb.GradeOb8.GradeID = GetGradeIDforName(myContext, thisProductType, studOb.GradeOb8.GradeName, studOb.ID);
                            studOb.GradeOb9.GradeID = GetGradeIDforName(myContext, thisProductType, studOb.GradeOb9.GradeName, studOb.ID);
                            studOb.GradeOb10.GradeID = GetGradeIDforName(myContext, thisProductType, studOb.GradeOb10.GradeName, studOb.ID);
                            studOb.GradeOb11.GradeID = GetGradeIDforName(myContext, thisProductType, studOb.GradeOb11.GradeName, studOb.ID);
                            studOb.GradeOb12.GradeID = GetGradeIDforName(myContext, thisProductType, studOb.GradeOb12.GradeName, studOb.ID);

                            studOb.EffortGradeOb1.GradeID = GetEffortGradeIDforName(effortGrdList, studOb.EffortGradeOb1.GradeName);
                            studOb.EffortGradeOb2.GradeID = GetEffortGradeIDforName(effortGrdList, studOb.EffortGradeOb2.GradeName);
                            studOb.EffortGradeOb3.GradeID = GetEffortGradeIDforName(effortGrdList, studOb.EffortGradeOb3.GradeName);
                            studOb.EffortGradeOb4.GradeID = GetEffortGradeIDforName(effortGrdList, studOb.EffortGradeOb4.GradeName);
                            studOb.EffortGradeOb5.GradeID = GetEffortGradeIDforName(effortGrdList, studOb.EffortGradeOb5.GradeName);
                            studOb.EffortGradeOb6.GradeID = GetEffortGradeIDforName(effortGrdList, studOb.EffortGradeOb6.GradeName);
                            studOb.EffortGradeOb7.GradeID = GetEffortGradeIDforName(effortGrdList, studOb.EffortGradeOb7.GradeName);
                            studOb.EffortGradeOb8.GradeID = GetEffortGradeIDforName(effortGrdList, studOb.EffortGradeOb8.GradeName);
                            studOb.EffortGradeOb9.GradeID = GetEffortGradeIDforName(effortGrdList, studOb.EffortGradeOb9.GradeName);
                            studOb.EffortGradeOb10.GradeID = GetEffortGradeIDforName(effortGrdList, studOb.EffortGradeOb10.GradeName);
                            studOb.EffortGradeOb11.GradeID = GetEffortGradeIDforName(effortGrdList, studOb.EffortGradeOb11.GradeName);
                            studOb.EffortGradeOb12.GradeID = GetEffortGradeIDforName(effortGrdList, studOb.EffortGradeOb12.GradeName);
                        }

                        returnOb.IsSuccess = true;
                        returnOb.SuccessMsg = String.Format("{0} Students Loaded (Year={1})", returnObList.Count(), staffYear);
                    }
                    else
                    {
                        returnOb.IsSuccess = false;
                        returnOb.ErrorMsg = studentListOb.ErrMsg;
                        returnOb.FriendlyMsg = studentListOb.FriendlyMsg;
                    }
                }
                else
                {
                    // As in the EM read, a failed group lookup is reported with
                    // _MissingAcademicYearMsg.
                    returnOb.IsSuccess = false;
                    returnOb.ErrorMsg = returnOb.FriendlyMsg = _MissingAcademicYearMsg;
                }
            }
            if (returnOb.IsSuccess)
            {
                TraceHelper.TraceNonError(myContext, currentProcName, "Success: " + returnOb.SuccessMsg);
                // Same paging and unlimited JSON length as the EM read.
                JsonResult myResult = Json(returnObList.ToDataSourceResult(request));
                myResult.MaxJsonLength = Int32.MaxValue;
                return myResult;
            }
            else
            {
                TraceHelper.TraceNonError(myContext, currentProcName, "Error: " + returnOb.ErrorMsg);

                List<string> errorList = new List<string>
                {
                    "ERRORTYPE=AJAX", "PROCNAME=" + currentProcName, "FriendlyMsg=" + returnOb.FriendlyMsg, "ERRORMSG=" + returnOb.ErrorMsg
                };
                DataSourceResult JsDataSourceResult = new DataSourceResult()
                {
                    Errors = errorList
                };
                return Json(JsDataSourceResult);
            }
        }
    }
}
