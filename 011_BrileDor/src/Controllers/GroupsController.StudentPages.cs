/*
 * Handles the student pages of the groups controller. VAStudents and EMStudents restore ampersands
 * in cargoValue and default an empty mode to GROUP. For a group mode they resolve the group by ID
 * or code for the selected year; other modes go through TransformStudentMode. They then set view
 * bag state and hand the values to VAGroupStudents or EMGroupStudents. The remaining actions
 * redirect. Individual-student actions send mode STUDENT with the student reference as cargoValue.
 * The *StudentMode actions check the student permission, read the login details and choose the VA,
 * English or Maths page, falling back to the MissingDataError page.
 */
using System;
using System.Web;
using System.Web.Mvc;
using TC.DAL.DataMGT;
using TC.DALHelpers;
using BrileDor.BL.Extensions;
using BrileDor.Cache;
using BrileDor.Helpers;
using BrileDor.Properties;
using TC.DAL.DataMGT.DTO;

namespace BrileDor.Controllers
{
    public partial class GroupsController : Controller
    {
        /// <summary>
        /// Handles requests to display VA students
        /// </summary>
        [HttpGet]
        public ActionResult VAStudents(string mode, int groupID = -1, string cargoValue = "", string tab = "")
        {
            string memberName = this.PathGet(_ClassName);
            HttpContext context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, memberName, false, "", "");

            // The TRANSFORMED_AMPERSAND placeholder is turned back into a literal "&" before
            // cargoValue is used as a group code or student reference, so "A TRANSFORMED_AMPERSAND
            // B" becomes "A & B".
            while (cargoValue.Contains("TRANSFORMED_AMPERSAND"))
            {
                cargoValue = cargoValue.Replace("TRANSFORMED_AMPERSAND", "&");
            }

            if (string.IsNullOrEmpty(mode))
            {
                // An empty mode is handled as a group request, which then needs a positive groupID
                // or a non-empty cargoValue.
                mode = "GROUP";
            }

            // Both group modes end as GROUP, with groupID and cargoValue replaced by the loaded
            // group's ID and code. For example, GROUPCODE with groupID -1 and cargoValue "X1" is
            // looked up by code, and VAGroupStudents then gets mode GROUP plus both the ID and the
            // code.
            if (mode == "GROUPCODE" || mode == "GROUP")
            {
                string selectedYear = SystemCache.GetSelectedYear();

                if (!string.IsNullOrEmpty(selectedYear))
                {
                    TeachingGroupsMGR mgr = new TeachingGroupsMGR(SessionHelper.GetSessionParams(context, MGRHelper.TimeoutTypes.Standard));
                    TeachingGroupDTO dto = null;

                    // A positive groupID wins over cargoValue. An ID of 0 or below falls through
                    // to the lookup by code.
                    if (groupID > 0)
                    {
                        dto = mgr.LoadGroupForID(selectedYear, groupID);
                    }
                    else if (!string.IsNullOrEmpty(cargoValue))
                    {
                        dto = mgr.LoadGroupForCode(selectedYear, cargoValue);
                    }
                    else
                    {
                        // With no usable ID and no code there is nothing to look up, so the
                        // request fails with an exception instead of a redirect.
                        throw new Exception("VAStudents: Missing 'Group' parameter");
                    }

                    if (dto.Success)
                    {
                        groupID = dto.GroupID;
                        cargoValue = dto.GroupCode;
                        mode = "GROUP";
                    }
                    else
                    {
                        // A failed lookup throws, and the manager's friendly message is appended
                        // to the exception text.
                        throw new Exception("VAStudents: Invalid Group " + dto.FriendlyMsg);
                    }
                }
                else
                {
                    // Group lookups are scoped to the selected academic year. Without one, no
                    // lookup is tried.
                    throw new Exception("VAStudents: Invalid 'SelectedYear'");
                }
            }
            else
            {
                // Non-group modes keep groupID and cargoValue as sent. For STUDENT, cargoValue
                // carries the student reference.
                mode = SystemHelper.TransformStudentMode(mode);
            }

            // The view bag is set for the VA subject before rendering, using the mode, the
            // requested tab and the landing tab setting.
            this.UpdateOnDemandViewbagForMode("VA", mode, tab, SystemFlagsCache.GetLandingTabSetting());

            return this.VAGroupStudents(mode, groupID, cargoValue, tab);
        }

        /// <summary>
        /// Handles requests to display a single Student
        /// </summary>
        [HttpGet]
        public ActionResult VAIndividualStudent(string studentRef, string tab = "")
        {
            string memberName = this.PathGet(_ClassName);
            // Unlike VAStudents, initialisation is passed "VAStaffGroups".
            SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, memberName, false, "VAStaffGroups", "");

            // The student page is reached through VAStudents in STUDENT mode, so the group lookup
            // is skipped and studentRef travels as cargoValue.
            return this.RedirectToAction("VAStudents", "groups", new { mode = "STUDENT", groupID = -1, cargoValue = studentRef, tab = tab });
        }

        /// <summary>
        /// Chooses a subject page from the student's indicators for the selected year, checked in
        /// the order VA, English, Maths. A student with both EnglishInd and MathsInd set goes to
        /// the English page. Every redirect uses tab "DEFAULT".
        /// </summary>
        public ActionResult CalcIndividualStudent(string studentRef)
        {
            string memberName = this.PathGet(_ClassName);
            HttpContext context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, memberName, false, "VAStaffGroups", "");

            if (!string.IsNullOrEmpty(studentRef))
            {
                string selectedYear = SystemCache.GetSelectedYear();
                StudentIndDTO dto = this.GetStudentIndicators(context, selectedYear, studentRef);

                if (dto.VAInd)
                {
                    return this.RedirectToAction("VAIndividualStudent", "groups", new { studentRef = studentRef, tab = "DEFAULT" });
                }
                else if (dto.EnglishInd)
                {
                    return this.RedirectToAction("EngIndividualStudent", "groups", new { studentRef = studentRef, tab = "DEFAULT" });
                }
                else if (dto.MathsInd)
                {
                    return this.RedirectToAction("MathIndividualStudent", "groups", new { studentRef = studentRef, tab = "DEFAULT" });
                }
                else
                {
                    // None of the three indicators is set, so the student has no page to show and
                    // the missing-enrolments message is used.
                    return this.RedirectToAction("MissingDataError", "Error", new { origin = memberName, message = _MissingEnrolments, exception = _MissingEnrolments });
                }
            }
            else
            {
                // An empty or null studentRef never reaches the indicator lookup.
                return this.RedirectToAction("MissingDataError", "Error", new { origin = memberName, message = "StudentRef is Missing", exception = "StudentRef is Missing" });
            }
        }

        /// <summary>
        /// Handles requests to display EM students
        /// </summary>
        [HttpGet]
        public ActionResult EMStudents(string engMat, string mode, int groupID = -1, string cargoValue = "", string tab = "")
        {
            string memberName = this.PathGet(_ClassName);
            HttpContext context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, memberName, false, "", "");

            // The subject is checked first. A missing engMat fails even when a valid group is
            // given.
            if (string.IsNullOrEmpty(engMat))
            {
                throw new Exception("EMGroupStudents: Missing 'EngMat' parameter");
            }

            while (cargoValue.Contains("TRANSFORMED_AMPERSAND"))
            {
                cargoValue = cargoValue.Replace("TRANSFORMED_AMPERSAND", "&");
            }

            if (string.IsNullOrEmpty(mode))
            {
                mode = "GROUP";
            }

            // Group resolution here matches VAStudents. Afterwards mode is GROUP, and groupID and
            // cargoValue hold the loaded group's ID and code.
            if (mode == "GROUPCODE" || mode == "GROUP")
            {
                string selectedYear = SystemCache.GetSelectedYear();

                if (!string.IsNullOrEmpty(selectedYear))
                {
                    TeachingGroupsMGR mgr = new TeachingGroupsMGR(SessionHelper.GetSessionParams(context, MGRHelper.TimeoutTypes.Standard));
                    TeachingGroupDTO dto = null;

                    if (groupID > 0)
                    {
                        dto = mgr.LoadGroupForID(selectedYear, groupID);
                    }
                    else if (!string.IsNullOrEmpty(cargoValue))
                    {
                        dto = mgr.LoadGroupForCode(selectedYear, cargoValue);
                    }
                    else
                    {
                        throw new Exception("EMStudents: Missing 'Group' parameter");
                    }

                    if (dto.Success)
                    {
                        groupID = dto.GroupID;
                        cargoValue = dto.GroupCode;
                        mode = "GROUP";
                    }
                    else
                    {
                        // Unlike the VA action, the exception text does not include the manager's
                        // message.
                        throw new Exception("EMStudents: Invalid 'GroupCode' parameter");
                    }
                }
                else
                {
                    throw new Exception("EMStudents: Invalid 'SelectedYear'");
                }
            }
            else
            {
                mode = SystemHelper.TransformStudentMode(mode);
            }

            // The view bag subject is engMat itself, where VAStudents passes "VA".
            this.UpdateOnDemandViewbagForMode(engMat, mode, tab, SystemFlagsCache.GetLandingTabSetting());

            return this.EMGroupStudents(engMat, mode, groupID, cargoValue, tab);
        }

        /// <summary>
        /// Handles requests to display a single student
        /// </summary>
        [HttpGet]
        public ActionResult EngIndividualStudent(string studentRef, string tab = "")
        {
            // The route key EngMat binds to the engMat parameter of EMStudents. STUDENT mode skips
            // the group lookup.
            return this.RedirectToAction("EMStudents", "groups", new { EngMat = "ENGLISH", mode = "STUDENT", groupID = -1, cargoValue = studentRef, tab = tab });
        }

        [HttpGet]
        public ActionResult MathIndividualStudent(string studentRef, string tab = "")
        {
            return this.RedirectToAction("EMStudents", "groups", new { EngMat = "MATHS", mode = "STUDENT", groupID = -1, cargoValue = studentRef, tab = tab });
        }

        /// <summary>
        /// Entry point for a logged-in student. Only users holding the student permission get past
        /// the check. Others are sent to the login page.
        /// </summary>
        [HttpGet]
        public ActionResult VAStudentMode()
        {
            string memberName = this.PathGet(_ClassName);
            HttpContext context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, memberName, false, "VAStaffGroups", "");

            if (!SecurityHelper.CheckUserAndPermission(context, this, memberName, _StudentPermission))
            {
                return this.RedirectToAction("Index", "Login");
            }

            StudentDetsDTO studentDetsDTO = SecurityHelper.GetStudentLoginDetails(context);

            // Missing login details are traced and sent to the error page before Success is read.
            if (studentDetsDTO == null)
            {
                TraceHelper.TraceNonError(context, memberName, "Could not find Student");
                return this.RedirectToAction("MissingDataError", "Error", new { origin = memberName, message = "Could not find Student", exception = "Could not find Student" });
            }

            if (studentDetsDTO.Success)
            {
                string selectedYear = SystemCache.GetSelectedYear();
                string studentRef = studentDetsDTO.StudentRef;

                StudentIndDTO stuIndDTO = this.GetStudentIndicators(context, selectedYear, studentRef);

                // Each branch needs both the login flag and the matching indicator. They are
                // tested in the order VA, English, Maths. For example, IsEMStudent true,
                // EnglishInd false and MathsInd true leads to MathsStudentMode.
                if (studentDetsDTO.IsVAStudent && stuIndDTO.VAInd)
                {
                    // No cargoValue is sent, so VAStudents receives its default empty value along
                    // with the encoded student mode.
                    return this.RedirectToAction("VAStudents", "groups", new { mode = SystemHelper._EncodedSTUDENTMODE, tab = "DEFAULT" });
                }
                else if (studentDetsDTO.IsEMStudent && stuIndDTO.EnglishInd)
                {
                    return this.RedirectToAction("EnglishStudentMode", "groups");
                }
                else if (studentDetsDTO.IsEMStudent && stuIndDTO.MathsInd)
                {
                     return this.RedirectToAction("MathsStudentMode", "groups");
                }
                else
                {
                     // Covers a student whose login flags and indicators never line up, for
                     // example IsVAStudent with VAInd false and IsEMStudent false.
                     return this.RedirectToAction("MissingDataError", "Error", new { origin = memberName, message = Resources.MSG_MISSING_STUDENT_ACCESS, exception = "" });
                }

            }

            // Reached only when the login details report failure. The friendly message is shown
            // and ErrMsg goes in the exception slot.
            TraceHelper.TraceNonError(context, memberName, studentDetsDTO.FriendlyMsg);
            return this.RedirectToAction("MissingDataError", "Error", new { origin = memberName, message = studentDetsDTO.FriendlyMsg, exception = studentDetsDTO.ErrMsg });
        }

        /// <summary>
        /// Chooses only on the IsVAStudent login flag, with no indicator lookup. Students without
        /// it go to the Student page of Home.
        /// </summary>
        [HttpGet]
        public ActionResult DeltaStudentMode()
        {
            string memberName = this.PathGet(_ClassName);
            HttpContext context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, memberName, false, "VAStaffGroups", "");

            if (!SecurityHelper.CheckUserAndPermission(context, this, memberName, _StudentPermission))
            {
                return this.RedirectToAction("Index", "Login");
            }

            StudentDetsDTO studentDetsDTO = SecurityHelper.GetStudentLoginDetails(context);

            if (studentDetsDTO.Success)
            {
                if (studentDetsDTO.IsVAStudent)
                {
                    return this.RedirectToAction("VAStudents", "groups", new { mode = SystemHelper._EncodedSTUDENTMODE });
                }
                else
                {
                    return this.RedirectToAction("Student", "Home");
                }
            }

            TraceHelper.TraceNonError(context, memberName, studentDetsDTO.FriendlyMsg);
            return this.RedirectToAction("MissingDataError", "Error", new { origin = memberName, message = studentDetsDTO.FriendlyMsg, exception = studentDetsDTO.ErrMsg });
        }

        [HttpGet]
        public ActionResult EnglishStudentMode()
        {
            string memberName = this.PathGet(_ClassName);
            HttpContext context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, memberName, false, "VAStaffGroups", "");

            if (!SecurityHelper.CheckUserAndPermission(context, this, memberName, _StudentPermission))
            {
                return this.RedirectToAction("Index", "Login");
            }

            StudentDetsDTO studentDetsDTO = SecurityHelper.GetStudentLoginDetails(context);

            if (studentDetsDTO.Success)
            {
                string studentRef = studentDetsDTO.StudentRef;

                // The EM flag is tested before the VA flag. For the same login details, this and
                // VAStudentMode cannot bounce back and forth. VAStudentMode sends here only when
                // IsEMStudent is true, and this action sends back only when it is false.
                if (studentDetsDTO.IsEMStudent)
                {
                    // The student's own reference is passed as cargoValue, so the English page
                    // shows the logged-in student.
                    return this.RedirectToAction("EMStudents", "groups", new { EngMat = "ENGLISH", mode = SystemHelper._EncodedSTUDENTMODE, cargoValue = studentRef, tab = "DEFAULT" });
                }
                else if (studentDetsDTO.IsVAStudent)
                {
                    return this.RedirectToAction("VAStudentMode", "groups");
                }
                else
                {
                    return this.RedirectToAction("MissingDataError", "Error", new { origin = memberName, message = Resources.MSG_MISSING_STUDENT_ACCESS, exception = "" });
                }
            }

            TraceHelper.TraceNonError(context, memberName, studentDetsDTO.FriendlyMsg);
            return this.RedirectToAction("MissingDataError", "Error", new { origin = memberName, message = studentDetsDTO.FriendlyMsg, exception = studentDetsDTO.ErrMsg });
        }

        [HttpGet]
        public ActionResult MathsStudentMode()
        {
            string memberName = this.PathGet(_ClassName);
            HttpContext context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, memberName, false, "VAStaffGroups", "");

            if (!SecurityHelper.CheckUserAndPermission(context, this, memberName, _StudentPermission))
            {
                return this.RedirectToAction("Index", "Login");
            }

            StudentDetsDTO studentDetsDTO = SecurityHelper.GetStudentLoginDetails(context);

            if (studentDetsDTO.Success)
            {
                string studentRef = studentDetsDTO.StudentRef;

                if (studentDetsDTO.IsEMStudent)
                {
                    // Mirrors EnglishStudentMode with the subject set to MATHS.
                    return this.RedirectToAction("EMStudents", "groups", new { EngMat = "MATHS", mode = SystemHelper._EncodedSTUDENTMODE, cargoValue = studentRef, tab = "DEFAULT" });
                }
                else if (studentDetsDTO.IsVAStudent)
                {
                    return this.RedirectToAction("VAStudentMode", "groups");
                }
                else
                {
                    return this.RedirectToAction("MissingDataError", "Error", new { origin = memberName, message = Resources.MSG_MISSING_STUDENT_ACCESS, exception = "" });
                }
            }

            TraceHelper.TraceNonError(context, memberName, studentDetsDTO.FriendlyMsg);
            return this.RedirectToAction("MissingDataError", "Error", new { origin = memberName, message = studentDetsDTO.FriendlyMsg, exception = studentDetsDTO.ErrMsg });
        }

        /// <summary>
        /// Always opens the English view in STUDENT mode. No tab is sent, so EMStudents uses its
        /// empty default tab.
        /// </summary>
        [HttpGet]
        public ActionResult PastIndividualStudent(string studentRef)
        {
            return this.RedirectToAction("EMStudents", "groups", new { engMat = "ENGLISH", mode = "STUDENT", groupID = -1, cargoValue = studentRef });
        }
    }
}
