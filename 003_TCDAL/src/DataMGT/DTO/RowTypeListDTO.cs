/*
 * Wraps a list of row types, and the list is created empty with the object.
 */
using System.Collections.Generic;

namespace TC.DAL.DataMGT.DTO
{
    public class RowTypeListDTO : BaseDTO
    {
        public List<RowTypeDTO> DTOlist = new List<RowTypeDTO>();
    }
}
