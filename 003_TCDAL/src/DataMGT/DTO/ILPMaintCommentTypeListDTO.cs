/*
 * Returns comment type rows with the BaseDTO result members; the list starts empty, so callers can
 * add to it straight away.
 */
using System.Collections.Generic;

namespace TC.DAL.DataMGT.DTO
{
    //==========================================================
    public class ILPMaintCommentTypeListDTO : BaseDTO
    {
        public List<ILPMaintCommentTypeDTO> DTOlist = new List<ILPMaintCommentTypeDTO>();

        //=====================================================================================
        public ILPMaintCommentTypeListDTO()
        {
        }
    }
}
