/*
 * Holds one option for a page control with its order and active flag; Value and Text are separate
 * strings, so the two can differ. A list wrapper gathers options.
 */
using System.Collections.Generic;

namespace TC.DAL.DataMGT.DTO
{
    public class ILPMaintPageControlOptionDTO
    {
        public int                   Id          { get; set; }
        public int                   PageControlId { get; set; }
        public string                Value       { get; set; }
        public string                Text        { get; set; }
        public int                   OrderBy     { get; set; }
        public bool                  IsActive    { get; set; }
    }

    public class ILPMaintPageControlOptionListDTO : BaseDTO
    {
        public List<ILPMaintPageControlOptionDTO> DTOlist = new List<ILPMaintPageControlOptionDTO>();
    }
}
