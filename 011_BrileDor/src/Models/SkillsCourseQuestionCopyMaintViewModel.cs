/*
 * Holds one row of a course question listing: its ID, answer type description, question
 * description and sort order.
 */
using System.ComponentModel.DataAnnotations;

namespace BrileDor.Models
{
    /// <summary> 
    /// Class <c>SkillsCourseQuestionCopyMaintViewModel</c> 
    /// </summary> 
    public class SkillsCourseQuestionCopyMaintViewModel
    {
        public int ID { get; set; }
        public string? SkillsAnswerTypeDesc { get; set; }
        public string? Description { get; set; }
        public int OrderBy { get; set; }
    }
}
