using System.Collections.Generic;
using System.Data.SqlClient;

namespace TC.DAL.DataMGT.DTO
{
    public class SystemSettingValueListDTO : BaseDTO
    {
        /// <summary>
        /// Starts as an empty list, never null, so callers can add to it or loop over it straight
        /// away.
        /// </summary>
        public List<SystemSettingValueFlagDTO> DTOlist = new List<SystemSettingValueFlagDTO>();
    }//End of public class SystemSettingValueListDTO : BaseDTO
}//End of namespace TC.DAL.DataMGT.DTO
