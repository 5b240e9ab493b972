using System;
using System.ComponentModel.DataAnnotations;

namespace OneGradeWeb
{
    /// <summary>
    /// This class is the base view of EngMatInYearGrade to support SELDEVEX save etc
    /// </summary>
    public class EngMatInYearGradeView : SELDEVEX.baseView
    {
        /// <summary>
        /// Required on a non-nullable int is always met, since an unset int holds zero, so zero
        /// passes validation here and on the other required int fields.
        /// </summary>
        [Required()]
        public int ID { get; set; }
        [StringLength(5)]
        [Required()]
        public string AcademicYearID { get; set; }
        [Required()]
        public int EngMatStudentID { get; set; }
        [Required()]
        public int CourseID { get; set; }
        [Required()]
        [StringLength(8)]
        public string LearningAimRef { get; set; }
        /// <summary>
        /// Each assessment point has a grade of up to 20 characters, a matching Updated flag, notes
        /// of up to 1024 characters and an optional effort ID, numbered 1 to 8.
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
        /// Bool flags always hold a value, so Required never fails on them; an unset flag saves as
        /// false.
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
        [StringLength(20)]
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
        /// These OG fields carry no length or Required attributes, so validation accepts null or
        /// any length here.
        /// </summary>
        public string OGHighestPreviousGCSEGrade { get; set; }
        public Nullable<decimal> OGHighestPreviousGCSEPoints { get; set; }
        public string OGHighestPreviousGCSEGradeSavedBy { get; set; }
        public Nullable<System.DateTime> OGHighestPreviousGCSEGradeSavedWhen { get; set; }
        /// <summary>
        /// A null effort ID means no effort has been recorded for that point.
        /// </summary>
        public Nullable<int> Point1_EffortID { get; set; }
        public Nullable<int> Point2_EffortID { get; set; }
        public Nullable<int> Point3_EffortID { get; set; }
        public Nullable<int> Point4_EffortID { get; set; }
        public Nullable<int> Point5_EffortID { get; set; }
        public Nullable<int> Point6_EffortID { get; set; }
        public Nullable<int> Point7_EffortID { get; set; }
        public Nullable<int> Point8_EffortID { get; set; }

        /// <summary>
        /// States whether the save object has the created columns, these are used for population during a save process
        /// </summary>
        public override bool HasCreatedColumns
        {
            get { return false; }
        }

        /// <summary>
        /// States whether the save object has the last modified columns, these are used for population during a save process
        /// </summary>
        public override bool HasLastModifiedColumns
        {
            get { return false; }
        }

        /// <summary>
        /// States whether the row should be audited when saved from the view
        /// </summary>
        public override bool ShouldAudit
        {
            // Only this view in the set overrides ShouldAudit to true, so saves through it are
            // audited.
            get { return true; }
        }

        /// <summary>
        /// Is the table that the save object will be saved or updated in
        /// </summary>
        public override string SaveTableName
        {
            // Saves go to this table name, not to the name of the view class.
            get { return "EngMatInYearGrade"; }
        }

        /// <summary>
        /// Is the column name in the save table that will hold the description string for the audit record
        /// </summary>
        public override string DescriptionColumnName
        {
            // This names the property below, so renaming AuditRowDescription without changing this
            // string breaks the link to the audit description.
            get { return "AuditRowDescription"; }
        }

        /// <summary>
        /// The description to place in the audit record when a successful save has been successful
        /// </summary>
        public string AuditRowDescription { get; set; }
    }
}
