using System.Collections.Generic;
using System.Data.SqlClient;

namespace TC.DAL.DataMGT.DTO
{
    public class DataSourceListDTO : BaseDTO
    {
        /// <summary>
        /// Starts as an empty list, never null, so callers can add or loop without a check.
        /// </summary>
        public List<DataSourceDTO> DTOlist = new List<DataSourceDTO>();

    }  // end of public class DataSourceListDTO : BaseDTO

}  // end of namespace TC.DAL.DataMGT.DTO
