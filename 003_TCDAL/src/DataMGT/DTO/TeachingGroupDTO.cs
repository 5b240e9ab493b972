/*
 * Describes one teaching group with its course, enrolment counts and averaged points and grades,
 * plus read-only properties that build display labels from those fields. RecordStatusDisplay maps
 * the raw status to a label, and GroupCodeAndRecordStatusDisplay appends that label to the group
 * code. GroupCodeAndTitle and GroupAcademicYearCodeTitle combine code, title and year in the same
 * bracketed style. None of these properties store anything, so each read reflects the current
 * field values.
 */
using System;
using System.Data.SqlClient;

namespace TC.DAL.DataMGT.DTO
{
    public class TeachingGroupDTO : BaseDTO
    {   
        public string AcademicYearID;
        public int StaffTeachingGroupID;
        public int GroupID;
        public int GroupEnrolmentID;
        public int CourseID;
        public string CourseCode;
        public string CourseTitle;
        public string LearningAimRef;
        public string GroupCode;
        public string GroupTitle;
        public string GroupTypeProduct;
        public string RecordStatus;
        public string DepartmentName;
        public string DepartmentIdList;
        public string CohortList;
        public int EnrolsWithMostRecentCollegeEstGrades;
        public int EnrolsWithIYMostRecentGrades;
        public int EnrolsWithEnrolmentGrades;
        public int EnrolsWithStartPoints;
        public int CountofEnrolment;
        public int GroupOwnerStaffID;
        public decimal AvgTgtPoints;
        public decimal AvgInYrPoints;
        public decimal AvgEnrolPoints;
        /// <summary>
        /// The average grade and progress strings start as empty rather than null, so they can be
        /// shown or joined without a null check unless a caller sets them to null.
        /// </summary>
        public string AvgTgtGrade = "";
        public string AvgInYrGrade = "";
        public string AvgEnrolGrade = "";
        public string AvgCappedGrade = "";
        public string AvgCappedProgress = "";
        public string AvgIYProgressMostRecent = "";
        public string AvgCumulativeTargetPoints = "";
        public string AvgCumulativeCappedProgress = "";
        public string AvgCumulativeIYProgressMostRecent = "";
        public string AvgCumulativeTargetGrade = "";
        public int VAStudentCount;
        public int TotalStudentCount;
        public string Cohort;

        /// <summary>
        /// This returns a string which describes what the record status is - useful for displaying on a UI
        /// </summary>
        public string RecordStatusDisplay
        {
            get
            {
                string status = RecordStatus;

                // A null or empty status yields an empty label rather than null.
                if (string.IsNullOrEmpty(status))
                    return "";
                // The status is upper-cased before comparing, so "adhoc" or "AdHoc" both give
                // "Manual".
                if (status.ToUpper() == "ADHOC")
                    return "Manual";
                // Any status containing IMPORT anywhere, e.g. "Bulk Import", gives "Imported";
                // every other status falls through to an empty label.
                if (status.ToUpper().Contains("IMPORT"))
                    return "Imported";

                return "";
            }
        } // public string RecordStatusDisplay


        public string GroupCodeAndRecordStatusDisplay
        {
            get
            {
                string status = RecordStatusDisplay;

                // With no label the bare code is returned, e.g. "G1"; otherwise it becomes "G1
                // (Manual)".
                if (string.IsNullOrEmpty(status))
                    return GroupCode;
                else
                    return GroupCode + " (" + status + ")";
            }
        } // public string GroupCodeAndRecordStatusDisplay


        public string GroupCodeAndTitle
        {
            get
            {
                string groupTitle = GroupTitle;

                if (string.IsNullOrEmpty(groupTitle))
                    return GroupCode;
                else
                    return GroupCode + " (" + groupTitle + ")";
            }
        } // public string GroupCodeAndTitle


        public string GroupAcademicYearCodeTitle
        {
            get
            {
                string academicYear = AcademicYearID;
                string groupTitle = GroupTitle;
                string result = "";

                // This follows the same code-and-title rule as GroupCodeAndTitle, then prefixes
                // the year and a space: year "Y1", code "G1" and title "Maths" give "Y1 G1
                // (Maths)", and with no year just "G1 (Maths)".
                if (string.IsNullOrEmpty(groupTitle))
                    result = GroupCode;
                else
                    result = GroupCode + " (" + groupTitle + ")";

                if (!string.IsNullOrEmpty(academicYear))
                {
                    result = academicYear + " " + result;
                } // if (!string.IsNullOrEmpty(academicYear))


                return result;
            }
        } // public string GroupAcademicYearCodeTitle
    } // public class TeachingGroupDTO : BaseDTO
} // end of namespace TC.DAL.DataMGT.DTO
