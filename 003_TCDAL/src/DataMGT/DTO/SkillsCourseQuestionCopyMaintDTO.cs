
/*
 * Holds one course question offered for copying, with its id, description, sort order and answer
 * type description.
 */
namespace TC.DAL.DataMGT.DTO
{
    public class SkillsCourseQuestionCopyMaintDTO
    {
        public int ID { get; set; }
        public string Description { get; set; }
        public int OrderBy { get; set; }
        public string SkillsAnswerTypeDesc { get; set; }
    }
}
