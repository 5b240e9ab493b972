/*
 * Prepares the data that the groups controller's views and grade lookups depend on.
 * UpdateViewbagData turns a student list DTO into two ViewBag lists: one row per distinct learning
 * aim and one row per enrolment. Three Retrieve methods load grade lists from GradesMGR and store
 * successful results in Session under keys built from the fields declared here. Later calls for
 * the same key return the stored list without reaching the DAL. The Get...IDforName helpers match
 * a grade name against those lists, ignoring case, to find its ID. UpdateGroupCounters clears the
 * cached group data before it reads five counts into one summary string.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Web;
using System.Web.Mvc;
using System.Diagnostics;

using Kendo.Mvc;
using Kendo.Mvc.UI;
using BrileDor.Helpers;
using BrileDor.Models;
using TC.DAL.Utils;
using TC.DAL.DataMGT;
using TC.DAL.DataMGT.DTO;
using TC.DALHelpers;
using static TC.DALHelpers.MGRHelper;
using TC.DAL.Exceptions; 
using BrileDor.Cache;
using Newtonsoft.Json;
using BrileDor.BL.Extensions;


namespace BrileDor.Controllers
{
    /// <summary>
    /// Controller for all actions related to Student Groups (VA, Maths, English, Pastoral)
    /// </summary>
    public partial class GroupsController : Controller
    {
        /// <summary>
        /// Makes two passes over dtoStudents.DTOlist. The first builds ViewBag.LearnAims with one
        /// row per distinct aim-ref/size/cohort key and calls LoadLearningAimForRef once per new
        /// key, not once per student. The second builds ViewBag.AssignedStudentsVM with one row for
        /// every student.
        /// </summary>
        private void UpdateViewbagData(string selectedYear, LearningAimMGR mgrLearn, StudentListDTO dtoStudents)
        {
            List<LearnAimViewModel> fullList = new List<LearnAimViewModel>();
            ViewBag.LearnAims = fullList;

            foreach (var student in dtoStudents.DTOlist)
            {
                // Students with a null or empty aim ref are left out of LearnAims but still appear
                // in the assigned-students list built below.
                if (!string.IsNullOrEmpty(student.LearningAimRef))
                {
                    // Composite key. For example, ref R1, size 2 and cohort C give "R1_2_C". A
                    // null size or cohort concatenates as an empty string, giving "R1__C".
                    string key = student.LearningAimRef + "_" + student.Size + "_" + student.Cohort;
                    // Linear search through the rows added so far. A repeated key is skipped, so
                    // the first student seen for each key sets that row's CohortName and Size.
                    var exists = fullList.Where(x => x.Key == key).FirstOrDefault();
                    if (exists == null)
                    {
                        
                        LearnAimViewModel vm = new LearnAimViewModel();
                        vm.LearnRef = student.LearningAimRef;
                        vm.Key = key;
                        // If the lookup reports failure, the row is still added below with only
                        // LearnRef and Key set. The view then gets blank GLH, title, cohort, size,
                        // level, equivalence and award body for that aim.
                        LearningAimDTO learndto = mgrLearn.LoadLearningAimForRef(selectedYear, student.LearningAimRef);
                        if (learndto.Success)
                        {
                            vm.GLH = learndto.GuidedLearningHours;
                            vm.LearnTitle = learndto.LearningAimRefTitle;
                            vm.CohortName = student.Cohort;
                            vm.Size = student.Size;
                            vm.NotionalNVQLevel = learndto.NotionalNVQLevel;
                            vm.SizeEquivalence = learndto.SizeEquivalence;
                            vm.AwardBodyCode = learndto.AwardBodyCode;
                        }

                        fullList.Add(vm);
                        
                    }
                }
                
            }

            ViewBag.LearnAims = fullList;


            List<StudentEnrolmentViewModel> listAssigns = new List<StudentEnrolmentViewModel>();

            // Runs over every student, including those skipped above, and keeps duplicates. The
            // output has exactly one view model per DTO entry, in the same order.
            foreach (var student in dtoStudents.DTOlist)
            {
                string studentRef = student.StudentRef.ToString();
                string dobstr = student.DOBstring;
                // The three display strings share one pattern. Forenames A, surname B and
                // completion D give FullName "A B (D)". FullNameRefDOB adds "(Ref:<ref>
                // DOB:<DOBstring>)" after the name, and RefDOB is that same text without the name.
                StudentEnrolmentViewModel vm = new StudentEnrolmentViewModel()
                {
                    ID = student.EnrolmentID,
                    StudentRef = studentRef,
                    FullName = student.Forenames + " " + student.Surname + " (" + student.CompletionDescription + ")",
                    FullNameRefDOB = student.Forenames + " " + student.Surname + " (Ref:" + studentRef + " DOB:" + dobstr + ")",
                    RefDOB = "Ref:" + studentRef + " DOB:" + dobstr,
                    CourseCodeTitle = student.CourseCode + " (" + student.CourseTitle + ")",
                    CourseCode = student.CourseCode,
                    CompletionDescription = student.CompletionDescription
                };

                listAssigns.Add(vm);
            }


            ViewBag.AssignedStudentsVM = listAssigns;
        }

        /// <summary>
        /// Clears the cached groups first, then reads the five counts. It returns them as
        /// "ALL=..,VA=..,ENGLISH=..,MATHS=..,PASTORAL=..". For example, counts 5, 2, 1, 1 and 1
        /// give "ALL=5,VA=2,ENGLISH=1,MATHS=1,PASTORAL=1".
        /// </summary>
        private string  UpdateGroupCounters( HttpContext context)
        {
            //force a refresh of the groups cached data
            DataCache.Groups.ClearAllgroups(context);


            string countAll = ScriptCache.GetAllMyGroupsCount(context);
            string countVA = ScriptCache.GetVAGroupsCount(context);
            string countMaths = ScriptCache.GetMathsGroupsCount(context);
            string countEng = ScriptCache.GetEnglishGroupsCount(context);
            string countPast = ScriptCache.GetPastoralGroupsCount(context);

            // The output order puts ENGLISH before MATHS, even though the counts are read in the
            // other order. Any parser of this string must go by the NAME= labels, not by position.
            return "ALL=" + countAll + ",VA=" + countVA + ",ENGLISH=" + countEng + ",MATHS=" + countMaths + ",PASTORAL=" + countPast;
        }
        //*************************************************************************

        private string GenerateLoginURL()
        {
            // Builds the route URL for the Index action of the Login controller using the current
            // request's UrlHelper.
            return Url.Action("Index", "Login");

        }

        //*************************************************************************
        //*************************************************************************

        private static string _ClassName = TC.DAL.Utils.StringUtils.ShortenFullNamespace(new StackFrame().GetMethod().DeclaringType.FullName);

        /// <summary>
        /// Permission levels held in static fields, so every controller instance shares the same
        /// values.
        /// </summary>
        private static OGWPermission.Permission _StaffPermission = OGWPermission.Permission.Staff;
        private static OGWPermission.Permission _AdminPermission = OGWPermission.Permission.Admin;
        private static OGWPermission.Permission _StudentPermission = OGWPermission.Permission.Student;
        private static OGWPermission.Permission _NonePermission = OGWPermission.Permission.None;

        /// <summary>
        /// The five group type names. They match the labels that UpdateGroupCounters writes into
        /// its summary string.
        /// </summary>
        private List<string> _ValidTypes = new List<string>() { "ALL", "VA", "ENGLISH", "MATHS", "PASTORAL" };

        private string _InvalidModeMsg = "Invalid Mode parameter";
        private string _MissingAcademicYearMsg = "Academic Year is missing";
        private string _MissingStaffIdMsg = "Staff ID is missing";
        private string _MissingGroupIDMsg = "Group ID not found";
        private string _MissingIdMsg = "ID is missing";
        private string _MissingEnrolments = "Selected Student has no Enrolments";
        /// <summary>
        /// Holds a literal {TYPE} token, not a {0} index, so string.Format alone would not fill it
        /// in.
        /// </summary>
        private string _MissingStudentsMsg = "No {TYPE} Students found";
        private string _MissingSearchValueMsg = "Search Value is Missing or Invalid";
        
        /// <summary>
        /// Public and static, so these session key names can be read from outside this controller.
        /// </summary>
        public static string _SessionKeyStudentBeingEditedVA = "STUDENTS_BEING_EDITED_VA";
        public static string _SessionKeyStudentBeingEditedEM = "STUDENTS_BEING_EDITED_EM";


        /// <summary>
        /// These two are prefixes. The grade list ID is appended, so estactvaID 42 gives
        /// "SESSION_AVAILABLE_STUDENT_GRADES_VA_42" and each ID caches its own list.
        /// </summary>
        private string _SessionKeyStudentGradesVA = "SESSION_AVAILABLE_STUDENT_GRADES_VA_";
        private string _SessionKeyStudentGradesEM = "SESSION_AVAILABLE_STUDENT_GRADES_EM_";
        /// <summary>
        /// Has no ID suffix, so there is one start-grade list per session.
        /// </summary>
        private string _SessionKeyStartGradesEM = "SESSION_AVAILABLE_START_GRADES_EM";

         /// <summary>
         /// Session key names for the VA and EM student deltas.
         /// </summary>
         private string _SessionKeyDeltaStudentsVA = "DELTA_STUDENTS_VA";
         private string _SessionKeyDeltaStudentsEM = "DELTA_STUDENTS_EM";

        
        //*************************************************************************
        //*************************************************************************

        /// <summary>
        /// Returns a List of Student Effort Grades for the Start/End Grades
        /// </summary>
        /// <returns></returns>
        private List<StudentGradeViewModel> RetrieveStudentGradesVA(HttpContext context, string rowType, int estactvaID, bool addBlank = true)
        {
            // Path used to label the trace entry written when loading fails.
            string path = this.PathGet(_ClassName); //base path - leave method
            BaseViewModel kendoResult = new BaseViewModel();
            //set up the empty list - but will almost certainly be overwritten
            List<StudentGradeViewModel> gradeList = new List<StudentGradeViewModel>();

            //Set up the key to access the Session variable 
            string sessionKey = _SessionKeyStudentGradesVA + estactvaID.ToString();

            // An ID of zero or less skips both the session and the DAL. It falls through to the
            // failure branch, which logs and returns an empty list.
            if (estactvaID > 0)
            {
                //does the session have a value ?
                object sessionValue = context.Session[sessionKey];
                // On a session hit, the stored list is returned at once, without checking the
                // academic year or calling the DAL.
                if (sessionValue != null)
                {
                    gradeList = (List<StudentGradeViewModel>)sessionValue;
                    return gradeList;
                }

                //get the sql connector and the ACY
                this.GetConnectionString();
                // The year is only checked for presence and shown in the success message. It is
                // not passed to LoadAvailableStudentGradesVA.
                string selectedyearref = SystemCache.GetSelectedYear();

                if (String.IsNullOrEmpty(selectedyearref))
                {
                    kendoResult.IsSuccess = false;
                    kendoResult.ErrorMsg = "Missing Academic Year";
                    kendoResult.FriendlyMsg = "Missing Academic Year";
                }
                else
                {
                    //Call the DAL Manager
                    GradeListDTO result = new GradesMGR(SessionHelper.GetSessionParams(context, TC.DALHelpers.MGRHelper.TimeoutTypes.DefaultProvider)).LoadAvailableStudentGradesVA(estactvaID);

                    //Check the result
                    if (result.Success)
                    {

                        // The VA blank row uses GradeID -999, whereas the EM lists use 0. Code
                        // that tests for "no grade" has to allow for whichever list it came from.
                        if (addBlank)
                        {
                            StudentGradeViewModel vm1 = new StudentGradeViewModel();
                            vm1.GradeID = -999;
                            vm1.GradeName = "";
                            vm1.DisplayGradeName = "";
                            vm1.Points = 0;
                            vm1.L2Points = "";
                            gradeList.Add(vm1);
                        }

                        // Copies each DAL grade as it is; for VA, the display name is just the
                        // grade text.
                        foreach (GradeDTO al in result.DTOlist)
                        {
                            StudentGradeViewModel vm = new StudentGradeViewModel();
                            vm.GradeID = al.ID;// getting ID so we can reference back to session data later
                            vm.GradeName = al.Grade;
                            vm.DisplayGradeName = al.Grade;
                            vm.Points = al.Points;
                            vm.L2Points = al.L2Points;
                            gradeList.Add(vm);
                        }

                        kendoResult.IsSuccess = true; //if it reaches here, it is successful
                        // The count includes the blank row. Three DAL grades with addBlank true
                        // give "4 StudentGrades Loaded (Year=...)".
                        kendoResult.SuccessMsg = string.Format("{0} StudentGrades Loaded (Year={1})", gradeList.Count(), selectedyearref);
                    }
                    else
                    {
                        kendoResult.IsSuccess = false;
                        kendoResult.ErrorMsg = result.ErrMsg;
                        kendoResult.FriendlyMsg = result.FriendlyMsg;
                    }
                }

            }
            else
            {
                kendoResult.IsSuccess = false;
                kendoResult.ErrorMsg = kendoResult.FriendlyMsg = "Missing ID Value";
            }

            // On failure the VA version logs and returns an empty list without storing it. The
            // next call therefore tries the DAL again.
            if (!kendoResult.IsSuccess)
            {
                // Log if there is an error
                TraceHelper.TraceNonError(context, path, "Error: " + kendoResult.ErrorMsg);

                //do not throw an exception - just return the empty list
                return gradeList; // return whatever has been generated - in these error cases it will be empty
            }

            //store in the session
            context.Session[sessionKey] = gradeList;

            // Only successful lists reach the session store. The key does not include addBlank, so
            // the first successful call decides whether later cached results contain the blank
            // row.
            return gradeList;

        }
        //*************************************************************************
        //*************************************************************************

        /// <summary>
        /// Returns a List of Student Effort Grades for the Start/End Grades
        /// </summary>
        /// <returns></returns>
        private List<StudentGradeViewModel> RetrieveStudentGradesEM(HttpContext context, string rowType, int ID, bool addBlank = true)
        {
            // Follows the same session-then-DAL flow as the VA method, but it throws on failure
            // instead of returning an empty list.
            string path = this.PathGet(_ClassName); //base path - leave method
            BaseViewModel kendoResult = new BaseViewModel();
            //set up the empty list - but will almost certainly be overwritten
            List<StudentGradeViewModel> gradeList = new List<StudentGradeViewModel>();

            //Set up the key to access the Session variable 
            string sessionKey = _SessionKeyStudentGradesEM + ID.ToString();

            // An ID of zero or less leads to a MissingDataException carrying "Missing ID Value".
            if (ID > 0)
            {
                //does the session have a value ?
                object sessionValue = context.Session[sessionKey];
                if (sessionValue != null)
                {
                    gradeList = (List< StudentGradeViewModel>)sessionValue;
                    return gradeList;
                }

                //get the sql connector and the ACY
                this.GetConnectionString();
                string selectedyearref = SystemCache.GetSelectedYear();

                if (String.IsNullOrEmpty(selectedyearref))
                {
                    kendoResult.IsSuccess = false;
                    kendoResult.ErrorMsg = "Missing Academic Year";
                    kendoResult.FriendlyMsg = "Missing Academic Year";
                }
                else
                {
                    //Call the DAL Manager
                    GradeListDTO result = new GradesMGR(SessionHelper.GetSessionParams(context, TC.DALHelpers.MGRHelper.TimeoutTypes.DefaultProvider)).LoadAvailableStudentGradesEM(ID);

                    //Check the result
                    if (result.Success)
                    {

                        if (addBlank)
                        {
                            StudentGradeViewModel vm1 = new StudentGradeViewModel();
                            // The blank row for EM grades has GradeID 0, the same value the name
                            // lookups return for an empty name.
                            vm1.GradeID = 0;
                            vm1.GradeName = "";
                            vm1.DisplayGradeName = "";
                            vm1.Points = 0;
                            vm1.L2Points = "";
                            gradeList.Add(vm1);
                        }

                        foreach (GradeDTO al in result.DTOlist)
                        {
                            StudentGradeViewModel vm = new StudentGradeViewModel();
                            vm.GradeID = al.ID;// getting ID so we can reference back to session data later
                            vm.GradeName = al.Grade;
                            // The display text shows the points. Grade "B" with 40 points is shown
                            // as "B (40 Points)", while GradeName stays "B" for name matching.
                            vm.DisplayGradeName = string.Format("{0} ({1} Points)", al.Grade, al.Points);
                            vm.Points = al.Points;
                            vm.L2Points = al.L2Points;
                            gradeList.Add(vm);
                        }

                        kendoResult.IsSuccess = true; //if it reaches here, it is successful
                        kendoResult.SuccessMsg = string.Format("{0} StudentGrades Loaded (Year={1})", gradeList.Count(), selectedyearref);
                    }
                    else
                    {
                        kendoResult.IsSuccess = false;
                        kendoResult.ErrorMsg = result.ErrMsg;
                        kendoResult.FriendlyMsg = result.FriendlyMsg;
                    }
                }
            }
            else
            {
                    kendoResult.IsSuccess = false;
                    kendoResult.ErrorMsg = kendoResult.FriendlyMsg = "Missing ID Value";
            }
            
            // Failures, including a missing year or a DAL error, are logged and then raised as
            // MissingDataException with the friendly message. Callers must catch this exception.
            if (!kendoResult.IsSuccess)
            {
                // Log if there is an error
                TraceHelper.TraceNonError(context, path, "Error: " + kendoResult.ErrorMsg);

                //Do not return an EMPTY list
                throw new MissingDataException(kendoResult.FriendlyMsg);
            }

            //store in the session
            context.Session[sessionKey] = gradeList;

            // The list is cached under the ID-specific EM key, so repeat calls for the same ID in
            // this session skip the DAL.
            return gradeList;

        }


        /// <summary>
        /// Returns a List of Student Effort Grades for the Start/End Grades
        /// </summary>
        /// <returns></returns>
        private List<StudentGradeViewModel> RetrieveStStartGradesEM(HttpContext context, bool addBlank = true)
        {
            // Loads the EM start grades. It has no ID, uses one session key for the whole session,
            // and throws on failure like the EM method.
            string path = this.PathGet(_ClassName); //base path - leave method
            BaseViewModel kendoResult = new BaseViewModel();
            //set up the empty list - but will almost certainly be overwritten
            List<StudentGradeViewModel> gradeList = new List<StudentGradeViewModel>();

            //Set up the key to access the Session variable 
            string sessionKey = this._SessionKeyStartGradesEM;

            //does the session have a value ?
            object sessionValue = context.Session[sessionKey];
                if (sessionValue != null)
                {
                    gradeList = (List<StudentGradeViewModel>)sessionValue;
                    return gradeList;
                }

                //get the sql connector and the ACY
                this.GetConnectionString();
                string selectedyearref = SystemCache.GetSelectedYear();

                if (String.IsNullOrEmpty(selectedyearref))
                {
                    kendoResult.IsSuccess = false;
                    kendoResult.ErrorMsg = "Missing Academic Year";
                    kendoResult.FriendlyMsg = "Missing Academic Year";
                }
                else
                {
                    //Call the DAL Manager
                    GradeListDTO result = new GradesMGR(SessionHelper.GetSessionParams(context, TC.DALHelpers.MGRHelper.TimeoutTypes.DefaultProvider)).LoadStartGradesEM();

                    //Check the result
                    if (result.Success)
                    {
                        // This blank row leaves L2Points unset, unlike the blank rows in the other
                        // two lists.
                        if (addBlank)
                        {
                            StudentGradeViewModel vm1 = new StudentGradeViewModel();
                            vm1.GradeID = 0;
                            vm1.GradeName = "";
                            vm1.DisplayGradeName = "";
                            vm1.Points = 0;
                            gradeList.Add(vm1);
                        }

                        foreach (GradeDTO al in result.DTOlist)
                        {
                            StudentGradeViewModel vm = new StudentGradeViewModel();
                            vm.GradeID = al.ID;// getting ID so we can reference back to session data later
                            vm.GradeName = al.Grade;
                            // The start list shows the DAL's Description text, while GradeName
                            // keeps the grade text that the name lookups match against.
                            vm.DisplayGradeName =  al.Description;
                            vm.Points = al.Points;
                            gradeList.Add(vm);
                        }

                        kendoResult.IsSuccess = true; //if it reaches here, it is successful
                        kendoResult.SuccessMsg = string.Format("{0} StartGrades Loaded (Year={1})", gradeList.Count(), selectedyearref);
                    }
                    else
                    {
                        kendoResult.IsSuccess = false;
                        kendoResult.ErrorMsg = result.ErrMsg;
                        kendoResult.FriendlyMsg = result.FriendlyMsg;
                    }
                }
            
            // The year check and the DAL call are the only ways to fail here, since there is no ID
            // to validate.
            if (!kendoResult.IsSuccess)
            {
                // Log if there is an error
                TraceHelper.TraceNonError(context, path, "Error: " + kendoResult.ErrorMsg);

                //An EMPTY list would muck up the grid - so throw a new error back that the JavaScript should handle
                throw new MissingDataException(kendoResult.FriendlyMsg);
            }

            //store in the session
            context.Session[sessionKey] = gradeList;

            // The list is cached under _SessionKeyStartGradesEM, so later calls in the session
            // return it directly.
            return gradeList;

        }


        /// <summary>
        /// Searches a list the caller supplies, ignoring case, and returns the first matching
        /// GradeID. Both an empty name and a name that matches nothing give 0, so the two cases
        /// cannot be told apart here.
        /// </summary>
        private int GetEffortGradeIDforName(List<StudentGradeViewModel> effortGradesList, string gradeNameValue)
        {
            int gradeID = 0;
            if (string.IsNullOrEmpty(gradeNameValue))
            {
                gradeID = 0; //initial value
            }
            else
            {
                foreach (StudentGradeViewModel item in effortGradesList)
                {
                    // A null GradeName in the list would throw at this comparison. The blank rows
                    // built above use "" and compare without error.
                    if (gradeNameValue.ToUpper() == item.GradeName.ToUpper())
                    {
                        gradeID = item.GradeID;
                        break;
                    }
                }
            }
            return gradeID;
        }

        /// <summary>
        /// Picks the VA list when rowType is "VA" in any case, and the EM list for any other value.
        /// It then returns the matching GradeID, 0 for an empty name, or -1 when there is no match.
        /// </summary>
        private int GetGradeIDforName(HttpContext context, string rowType, string gradeNameValue, int estactID)
        {
            int gradeID = 0;
            if (String.IsNullOrEmpty(gradeNameValue))
            {
                gradeID = 0; //initial value
            }
            else
            {
                bool found = false;
                List<StudentGradeViewModel> grades = new List<StudentGradeViewModel>(); 
                // rowType must not be null, because ToUpper is called on it.
                if (rowType.ToUpper() == "VA")
                {
                    grades = this.RetrieveStudentGradesVA(context,rowType, estactID);
                }
                else
                {
                    // For the EM list, a load failure throws MissingDataException out of this
                    // method. On the VA path, a load failure yields an empty list and therefore
                    // -1.
                    grades = this.RetrieveStudentGradesEM(context,rowType, estactID);
                }

                foreach (StudentGradeViewModel item in grades)
                {


                    // gradeNameValue is never empty here, so it never matches the blank row's "".
                    // For example, "b" matches "B" and returns that grade's ID.
                    if (gradeNameValue.ToUpper() == item.GradeName.ToUpper())
                    {
                        gradeID = item.GradeID;
                        found = true;
                        break;
                    }
                }

                // -1 means the name was not found, which keeps it separate from 0, the result for
                // an empty name.
                if (!found)
                {
                    gradeID = -1;//Set the default return to a -1 value.
                }
            }
            return gradeID;
        }

        
        /// <summary>
        /// Works like GetGradeIDforName, but always searches the EM start-grade list: empty gives
        /// 0, a match gives its ID, and no match gives -1.
        /// </summary>
        private int GetStartGradeIDforName(HttpContext context, string rowType, string gradeNameValue, int estactID)
        {
            int gradeID = 0;
            if (String.IsNullOrEmpty(gradeNameValue))
            {
                gradeID = 0; //initial value
            }
            else
            {
                bool found = false;
                // May throw MissingDataException if the start grades cannot be loaded and none are
                // cached.
                List<StudentGradeViewModel> grades = this.RetrieveStStartGradesEM(context);
                foreach (StudentGradeViewModel item in grades)
                {
                    if (gradeNameValue.ToUpper() == item.GradeName.ToUpper())
                    {
                        gradeID = item.GradeID;
                        found = true;
                        break;
                    }
                }
                if (!found)
                {
                    gradeID = -1;//Set the default return to a -1 value.
                }
            }
            return gradeID;
        }

        //Not using any cache - only to ensure most up to date indicators available.
        private StudentIndDTO GetStudentIndicators(HttpContext context, string academicyearid, string studentRef)
        {
            // Builds a fresh StudentMGR from the session parameters and returns its DTO without
            // checking for success, so callers must inspect the result themselves.
            return new StudentMGR(SessionHelper.GetSessionParams(context, TC.DALHelpers.MGRHelper.TimeoutTypes.DefaultProvider)).GetStudentIndicators(academicyearid, studentRef);
        }


    }//GroupsController



}//BrileDor.Controllers
