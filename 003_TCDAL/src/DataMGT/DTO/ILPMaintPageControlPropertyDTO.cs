/*
 * Holds a page control's extra settings as name-value string pairs, gathered in a list that starts
 * empty.
 */
using System.Collections.Generic;

namespace TC.DAL.DataMGT.DTO
{
    public class ILPMaintPageControlPropertyDTO
    {
        public string Name;
        public string Value;
    }

    public class ILPMaintPageControlPropertyListDTO : BaseDTO
    {
        public List<ILPMaintPageControlPropertyDTO> DTOlist = new List<ILPMaintPageControlPropertyDTO>();
    }
}
