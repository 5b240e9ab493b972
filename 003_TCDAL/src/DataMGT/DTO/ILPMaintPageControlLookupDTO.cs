/*
 * Holds one named lookup entry for a page control, with its order and visibility, and a list
 * wrapper that starts empty.
 */
namespace TC.DAL.DataMGT.DTO
{
    using System.Collections.Generic;

    public class ILPMaintPageControlLookupDTO
    {
        public int    Id            { get; set; }
        public int    PageControlId { get; set; }
        public string Name          { get; set; }
        public int    OrderBy       { get; set; }
        public bool   IsVisible     { get; set; }
    }

    public class ILPMaintPageControlLookupListDTO : BaseDTO
    {
        public List<ILPMaintPageControlLookupDTO> DTOlist = new List<ILPMaintPageControlLookupDTO>();
    }
}
