using System.Collections.Generic;
using System.Data.SqlClient;

namespace TC.DAL.DataMGT.DTO
{
    public class StudentQualsListDTO : BaseDTO
    {
        /// <summary>
        /// Starts as an empty list rather than null, so callers can add to or loop over it straight
        /// away.
        /// </summary>
        public List<StudentQualDTO> DTOlist = new List<StudentQualDTO>();
    }//End of public class StudentQualsListDTO : BaseDTO
}//End of namespace TC.DAL.DataMGT.DTO
