using System.ComponentModel.DataAnnotations;

namespace OneGradeWeb
{
    /// <summary>
    /// This class is the base view of LearningAimBase to support SELDEVEX save etc
    /// </summary>
    public class EngMatLearningAimBaseView : SELDEVEX.baseView
    {
        [Required()]
        public int ID { get; set; }
        /// <summary>
        /// LearningAimRef, Grade, CappedPoints and EngMatType are all required, so each row needs a
        /// grade and its points.
        /// </summary>
        [StringLength(8)]
        [Required()]
        public string LearningAimRef { get; set; }
        [StringLength(5)]
        [Required()]
        public string Grade { get; set; }
        /// <summary>
        /// CappedPoints is a non-nullable decimal, so an unset value saves as zero rather than
        /// failing Required.
        /// </summary>
        [Required()]
        public decimal CappedPoints { get; set; }
        [StringLength(8)]
        [Required()]
        public string EngMatType { get; set; }
        /// <summary>
        /// AltGrade1 to AltGrade10 are optional and allow up to 50 characters each, longer than the
        /// 5 allowed for Grade.
        /// </summary>
        [StringLength(50)]
        public string AltGrade1 { get; set; }
        [StringLength(50)]
        public string AltGrade2 { get; set; }
        [StringLength(50)]
        public string AltGrade3 { get; set; }
        [StringLength(50)]
        public string AltGrade4 { get; set; }
        [StringLength(50)]
        public string AltGrade5 { get; set; }
        [StringLength(50)]
        public string AltGrade6 { get; set; }
        [StringLength(50)]
        public string AltGrade7 { get; set; }
        [StringLength(50)]
        public string AltGrade8 { get; set; }
        [StringLength(50)]
        public string AltGrade9 { get; set; }
        [StringLength(50)]
        public string AltGrade10 { get; set; }
        [StringLength(255)]
        public string Description { get; set; }

        /// <summary>
        /// States whether the save object has the created columns, these are used for population during a save process
        /// </summary>
        public override bool HasCreatedColumns
        {
            // Neither created nor last modified columns are populated on save for this view.
            get { return false; }
        }

        /// <summary>
        /// States whether the save object has the last modified columns, these are used for population during a save process
        /// </summary>
        public override bool HasLastModifiedColumns
        {
            get { return false; }
        }
    }
}
