/*
 * Records an intervention note against a course, with its date and a separate week number, plus a
 * list wrapper that starts empty.
 */
namespace TC.DAL.DataMGT.DTO
{
    using System;
    using System.Collections.Generic;

    public class DeltaInterventionDTO
    {
        public int      ID;
        public string   Information;
        public string   CourseCode;
        public string   CourseTitle;
        public DateTime InterventionDate;
        public int      WeekNum;
    }

    /// <summary>
    /// Container of Object
    /// </summary>
    public class DeltaInterventionListDTO : BaseDTO
    {
        public List<DeltaInterventionDTO> DTOlist = new List<DeltaInterventionDTO>();
    }
}
