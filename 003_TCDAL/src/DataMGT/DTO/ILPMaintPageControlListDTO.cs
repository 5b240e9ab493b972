/*
 * Gathers page controls in a list that starts empty.
 */
namespace TC.DAL.DataMGT.DTO
{
    using System.Collections.Generic;

    public class ILPMaintPageControlListDTO : BaseDTO
    {
        public List<ILPMaintPageControlDTO> DTOlist = new List<ILPMaintPageControlDTO>();
    }
}
