using System.Collections.Generic;
using System.Data.SqlClient;

namespace TC.DAL.DataMGT.DTO
{
    public class EmailTemplateListDTO : BaseDTO
    {
         /// <summary>
         /// Starts as an empty list rather than null, so callers can add to or loop over it
         /// straight away.
         /// </summary>
         public List<EmailTemplateDTO> DTOlist = new List<EmailTemplateDTO>();
    }//End of public class EmailTemplateListDTO : BaseDTO
}//End of namespace TC.DAL.DataMGT.DTO
