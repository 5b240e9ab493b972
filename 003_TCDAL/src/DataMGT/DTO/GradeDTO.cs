/*
 * Holds one grade within a qualification, with points and size as decimals while L2Points is kept
 * as text; a list wrapper gathers grades.
 */
using System.Collections.Generic;

namespace TC.DAL.DataMGT.DTO
{
    public class GradeDTO : BaseDTO
    {
        public int      ID;
        public string   Grade;
        public string   QualificationCode;
        public int      QualificationCodeID;
        public int      GradeNo;
        public int      QualNo;
        public decimal  Points;
        public string   L2Points;
        public decimal  Size;
        public string   OfqualGradingScheme;
        public string   Description;
    }

    public class GradeListDTO : BaseDTO
    {
        public List<GradeDTO> DTOlist = new List<GradeDTO>();
    }
}
