/*
 * Builds a read-only report record for one student from a single DataRow of a query result.
 * CopyDatabaseToViewModel reads named columns, turns database NULLs into empty strings, "No" or
 * unset nullable values, and fills identity, demographic, completion and user-defined fields.
 * Three flags decide whether the cross-college, all-courses and overall blocks are read. Each
 * block holds ten period averages plus difference and period markers. The data annotations on the
 * properties set labels, formats and read-only status for MVC scaffolding and display templates.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using System.Linq;
using System.Web;
using System.Data;
using TC.DAL.Extensions;

namespace BrileDor.Models
{
    /// <summary>
    /// A flat record with one property per report column. CopyDatabaseToViewModel leaves some
    /// properties unassigned: CurrentYear, the group, course, aim, department and qualification
    /// fields, the start-grade fields, NVQLevel, the date strings and EnrolmentGrade. After that
    /// call they still hold null unless a caller assigns them.
    /// </summary>
    public class SkillsReportViewModel
    {
        /// <summary>
        /// ScaffoldColumn(false) keeps this key out of generated views. It comes from the id
        /// argument of CopyDatabaseToViewModel, not from the row.
        /// </summary>
        [ScaffoldColumn(false)]
        public int ID { get; set; }
        /// <summary>
        /// Read from the OGP_StudentID column with no DBNull check, so it is a required value in
        /// the row.
        /// </summary>
        [ScaffoldColumn(false)]
        public int StudentID { get; set; }

        /// <summary>
        /// Although the name ends in ID, the academic year is held as text, read with
        /// Convert.ToString.
        /// </summary>
        [Display(Name = "Academic Year")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string AcademicYearID { get; set; }

        [Display(Name = "StudentRef")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string StudentRef { get; set; }

        [Display(Name = "Surname")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string Surname { get; set; }

        [Display(Name = "Forenames")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string Forenames { get; set; }

        /// <summary>
        /// Nullable because AgeOn31Aug may be NULL. In that case the copy leaves this property
        /// unassigned.
        /// </summary>
        [Display(Name = "Age")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public Nullable<int> Age { get; set; }

        /// <summary>
        /// Text form of DOB, made by the ToOnegradeDateString extension. It is set to empty when
        /// DOB is NULL, so views can show it without a null check.
        /// </summary>
        [Display(Name = "DOB")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string DOBstring { get; set; }

        /// <summary>
        /// This shares the "DOB" label with DOBstring but keeps the typed value. The DisplayFormat
        /// pattern also applies in edit mode and includes the time of day.
        /// </summary>
        [Display(Name = "DOB")]
        [DataType(DataType.DateTime)]
        [DisplayFormat(DataFormatString = "{0:dd/MM/yyyy hh:mm:ss}", ApplyFormatInEditMode = true)]
        [Editable(false)]
        public Nullable<DateTime> DOB { get; set; }

        [Display(Name = "Gender")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string Gender { get; set; }

        // FSM yes/no
        public string FreeSchoolMeal { get; set; }

        // LLDD and health problem yes/no
        public string LLDDandHealthProblem { get; set; }

        /// <summary>
        /// Labelled and read-only but never set by CopyDatabaseToViewModel.
        /// </summary>
        [Display(Name = "CurrentYear")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string CurrentYear { get; set; }

        [Display(Name = "Ethnicity")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string Ethnicity { get; set; }

        /// <summary>
        /// The group, course, learning-aim, department and qualification properties from here down
        /// are display-only. None of them is read from the row by the copy method.
        /// </summary>
        [Display(Name = "Group Code")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string GroupCode { get; set; }

        [Display(Name = "Group Title")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string GroupTitle { get; set; }

        [Display(Name = "Course Code")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string CourseCode { get; set; }

        [Display(Name = "Course Title")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string CourseTitle { get; set; }

        [Display(Name = "LearningAim Ref")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string LearningAimRef { get; set; }

        [Display(Name = "LearningAim Title")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string LearningAimTitle { get; set; }

        [Display(Name = "Department Name")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string DepartmentName { get; set; }

        [Display(Name = "Qualification")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string Qualification { get; set; }

        [Display(Name = "QualificationDescription")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string QualificationDescription { get; set; }

        /// <summary>
        /// Unlike its neighbours, StartPoints and StartPointsInfo carry no DataType attribute, so
        /// scaffolding infers the template from the string type.
        /// </summary>
        [Display(Name = "StartPoints")]
        [Editable(false)]
        public string StartPoints { get; set; }

        [Display(Name = "StartPointsInfo")]
        [Editable(false)]
        public string StartPointsInfo { get; set; }

        /// <summary>
        /// Uses DisplayName from System.ComponentModel rather than Display. This nested object is
        /// not filled by the copy method and stays null until assigned.
        /// </summary>
        [DisplayName("StartGradeOb")]
        public StudentGradeViewModel StartGradeOb { get; set; }

        [Display(Name = "StartGrade")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string StartGrade { get; set; }

        [Display(Name = "HighestGrade")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string HighestGrade { get; set; }

        [Display(Name = "StartQualType")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string StartQualType { get; set; }

        /// <summary>
        /// Cross-college block: ten per-period decimals, a difference and four integer period
        /// markers. They are assigned only when includeCrossColl is true and the matching column is
        /// not NULL.
        /// </summary>
        [Editable(false)]
        public Nullable<decimal> CrossCollegeAvg_Period1 { get; set; }
        [Editable(false)]
        public Nullable<decimal> CrossCollegeAvg_Period2 { get; set; }
        [Editable(false)]
        public Nullable<decimal> CrossCollegeAvg_Period3 { get; set; }
        [Editable(false)]
        public Nullable<decimal> CrossCollegeAvg_Period4 { get; set; }
        [Editable(false)]
        public Nullable<decimal> CrossCollegeAvg_Period5 { get; set; }
        [Editable(false)]
        public Nullable<decimal> CrossCollegeAvg_Period6 { get; set; }
        [Editable(false)]
        public Nullable<decimal> CrossCollegeAvg_Period7 { get; set; }
        [Editable(false)]
        public Nullable<decimal> CrossCollegeAvg_Period8 { get; set; }
        [Editable(false)]
        public Nullable<decimal> CrossCollegeAvg_Period9 { get; set; }
        [Editable(false)]
        public Nullable<decimal> CrossCollegeAvg_Period10 { get; set; }
        /// <summary>
        /// Taken from CrossCollDifference as stored. It is not computed here from the period
        /// values.
        /// </summary>
        [Editable(false)]
        public Nullable<decimal> CrossCollegeAvg_Difference { get; set; }
        /// <summary>
        /// StartingPeriod and MostRecentPeriod are whole numbers, unlike the decimal period
        /// averages.
        /// </summary>
        [Editable(false)]
        public Nullable<int> CrossCollegeAvg_StartingPeriod { get; set; }
        [Editable(false)]
        public Nullable<int> CrossCollegeAvg_MostRecentPeriod { get; set; }
        /// <summary>
        /// Only the cross-college block has these two *Value properties. They are read only when
        /// the row's table actually has the columns.
        /// </summary>
        [Editable(false)]
        public Nullable<int> CrossCollegeAvg_StartingPeriodValue { get; set; }
        [Editable(false)]
        public Nullable<int> CrossCollegeAvg_MostRecentPeriodValue { get; set; }
        /// <summary>
        /// All-courses block, the same shape as the cross-college one but without the *Value pair.
        /// It is filled only when includeAllCourses is true.
        /// </summary>
        [Editable(false)]
        public Nullable<decimal> AllCoursesAvg_Period1 { get; set; }
        [Editable(false)]
        public Nullable<decimal> AllCoursesAvg_Period2 { get; set; }
        [Editable(false)]
        public Nullable<decimal> AllCoursesAvg_Period3 { get; set; }
        [Editable(false)]
        public Nullable<decimal> AllCoursesAvg_Period4 { get; set; }
        [Editable(false)]
        public Nullable<decimal> AllCoursesAvg_Period5 { get; set; }
        [Editable(false)]
        public Nullable<decimal> AllCoursesAvg_Period6 { get; set; }
        [Editable(false)]
        public Nullable<decimal> AllCoursesAvg_Period7 { get; set; }
        [Editable(false)]
        public Nullable<decimal> AllCoursesAvg_Period8 { get; set; }
        [Editable(false)]
        public Nullable<decimal> AllCoursesAvg_Period9 { get; set; }
        [Editable(false)]
        public Nullable<decimal> AllCoursesAvg_Period10 { get; set; }
        /// <summary>
        /// Read from AllCoursesDifference rather than derived from the period columns.
        /// </summary>
        [Editable(false)]
        public Nullable<decimal> AllCoursesAvg_Difference { get; set; }
        [Editable(false)]
        public Nullable<int> AllCoursesAvg_StartingPeriod { get; set; }
        [Editable(false)]
        public Nullable<int> AllCoursesAvg_MostRecentPeriod { get; set; }
        /// <summary>
        /// Overall block, filled only when includeOverall is true. Its ten periods, difference and
        /// two period markers mirror the all-courses block.
        /// </summary>
        [Editable(false)]
        public Nullable<decimal> OverallAvg_Period1 { get; set; }
        [Editable(false)]
        public Nullable<decimal> OverallAvg_Period2 { get; set; }
        [Editable(false)]
        public Nullable<decimal> OverallAvg_Period3 { get; set; }
        [Editable(false)]
        public Nullable<decimal> OverallAvg_Period4 { get; set; }
        [Editable(false)]
        public Nullable<decimal> OverallAvg_Period5 { get; set; }
        [Editable(false)]
        public Nullable<decimal> OverallAvg_Period6 { get; set; }
        [Editable(false)]
        public Nullable<decimal> OverallAvg_Period7 { get; set; }
        [Editable(false)]
        public Nullable<decimal> OverallAvg_Period8 { get; set; }
        [Editable(false)]
        public Nullable<decimal> OverallAvg_Period9 { get; set; }
        [Editable(false)]
        public Nullable<decimal> OverallAvg_Period10 { get; set; }
        /// <summary>
        /// Read from OverallDifference as stored.
        /// </summary>
        [Editable(false)]
        public Nullable<decimal> OverallAvg_Difference { get; set; }
        [Editable(false)]
        public Nullable<int> OverallAvg_StartingPeriod { get; set; }
        [Editable(false)]
        public Nullable<int> OverallAvg_MostRecentPeriod { get; set; }

        #region user defined fields

        /// <summary>
        /// The user-defined strings get no empty-string default in the copy method. A NULL column
        /// leaves them null, unlike Surname or Gender.
        /// </summary>
        [Display(Name = "UserDefinedField1")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string UserDefinedField1 { get; set; }

        [Display(Name = "UserDefinedField2")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string UserDefinedField2 { get; set; }

        [Display(Name = "UserDefinedField3")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string UserDefinedField3 { get; set; }

        [Display(Name = "UserDefinedField4")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string UserDefinedField4 { get; set; }

        [Display(Name = "UserDefinedField5")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string UserDefinedField5 { get; set; }

        [Display(Name = "UserDefinedField6")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string UserDefinedField6 { get; set; }

        [Display(Name = "UserDefinedField7")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string UserDefinedField7 { get; set; }

        [Display(Name = "UserDefinedField8")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string UserDefinedField8 { get; set; }

        /// <summary>
        /// Both numbers are read with Convert.ToDecimal and stay null when their column is NULL.
        /// </summary>
        public Nullable<decimal> UserDefinedNumber { get; set; }

        public Nullable<decimal> UserDefinedNumber2 { get; set; }

        /// <summary>
        /// Typed date with no string twin and no display attributes.
        /// </summary>
        public Nullable<DateTime> UserDefinedDate { get; set; }
        #endregion

        /// <summary>
        /// Filled from the CompletionStatus column and set to empty when that column is NULL.
        /// </summary>
        [Display(Name = "Completion Description")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string CompletionDescription { get; set; }

        /// <summary>
        /// Filled from StudentOverallCompletionID and kept as text even though the name suggests a
        /// key.
        /// </summary>
        [Display(Name = "CompletionID")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string CompletionID { get; set; }

        /// <summary>
        /// The property name differs from its "Level" label.
        /// </summary>
        [Display(Name = "Level")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string NVQLevel { get; set; }

        /// <summary>
        /// The start, planned-end and actual-end dates are held only as preformatted strings, and
        /// the copy method sets none of them.
        /// </summary>
        [Display(Name = "Start Date")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string StartDatestring { get; set; }

        [Display(Name = "Planned End Date")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string PlannedEndDatestring { get; set; }

        [Display(Name = "Actual End Date")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string ActualEndDatestring { get; set; }

        /// <summary>
        /// Shown under the label "Final Grade" but named EnrolmentGrade.
        /// </summary>
        [Display(Name = "Final Grade")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string EnrolmentGrade { get; set; }


        // For capture of data in Sql for UD fields
        public void CopyDatabaseToViewModel(int id, DataRow row, bool includeCrossColl, bool includeAllCourses, bool includeOverall)
        {
            // The method only assigns. A property whose column is NULL and that has no default
            // assignment keeps whatever value it held before, so reusing one instance for several
            // rows can carry values across. Columns are read by name, and the DataRow indexer
            // throws ArgumentException for a name the table lacks.
            ID = id;
            // No IsDBNull guard. A NULL here makes Convert.ToInt32 throw InvalidCastException
            // instead of yielding a default.
            StudentID = Convert.ToInt32(row["OGP_StudentID"]);
            // Convert.ToString turns DBNull into an empty string, so StudentRef and AcademicYearID
            // never end up null even without a guard.
            StudentRef = Convert.ToString(row["StudentRef"]);
            AcademicYearID = Convert.ToString(row["AcademicYearID"]);

            // Resetting to empty before the check keeps Surname non-null whether or not the column
            // is NULL. The same default-then-overwrite pattern repeats for the other text fields.
            Surname = "";
            if (!Convert.IsDBNull(row["Surname"]))
            {
                Surname = Convert.ToString(row["Surname"]);
            }

            Forenames = "";
            if (!Convert.IsDBNull(row["Forenames"]))
            {
                Forenames = Convert.ToString(row["Forenames"]);
            }

            // Age has no reset, so a NULL age leaves the previous value, which is null on a fresh
            // instance.
            if (!Convert.IsDBNull(row["AgeOn31Aug"]))
            {
                Age = Convert.ToInt32(row["AgeOn31Aug"]);
            }

            DOBstring = "";
            if (!Convert.IsDBNull(row["DOB"]))
            {
                // Both DOB forms are set together, so either both hold the date or DOB is
                // untouched and DOBstring is empty.
                DOB = Convert.ToDateTime(row["DOB"]);
                DOBstring = Convert.ToDateTime(row["DOB"]).ToOnegradeDateString();
            }

            Ethnicity = "";
            if (!Convert.IsDBNull(row["Ethnicity"]))
            {
                Ethnicity = Convert.ToString(row["Ethnicity"]);
            }

            Gender = "";
            if (!Convert.IsDBNull(row["Gender"]))
            {
                Gender = Convert.ToString(row["Gender"]);
            }

            // FSM yes/no
            FreeSchoolMeal = "No";
            // FreeSchoolMeal becomes "Yes" only when the column is non-NULL and converts to true.
            // For example, a bit value of 1 gives "Yes", while 0 or NULL leaves the preset "No".
            if (!Convert.IsDBNull(row["FreeSchoolMeal"]))
            {
                if (Convert.ToBoolean(row["FreeSchoolMeal"]))
                {
                    FreeSchoolMeal = "Yes";
                }
            }

            // LLDD and health problem yes/no
            LLDDandHealthProblem = "";
            // Unlike FreeSchoolMeal, this is copied as raw text with no Yes/No mapping, so the
            // display shows whatever the column holds.
            if (!Convert.IsDBNull(row["LLDDandHealthProblem"]))
            {
                LLDDandHealthProblem = Convert.ToString(row["LLDDandHealthProblem"]);
            }

            // Completion status
            CompletionID = "";
            // CompletionID and CompletionDescription are read separately. Either can be empty
            // while the other is filled.
            if (!Convert.IsDBNull(row["StudentOverallCompletionID"]))
            {
                CompletionID = Convert.ToString(row["StudentOverallCompletionID"]);
            }

            CompletionDescription = "";
            if (!Convert.IsDBNull(row["CompletionStatus"]))
            {
                CompletionDescription = Convert.ToString(row["CompletionStatus"]);
            }

            // No else branch. A NULL leaves the field null on a new instance or unchanged on a
            // reused one.
            if (!Convert.IsDBNull(row["StudentUserDefinedString1"]))
            {
                UserDefinedField1 = Convert.ToString(row["StudentUserDefinedString1"]);
            }
            if (!Convert.IsDBNull(row["StudentUserDefinedString2"]))
            {
                UserDefinedField2 = Convert.ToString(row["StudentUserDefinedString2"]);
            }

            if (!Convert.IsDBNull(row["StudentUserDefinedString3"]))
            {
                UserDefinedField3 = Convert.ToString(row["StudentUserDefinedString3"]);
            }

            if (!Convert.IsDBNull(row["StudentUserDefinedString4"]))
            {
                UserDefinedField4 = Convert.ToString(row["StudentUserDefinedString4"]);
            }

            if (!Convert.IsDBNull(row["StudentUserDefinedString5"]))
            {
                UserDefinedField5 = Convert.ToString(row["StudentUserDefinedString5"]);
            }

            if (!Convert.IsDBNull(row["StudentUserDefinedString6"]))
            {
                UserDefinedField6 = Convert.ToString(row["StudentUserDefinedString6"]);
            }

            if (!Convert.IsDBNull(row["StudentUserDefinedString7"]))
            {
                UserDefinedField7 = Convert.ToString(row["StudentUserDefinedString7"]);
            }

            if (!Convert.IsDBNull(row["StudentUserDefinedString8"]))
            {
                UserDefinedField8 = Convert.ToString(row["StudentUserDefinedString8"]);
            }

            if (!Convert.IsDBNull(row["StudentUserDefinedNumber"]))
            {
                // Convert.ToDecimal accepts any numeric column type. A non-numeric string would
                // throw FormatException.
                UserDefinedNumber = Convert.ToDecimal(row["StudentUserDefinedNumber"]);
            }

            if (!Convert.IsDBNull(row["StudentUserDefinedNumber2"]))
            {
                UserDefinedNumber2 = Convert.ToDecimal(row["StudentUserDefinedNumber2"]);
            }

            if (!Convert.IsDBNull(row["StudentUserDefinedDate"]))
            {
                UserDefinedDate = Convert.ToDateTime(row["StudentUserDefinedDate"]);
            }

            // When the flag is false none of these columns is touched, so the query may leave them
            // out without an ArgumentException and the properties stay null.
            if (includeCrossColl)
            {
                // cross college average
                if (!Convert.IsDBNull(row["CrossCollPeriod01"]))
                {
                    // The column names are zero-padded but the properties are not. For example, a
                    // CrossCollPeriod01 value of 3.5 gives CrossCollegeAvg_Period1 = 3.5, and NULL
                    // leaves it null.
                    CrossCollegeAvg_Period1 = Convert.ToDecimal(row["CrossCollPeriod01"]);
                }

                if (!Convert.IsDBNull(row["CrossCollPeriod02"]))
                {
                    CrossCollegeAvg_Period2 = Convert.ToDecimal(row["CrossCollPeriod02"]);
                }

                if (!Convert.IsDBNull(row["CrossCollPeriod03"]))
                {
                    CrossCollegeAvg_Period3 = Convert.ToDecimal(row["CrossCollPeriod03"]);
                }

                if (!Convert.IsDBNull(row["CrossCollPeriod04"]))
                {
                    CrossCollegeAvg_Period4 = Convert.ToDecimal(row["CrossCollPeriod04"]);
                }

                if (!Convert.IsDBNull(row["CrossCollPeriod05"]))
                {
                    CrossCollegeAvg_Period5 = Convert.ToDecimal(row["CrossCollPeriod05"]);
                }

                if (!Convert.IsDBNull(row["CrossCollPeriod06"]))
                {
                    CrossCollegeAvg_Period6 = Convert.ToDecimal(row["CrossCollPeriod06"]);
                }

                if (!Convert.IsDBNull(row["CrossCollPeriod07"]))
                {
                    CrossCollegeAvg_Period7 = Convert.ToDecimal(row["CrossCollPeriod07"]);
                }

                if (!Convert.IsDBNull(row["CrossCollPeriod08"]))
                {
                    CrossCollegeAvg_Period8 = Convert.ToDecimal(row["CrossCollPeriod08"]);
                }

                if (!Convert.IsDBNull(row["CrossCollPeriod09"]))
                {
                    CrossCollegeAvg_Period9 = Convert.ToDecimal(row["CrossCollPeriod09"]);
                }

                if (!Convert.IsDBNull(row["CrossCollPeriod10"]))
                {
                    CrossCollegeAvg_Period10 = Convert.ToDecimal(row["CrossCollPeriod10"]);
                }

                if (!Convert.IsDBNull(row["CrossCollDifference"]))
                {
                    // Copied directly. If CrossCollPeriod values exist but this column is NULL,
                    // the difference stays null.
                    CrossCollegeAvg_Difference = Convert.ToDecimal(row["CrossCollDifference"]);
                }

                if (!Convert.IsDBNull(row["CrossCollStartingPeriod"]))
                {
                    // The starting and most-recent markers are converted to int. A NULL in either
                    // leaves that marker null while the other may still be set.
                    CrossCollegeAvg_StartingPeriod = Convert.ToInt32(row["CrossCollStartingPeriod"]);
                }

                if (!Convert.IsDBNull(row["CrossCollMostRecentPeriod"]))
                {
                    CrossCollegeAvg_MostRecentPeriod = Convert.ToInt32(row["CrossCollMostRecentPeriod"]);
                }

                // numeric values
                if (row.Table.Columns.Contains("CrossCollStartingPeriodValue") && !Convert.IsDBNull(row["CrossCollStartingPeriodValue"]))
                {
                    // This is the only read guarded by Columns.Contains. Rows from a table without
                    // this column skip it instead of throwing, as the unguarded reads would.
                    CrossCollegeAvg_StartingPeriodValue = Convert.ToInt32(row["CrossCollStartingPeriodValue"]);
                }

                if (row.Table.Columns.Contains("CrossCollMostRecentPeriodValue") && !Convert.IsDBNull(row["CrossCollMostRecentPeriodValue"]))
                {
                    // Guarded in the same way as the starting value. Each of the two is checked
                    // independently.
                    CrossCollegeAvg_MostRecentPeriodValue = Convert.ToInt32(row["CrossCollMostRecentPeriodValue"]);
                }
            }

            // Read only when includeAllCourses is true. Otherwise the All* columns need not exist
            // in the row.
            if (includeAllCourses)
            {
                // all courses average
                if (!Convert.IsDBNull(row["AllCoursesPeriod01"]))
                {
                    // Same mapping as above. For example, AllCoursesPeriod01 = 2.75 gives
                    // AllCoursesAvg_Period1 = 2.75.
                    AllCoursesAvg_Period1 = Convert.ToDecimal(row["AllCoursesPeriod01"]);
                }

                if (!Convert.IsDBNull(row["AllCoursesPeriod02"]))
                {
                    AllCoursesAvg_Period2 = Convert.ToDecimal(row["AllCoursesPeriod02"]);
                }

                if (!Convert.IsDBNull(row["AllCoursesPeriod03"]))
                {
                    AllCoursesAvg_Period3 = Convert.ToDecimal(row["AllCoursesPeriod03"]);
                }

                if (!Convert.IsDBNull(row["AllCoursesPeriod04"]))
                {
                    AllCoursesAvg_Period4 = Convert.ToDecimal(row["AllCoursesPeriod04"]);
                }

                if (!Convert.IsDBNull(row["AllCoursesPeriod05"]))
                {
                    AllCoursesAvg_Period5 = Convert.ToDecimal(row["AllCoursesPeriod05"]);
                }

                if (!Convert.IsDBNull(row["AllCoursesPeriod06"]))
                {
                    AllCoursesAvg_Period6 = Convert.ToDecimal(row["AllCoursesPeriod06"]);
                }

                if (!Convert.IsDBNull(row["AllCoursesPeriod07"]))
                {
                    AllCoursesAvg_Period7 = Convert.ToDecimal(row["AllCoursesPeriod07"]);
                }

                if (!Convert.IsDBNull(row["AllCoursesPeriod08"]))
                {
                    AllCoursesAvg_Period8 = Convert.ToDecimal(row["AllCoursesPeriod08"]);
                }

                if (!Convert.IsDBNull(row["AllCoursesPeriod09"]))
                {
                    AllCoursesAvg_Period9 = Convert.ToDecimal(row["AllCoursesPeriod09"]);
                }

                if (!Convert.IsDBNull(row["AllCoursesPeriod10"]))
                {
                    AllCoursesAvg_Period10 = Convert.ToDecimal(row["AllCoursesPeriod10"]);
                }

                if (!Convert.IsDBNull(row["AllCoursesDifference"]))
                {
                    // Taken as stored, with no check against the period values.
                    AllCoursesAvg_Difference = Convert.ToDecimal(row["AllCoursesDifference"]);
                }

                if (!Convert.IsDBNull(row["AllCoursesStartingPeriod"]))
                {
                    // There are no *Value columns for this block, so only the two period markers
                    // are read.
                    AllCoursesAvg_StartingPeriod = Convert.ToInt32(row["AllCoursesStartingPeriod"]);
                }

                if (!Convert.IsDBNull(row["AllCoursesMostRecentPeriod"]))
                {
                    AllCoursesAvg_MostRecentPeriod = Convert.ToInt32(row["AllCoursesMostRecentPeriod"]);
                }
            }

            // Read only when includeOverall is true. The three flags are independent, so any mix
            // of blocks may be requested.
            if (includeOverall)
            {
                // overall average
                if (!Convert.IsDBNull(row["OverallPeriod01"]))
                {
                    // Overall*NN maps to OverallAvg_PeriodN. For example, OverallPeriod10 fills
                    // OverallAvg_Period10.
                    OverallAvg_Period1 = Convert.ToDecimal(row["OverallPeriod01"]);
                }

                if (!Convert.IsDBNull(row["OverallPeriod02"]))
                {
                    OverallAvg_Period2 = Convert.ToDecimal(row["OverallPeriod02"]);
                }

                if (!Convert.IsDBNull(row["OverallPeriod03"]))
                {
                    OverallAvg_Period3 = Convert.ToDecimal(row["OverallPeriod03"]);
                }

                if (!Convert.IsDBNull(row["OverallPeriod04"]))
                {
                    OverallAvg_Period4 = Convert.ToDecimal(row["OverallPeriod04"]);
                }

                if (!Convert.IsDBNull(row["OverallPeriod05"]))
                {
                    OverallAvg_Period5 = Convert.ToDecimal(row["OverallPeriod05"]);
                }

                if (!Convert.IsDBNull(row["OverallPeriod06"]))
                {
                    OverallAvg_Period6 = Convert.ToDecimal(row["OverallPeriod06"]);
                }

                if (!Convert.IsDBNull(row["OverallPeriod07"]))
                {
                    OverallAvg_Period7 = Convert.ToDecimal(row["OverallPeriod07"]);
                }

                if (!Convert.IsDBNull(row["OverallPeriod08"]))
                {
                    OverallAvg_Period8 = Convert.ToDecimal(row["OverallPeriod08"]);
                }

                if (!Convert.IsDBNull(row["OverallPeriod09"]))
                {
                    OverallAvg_Period9 = Convert.ToDecimal(row["OverallPeriod09"]);
                }

                if (!Convert.IsDBNull(row["OverallPeriod10"]))
                {
                    OverallAvg_Period10 = Convert.ToDecimal(row["OverallPeriod10"]);
                }

                if (!Convert.IsDBNull(row["OverallDifference"]))
                {
                    // Copied from OverallDifference when not NULL.
                    OverallAvg_Difference = Convert.ToDecimal(row["OverallDifference"]);
                }

                if (!Convert.IsDBNull(row["OverallStartingPeriod"]))
                {
                    // The starting and most-recent markers are converted to int and are
                    // independent of each other.
                    OverallAvg_StartingPeriod = Convert.ToInt32(row["OverallStartingPeriod"]);
                }

                if (!Convert.IsDBNull(row["OverallMostRecentPeriod"]))
                {
                    // The last assignment in the method. Nothing is computed from the copied
                    // values afterwards.
                    OverallAvg_MostRecentPeriod = Convert.ToInt32(row["OverallMostRecentPeriod"]);
                }
            }


        }
    }
}
