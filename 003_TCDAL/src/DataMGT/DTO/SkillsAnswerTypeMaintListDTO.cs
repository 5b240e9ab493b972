/*
 * Wraps skills answer type maintenance rows. The constructor creates the list, so a new instance
 * starts with an empty list rather than null.
 */
using System.Collections.Generic;

namespace TC.DAL.DataMGT.DTO
{
    public class SkillsAnswerTypeMaintListDTO : BaseDTO
    {
        public List<SkillsAnswerTypeMaintDTO> SkillsAnswerTypeList { get; set; }

        public SkillsAnswerTypeMaintListDTO()
        {
            SkillsAnswerTypeList = new List<SkillsAnswerTypeMaintDTO>();
        }
    }
}
