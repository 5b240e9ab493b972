using System.ComponentModel.DataAnnotations;

namespace OneGradeWeb
{
    /// <summary>
    /// This class is used to accept a call back from the web menu for marking a record as modified.
    /// </summary>
    public class EnrolmentWebSaveView : SELDEVEX.baseView
    {
        [Required()]
        public int EnrolmentID { get; set; }
        /// <summary>
        /// UserName is required and capped at 255 characters; an empty or null name fails
        /// validation.
        /// </summary>
        [StringLength(255)]
        [Required()]
        public string UserName { get; set; }

        /// <summary>
        /// States whether the save object has the created columns, these are used for population during a save process
        /// </summary>
        public override bool HasCreatedColumns
        {
            // Created and last modified columns are not populated on save for this callback.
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


    /// <summary>
    /// This class is used to accept a call back from the web menu for marking a record as modified.
    /// </summary>
    public class EngMatEnrolmentWebSaveView : SELDEVEX.baseView
    {
        [Required()]
        public int EngMatEnrolmentID { get; set; }
        [StringLength(255)]
        [Required()]
        public string UserName { get; set; }

        /// <summary>
        /// States whether the save object has the created columns, these are used for population during a save process
        /// </summary>
        public override bool HasCreatedColumns
        {
            // As above, the save process does not fill created or last modified columns here.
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
