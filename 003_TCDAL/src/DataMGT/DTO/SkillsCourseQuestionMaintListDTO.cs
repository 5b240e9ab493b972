/*
 * Wraps course skills question maintenance rows. The constructor creates the list, so a new
 * instance starts with an empty list rather than null.
 */
using System.Collections.Generic;

namespace TC.DAL.DataMGT.DTO
{
    public class SkillsCourseQuestionMaintListDTO : BaseDTO
    {
        public List<SkillsCourseQuestionMaintDTO> SkillsCourseQuestionList { get; set; }

        public SkillsCourseQuestionMaintListDTO()
        {
            SkillsCourseQuestionList = new List<SkillsCourseQuestionMaintDTO>();
        }
    }
}
