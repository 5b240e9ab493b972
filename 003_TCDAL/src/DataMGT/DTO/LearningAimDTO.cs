/*
 * Holds one learning aim's reference, title, type, level, awarding body code, hours and size
 * equivalence, all as strings, with a list wrapper.
 */
using System.Collections.Generic;

namespace TC.DAL.DataMGT.DTO
{
    public class LearningAimDTO : BaseDTO
    {
        public int      ID;
        public string   LearningAimRef;
        public string   LearningAimRefTitle;
        public string   LearningAimRefType;
        public string   NotionalNVQLevel;
        public string   AwardBodyCode;
        public string   GuidedLearningHours;
        public string   SizeEquivalence;
    }

    public class LearningAimListDTO : BaseDTO
    {
        public List<LearningAimDTO> DTOlist = new List<LearningAimDTO>();
    }
}
