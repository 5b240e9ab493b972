using System.Collections.Generic;
using System.Data.SqlClient;

namespace TC.DAL.DataMGT.DTO
{
    public class StudentListDTO : BaseDTO
    {
        /// <summary>
        /// Starts as an empty list rather than null, so callers can add to or loop over it straight
        /// away.
        /// </summary>
        public List<StudentDTO> DTOlist = new List<StudentDTO>();

    }//End of public class StudentListDTO : BaseDTO
}//End of namespace TC.DAL.DataMGT.DTO
