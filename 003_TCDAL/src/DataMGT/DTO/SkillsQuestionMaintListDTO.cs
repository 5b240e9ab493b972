/*
 * Wraps skills question maintenance rows. The constructor creates the list, so a new instance
 * holds an empty list rather than null.
 */
using System.Collections.Generic;

namespace TC.DAL.DataMGT.DTO
{
    public class SkillsQuestionMaintListDTO : BaseDTO
    {
        public List<SkillsQuestionMaintDTO> SkillsQuestionList { get; set; }

        public SkillsQuestionMaintListDTO()
        {
            SkillsQuestionList = new List<SkillsQuestionMaintDTO>();
        }
    }
}
