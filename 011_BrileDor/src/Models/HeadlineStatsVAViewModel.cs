/*
 * Holds either the headline figures for one grouping or the columns of one student-enrolment
 * detail row, as plain properties. DataAnnotations attributes give view templates their labels,
 * read-only state and date format. The class has no methods or computed members, so every value
 * comes from whatever fills it. Any nullable field left unset stays null.
 */
using System.ComponentModel.DataAnnotations;

namespace BrileDor.Models
{
    public class HeadlineStatsVAViewModel
    {
        /// <summary>
        /// ScaffoldColumn(false) hides ID from scaffolded views, but code and binding can still set
        /// it.
        /// </summary>
        [ScaffoldColumn(false)]
        public int ID { get; set; }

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

        [Display(Name = "CountOfStudent"), Editable(false)]
        public int? CountOfStudent { get; set; }

        [Display(Name = "CountOfEnrol"), Editable(false)]
        public int? CountOfEnrol { get; set; }

        /// <summary>
        /// The QoE point totals are decimal? so fractional values are kept, and each sits beside an
        /// int? count of students. No average or ratio is derived from them here.
        /// </summary>
        [Display(Name = "QoEPoints_College"), Editable(false)]
        public decimal? QoEPoints_College { get; set; }

        [Display(Name = "CountOfStudentsWithQoE_College"), Editable(false)]
        public int? CountOfStudentsWithQoE_College { get; set; }

        [Display(Name = "QoEPoints_GCSE_College"), Editable(false)]
        public decimal? QoEPoints_GCSE_College { get; set; }

        [Display(Name = "CountOfStudentsWithQoE_GCSE_College"), Editable(false)]
        public int? CountOfStudentsWithQoE_GCSE_College { get; set; }

        /// <summary>
        /// NumStudentsWithQoEScore and NumStudentsWithNoQoEScore are separate nullable fields.
        /// Nothing here requires them to add up to NumStudentsWithQoE.
        /// </summary>
        [Display(Name = "NumStudentsWithQoE"), Editable(false)]
        public int? NumStudentsWithQoE { get; set; }

        [Display(Name = "NumStudentsWithQoEScore"), Editable(false)]
        public int? NumStudentsWithQoEScore { get; set; }

        [Display(Name = "NumStudentsWithNoQoEScore"), Editable(false)]
        public int? NumStudentsWithNoQoEScore { get; set; }

        [Display(Name = "NumEnrolsWithTargetGrade"), Editable(false)]
        public int? NumEnrolsWithTargetGrade { get; set; }

        [Display(Name = "EnrolsWithValidIYGrade"), Editable(false)]
        public int? EnrolsWithValidIYGrade { get; set; }

        [Display(Name = "EnrolsWithInValidIYGrade"), Editable(false)]
        public int? EnrolsWithInValidIYGrade { get; set; }

        [Display(Name = "EnrolsWithNoIYGrade"), Editable(false)]
        public int? EnrolsWithNoIYGrade { get; set; }

        /// <summary>
        /// In this model the target comparison counts exist only as summary fields; the detail
        /// section below has no per-row versions of them.
        /// </summary>
        [Display(Name = "MostRecentBelowTarget"), Editable(false)]
        public int? MostRecentBelowTarget { get; set; }

        [Display(Name = "MostRecentAboveTarget"), Editable(false)]
        public int? MostRecentAboveTarget { get; set; }

        [Display(Name = "MostRecentAtTarget"), Editable(false)]
        public int? MostRecentAtTarget { get; set; }

        // Extra fields for a row of detail

        public string StudentRef { get; set; }
        public string Surname { get; set; }
        public string Forenames { get; set; }

        /// <summary>
        /// The dd/MM/yyyy pattern shows 5 March 2001 as 05/03/2001, in edit fields as well because
        /// ApplyFormatInEditMode is set. A null DOB shows as empty.
        /// </summary>
        [Display(Name = "DOB"), DataType(DataType.DateTime)]
        [DisplayFormat(DataFormatString = "{0:dd/MM/yyyy}", ApplyFormatInEditMode = true), Editable(false)]
        public System.DateTime? DOB { get; set; }

        public string CourseCode { get; set; }
        public string CourseTitle { get; set; }
        public string TeachingGroupCode { get; set; }
        public string CompletionDescription { get; set; }

        /// <summary>
        /// CountOfMappedQoE is a nullable count on the detail row, set by whatever fills the object
        /// rather than computed here.
        /// </summary>
        public int? CountOfMappedQoE { get; set; }

        public string TargetGrade { get; set; }
        public string IYMostRecentGrade { get; set; }
        /// <summary>
        /// IYMostRecentGrade_IsValid is held as text rather than a bool, so any test on it compares
        /// strings.
        /// </summary>
        public string IYMostRecentGrade_IsValid { get; set; }

        public int? UniqueStudentCount { get; set; }
    }
}
