
/*
 * Holds one skills answer type for maintenance, adding an in-use flag to the id, description,
 * order and obsolete flag.
 */
namespace TC.DAL.DataMGT.DTO
{
    public class SkillsAnswerTypeMaintDTO
    {
        public int ID { get; set; }
        public string Description { get; set; }
        public int OrderBy { get; set; }
        public bool IsObsolete { get; set; }
        public bool InUse { get; set; }
    }
}
