/*
 * Holds the course chosen in a dropdown.
 */
using System.ComponentModel.DataAnnotations;
using TC.DAL.DataMGT.DTO;

namespace BrileDor.Models
{
    /// <summary> 
    /// Class <c>SkillsCourseDropdownViewModel</c> 
    /// </summary> 
    public class SkillsCourseDropdownViewModel
    {
        /// <summary>
        /// The range starts at 1, so the int default of 0 fails validation with this message until
        /// a course is picked.
        /// </summary>
        [Range(1, int.MaxValue, ErrorMessage = "Course must be selected.")]
        public int CourseID { get; set; }
        public string? CourseCode { get; set; }
    }
}
