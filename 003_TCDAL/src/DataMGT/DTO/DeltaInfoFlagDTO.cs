/*
 * Holds a flag's system name, long and short display names and whether it is active, with a list
 * wrapper that starts empty.
 */
namespace TC.DAL.DataMGT.DTO
{
    using System.Collections.Generic;
    public class DeltaInfoFlagDTO
    {
        public int ID;
        public string SystemName;
        public string ShortDisplayName;
        public string DisplayName;
        public bool IsActive;
    }

    public class DeltaInfoFlagListDTO : BaseDTO
    {
        public List<DeltaInfoFlagDTO> DTOlist = new List<DeltaInfoFlagDTO>();
    }
}
