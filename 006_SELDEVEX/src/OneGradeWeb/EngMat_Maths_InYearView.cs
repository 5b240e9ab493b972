/*
 * Carries one wide, flat row that pairs an English or maths type and academic year with a
 * student's personal details, enrolment counts, start and end points, progress values and up to
 * eight numbered in-year points and progress readings. DataAnnotations attributes give the
 * per-column rules: StringLength sets the largest string length a validator accepts, and Required
 * rejects null values and, by default, empty or whitespace strings. The class derives from
 * SELDEVEX.baseView and overrides two of its flags to a constant false. The two properties
 * declared after those overrides carry no attributes, so no length or required check covers them.
 */
namespace OneGradeWeb
{
    using System;
    using System.ComponentModel.DataAnnotations;

    public class EngMat_Maths_InYearView : SELDEVEX.baseView
    {
        /// <summary>
        /// Required on a non-nullable int can never fail, because the property always holds a
        /// value; an unset ID reads as 0 and still passes.
        /// </summary>
        [Required()]
	public int ID { get; set; } 
	[StringLength(8), Required()]
	public string EngMatType { get; set; } 
	[StringLength(5), Required()]
	public string AcademicYearID { get; set; } 
	/// <summary>
	/// Nullable numeric columns such as this one may stay null when the source has no value, and no
	/// attribute demands otherwise.
	/// </summary>
	public int? AcademicYearNo { get; set; } 
	[StringLength(20), Required()]
	public string StudentRef { get; set; } 
	[StringLength(100)]
	public string Surname { get; set; } 
	[StringLength(100)]
	public string Forenames { get; set; } 
	public int? AgeOn31Aug { get; set; } 
	[StringLength(3)]
	public string CurrentYear { get; set; } 
	public decimal? PriorAttainment_KS4 { get; set; } 
	public decimal? Enr { get; set; } 
	public decimal? QOE { get; set; } 
	public decimal? Enr_MaxPts { get; set; } 
	[StringLength(1)]
	public string IsEnrolled { get; set; } 
	/// <summary>
	/// These counters are all nullable ints, so a student with no matching enrolments can carry
	/// null rather than 0; code that sums them needs to handle both.
	/// </summary>
	public int? NumCont { get; set; } 
	public int? NumComp { get; set; } 
	public int? NumWD { get; set; } 
	public int? WDNumDays { get; set; } 
	public int? NumApproved { get; set; } 
	public decimal? StartPoints { get; set; } 
	public decimal? EndPoints { get; set; } 
	public decimal? Progress { get; set; } 
	[StringLength(5)]
	public string CurrentAcademicYear { get; set; } 
	public int? CurrentAcademicYearNo { get; set; } 
	/// <summary>
	/// In-year points and progress come as numbered slots; slots 1 to 4 are declared here and slots
	/// 5 to 8 further down, each independently nullable.
	/// </summary>
	public decimal? IYPoints1 { get; set; } 
	public decimal? IYPoints2 { get; set; } 
	public decimal? IYPoints3 { get; set; } 
	public decimal? IYPoints4 { get; set; } 
	public decimal? IYProgress1 { get; set; } 
	public decimal? IYProgress2 { get; set; } 
	public decimal? IYProgress3 { get; set; } 
	public decimal? IYProgress4 { get; set; } 
	/// <summary>
	/// The "MostRecent" pair sits beside the numbered slots as its own pair of columns; nothing in
	/// this class works it out from them.
	/// </summary>
	public decimal? IYPointsMostRecent { get; set; } 
	public decimal? IYProgressMostRecent { get; set; } 
	[StringLength(255)]
	public string EnrolmentUserDefinedString1 { get; set; } 
	[StringLength(255)]
	public string EnrolmentUserDefinedString2 { get; set; } 
	[StringLength(255)]
	public string EnrolmentUserDefinedString3 { get; set; } 
	[StringLength(255)]
	public string EnrolmentUserDefinedString4 { get; set; } 
	public decimal? EnrolmentUserDefinedNumber { get; set; } 
	public DateTime? EnrolmentUserDefinedDate { get; set; } 
	public DateTime? DOB { get; set; } 
	public int? EthnicityID { get; set; } 
	[StringLength(10)]
	public string EthnicityCode { get; set; } 
	[StringLength(100)]
	public string EthnicityDefinition { get; set; } 
	[StringLength(1)]
	public string Gender { get; set; } 
	[StringLength(50)]
	public string TutorGroupCode { get; set; } 
	[StringLength(255)]
	public string StudentUserDefinedString1 { get; set; } 
	[StringLength(255)]
	public string StudentUserDefinedString2 { get; set; } 
	[StringLength(255)]
	public string StudentUserDefinedString3 { get; set; } 
	[StringLength(255)]
	public string StudentUserDefinedString4 { get; set; } 
	public decimal? StudentUserDefinedNumber { get; set; } 
	public DateTime? StudentUserDefinedDate { get; set; } 
	public int? LLDDandHealthProblemID { get; set; } 
	[StringLength(10)]
	public string LLDDandHealthProblemCode { get; set; } 
	[StringLength(100)]
	public string LLDDandHealthProblemDefinition { get; set; } 
	/// <summary>
	/// Required on these bools never fails, since a bool always holds true or false.
	/// </summary>
	[Required()]
	public bool FreeSchoolMeal { get; set; } 
	[Required()]
	public bool Exempt_DiffDisab { get; set; } 
	[Required()]
	public bool Exempt_Overseas { get; set; } 
	[Required()]
	public bool Exempt_LessThan150Hrs { get; set; } 
	public decimal? DfE3Yr_Progress { get; set; } 
	[StringLength(5)]
	public string DfE3Yr_Progress_Year { get; set; } 
	[StringLength(100)]
	public string StartInfo { get; set; } 
	public decimal? CappedProgress { get; set; } 
	public decimal? MaxPotentialProgress { get; set; } 
	[StringLength(3)]
	public string DFE3Yr_Progress_StudentInMeasure { get; set; } 
	public decimal? College_vs_DfE_Progress { get; set; } 
	[StringLength(255)]
	public string StudentUserDefinedString5 { get; set; } 
	[StringLength(255)]
	public string StudentUserDefinedString6 { get; set; } 
	[StringLength(255)]
	public string StudentUserDefinedString7 { get; set; } 
	[StringLength(255)]
	public string StudentUserDefinedString8 { get; set; } 
	/// <summary>
	/// Unlike StudentUserDefinedNumber, which is a decimal, this column is typed as a string of up
	/// to 255 characters, so numeric handling must parse it.
	/// </summary>
	[StringLength(255)]
	public string StudentUserDefinedNumber2 { get; set; } 
	public decimal? IYPoints5 { get; set; } 
	public decimal? IYPoints6 { get; set; } 
	public decimal? IYPoints7 { get; set; } 
	public decimal? IYPoints8 { get; set; } 
	public decimal? IYProgress5 { get; set; } 
	public decimal? IYProgress6 { get; set; } 
	public decimal? IYProgress7 { get; set; } 
	public decimal? IYProgress8 { get; set; } 
	public decimal? DfE3Yr_BaselinePoints { get; set; } 
	public decimal? DfE3Yr_HighestPoints { get; set; } 
        /// <summary>
        /// Returns false for every instance, whatever data the row holds.
        /// </summary>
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
        /// <summary>
        /// No StringLength or Required attribute applies here, so any length or null value passes
        /// validation.
        /// </summary>
        public string VA_Type { get; set; }
        public int EngMatStudentID { get; set; }
    }
}
