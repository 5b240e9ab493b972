using System.Collections.Generic;
using System.Data.SqlClient;

namespace TC.DAL.DataMGT.DTO
{
    public class SystemFlagListDTO : BaseDTO
    {

        /// <summary>
        /// Starts as an empty list rather than null, so callers can add to or loop over it straight
        /// away.
        /// </summary>
        public List<SystemFlagDTO> DTOlist = new List<SystemFlagDTO>();

    } // end of public class SystemFlagListDTO : BaseDTO
} // end of namespace TC.DAL.DataMGT.DTO
