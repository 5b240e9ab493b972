/*
 * Supplies the labels, titles and show, hide or edit decisions for in-year grade columns in the
 * grade grids. Grade headings for an academic year are fetched through GradesMGR once, then kept
 * in the ASP.NET session under a key made from "SESSION_GRADE_HEADINGS_FOR_" and the year. The
 * heading, hidden and editable lookups take the year from SystemCache.GetSelectedYear, load that
 * list and scan it for the heading whose InYearGradeID equals the given month ID.
 * ClearGradeHeadingsForYear empties the same session entry so the next lookup refetches. The other
 * methods read system flags, user-defined field names and named settings with fixed fallbacks, or
 * map the "STUDENTS_MODE_EMVA" session value to column visibility.
 */
using System;
using System.Collections.Generic;
using System.Web;
using BrileDor.Helpers;
using BrileDor.Models;
using TC.DAL.DataMGT;
using TC.DAL.DataMGT.DTO;
using TC.DALHelpers;

namespace BrileDor.Cache.DataCache
{
    public class Grades
    {

        /// <summary>
        /// Sets the session entry for the year to null, so the next LoadGradeHeadingsForYear call
        /// for that year goes back to GradesMGR. The key must be built exactly as
        /// LoadGradeHeadingsForYear builds it, or the cached list survives. Any exception, for
        /// example from a null context or session, is caught and not rethrown; with a debugger
        /// attached, execution breaks first.
        /// </summary>
        public static void ClearGradeHeadingsForYear(HttpContext context, string academicYearID)
        {
            try
            {
                // The {YEAR} placeholder is replaced by the academic year ID, so "Y1" gives
                // "SESSION_GRADE_HEADINGS_FOR_Y1". A null ID removes the placeholder and leaves
                // "SESSION_GRADE_HEADINGS_FOR_".
                string key = "SESSION_GRADE_HEADINGS_FOR_{YEAR}";
                if (key.Contains("{YEAR}"))
                {
                    key = key.Replace("{YEAR}", academicYearID);
                }
                context.Session[key] = null;
            }
            catch (Exception e)
            {

                string err = e.Message;
                if (System.Diagnostics.Debugger.IsAttached)
                {
                    System.Diagnostics.Debugger.Break();
                }
            }
        }

        /// <summary>
        /// Returns the grade headings for a year, loading them once per session and year. Never
        /// returns null: a failed load gives an empty list, and an exception is passed to the caller.
        /// </summary>
        public static List<GradesHeadingDTO> LoadGradeHeadingsForYear(HttpContext context, string academicYearID)
        {
            List<GradesHeadingDTO> list = new List<GradesHeadingDTO>();

            try
            {
                // Same key format as ClearGradeHeadingsForYear, so each year's list is cached once
                // per session and different years never share an entry.
                string key = "SESSION_GRADE_HEADINGS_FOR_{YEAR}";
                if (key.Contains("{YEAR}"))
                {
                    key = key.Replace("{YEAR}", academicYearID);
                }
                // Only a successful load is stored. After a failed load the entry stays null, so
                // every later call tries the database again and returns an empty list each time
                // the load fails.
                var data = context.Session[key];
                if (data == null)
                {
                    //get the list from the sql server and store it in session                
                    GradesMGR mgr = new GradesMGR(SessionHelper.GetSessionParams(context, MGRHelper.TimeoutTypes.Medium));
                    GradesHeadingListDTO dto = mgr.LoadGradeHeadings(academicYearID);
                    if (dto.Success)
                    {
                        list = dto.DTOlist;
                        context.Session[key] = list;
                    }
                }
                else
                {
                    // The session entry is assumed to hold a List<GradesHeadingDTO>. Anything else
                    // stored under this key raises InvalidCastException, which the catch below
                    // rethrows.
                    list = (List<GradesHeadingDTO>)data;
                }
            }
            catch (Exception e)
            {

                string err = e.Message;
                if (System.Diagnostics.Debugger.IsAttached)
                {
                    System.Diagnostics.Debugger.Break();
                }
                // Rethrowing with a bare throw keeps the original stack trace after the debugger
                // hook has run.
                throw;
            }

            return list;
        }

        /// <summary>
        /// Uses the display name configured for the InYearEffortGrade user-defined field and falls
        /// back to "Effort Grade" only when that name is null or empty. Trimming happens after the
        /// fallback, so a name of only spaces comes back as an empty string rather than the
        /// default.
        /// </summary>
        public static string GetEffortGradeHeading()
        {
            string sheading = ScriptCache.GetUDFDisplayFieldname("InYearEffortGrade");
            
            if (string.IsNullOrEmpty(sheading))
            {
                sheading = "Effort Grade";
            }

            return sheading.Trim();
        }

        /// <summary>
        /// Same rule as GetEffortGradeHeading, applied to the InYearNotes field with "Notes" as the
        /// fallback; a name of only spaces also trims to an empty string.
        /// </summary>
        public static string GetNotesHeading()
        {
            string sheading = ScriptCache.GetUDFDisplayFieldname("InYearNotes");
                        
            if (string.IsNullOrEmpty(sheading))
            {
                sheading = "Notes";
            }

            return sheading.Trim();
        }



        /// <summary>
        /// Passes HttpContext.Current to the overload below. Outside a request that context is
        /// null, and the heading load fails with an exception.
        /// </summary>
        public static string GetGradeHeadingForYear(int monthID)
        {
            HttpContext context = HttpContext.Current;
            return GetGradeHeadingForYear(context, monthID);
        }

        /// <summary>
        /// The year comes from SystemCache's selected year, not from a parameter. The first heading
        /// whose InYearGradeID equals monthID decides the result. When no heading matches,
        /// including an empty list after a failed load, the initial value is returned. Exceptions
        /// from loading the headings propagate to the caller.
        /// </summary>
        public static string GetGradeHeadingForYear(HttpContext context, int monthID)
        {
            string sGradeHdg = "Missing"; //this default should never be displayed

            string year = SystemCache.GetSelectedYear();
            List<GradesHeadingDTO> list = LoadGradeHeadingsForYear(context, year);
            if (list != null)
            {
                foreach (GradesHeadingDTO dbItem in list)
                {
                    if (dbItem.InYearGradeID == monthID)
                    {
                        // GradeDescription wins over DefaultDescription. For example,
                        // GradeDescription "" with DefaultDescription "Term 1" gives "Term 1", and
                        // both empty gives "Unknown".
                        if (!string.IsNullOrEmpty(dbItem.GradeDescription))                        
                        { sGradeHdg = dbItem.GradeDescription; }
                        else if (!string.IsNullOrEmpty(dbItem.DefaultDescription))                        
                        { sGradeHdg = dbItem.DefaultDescription; }
                        else
                        {
                            sGradeHdg = "Unknown";
                        }
                        // Stops at the first match, so a later heading with the same ID is
                        // ignored.
                        break;
                    }
                }
            }

            return sGradeHdg;
        }

        /// <summary>
        /// Reads the UserDefinedName of the InYearEffortGrade field DTO, looked up with "n/a" as
        /// its first argument, rather than the display name used by GetEffortGradeHeading, and does
        /// not trim it. A name of "Attitude" gives "Toggle additional ‘Attitude’ columns"; with no
        /// DTO or an empty name, "Effort Grade" is inserted.
        /// </summary>
        public static string GetEffortGradeTitle()
        {
            string sTitle = "Toggle additional ‘[EFFORT_GRADE]’ columns";
            string sHeading = "";
            UserDefinedFieldDTO udfEfforDto = ScriptCache.GetUDFFieldDTO("n/a", "InYearEffortGrade");
            if (udfEfforDto != null)
            {
                sHeading = udfEfforDto.UserDefinedName;
            }

            if (string.IsNullOrEmpty(sHeading))
            {
                sHeading = "Effort Grade";
            }

            sTitle = sTitle.Replace("[EFFORT_GRADE]", sHeading);

            return sTitle;
        }

        /// <summary>
        /// Wraps the heading from GetGradeHeadingForYear in the title text, so an unmatched month
        /// ID yields "Show or Hide ‘Missing’ Columns".
        /// </summary>
        public static string GetInYearGradeColumnsTitle(int monthID)
        {
            string sTitle = "Show or Hide ‘[GRADE_HDG]’ Columns";
            string sHeading = GetGradeHeadingForYear(HttpContext.Current, monthID);

            sTitle = sTitle.Replace("[GRADE_HDG]", sHeading);


            return sTitle;
        }


        /// <summary>
        /// Returns the DisplayEffortGrade system flag's value, or false when the flag is not found.
        /// </summary>
        public static bool IsEffortGradeVisible()
        {
            bool isVisible = false;
            SystemFlagDTO sfagDto = SystemFlagsCache.GetSystemFlagByID((int)SystemFlags.InYearGrades_DisplayEffortGrade);            
            if (sfagDto != null)
            {
                isVisible = sfagDto.FlagValue;
            }
            return isVisible;
        }

        /// <summary>
        /// Inverse of the DisplayStartCols flag: the columns count as hidden unless the flag exists
        /// and is true, so a missing flag hides them.
        /// </summary>
        public static bool IsStartColsHidden()
        {
            bool isHidden = true;
            SystemFlagDTO sfagDto = SystemFlagsCache.GetSystemFlagByID((int)SystemFlags.InYearGrades_DisplayStartCols);
            if (sfagDto != null)
            {
                if (sfagDto.FlagValue == true)
                {
                    isHidden = false;
                }
            }
            return isHidden;
        }

        /// <summary>
        /// Uses HttpContext.Current and the selected year. A grade is shown only when the first
        /// heading matching monthID has ShowByDefault set. An unmatched month ID, or an empty list
        /// after a failed load, counts as hidden.
        /// </summary>
        public static bool IsGradeHiddenForYear(int monthID)
        {
            bool isHidden = true;

            string year = SystemCache.GetSelectedYear();
            List<GradesHeadingDTO> list = LoadGradeHeadingsForYear(HttpContext.Current, year);
            if (list != null)
            {
                foreach (GradesHeadingDTO dbItem in list)
                {
                    if (dbItem.InYearGradeID == monthID)
                    {                        
                        if (!dbItem.ShowByDefault)
                        {
                            break; //return true
                        }
                        else
                        {
                            isHidden = false;
                            break;
                        }
                    }
                }
            }

            return isHidden;
        }

        /// <summary>
        /// Same rule as the overload above, but reaches the session cache through the caller's
        /// context instead of HttpContext.Current.
        /// </summary>
        public static bool IsGradeHiddenForYear(HttpContext context, int monthID)
        {
            bool isHidden = true;
            string year = SystemCache.GetSelectedYear();
            List<GradesHeadingDTO> list = LoadGradeHeadingsForYear(context, year);
            if (list != null)
            {
                foreach (GradesHeadingDTO dbItem in list)
                {
                    if (dbItem.InYearGradeID == monthID)
                    {
                        if (!dbItem.ShowByDefault)
                        {
                            break; //return true
                        }
                        else
                        {
                            isHidden = false; //return false
                            break; 
                        }
                    }
                }
            }

            return isHidden;
        }


        /// <summary>
        /// In student mode, as judged by SystemHelper.IsStudentMode on modelData.Mode, every grade
        /// is read-only and no headings are loaded; modelData must not be null. Otherwise the first
        /// heading matching monthID decides through IsGradeEditable. An unmatched month ID stays
        /// editable, which is the opposite default to IsGradeHiddenForYear.
        /// </summary>
        public static bool IsGradeEditableForYear(int monthID, GroupGridViewModel modelData)
        {
            bool isEditable = true;
            HttpContext context = HttpContext.Current ;
            string year = SystemCache.GetSelectedYear();                       
            if (SystemHelper.IsStudentMode(modelData.Mode))
            {
                isEditable = false;
            }
            else
            { 
                List<GradesHeadingDTO> list = LoadGradeHeadingsForYear(context, year);
                if (list != null)
                {
                    foreach (GradesHeadingDTO dbItem in list)
                    {
                        if (dbItem.InYearGradeID == monthID)
                        {
                            if (dbItem.IsGradeEditable)
                            {
                                isEditable = true;
                                break;
                            }
                            else
                            {
                                isEditable = false;
                                break;
                            }
                        }
                    }
                }
            }

            return isEditable;
        }


        /// <summary>
        /// Same lookup as the overload above but without the student-mode check, so it can report a
        /// grade as editable in student mode.
        /// </summary>
        public static bool IsGradeEditableForYear(int monthID)
        {
            bool isEditable = true;
            HttpContext context = HttpContext.Current;
            string year = SystemCache.GetSelectedYear();
            List<GradesHeadingDTO> list = LoadGradeHeadingsForYear(context, year);
            if (list != null)
            {
                foreach (GradesHeadingDTO dbItem in list)
                {
                    if (dbItem.InYearGradeID == monthID)
                    {
                        if (dbItem.IsGradeEditable)
                        {
                            isEditable = true;
                            break;
                        }
                        else
                        {
                            isEditable = false;
                            break;
                        }
                    }
                }
            }

            return isEditable;
        }

        /// <summary>
        /// Ignores both arguments and the headings list, so notes are always reported hidden.
        /// </summary>
        public static bool IsNoteHiddenForYear(HttpContext context, int monthID)
        {
            return true; //defaults to hidden
        }

        /// <summary>
        /// Returns the DisplayNationalColourCoding flag's value, or false when the flag is not
        /// found.
        /// </summary>
        public static bool ShowNationalColourCoding()
        {
            bool bShow = false;
            SystemFlagDTO sfagDto = SystemFlagsCache.GetSystemFlagByID((int)SystemFlags.InYearGrades_DisplayNationalColourCoding);
            if (sfagDto != null)
            {
                bShow = sfagDto.FlagValue;
            }
            return bShow;
        }

        /// <summary>
        /// Returns the DisplayNationalColourCodingTextColumn flag's value, or false when the flag
        /// is not found.
        /// </summary>
        public static bool ShowNationalColourCodingTextColumn()
        {
            bool bShow = false;
            SystemFlagDTO sfagDto = SystemFlagsCache.GetSystemFlagByID((int)SystemFlags.InYearGrades_DisplayNationalColourCodingTextColumn);
            if (sfagDto != null)
            {
                bShow = sfagDto.FlagValue;
            }
            return bShow;
        }



        /// <summary>
        /// Returns true only when the session's STUDENTS_MODE_EMVA value satisfies
        /// SystemHelper.IsStudentMode; with no value set, the mode defaults to "GROUP".
        /// IsStudentModeVA and IsStudentModeEM below read the same key and apply the same test, so
        /// all three give the same answer.
        /// </summary>
        public static bool IsStudentModeEMVA(HttpContext context)
        {
            bool isVisible = false;

            string studentMode = "GROUP";
            // ToString is applied to whatever object the session holds under this key.
            var data = context.Session["STUDENTS_MODE_EMVA"];
            if (data != null)
            {
                studentMode = data.ToString();
            }

            if (SystemHelper.IsStudentMode(studentMode))
            {
                isVisible = true;
            }
            return isVisible;

        }

        public static bool IsStudentModeVA(HttpContext context)
        {
            bool isVisible = false;

            string studentMode = "GROUP";
            var data = context.Session["STUDENTS_MODE_EMVA"];
            if (data != null)
            {
                studentMode = data.ToString();
            }

            if (SystemHelper.IsStudentMode(studentMode))
            {
                isVisible = true;
            }
            return isVisible;

        }

        public static bool IsStudentModeEM(HttpContext context)
        {
            bool isVisible = false;

            string studentMode = "GROUP";
            var data = context.Session["STUDENTS_MODE_EMVA"];
            if (data != null)
            {
                studentMode = data.ToString();
            }

            if (SystemHelper.IsStudentMode(studentMode))
            {
                isVisible = true;
            }
            return isVisible;

        }

        /// <summary>
        /// Returns true for any upper-cased mode containing "GROUP". Every other listed case
        /// returns false, and so does a mode matching none of them. With no session value the mode
        /// is "GROUP", so the result is true.
        /// </summary>
        public static bool IsStudentsGroupColumnHiddenVA(HttpContext context)
        {
            bool isVisible = false;

            string studentMode = "GROUP";
            var data = context.Session["STUDENTS_MODE_EMVA"];
            if (data != null)
            {
                studentMode = data.ToString();
            }

            // Order matters: a mode containing "GROUP", "COURSE" or "LEARN" is settled by these
            // substring tests before the exact "STUDENT" comparison or SystemHelper.IsStudentMode
            // is reached.
            if (studentMode.ToUpper().Contains("GROUP"))
            {
                isVisible = true;
            }
            else if (studentMode.ToUpper().Contains("COURSE"))
            {
                isVisible = false;
            }
            else if (studentMode.ToUpper().Contains("LEARN"))
            {
                isVisible = false;
            }              
            else if (studentMode.ToUpper() == "STUDENT")
            {
                isVisible = false;
            }
            else if (SystemHelper.IsStudentMode(studentMode))
            {
                isVisible = false;
            }
            else if (studentMode.ToUpper() == "DEPT")
            {
                isVisible = false;
            }

            return isVisible;
        }

        /// <summary>
        /// Returns true for a mode containing "COURSE" but not "GROUP", or for one accepted at the
        /// IsStudentMode branch. It returns false for GROUP, LEARN, exactly "STUDENT", "DEPT" and
        /// unmatched modes. Because "STUDENT" is compared before IsStudentMode, that exact value
        /// gives false even if IsStudentMode would accept it.
        /// </summary>
        public static bool IsStudentsCourseColumnHiddenVA(HttpContext context)
        {
            bool isVisible = false;

            string studentMode = "GROUP";
            var data = context.Session["STUDENTS_MODE_EMVA"];
            if (data != null)
            {
                studentMode = data.ToString();
            }

            if (studentMode.ToUpper().Contains("GROUP"))
            {
                isVisible = false;
            }
            else if (studentMode.ToUpper().Contains("COURSE"))
            {
                isVisible = true;
            }
            else if (studentMode.ToUpper().Contains("LEARN"))
            {
                isVisible = false;
            }
            else if (studentMode.ToUpper() == "STUDENT")
            {
                isVisible = false;
            }
            else if (SystemHelper.IsStudentMode(studentMode))
            {
                isVisible = true;
            }
            else if (studentMode.ToUpper() == "DEPT")
            {
                isVisible = false;
            }

            return isVisible;
        }

        /// <summary>
        /// Returns true for every listed case except a mode that reaches the
        /// SystemHelper.IsStudentMode branch, which gives false. A mode matching none of the tests
        /// also gives false.
        /// </summary>
        public static bool IsStudentsCourseTitleColumnHiddenVA(HttpContext context)
        {
            bool isVisible = false;

            string studentMode = "GROUP";
            var data = context.Session["STUDENTS_MODE_EMVA"];
            if (data != null)
            {
                studentMode = data.ToString();
            }

            if (studentMode.ToUpper().Contains("GROUP"))
            {
                isVisible = true;
            }
            else if (studentMode.ToUpper().Contains("COURSE"))
            {
                isVisible = true;
            }
            else if (studentMode.ToUpper().Contains("LEARN"))
            {
                isVisible = true;
            }
            else if (studentMode.ToUpper() == "STUDENT")
            {
                isVisible = true;
            }
            else if (SystemHelper.IsStudentMode(studentMode))
            {
                isVisible = false;
            }
            else if (studentMode.ToUpper() == "DEPT")
            {
                isVisible = true;
            }

            return isVisible;
        }
        /// <summary>
        /// Returns true for a mode containing "LEARN" but neither "GROUP" nor "COURSE", or for one
        /// accepted at the IsStudentMode branch. It returns false otherwise, including for the
        /// default "GROUP".
        /// </summary>
        public static bool IsStudentsLearningAimColumnHiddenVA(HttpContext context)
        {
            bool isVisible = false;

            string studentMode = "GROUP";
            var data = context.Session["STUDENTS_MODE_EMVA"];
            if (data != null)
            {
                studentMode = data.ToString();
            }

            if (studentMode.ToUpper().Contains("GROUP"))
            {
                isVisible = false;
            }
            else if (studentMode.ToUpper().Contains("COURSE"))
            {
                isVisible = false;
            }
            else if (studentMode.ToUpper().Contains("LEARN"))
            {
                isVisible = true;
            }
            else if (studentMode.ToUpper() == "STUDENT")
            {
                isVisible = false;
            }
            else if (SystemHelper.IsStudentMode(studentMode))
            {
                isVisible = true;
            }
            else if (studentMode.ToUpper() == "DEPT")
            {
                isVisible = false;
            }

            return isVisible;
        }

        /// <summary>
        /// Starts from General.IsDepthidden(); when that already reports hidden, the session mode
        /// is not read at all. Otherwise the column is hidden only when the mode reaches the
        /// IsStudentMode branch or equals "DEPT". GROUP, COURSE, LEARN, exact "STUDENT" and
        /// unmatched modes leave it shown.
        /// </summary>
        public static bool IsStudentsDeptColumnHidden(HttpContext context)
        {
            bool isHidden = General.IsDepthidden();

            if (!isHidden)
            {
                string studentMode = "GROUP";
                var data = context.Session["STUDENTS_MODE_EMVA"];
                if (data != null)
                {
                    studentMode = data.ToString();
                }

                if (studentMode.ToUpper().Contains("GROUP"))
                {
                    isHidden = false;
                }
                else if (studentMode.ToUpper().Contains("COURSE"))
                {
                    isHidden = false;
                }
                else if (studentMode.ToUpper().Contains("LEARN"))
                {
                    isHidden = false;
                }
                else if (studentMode.ToUpper() == "STUDENT")
                {
                    isHidden = false;
                }
                else if (SystemHelper.IsStudentMode(studentMode))
                {
                    isHidden = true;
                }
                else if (studentMode.ToUpper() == "DEPT")
                {
                    isHidden = true;
                }
            }

            return isHidden;
        }

        /// <summary>
        /// Same mapping as IsStudentsGroupColumnHiddenVA: true only for a mode containing "GROUP".
        /// </summary>
        public static bool IsStudentsGroupColumnHiddenEM(HttpContext context)
        {
            bool isVisible = false;

            string studentMode = "GROUP";
            var data = context.Session["STUDENTS_MODE_EMVA"];
            if (data != null)
            {
                studentMode = data.ToString();
            }

            if (studentMode.ToUpper().Contains("GROUP"))
            {
                isVisible = true;
            }
            else if (studentMode.ToUpper().Contains("COURSE"))
            {
                isVisible = false;
            }
            else if (studentMode.ToUpper().Contains("LEARN"))
            {
                isVisible = false;
            }
            else if (studentMode.ToUpper() == "STUDENT")
            {
                isVisible = false;
            }
            else if (SystemHelper.IsStudentMode(studentMode))
            {
                isVisible = false;
            }
            else if (studentMode.ToUpper() == "DEPT")
            {
                isVisible = false;
            }

            return isVisible;
        }

        /// <summary>
        /// Same mapping as IsStudentsCourseColumnHiddenVA, including the exact "STUDENT" check
        /// running before IsStudentMode.
        /// </summary>
        public static bool IsStudentsCourseColumnHiddenEM(HttpContext context)
        {
            bool isVisible = false;

            string studentMode = "GROUP";
            var data = context.Session["STUDENTS_MODE_EMVA"];
            if (data != null)
            {
                studentMode = data.ToString();
            }

            if (studentMode.ToUpper().Contains("GROUP"))
            {
                isVisible = false;
            }
            else if (studentMode.ToUpper().Contains("COURSE"))
            {
                isVisible = true;
            }
            else if (studentMode.ToUpper().Contains("LEARN"))
            {
                isVisible = false;
            }
            else if (studentMode.ToUpper() == "STUDENT")
            {
                isVisible = false;
            }
            else if (SystemHelper.IsStudentMode(studentMode))
            {
                isVisible = true;
            }
            else if (studentMode.ToUpper() == "DEPT")
            {
                isVisible = false;
            }

            return isVisible;
        }

        /// <summary>
        /// Same mapping as IsStudentsCourseTitleColumnHiddenVA: false only at the IsStudentMode
        /// branch or for an unmatched mode.
        /// </summary>
        public static bool IsStudentsCourseTitleColumnHiddenEM(HttpContext context)
        {
            bool isVisible = false;

            string studentMode = "GROUP";
            var data = context.Session["STUDENTS_MODE_EMVA"];
            if (data != null)
            {
                studentMode = data.ToString();
            }

            if (studentMode.ToUpper().Contains("GROUP"))
            {
                isVisible = true;
            }
            else if (studentMode.ToUpper().Contains("COURSE"))
            {
                isVisible = true;
            }
            else if (studentMode.ToUpper().Contains("LEARN"))
            {
                isVisible = true;
            }
            else if (studentMode.ToUpper() == "STUDENT")
            {
                isVisible = true;
            }
            else if (SystemHelper.IsStudentMode(studentMode))
            {
                isVisible = false;
            }
            else if (studentMode.ToUpper() == "DEPT")
            {
                isVisible = true;
            }

            return isVisible;
        }

        /// <summary>
        /// Same mapping as IsStudentsLearningAimColumnHiddenVA.
        /// </summary>
        public static bool IsStudentsLearningAimColumnHiddenEM(HttpContext context)
        {
            bool isVisible = false;

            string studentMode = "GROUP";
            var data = context.Session["STUDENTS_MODE_EMVA"];
            if (data != null)
            {
                studentMode = data.ToString();
            }

            if (studentMode.ToUpper().Contains("GROUP"))
            {
                isVisible = false;
            }
            else if (studentMode.ToUpper().Contains("COURSE"))
            {
                isVisible = false;
            }
            else if (studentMode.ToUpper().Contains("LEARN"))
            {
                isVisible = true;
            }
            else if (studentMode.ToUpper() == "STUDENT")
            {
                isVisible = false;
            }
            else if (SystemHelper.IsStudentMode(studentMode))
            {
                isVisible = true;
            }
            else if (studentMode.ToUpper() == "DEPT")
            {
                isVisible = false;
            }

            return isVisible;
        }

        /// <summary>
        /// Returns true for a mode that reaches SystemHelper.IsStudentMode or equals "DEPT", and
        /// false otherwise. Unlike IsStudentsDeptColumnHidden, it does not consult
        /// General.IsDepthidden first.
        /// </summary>
        public static bool IsStudentsDeptColumnHiddenEM(HttpContext context)
        {
            bool isVisible = false;

            string studentMode = "GROUP";
            var data = context.Session["STUDENTS_MODE_EMVA"];
            if (data != null)
            {
                studentMode = data.ToString();
            }

            if (studentMode.ToUpper().Contains("GROUP"))
            {
                isVisible = false;
            }
            else if (studentMode.ToUpper().Contains("COURSE"))
            {
                isVisible = false;
            }
            else if (studentMode.ToUpper().Contains("LEARN"))
            {
                isVisible = false;
            }
            else if (studentMode.ToUpper() == "STUDENT")
            {
                isVisible = false;
            }
            else if (SystemHelper.IsStudentMode(studentMode))
            {
                isVisible = true;
            }
            else if (studentMode.ToUpper() == "DEPT")
            {
                isVisible = true;
            }

            return isVisible;
        }




        /// <summary>
        /// Uses the setting's SettingValue when non-empty, else its DefaultValue, else "NO" when
        /// the setting is missing or both values are empty. Only a case-insensitive "YES" turns it
        /// on: "yes" gives true, while "Y" or "TRUE" gives false.
        /// </summary>
        public static bool IsIYNotesSelectedVA()
        {
            bool isSelected = false;
            string settingVal = "NO";
            var sfag = SystemSettingsHelper.GetSystemValueByName("WebPlusShowInYearNotesVA");
            if (sfag != null)
            {
                if (!string.IsNullOrEmpty(sfag.SettingValue))
                { 
                    settingVal = sfag.SettingValue;
                }
                else if (!string.IsNullOrEmpty(sfag.DefaultValue))
                {                                        
                    settingVal = sfag.DefaultValue;
                }
            }

            if (settingVal.ToUpper() == "YES")
            {
                isSelected = true;
            }
            return isSelected;
        }

        /// <summary>
        /// Same resolution as IsIYNotesSelectedVA, applied to the WebPlusShowEffortGradesVA
        /// setting.
        /// </summary>
        public static bool IsEffortGradesSelectedVA()
        {
            bool isSelected = false;
            string settingVal = "NO";
            var sfag = SystemSettingsHelper.GetSystemValueByName("WebPlusShowEffortGradesVA");
            if (sfag != null)
            {
                if (!string.IsNullOrEmpty(sfag.SettingValue))
                {
                    settingVal = sfag.SettingValue;
                }
                else if (!string.IsNullOrEmpty(sfag.DefaultValue))
                {
                    settingVal = sfag.DefaultValue;
                }
            }

            if(settingVal.ToUpper()=="YES")
            {
                isSelected = true;
            }
            return isSelected;
        }

        /// <summary>
        /// Same resolution as IsIYNotesSelectedVA, applied to the WebPlusShowInYearNotesEM setting.
        /// </summary>
        public static bool IsIYNotesSelectedEM()
        {
            bool isSelected = false;
            string settingVal = "NO";
            var sfag = SystemSettingsHelper.GetSystemValueByName("WebPlusShowInYearNotesEM");
            if (sfag != null)
            {
                if (!string.IsNullOrEmpty(sfag.SettingValue))
                {
                    settingVal = sfag.SettingValue;
                }
                else if (!string.IsNullOrEmpty(sfag.DefaultValue))
                {
                    settingVal = sfag.DefaultValue;
                }
            }

            if (settingVal.ToUpper() == "YES")
            {
                isSelected = true;
            }
            return isSelected;
        }

        /// <summary>
        /// Same resolution as IsIYNotesSelectedVA, applied to the WebPlusShowEffortGradesEM
        /// setting.
        /// </summary>
        public static bool IsEffortGradesSelectedEM()
        {
            bool isSelected = false;
            string settingVal = "NO";
            var sfag = SystemSettingsHelper.GetSystemValueByName("WebPlusShowEffortGradesEM");
            if (sfag != null)
            {
                if (!string.IsNullOrEmpty(sfag.SettingValue))
                {
                    settingVal = sfag.SettingValue;
                }
                else if (!string.IsNullOrEmpty(sfag.DefaultValue))
                {
                    settingVal = sfag.DefaultValue;
                }
            }

            if (settingVal.ToUpper() == "YES")
            {
                isSelected = true;
            }
            return isSelected;
        }




        /// <summary>
        /// The starting value is kept when the setting is missing or both its values are empty. A
        /// non-empty value goes through Convert.ToInt32, so "21" gives 21. Text that is not a whole
        /// number throws FormatException, and a value beyond the Int32 range throws
        /// OverflowException; either reaches the caller.
        /// </summary>
        public static int MarkbookStatsDaysGrace()
        {
            //default grace days is 14

            int gracedays = 14; 

            var sfag = SystemSettingsHelper.GetSystemValueByName("WebPlusMarkbookStatsDaysGrace");
            if (sfag != null)
            {
                // SettingValue takes priority, and DefaultValue is parsed only when SettingValue
                // is null or empty, so "" with a default of "7" gives 7.
                if (!string.IsNullOrEmpty(sfag.SettingValue))
                {
                    gracedays = Convert.ToInt32(sfag.SettingValue);
                }
                else if (!string.IsNullOrEmpty(sfag.DefaultValue))
                {
                    gracedays = gracedays = Convert.ToInt32(sfag.DefaultValue);
                }
            }

            return gracedays ;
        }





    }
}
