/*
 * Holds one group's enrolment count and averages, nearly all as strings. They are public fields,
 * not properties, and start with defaults so an unfilled instance has no null strings.
 */
using System.ComponentModel.DataAnnotations;
using System.Web;


namespace BrileDor.Models
{    
    public class GroupAvgViewModel : BaseViewModel
    {
        /// <summary>
        /// Defaults to -1 rather than 0, so an instance whose ID was never assigned can be told
        /// apart from one given 0.
        /// </summary>
        public int ID = -1;
        public string Cohort = "";
        public string LearningAimRef = "";
        public string GroupCode = "";
        /// <summary>
        /// This is the only numeric count; the EnrolsWith... counts below are strings, so callers
        /// must format or parse them.
        /// </summary>
        public int CountofEnrolment = 0;
        public string AvgTgtPoints = "";
        public string AvgTgtGrade = "";
        public string AvgInYrPoints = "";
        public string AvgInYrGrade = "";
        public string AvgFinalGrade = "";
        public string AvgFinalPoints = "";
        public string AvgCappedGrade = "";
        public string AvgCappedProgress = "";
        public string AvgIYProgressMostRecent = "";
        public string AvgCumulativeTargetPoints = "";
        public string AvgCumulativeCappedProgress = "";
        public string AvgCumulativeIYProgressMostRecent = "";
        public string AvgCumulativeTargetGrade = "";
        public string EnrolsWithMostRecentCollegeEstGrades = "";
        public string EnrolsWithIYMostRecentGrades = "";
        public string EnrolsWithEnrolmentGrades = "";
        public string EnrolsWithStartPoints = "";


    }
}
