
/*
 * Holds one skills question tied to a course for maintenance. It carries the question's order,
 * obsolete and in-use flags, and its answer type id and description.
 */
namespace TC.DAL.DataMGT.DTO
{
    public class SkillsCourseQuestionMaintDTO
    {
        public int ID { get; set; }
        public string Description { get; set; }
        public int OrderBy { get; set; }
        public bool IsObsolete { get; set; }
        public bool InUse { get; set; }
        public int SkillsAnswerTypeID { get; set; }
        public string SkillsAnswerTypeDesc { get; set; }
        public int CourseID { get; set; }
    }
}
