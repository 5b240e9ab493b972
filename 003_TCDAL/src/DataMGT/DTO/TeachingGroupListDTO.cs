using System.Collections.Generic;
using System.Data.SqlClient;

namespace TC.DAL.DataMGT.DTO
{
    public class TeachingGroupListDTO : BaseDTO
    {
        /// <summary>
        /// Starts as an empty list rather than null, so callers can add to or loop over it straight
        /// away.
        /// </summary>
        public List<TeachingGroupDTO> DTOlist = new List<TeachingGroupDTO>();
    } // public class TeachingGroupListDTO : BaseDTO
} // end of namespace TC.DAL.DataMGT.DTO
