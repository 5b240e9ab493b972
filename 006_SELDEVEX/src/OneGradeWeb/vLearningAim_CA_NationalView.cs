/*
 * Describes a learning aim's national average attainment for an academic year: qualification codes
 * and names, size and size equivalence, qualification type, minimum, maximum and average grades
 * and points, and a grade range string. Its ID is a long with no Required attribute, unlike the
 * int IDs of the other views. Both column flags are overridden to false.
 */
namespace OneGradeWeb
{
    using System;
    using System.ComponentModel.DataAnnotations;

    public class vLearningAim_CA_NationalView : SELDEVEX.baseView
    {
        public long ID { get; set; }
        [StringLength(5), Required()]
        public string AcademicYearID { get; set; }
        [StringLength(8), Required()]
        public string LearningAimRef { get; set; }
        [StringLength(24)]
        public string CA_QualificationCode { get; set; }
        [StringLength(257)]
        public string QualificationCodeName { get; set; }
        /// <summary>
        /// AverageAttainment, Size, MinPoints, MaxPoints and AvgPoints are non-nullable decimals,
        /// so each reads as 0 when unset.
        /// </summary>
        public decimal AverageAttainment { get; set; }
        public decimal Size { get; set; }
        [StringLength(12)]
        public string Source { get; set; }
        public int? CA_QualTypeID { get; set; }
        /// <summary>
        /// SizeEquivalence is the only required string among the size and type columns; the others
        /// accept null.
        /// </summary>
        [StringLength(12), Required()]
        public string SizeEquivalence { get; set; }
        [StringLength(24)]
        public string QualTypeCode { get; set; }
        [StringLength(50)]
        public string QualTypeDescription { get; set; }
        public int? CA_LearningAimAcYr_ScopeID { get; set; }
        public int? CANationalID { get; set; }
        [StringLength(3)]
        public string AB { get; set; }
        [StringLength(24)]
        public string DC { get; set; }
        public decimal MinPoints { get; set; }
        public decimal MaxPoints { get; set; }
        [StringLength(20)]
        public string MinGrade { get; set; }
        [StringLength(20)]
        public string MaxGrade { get; set; }
        /// <summary>
        /// GradeRange allows up to 107 characters, more than the 20 allowed for MinGrade and
        /// MaxGrade.
        /// </summary>
        [StringLength(107)]
        public string GradeRange { get; set; }
        [StringLength(10)]
        public string AvgGrade { get; set; }
        [StringLength(255)]
        public string LearningAimRefTitle { get; set; }
        /// <summary>
        /// Nullable int, so an aim can have no grade boundary inflation value.
        /// </summary>
        public int? GradeBoundaryInflation { get; set; }
        [StringLength(20)]
        public string Type { get; set; }
        public decimal AvgPoints { get; set; }
        [StringLength(15)]
        public string Info { get; set; }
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
