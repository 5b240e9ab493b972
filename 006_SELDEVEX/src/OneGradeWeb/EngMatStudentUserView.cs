using System.ComponentModel.DataAnnotations;

namespace OneGradeWeb
{
    /// <summary>
    /// This class is used to read data from the database and back again.
    /// </summary>
    public class EngMatStudentUserView : SELDEVEX.baseView
    {
        /// <summary>
        /// Only HasLastModifiedColumns is overridden here; HasCreatedColumns keeps whatever the
        /// base class returns.
        /// </summary>
        [Required()]
        public int EngMatStudentUserID { get; set; }
        [Required()]
        public int EngMatStudentID { get; set; }
        /// <summary>
        /// All three IDs are non-nullable ints, so Required never rejects an unset zero.
        /// </summary>
        [Required()]
        public int UserID { get; set; }

        /// <summary>
        /// States whether the save object has the last modified columns, these are used for population during a save process
        /// </summary>
        public override bool HasLastModifiedColumns
        {
            get { return false; }
        }
    }
}
