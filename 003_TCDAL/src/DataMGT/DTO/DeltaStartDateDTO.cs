/*
 * Holds one start date per academic year, the year kept as a string ID, with a list wrapper that
 * starts empty.
 */
using System;
using System.Collections.Generic;

namespace TC.DAL.DataMGT.DTO
{
    public class DeltaStartDateDTO
    {
        public int      ID;
        public string   AcademicYearID;
        public DateTime StartDate;
    }
    
    public class DeltaStartDateListDTO : BaseDTO
    {
        public List<DeltaStartDateDTO> DTOlist = new List<DeltaStartDateDTO>();
    }
}
