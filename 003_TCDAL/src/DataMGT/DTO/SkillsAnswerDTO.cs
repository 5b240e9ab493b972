/*
 * Holds one skills answer option with its id, its description and an obsolete flag, and it does
 * not derive from BaseDTO.
 */
namespace TC.DAL.DataMGT.DTO
{
    public class SkillsAnswerDTO
    {
        public int ID;
        public string Description;
        public bool IsObsolete;
    }
}
