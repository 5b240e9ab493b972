/*
 * Describes one English or maths enrolment with its learning aim, grade, capped and maximum
 * available points, completion and outcome, approval flag and dates. The student and enrolment IDs
 * link it to other views that share EngMatStudentID. Both column flags are overridden to false.
 */
namespace OneGradeWeb
{
    using System;
    using System.ComponentModel.DataAnnotations;

    public class vEngMatEnrolmentPointsView : SELDEVEX.baseView
    {
        [Required()]
	public int ID { get; set; } 
	[StringLength(5), Required()]
	public string AcademicYearID { get; set; } 
	public int? AcademicYearNo { get; set; } 
	[Required()]
	public int EnrolmentID { get; set; } 
	[Required()]
	public int EngMatStudentID { get; set; } 
	[StringLength(20), Required()]
	public string StudentRef { get; set; } 
	[StringLength(8), Required()]
	public string LearningAimRef { get; set; } 
	[StringLength(255)]
	public string LearningAimRefTitle { get; set; } 
	[StringLength(20)]
	public string EnrolmentGrade { get; set; } 
	/// <summary>
	/// CappedPoints and MaximumAvailablePoints are non-nullable decimals, so a missing value reads
	/// as 0 rather than null.
	/// </summary>
	public decimal CappedPoints { get; set; } 
	[StringLength(8), Required()]
	public string EngMatType { get; set; } 
	/// <summary>
	/// CompletionID is a required, non-nullable int, while OutcomeID below is nullable, so an
	/// enrolment can have a completion state without an outcome.
	/// </summary>
	[Required()]
	public int CompletionID { get; set; } 
	[StringLength(20)]
	public string CompletionStatus { get; set; } 
	public int? OutcomeID { get; set; } 
	[StringLength(12)]
	public string OutcomeDescription { get; set; } 
	public int? WDNumDaysAfterStart { get; set; } 
	/// <summary>
	/// A single required character, so null and empty strings fail validation.
	/// </summary>
	[StringLength(1), Required()]
	public string Approved { get; set; } 
	public decimal MaximumAvailablePoints { get; set; } 
	/// <summary>
	/// StartDate is required and non-nullable, while ActualEndDate is nullable for enrolments that
	/// have not ended.
	/// </summary>
	[Required()]
	public DateTime StartDate { get; set; } 
	public DateTime? ActualEndDate { get; set; } 
	[StringLength(3)]
	public string CurrentYear { get; set; } 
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
