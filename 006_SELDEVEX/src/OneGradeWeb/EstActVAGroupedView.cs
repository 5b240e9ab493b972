/*
 * Holds one row of grouped value-added figures as a plain property bag, derived from
 * SELDEVEX.baseView, with no methods of its own. Each row pairs its grouping keys (year, VA type,
 * cohort, qualification type and four grouping columns) with counts, point averages kept next to
 * their dividend and divisor, grade strings and above, below or equal counts. These figures repeat
 * for the most recent in-year grade, for each of eight numbered points, and for college estimates
 * and VA scores. Student, learning aim and course columns follow. Data annotations bound string
 * lengths and mark the two required fields, and two overridden flags both return false.
 */
using System;
using System.ComponentModel.DataAnnotations;

namespace OneGradeWeb
{
    /// <summary>
    /// This class is used to read data from the database and back again.
    /// </summary>
    public class EstActVAGroupedView : SELDEVEX.baseView
    {
        /// <summary>
        /// ID is nullable and carries no Required attribute, so a row with no ID still passes
        /// validation; StudentRef and LearningAimRef are the only required members.
        /// </summary>
        public System.Nullable<int> ID { get; set; }
        /// <summary>
        /// StringLength only limits the maximum: null passes, and a value such as "ABCDEF" (6
        /// characters) fails only when a validator runs over the object, since assigning the
        /// property never checks it.
        /// </summary>
        [StringLength(5)]
        public string AcademicYearID { get; set; }
        [StringLength(50)]
        public string VA_Type { get; set; }
        [StringLength(120)]
        public string Cohort { get; set; }
        [StringLength(255)]
        public string QualificationType { get; set; }
        /// <summary>
        /// Grouping1 to Grouping4 are capped at 100 characters, whereas GroupingValue1 to
        /// GroupingValue4 further down have no length check at all.
        /// </summary>
        [StringLength(100)]
        public string Grouping1 { get; set; }
        [StringLength(100)]
        public string Grouping2 { get; set; }
        [StringLength(100)]
        public string Grouping3 { get; set; }
        [StringLength(100)]
        public string Grouping4 { get; set; }
        /// <summary>
        /// Every count and figure here is nullable, so a missing value stays null rather than
        /// reading as zero, and lifted C# arithmetic on it yields null instead of a number.
        /// </summary>
        public Nullable<int> CountOfEnrol { get; set; }
        public Nullable<decimal> GroupingQOEPoints_College { get; set; }
        /// <summary>
        /// The dividend and divisor are stored as separate properties beside the figure they
        /// accompany; nothing in this class computes one from the others or keeps them consistent.
        /// </summary>
        public Nullable<decimal> GroupingQOEPoints_College_Dividend { get; set; }
        /// <summary>
        /// The divisor is an int while the dividend is a decimal, so dividing them converts the
        /// divisor to decimal: 12.5m over 5 gives 2.5, a null divisor gives null, and a divisor of
        /// 0 throws DivideByZeroException.
        /// </summary>
        public Nullable<int> GroupingQOEPoints_College_Divisor { get; set; }
        public Nullable<decimal> GroupingQOEPoints_GCSE_College { get; set; }
        public Nullable<decimal> GroupingQOEPoints_GCSE_College_Dividend { get; set; }
        public Nullable<int> GroupingQOEPoints_GCSE_College_Divisor { get; set; }
        public Nullable<decimal> GroupingIYMostRecentPoints { get; set; }
        public Nullable<decimal> GroupingIYMostRecentPoints_Dividend { get; set; }
        public Nullable<int> GroupingIYMostRecentPoints_Divisor { get; set; }
        /// <summary>
        /// Grade strings across the class are limited to 10 characters, while the matching GradeNo
        /// members hold the grade as a nullable int.
        /// </summary>
        [StringLength(10)]
        public string GroupingIYMostRecentGrade { get; set; }
        public Nullable<int> GroupingIYMostRecentGradeNo { get; set; }
        /// <summary>
        /// The above, below and equal counts are independent nullable ints; the class keeps no
        /// relation between them, CountofIYEnrol or CountOfEnrol.
        /// </summary>
        public Nullable<int> GroupingIYMostRecentAboveEstGradeNo { get; set; }
        public Nullable<int> GroupingIYMostRecentBelowEstGradeNo { get; set; }
        public Nullable<int> GroupingIYMostRecentEqualEstGradeNo { get; set; }
        public Nullable<int> CountofIYEnrol { get; set; }
        public Nullable<decimal> GroupingIYMostRecent_vs_RecentTarget { get; set; }
        public Nullable<decimal> GroupingIYMostRecent_vs_RecentTarget_Dividend { get; set; }
        public Nullable<int> GroupingIYMostRecent_vs_RecentTarget_Divisor { get; set; }
        /// <summary>
        /// The eight numbered point blocks share one shape: Points with dividend and divisor,
        /// Grade, GradeNo, a vs_RecentTarget figure with dividend and divisor, a per-point
        /// enrolment count, and above, below and equal counts; a change to one block's shape is
        /// needed in all eight to keep them aligned.
        /// </summary>
        public Nullable<decimal> GroupingPoint1Points { get; set; }
        public Nullable<decimal> GroupingPoint1Points_Dividend { get; set; }
        public Nullable<int> GroupingPoint1Points_Divisor { get; set; }
        [StringLength(10)]
        public string GroupingPoint1Grade { get; set; }
        public Nullable<int> GroupingPoint1GradeNo { get; set; }
        public Nullable<decimal> GroupingPoint1_vs_RecentTarget { get; set; }
        public Nullable<decimal> GroupingPoint1_vs_RecentTarget_Dividend { get; set; }
        public Nullable<int> GroupingPoint1_vs_RecentTarget_Divisor { get; set; }
        public Nullable<int> CountofIYEnrolPoint1 { get; set; }
        public Nullable<int> GroupingIYPoint1AboveEstGradeNo { get; set; }
        public Nullable<int> GroupingIYPoint1BelowEstGradeNo { get; set; }
        public Nullable<int> GroupingIYPoint1EqualEstGradeNo { get; set; }
        /// <summary>
        /// Point 2 repeats the point 1 block member for member.
        /// </summary>
        public Nullable<decimal> GroupingPoint2Points { get; set; }
        public Nullable<decimal> GroupingPoint2Points_Dividend { get; set; }
        public Nullable<int> GroupingPoint2Points_Divisor { get; set; }
        [StringLength(10)]
        public string GroupingPoint2Grade { get; set; }
        public Nullable<int> GroupingPoint2GradeNo { get; set; }
        public Nullable<decimal> GroupingPoint2_vs_RecentTarget { get; set; }
        public Nullable<decimal> GroupingPoint2_vs_RecentTarget_Dividend { get; set; }
        public Nullable<int> GroupingPoint2_vs_RecentTarget_Divisor { get; set; }
        public Nullable<int> CountofIYEnrolPoint2 { get; set; }
        public Nullable<int> GroupingIYPoint2AboveEstGradeNo { get; set; }
        public Nullable<int> GroupingIYPoint2BelowEstGradeNo { get; set; }
        public Nullable<int> GroupingIYPoint2EqualEstGradeNo { get; set; }
        public Nullable<decimal> GroupingPoint3Points { get; set; }
        public Nullable<decimal> GroupingPoint3Points_Dividend { get; set; }
        public Nullable<int> GroupingPoint3Points_Divisor { get; set; }
        [StringLength(10)]
        public string GroupingPoint3Grade { get; set; }
        public Nullable<int> GroupingPoint3GradeNo { get; set; }
        public Nullable<decimal> GroupingPoint3_vs_RecentTarget { get; set; }
        public Nullable<decimal> GroupingPoint3_vs_RecentTarget_Dividend { get; set; }
        public Nullable<int> GroupingPoint3_vs_RecentTarget_Divisor { get; set; }
        public Nullable<int> CountofIYEnrolPoint3 { get; set; }
        public Nullable<int> GroupingIYPoint3AboveEstGradeNo { get; set; }
        public Nullable<int> GroupingIYPoint3BelowEstGradeNo { get; set; }
        public Nullable<int> GroupingIYPoint3EqualEstGradeNo { get; set; }
        /// <summary>
        /// Point 4 follows the same shape as points 1 to 3.
        /// </summary>
        public Nullable<decimal> GroupingPoint4Points { get; set; }
        public Nullable<decimal> GroupingPoint4Points_Dividend { get; set; }
        public Nullable<int> GroupingPoint4Points_Divisor { get; set; }
        [StringLength(10)]
        public string GroupingPoint4Grade { get; set; }
        public Nullable<int> GroupingPoint4GradeNo { get; set; }
        public Nullable<decimal> GroupingPoint4_vs_RecentTarget { get; set; }
        public Nullable<decimal> GroupingPoint4_vs_RecentTarget_Dividend { get; set; }
        public Nullable<int> GroupingPoint4_vs_RecentTarget_Divisor { get; set; }
        public Nullable<int> CountofIYEnrolPoint4 { get; set; }
        public Nullable<int> GroupingIYPoint4AboveEstGradeNo { get; set; }
        public Nullable<int> GroupingIYPoint4BelowEstGradeNo { get; set; }
        public Nullable<int> GroupingIYPoint4EqualEstGradeNo { get; set; }
        public Nullable<decimal> GroupingPoint5Points { get; set; }
        public Nullable<decimal> GroupingPoint5Points_Dividend { get; set; }
        public Nullable<int> GroupingPoint5Points_Divisor { get; set; }
        [StringLength(10)]
        public string GroupingPoint5Grade { get; set; }
        public Nullable<int> GroupingPoint5GradeNo { get; set; }
        public Nullable<decimal> GroupingPoint5_vs_RecentTarget { get; set; }
        public Nullable<decimal> GroupingPoint5_vs_RecentTarget_Dividend { get; set; }
        public Nullable<int> GroupingPoint5_vs_RecentTarget_Divisor { get; set; }
        public Nullable<int> CountofIYEnrolPoint5 { get; set; }
        public Nullable<int> GroupingIYPoint5AboveEstGradeNo { get; set; }
        public Nullable<int> GroupingIYPoint5BelowEstGradeNo { get; set; }
        public Nullable<int> GroupingIYPoint5EqualEstGradeNo { get; set; }
        /// <summary>
        /// Point 6 follows the same repeated shape.
        /// </summary>
        public Nullable<decimal> GroupingPoint6Points { get; set; }
        public Nullable<decimal> GroupingPoint6Points_Dividend { get; set; }
        public Nullable<int> GroupingPoint6Points_Divisor { get; set; }
        [StringLength(10)]
        public string GroupingPoint6Grade { get; set; }
        public Nullable<int> GroupingPoint6GradeNo { get; set; }
        public Nullable<decimal> GroupingPoint6_vs_RecentTarget { get; set; }
        public Nullable<decimal> GroupingPoint6_vs_RecentTarget_Dividend { get; set; }
        public Nullable<int> GroupingPoint6_vs_RecentTarget_Divisor { get; set; }
        public Nullable<int> CountofIYEnrolPoint6 { get; set; }
        public Nullable<int> GroupingIYPoint6AboveEstGradeNo { get; set; }
        public Nullable<int> GroupingIYPoint6BelowEstGradeNo { get; set; }
        public Nullable<int> GroupingIYPoint6EqualEstGradeNo { get; set; }
        public Nullable<decimal> GroupingPoint7Points { get; set; }
        public Nullable<decimal> GroupingPoint7Points_Dividend { get; set; }
        public Nullable<int> GroupingPoint7Points_Divisor { get; set; }
        [StringLength(10)]
        public string GroupingPoint7Grade { get; set; }
        public Nullable<int> GroupingPoint7GradeNo { get; set; }
        public Nullable<decimal> GroupingPoint7_vs_RecentTarget { get; set; }
        public Nullable<decimal> GroupingPoint7_vs_RecentTarget_Dividend { get; set; }
        public Nullable<int> GroupingPoint7_vs_RecentTarget_Divisor { get; set; }
        public Nullable<int> CountofIYEnrolPoint7 { get; set; }
        public Nullable<int> GroupingIYPoint7AboveEstGradeNo { get; set; }
        public Nullable<int> GroupingIYPoint7BelowEstGradeNo { get; set; }
        public Nullable<int> GroupingIYPoint7EqualEstGradeNo { get; set; }
        /// <summary>
        /// Point 8 closes the numbered blocks with the same members as the other seven.
        /// </summary>
        public Nullable<decimal> GroupingPoint8Points { get; set; }
        public Nullable<decimal> GroupingPoint8Points_Dividend { get; set; }
        public Nullable<int> GroupingPoint8Points_Divisor { get; set; }
        [StringLength(10)]
        public string GroupingPoint8Grade { get; set; }
        public Nullable<int> GroupingPoint8GradeNo { get; set; }
        public Nullable<decimal> GroupingPoint8_vs_RecentTarget { get; set; }
        public Nullable<decimal> GroupingPoint8_vs_RecentTarget_Dividend { get; set; }
        public Nullable<int> GroupingPoint8_vs_RecentTarget_Divisor { get; set; }
        public Nullable<int> CountofIYEnrolPoint8 { get; set; }
        public Nullable<int> GroupingIYPoint8AboveEstGradeNo { get; set; }
        public Nullable<int> GroupingIYPoint8BelowEstGradeNo { get; set; }
        public Nullable<int> GroupingIYPoint8EqualEstGradeNo { get; set; }
        /// <summary>
        /// The college estimate block keeps the points-with-dividend-and-divisor pattern and a
        /// 10-character grade, but has no GradeNo and no count of its own.
        /// </summary>
        public Nullable<decimal> GroupingMostRecentCollegeEstPoints { get; set; }
        public Nullable<decimal> GroupingMostRecentCollegeEstPoints_Dividend { get; set; }
        public Nullable<int> GroupingMostRecentCollegeEstPoints_Divisor { get; set; }
        [StringLength(10)]
        public string GroupingMostRecentCollegeEstGrade { get; set; }
        /// <summary>
        /// Both VA score figures follow the same value, dividend and divisor triple as the point
        /// averages.
        /// </summary>
        public Nullable<decimal> GroupingVAScore_vs_MostRecent { get; set; }
        public Nullable<decimal> GroupingVAScore_vs_MostRecent_Dividend { get; set; }
        public Nullable<int> GroupingVAScore_vs_MostRecent_Divisor { get; set; }
        public Nullable<decimal> GroupingEnrolmentGradeVAScore_vs_MostRecent { get; set; }
        public Nullable<decimal> GroupingEnrolmentGradeVAScore_vs_MostRecent_Dividend { get; set; }
        public Nullable<int> GroupingEnrolmentGradeVAScore_vs_MostRecent_Divisor { get; set; }
        public Nullable<decimal> GroupingEnrolmentPoints { get; set; }
        public Nullable<decimal> GroupingEnrolmentPoints_Dividend { get; set; }
        public Nullable<int> GroupingEnrolmentPoints_Divisor { get; set; }
        [StringLength(10)]
        public string GroupingEnrolmentGrade { get; set; }
        /// <summary>
        /// These closing counts and IDs are nullable like the rest, so zero and absent stay
        /// distinguishable.
        /// </summary>
        public Nullable<int> CountOfStudent { get; set; }
        public Nullable<int> CA_QualTypeID { get; set; }
        public Nullable<int> QualificationID { get; set; }
        public Nullable<int> CountofEnrolsWithQOE_All { get; set; }
        public Nullable<int> CountofEnrolsWithQOE_GCSE { get; set; }
        public Nullable<int> CountofEnrolsWithEnrolmentPoints { get; set; }

        /// <summary>
        /// States whether the save object has the created columns, these are used for population during a save process
        /// </summary>
        public override bool HasCreatedColumns
        {
            // A constant false, independent of any property value, so every instance answers the
            // same.
            get { return false; }
        }

        /// <summary>
        /// States whether the save object has the last modified columns, these are used for population during a save process
        /// </summary>
        public override bool HasLastModifiedColumns
        {
            // Also constant false; this class overrides only these two flags and leaves
            // SaveTableName, DescriptionColumnName and ShouldAudit to whatever baseView supplies,
            // unlike EngMatInYearGradeView.
            get { return false; }
        }

        /// <summary>
        /// The GroupingValue strings carry no annotations, so any length, including null, passes
        /// validation.
        /// </summary>
        public string GroupingValue1 { get; set; }
        public string GroupingValue2 { get; set; }
        public string GroupingValue3 { get; set; }
        public string GroupingValue4 { get; set; }
        /// <summary>
        /// Required on a string rejects null, empty and whitespace-only values by default, and
        /// StringLength then caps StudentRef at 20 characters.
        /// </summary>
        [StringLength(20)]
        [Required()]
        public string StudentRef { get; set; }
        [StringLength(100)]
        public string Surname { get; set; }
        [StringLength(100)]
        public string Forenames { get; set; }
        /// <summary>
        /// LearningAimRef is required and capped at 8 characters, the same limit the other views in
        /// this namespace put on it.
        /// </summary>
        [StringLength(8)]
        [Required()]
        public string LearningAimRef { get; set; }
        /// <summary>
        /// The title and course columns below are optional and only length-checked, so null is
        /// accepted for each.
        /// </summary>
        [StringLength(255)]
        public string LearningAimTitle { get; set; }
        [StringLength(50)]
        public string CourseCode { get; set; }
        [StringLength(150)]
        public string CourseTitle { get; set; }
    }
}
