using System.ComponentModel.DataAnnotations;

namespace OneGradeWeb
{
    /// <summary>
    /// This class is the base view of EngMatStaffMyGrouping to support SELDEVEX save etc
    /// </summary>
    public class EngMatStaffMyGroupingView : SELDEVEX.baseView
    {
        /// <summary>
        /// All fields are required; MyGrouping allows 50 characters and GroupingCode up to 255.
        /// </summary>
        [Required()]
        public int ID { get; set; }
        [StringLength(5)]
        [Required()]
        public string AcademicYearID { get; set; }
        /// <summary>
        /// StaffID is a non-nullable int, so an unset value of zero still passes Required.
        /// </summary>
        [Required()]
        public int StaffID { get; set; }
        [StringLength(50)]
        [Required()]
        public string MyGrouping { get; set; }
        [StringLength(255)]
        [Required()]
        public string GroupingCode { get; set; }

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
