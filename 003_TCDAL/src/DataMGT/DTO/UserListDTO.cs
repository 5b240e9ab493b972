using System.Collections.Generic;

namespace TC.DAL.DataMGT.DTO
{
    public class UserListDTO : BaseDTO
    {
        /// <summary>
        /// Starts as an empty list rather than null, so callers can add to or loop over it straight
        /// away.
        /// </summary>
        public List<UserDetsDTO> DTOlist = new List<UserDetsDTO>();

    } // end of public class UserListDTO : BaseDTO
} // end of namespace TC.DAL.DataMGT.DTO
