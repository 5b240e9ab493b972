using System.Collections.Generic;
using System.Data.SqlClient;

namespace TC.DAL.DataMGT.DTO
{
    public class UserDefinedFieldListDTO : BaseDTO
    {
        /// <summary>
        /// Starts as an empty list, never null, so callers can add to it or loop over it straight
        /// away.
        /// </summary>
        public List<UserDefinedFieldDTO> DTOlist = new List<UserDefinedFieldDTO>();
    }//End of public class UserDefinedFieldListDTO : BaseDTO
}//End of namespace TC.DAL.DataMGT.DTO
