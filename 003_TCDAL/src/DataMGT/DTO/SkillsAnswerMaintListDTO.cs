/*
 * Wraps skills answer maintenance rows. The constructor creates the list, so a new instance holds
 * an empty list rather than null.
 */
using System.Collections.Generic;

namespace TC.DAL.DataMGT.DTO
{
    public class SkillsAnswerMaintListDTO : BaseDTO
    {
        public List<SkillsAnswerMaintDTO> SkillsAnswerList { get; set; }

        public SkillsAnswerMaintListDTO()
        {
            SkillsAnswerList = new List<SkillsAnswerMaintDTO>();
        }
    }
}
