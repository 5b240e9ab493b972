using System.Collections.Generic;
using System.Data.SqlClient;

namespace TC.DAL.DataMGT.DTO
{
    public class SystemMaintGradeListDTO : BaseDTO
    {
        /// <summary>
        /// Starts as an empty list, never null, so callers can add to it or loop over it straight
        /// away.
        /// </summary>
        public List<SystemMaintGradeDTO> DTOlist = new List<SystemMaintGradeDTO>();
    }//End of public class SystemMaintGradeListDTO : BaseDTO
}//End of namespace TC.DAL.DataMGT.DTO
