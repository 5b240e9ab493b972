/*
 * Wraps course question rows offered for copying. The constructor creates the list, so a newly
 * built instance always starts with an empty list instead of null.
 */
using System.Collections.Generic;

namespace TC.DAL.DataMGT.DTO
{
    public class SkillsCourseQuestionCopyMaintListDTO : BaseDTO
    {
        public List<SkillsCourseQuestionCopyMaintDTO> SkillsCourseQuestionList { get; set; }

        public SkillsCourseQuestionCopyMaintListDTO()
        {
            SkillsCourseQuestionList = new List<SkillsCourseQuestionCopyMaintDTO>();
        }
    }
}
