/*
 * Holds one student-to-user link, along with the student's reference, full name and academic year,
 * and data annotations check the field lengths.
 */
using System.ComponentModel.DataAnnotations;
using SELDEVEX;

namespace PlanningLive
{
    /// <summary>
    /// A student linked to a user (vStudentUser for reading, StudentUser for saving).
    /// </summary>
    public class vStudentUserView : baseView
    {
        [Required]
        public int StudentUserID { get; set; }

        [Required]
        public int StudentID { get; set; }

        [Required]
        public int UserID { get; set; }

        [StringLength(5)]
        public string AcademicYearID { get; set; }

        [StringLength(12)]
        public string StudentRef { get; set; }

        [StringLength(201)]
        public string StudentFullName { get; set; }

        /// <summary>
        /// Overrides baseView's property to report that this row has no last-modified columns.
        /// </summary>
        public override bool HasLastModifiedColumns
        {
            get { return false; }
        }
    }
}
