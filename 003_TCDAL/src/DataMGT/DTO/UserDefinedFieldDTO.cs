using System.Data.SqlClient;
using TC.DAL.DTO;

namespace TC.DAL.DataMGT.DTO
{
    /// <summary>
    /// Unlike UserDefinedFieldsDTO, this uses properties and also carries a sequence number and one
    /// enrolment's value for the field.
    /// </summary>
    public class UserDefinedFieldDTO : BaseDTO
    {
        public int ID { get; set; }
        public int SeqNo { get; set; }
        public string SystemName { get; set; }
        public string TableName { get; set; }
        public string UserDefinedName { get; set; }
        public string EnrolmentValue { get; set; }
    }// end of public class UserDefinedFieldDTO

}// end of namespace TC.DAL.DataMGT.DTO
