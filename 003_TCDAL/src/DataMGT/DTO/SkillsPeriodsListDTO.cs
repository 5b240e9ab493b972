/*
 * Holds a list of skills periods and finds one by sequence number. GetPeriodBySeq walks the list
 * in order and returns the first period whose Seq matches. If the list is empty or no period
 * matches, it returns null, so callers must check the result.
 */
using System.Collections.Generic;

namespace TC.DAL.DataMGT.DTO
{
    public class SkillsPeriodsListDTO : BaseDTO
    {
        public List<SkillsPeriodDTO> DTOlist = new List<SkillsPeriodDTO>();

        public SkillsPeriodDTO GetPeriodBySeq(int findSeq)
        {
            SkillsPeriodDTO foundPeriod = null;
            foreach (SkillsPeriodDTO currPeriod in DTOlist)
            {
                if (currPeriod.Seq == findSeq)
                {
                    foundPeriod = currPeriod;
                    break;
                }
            }

            return foundPeriod;
        }
    }
}
