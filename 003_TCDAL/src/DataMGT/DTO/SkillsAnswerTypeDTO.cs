
/*
 * Holds one skills answer type with its id, its description, a sort order and an obsolete flag.
 */
namespace TC.DAL.DataMGT.DTO
{
    public class SkillsAnswerTypeDTO
    {
        public int ID { get; set; }

        public string Description { get; set; }

        public int OrderBy { get; set; }

        public bool IsObsolete { get; set; }
    }
}
