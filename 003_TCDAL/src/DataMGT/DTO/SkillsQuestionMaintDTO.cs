
/*
 * Holds one skills question for maintenance. It carries its answer type id and description, its
 * sort order, obsolete flags for the question and for its type, and whether it is in use.
 */
namespace TC.DAL.DataMGT.DTO
{
    public class SkillsQuestionMaintDTO
    {

        public int ID { get; set; }
        public int SkillsAnswerTypeID { get; set; }
        public string SkillsAnswerTypeDesc { get; set; }
        public string SkillsQuestionDesc { get; set; }
        public int SkillsQuestionOrderBy { get; set; }
        public bool SkillsQuestionIsObsolete { get; set; }
        public bool SkillsQuestionTypeIsObsolete { get; set; }
        public bool InUse { get; set; }

    }
}
