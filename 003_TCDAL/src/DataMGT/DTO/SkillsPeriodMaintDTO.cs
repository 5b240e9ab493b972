/*
 * Holds one skills period for maintenance. Its default open and close dates are non-nullable, so
 * an unset date reads as DateTime.MinValue, not null.
 */
using System;

namespace TC.DAL.DataMGT.DTO
{
    public class SkillsPeriodMaintDTO
    {
        public int ID { get; set; }
        public string DefaultDescription { get; set; }
        public string SkillsPeriodDescription { get; set; }
        public DateTime ShowByDefaultOpenDate { get; set; }
        public DateTime ShowByDefaultCloseDate { get; set; }
        public bool IsEditable { get; set; }
    }
}
