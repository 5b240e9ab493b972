using System.Collections.Generic;

namespace TC.DAL.DataMGT.DTO
{
    public class UserDefinedFieldsListDTO : BaseDTO
    {
        /// <summary>
        /// Starts as an empty list rather than null, so callers can add to or loop over it straight
        /// away.
        /// </summary>
        public List<UserDefinedFieldsDTO> DTOlist = new List<UserDefinedFieldsDTO>();

    }// end of public class UserDefinedFieldsListDTO : BaseDTO

}// end of namespace TC.DAL.DataMGT.DTO
