/*
 * Holds one week's value and intervention name, deriving a numeric WeekSeq from score names like
 * "Wk12_x"; a list wrapper gathers the weeks.
 */
namespace TC.DAL.DataMGT.DTO
{
    using System;
    using System.Collections.Generic;

    public class DeltaWeeklyScoreDTO
    {
        public int    ID;
        public int WeekSeq;
        public string WeekName;
        public int WeekValue;
        public string InterventionName;

        // weeks needs a number for the order and the graph plotting
        public void AssignWeekSeq(string scoreName)
        {
            // Accepts WK in any case: "Wk12_Score" gives numPart "12_Score", the underscore at
            // index 2, and WeekSeq 12. "WK5" with no underscore, "WK_5" or "WKab_1" leave WeekSeq
            // unchanged, 0 on a new object.
            if (!String.IsNullOrEmpty(scoreName) && scoreName.ToUpper().StartsWith("WK"))
            {
                string numPart = scoreName.Substring(2);
                int posOfLastDigit = numPart.IndexOf("_");

                if (posOfLastDigit > 0)
                {
                    string weekNo = numPart.Substring(0, posOfLastDigit);

                    if (Extensions.StringExtensions.IsStringNumeric(weekNo))
                    {
                        WeekSeq = Convert.ToInt32(weekNo);
                    }
                }
            }
        }
    }

    public class DeltaWeeklyScoreListDTO : BaseDTO
    {
        public List<DeltaWeeklyScoreDTO> DTOlist = new List<DeltaWeeklyScoreDTO>();
    }
}
