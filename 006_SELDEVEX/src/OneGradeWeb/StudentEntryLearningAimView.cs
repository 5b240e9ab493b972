/*
 * Describes one entry learning aim held by a student in an academic year: its title, the awarded
 * and mapped grade, capped and uncapped points, volume, award date and year, and flags for mapping
 * state. Most string columns are Required, so a row with a null or empty grade, type or
 * awarded-year field fails validation. Both column flags are overridden to false.
 */
namespace OneGradeWeb
{
    using System;
    using System.ComponentModel.DataAnnotations;

    public class StudentEntryLearningAimView : SELDEVEX.baseView
    {
        [Required()]
        public int ID { get; set; }
        [Required()]
        public int StudentID { get; set; }
        [StringLength(20)]
        public string StudentRef { get; set; }
        /// <summary>
        /// Eight characters is the same limit used for LearningAimRef in
        /// vEngMatEnrolmentPointsView.
        /// </summary>
        [StringLength(8), Required()]
        public string EntryLearningAimRef { get; set; }
        [StringLength(5), Required()]
        public string AcademicYearID { get; set; }
        [StringLength(3), Required()]
        public string CurrentYear { get; set; }
        [Required()]
        public int EngMatStudentID { get; set; }
        [StringLength(255), Required()]
        public string LearningAimRefTitle { get; set; }
        [StringLength(50), Required()]
        public string Grade { get; set; }
        [StringLength(5), Required()]
        public string MappedGrade { get; set; }
        /// <summary>
        /// CappedPoints is a non-nullable decimal and defaults to 0, whereas Points, Pointsfrom1718
        /// and Volume below are nullable and may be absent.
        /// </summary>
        public decimal CappedPoints { get; set; }
        [StringLength(8), Required()]
        public string EngMatType { get; set; }
        public DateTime? DateAwarded { get; set; }
        public int? AwardedAcademicYearNo { get; set; }
        [StringLength(5), Required()]
        public string AwardedAcademicYearID { get; set; }
        [StringLength(12), Required()]
        public string PriorAttainment_AwardedYr { get; set; }
        public decimal? Points { get; set; }
        public decimal? Pointsfrom1718 { get; set; }
        public decimal? Volume { get; set; }
        [StringLength(100), Required()]
        public string LearningAimType { get; set; }
        /// <summary>
        /// These three Required bools always pass validation, since a bool cannot be null.
        /// </summary>
        [Required()]
        public bool GCSE { get; set; }
        [Required()]
        public bool IsQualTypeMapped { get; set; }
        [Required()]
        public bool IsGradeMapped { get; set; }
        public override bool HasCreatedColumns
        {
            get
            {
                return false;
            }
        }
        public override bool HasLastModifiedColumns
        {
            get
            {
                return false;
            }
        }
    }
}
