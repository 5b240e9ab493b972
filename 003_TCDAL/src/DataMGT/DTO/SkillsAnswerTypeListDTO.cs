/*
 * Wraps skills answer types. The constructor creates the list, so a new instance starts with an
 * empty list, not null.
 */
using System.Collections.Generic;

namespace TC.DAL.DataMGT.DTO
{
    public class SkillsAnswerTypeListDTO : BaseDTO
    {
        public List<SkillsAnswerTypeDTO> SkillsAnswerTypeList { get; set; }

        public SkillsAnswerTypeListDTO()
        {
            SkillsAnswerTypeList = new List<SkillsAnswerTypeDTO>();
        }
    }
}
