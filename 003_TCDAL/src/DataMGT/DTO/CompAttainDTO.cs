/*
 * Carries one attainment row per qualification code and academic year, with sizes, points and
 * grades all kept as strings, and a list wrapper that collects such rows.
 */
using System.Collections.Generic;

namespace TC.DAL.DataMGT.DTO
{
    public class CompAttainDTO : BaseDTO
    {
        public int      ID;
        public string   MostRecentNationalDataYear;
        public string   AcademicYearID;
        public string   CA_QualificationCode;
        public string   QualificationCodeName;
        public string   Size;
        public string   SizeEquivalence;
        public string   AvgPoints;
        public string   AvgGrade;
    }

    public class CompAttainListDTO : BaseDTO
    {
        /// <summary>
        /// Starts empty, not null, so callers can add rows straight away.
        /// </summary>
        public List<CompAttainDTO> DTOlist = new List<CompAttainDTO>();
    }
}
