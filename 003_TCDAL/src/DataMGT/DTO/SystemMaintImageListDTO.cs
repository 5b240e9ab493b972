using System.Collections.Generic;
using System.Data.SqlClient;

namespace TC.DAL.DataMGT.DTO
{
    public class SystemMaintImageListDTO : BaseDTO
    {
        /// <summary>
        /// Starts as an empty list, never null, so callers can add to it or loop over it straight
        /// away.
        /// </summary>
        public List<SystemMaintImageDTO> DTOlist = new List<SystemMaintImageDTO>();
    }//End of public class SystemMaintImageListDTO : BaseDTO
}//End of namespace TC.DAL.DataMGT.DTO
