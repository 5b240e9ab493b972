using System.Collections.Generic;
using System.Data.SqlClient;
using TC.DAL.DTO;

namespace TC.DAL.DataMGT.DTO
{
    public class YearListDTO : BaseDTO
    {
        /// <summary>
        /// Starts as an empty list, never null, so callers can add to it or loop over it straight
        /// away.
        /// </summary>
        public List<YearDTO> DTOlist = new List<YearDTO>();
    }//End of public class YearListDTO : BaseDTO
}//End of namespace TC.DAL.DataMGT.DTO
