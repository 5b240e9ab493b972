/*
 * Holds one student's in-year grade record for a course and academic year, laid out as eight
 * numbered assessment points, each with a grade, an updated flag, notes and an optional effort ID.
 * Unlike the plain views, it overrides four base members. ShouldAudit returns true, SaveTableName
 * names "InYearGrade", and DescriptionColumnName points at the AuditRowDescription property
 * declared last. StringLength limits apply per column, so a grade longer than 20 characters or
 * notes longer than 1024 fail validation.
 */
namespace OneGradeWeb
{
    using System.ComponentModel.DataAnnotations;

    public class InYearGradeView : SELDEVEX.baseView
    {
        [Required()]
	public int ID { get; set; } 
	[StringLength(5), Required()]
	public string AcademicYearID { get; set; } 
	[Required()]
	public int StudentID { get; set; } 
	[Required()]
	public int CourseID { get; set; } 
	/// <summary>
	/// Grade strings are optional: StringLength accepts null, so an empty point slot validates.
	/// </summary>
	[StringLength(20)]
	public string Point1_Grade { get; set; } 
	[StringLength(20)]
	public string Point2_Grade { get; set; } 
	[StringLength(20)]
	public string Point3_Grade { get; set; } 
	[StringLength(20)]
	public string Point4_Grade { get; set; } 
	/// <summary>
	/// Each PointN_Grade_Updated flag pairs with the PointN_Grade of the same number; being a
	/// non-nullable bool, it defaults to false and always satisfies Required.
	/// </summary>
	[Required()]
	public bool Point1_Grade_Updated { get; set; } 
	[Required()]
	public bool Point2_Grade_Updated { get; set; } 
	[Required()]
	public bool Point3_Grade_Updated { get; set; } 
	[Required()]
	public bool Point4_Grade_Updated { get; set; } 
	[StringLength(20)]
	public string Point5_Grade { get; set; } 
	[StringLength(20)]
	public string Point6_Grade { get; set; } 
	[StringLength(20)]
	public string Point7_Grade { get; set; } 
	[StringLength(20)]
	public string Point8_Grade { get; set; } 
	[Required()]
	public bool Point5_Grade_Updated { get; set; } 
	[Required()]
	public bool Point6_Grade_Updated { get; set; } 
	[Required()]
	public bool Point7_Grade_Updated { get; set; } 
	[Required()]
	public bool Point8_Grade_Updated { get; set; } 
	[StringLength(10)]
	public string PersonalTargetGrade { get; set; } 
	[StringLength(1024)]
	public string Point1_Notes { get; set; } 
	[StringLength(1024)]
	public string Point2_Notes { get; set; } 
	[StringLength(1024)]
	public string Point3_Notes { get; set; } 
	[StringLength(1024)]
	public string Point4_Notes { get; set; } 
	[StringLength(1024)]
	public string Point5_Notes { get; set; } 
	[StringLength(1024)]
	public string Point6_Notes { get; set; } 
	[StringLength(1024)]
	public string Point7_Notes { get; set; } 
	[StringLength(1024)]
	public string Point8_Notes { get; set; } 
	/// <summary>
	/// This column has no length limit, unlike the other strings in this class.
	/// </summary>
	public string LearningAimRef { get; set; } 
	/// <summary>
	/// Each PointN_EffortID is nullable, so a point can have a grade with no effort rating.
	/// </summary>
	public int? Point1_EffortID { get; set; } 
	public int? Point2_EffortID { get; set; } 
	public int? Point3_EffortID { get; set; } 
	public int? Point4_EffortID { get; set; } 
	public int? Point5_EffortID { get; set; } 
	public int? Point6_EffortID { get; set; } 
	public int? Point7_EffortID { get; set; } 
	public int? Point8_EffortID { get; set; } 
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
        /// Returns true, unlike the other views here, which leave this member alone.
        /// </summary>
        public override bool ShouldAudit
        {
            get
            {
                return true;
            }
        }
        /// <summary>
        /// The returned name differs from the class name; it is a fixed string, so renaming the
        /// class does not change it.
        /// </summary>
        public override string SaveTableName
        {
            get
            {
                return "InYearGrade";
            }
        }
        /// <summary>
        /// The returned text equals the name of the AuditRowDescription property below, so renaming
        /// either one breaks that match.
        /// </summary>
        public override string DescriptionColumnName
        {
            get
            {
                return "AuditRowDescription";
            }
        }

        public string AuditRowDescription { get; set; }
    }
}
