/*
 * Carries either one row of headline statistics for a grouping or one student-enrolment detail
 * row, as plain properties. DataAnnotations attributes on the properties give view templates their
 * labels, date format and read-only state. Only two constant properties compute anything, so
 * whatever fills the object decides which set of fields has values. Nullable fields that are not
 * set stay null.
 */
using System.ComponentModel.DataAnnotations;

namespace BrileDor.Models
{
    public class HeadlineStatsEMViewModel
    {
        /// <summary>
        /// ScaffoldColumn(false) keeps ID out of scaffolded views, but it stays an ordinary
        /// property that code and binding can still set.
        /// </summary>
        [ScaffoldColumn(false)]
        public int ID { get; set; }

        /// <summary>
        /// AcademicYearID has no attributes, so templates label it with its property name and do
        /// not mark it read-only.
        /// </summary>
        public string AcademicYearID { get; set; }

        [DataType(DataType.Text)]
        [Editable(false)]
        public string MainCode { get; set; }

        [DataType(DataType.Text)]
        [Editable(false)]
        public string Grouping1 { get; set; }

        [DataType(DataType.Text)]
        [Editable(false)]
        public string Grouping1Description { get; set; }

        /// <summary>
        /// Each Display name repeats its property name, so labels read as these identifiers. Counts
        /// are int?, so a missing count is null rather than 0.
        /// </summary>
        [Display(Name = "CountOfStudent"), Editable(false)]
        public int? CountOfStudent { get; set; }

        [Display(Name = "CountOfEnrol"), Editable(false)]
        public int? CountOfEnrol { get; set; }

        [Display(Name = "GroupingStuWithStartingPoints"), Editable(false)]
        public int? GroupingStuWithStartingPoints { get; set; }

        [Display(Name = "GroupingStuWithoutStartingPoints"), Editable(false)]
        public int? GroupingStuWithoutStartingPoints { get; set; }

        [Display(Name = "GroupingStuWithOverrideStartingPoint"), Editable(false)]
        public int? GroupingStuWithOverrideStartingPoint { get; set; }

        /// <summary>
        /// Point totals use decimal?, so a fractional total such as 37.5 is kept exactly, and null
        /// means no value was supplied.
        /// </summary>
        [Display(Name = "GroupingStuStartPoints"), Editable(false)]
        public decimal? GroupingStuStartPoints { get; set; }

        [Display(Name = "GroupingEnrolIYPoints"), Editable(false)]
        public decimal? GroupingEnrolIYPoints { get; set; }

        [Display(Name = "GroupingEnrolAchievedPoints"), Editable(false)]
        public decimal? GroupingEnrolAchievedPoints { get; set; }

        [Display(Name = "GroupingNumEnrolsWithIYGrade"), Editable(false)]
        public int? GroupingNumEnrolsWithIYGrade { get; set; }

        [Display(Name = "GroupingEnrolsWithInvalidIYGrade"), Editable(false)]
        public int? GroupingEnrolsWithInvalidIYGrade { get; set; }

        [Display(Name = "GroupingEnrolsWithNoIYGrade"), Editable(false)]
        public int? GroupingEnrolsWithNoIYGrade { get; set; }

        [Display(Name = "GroupingEnrolsWithValidTargetGrade"), Editable(false)]
        public int? GroupingEnrolsWithValidTargetGrade { get; set; }

        [Display(Name = "GroupingEnrolsWithNoTargetGrade"), Editable(false)]
        public int? GroupingEnrolsWithNoTargetGrade { get; set; }

        [Display(Name = "GroupingNumMostRecentBelowTarget"), Editable(false)]
        public int? GroupingNumMostRecentBelowTarget { get; set; }

        [Display(Name = "GroupingNumMostRecentAboveTarget"), Editable(false)]
        public int? GroupingNumMostRecentAboveTarget { get; set; }

        [Display(Name = "GroupingNumMostRecentAtTarget"), Editable(false)]
        public int? GroupingNumMostRecentAtTarget { get; set; }


        // Extra fields for a row of detail

        public string SPcum { get { return "Cumulative"; } }
        /// <summary>
        /// SPcum above and SPyear are getter-only and return fixed text, "Cumulative" and "InYear".
        /// Every instance therefore gives the same two values, and neither binding nor assignment
        /// can change them.
        /// </summary>
        public string SPyear { get { return "InYear"; } }

        /// <summary>
        /// These detail fields carry no attributes, so templates label them by property name and do
        /// not mark them read-only.
        /// </summary>
        public string StudentRef { get; set; }
        public string Surname { get; set; }
        public string Forenames { get; set; }

        /// <summary>
        /// The dd/MM/yyyy pattern shows 5 March 2001 as 05/03/2001 and drops any time part.
        /// ApplyFormatInEditMode uses the same pattern in edit fields, and a null DOB shows as
        /// empty.
        /// </summary>
        [Display(Name = "DOB"), DataType(DataType.DateTime)]
        [DisplayFormat(DataFormatString = "{0:dd/MM/yyyy}", ApplyFormatInEditMode = true), Editable(false)]
        public System.DateTime? DOB { get; set; }

        public string CourseCode { get; set; }
        public string CourseTitle { get; set; }
        public string TeachingGroupCode { get; set; }
        public string CompletionDescription { get; set; }
        public decimal? StartPoints { get; set; }
        public string TargetGrade { get; set; }
        public decimal? IYProgressMostRecent { get; set; }
        public string MostRecentIYGrade { get; set; }
        public decimal? MostRecentIYPoints { get; set; }
        /// <summary>
        /// MostRecentIYGrade_IsValid is a string rather than a bool, so any check on it compares
        /// text.
        /// </summary>
        public string MostRecentIYGrade_IsValid { get; set; }
        public string FinalGrade { get; set; }
        public decimal? CappedFinalPoints { get; set; }
        /// <summary>
        /// These per-row values share names with the GroupingNumMostRecent totals above, but
        /// nothing here links them. Any totals are worked out by whatever fills the object.
        /// </summary>
        public int? MostRecentBelowTarget { get; set; }
        public int? MostRecentAboveTarget { get; set; }
        public int? MostRecentAtTarget { get; set; }
        public decimal? CappedProgress { get; set; }

        /// <summary>
        /// UniqueStudentCount is a separate field from CountOfStudent, and neither is computed
        /// here.
        /// </summary>
        public int? UniqueStudentCount { get; set; }
    }
}
