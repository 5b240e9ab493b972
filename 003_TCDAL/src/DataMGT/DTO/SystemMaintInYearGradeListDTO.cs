using System.Collections.Generic;
using System.Data.SqlClient;

namespace TC.DAL.DataMGT.DTO
{
    public class SystemMaintInYearGradeListDTO : BaseDTO
    {
        /// <summary>
        /// Starts as an empty list, never null, so callers can add to it or loop over it straight
        /// away.
        /// </summary>
        public List<SystemMaintInYearGradeDTO> DTOlist = new List<SystemMaintInYearGradeDTO>();
    }//End of public class SystemMaintInYearGradeListDTO : BaseDTO
}//End of namespace TC.DAL.DataMGT.DTO
