
/*
 * Holds one skills answer for maintenance, with its answer type id and description, a numeric
 * value, a sort order, an obsolete flag and an in-use flag.
 */
namespace TC.DAL.DataMGT.DTO
{
    public class SkillsAnswerMaintDTO
    {

        public int ID { get; set; }

        public int SkillsAnswerTypeID { get; set; }

        public string SkillsAnswerTypeDesc { get; set; }

        public string SkillsAnswerDesc { get; set; }

        public int Value { get; set; }

        public int SkillsAnswerOrderBy { get; set; }

        public bool SkillsAnswerIsObsolete { get; set; }

        public bool InUse { get; set; }
    }
}
