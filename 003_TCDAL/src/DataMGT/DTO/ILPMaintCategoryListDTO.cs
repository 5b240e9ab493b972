/*
 * Returns category rows with the BaseDTO result members; the list starts empty, so callers can add
 * to it without a null check.
 */
using System.Collections.Generic;

namespace TC.DAL.DataMGT.DTO
{
    //==========================================================
    public class ILPMaintCategoryListDTO : BaseDTO
    {
        public List<ILPMaintCategoryDTO> DTOlist = new List<ILPMaintCategoryDTO>();

        //=====================================================================================
        public ILPMaintCategoryListDTO()
        {
        }
    }
}
