/*
 * Pairs a skills answer type ID with its description, both as nullable strings for binding.
 */
namespace BrileDor.Models
{
    /// <summary> 
    /// Class <c>SkillsAnswerTypeViewModel</c> 
    /// </summary> 
    public class SkillsAnswerTypeViewModel
    {
        public string? SkillsAnswerTypeID { get; set; }
        public string? SkillsAnswerTypeDesc { get; set; }
    }
}
