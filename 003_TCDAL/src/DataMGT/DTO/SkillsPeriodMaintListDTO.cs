/*
 * Wraps skills period maintenance rows. The constructor creates the list, so a new instance holds
 * an empty list rather than null.
 */
using System.Collections.Generic;

namespace TC.DAL.DataMGT.DTO
{
    public class SkillsPeriodMaintListDTO : BaseDTO
    {
        public List<SkillsPeriodMaintDTO> SkillsPeriodList { get; set; }

        public SkillsPeriodMaintListDTO()
        {
            SkillsPeriodList = new List<SkillsPeriodMaintDTO>();
        }
    }
}
