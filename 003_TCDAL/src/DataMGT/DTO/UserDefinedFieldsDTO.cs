using System.Data.SqlClient;
using TC.DAL.DTO;

namespace TC.DAL.DataMGT.DTO
{
    /// <summary>
    /// Maps a system field name in a given table to a name set by the user.
    /// </summary>
    public class UserDefinedFieldsDTO
    {
        public int ID;
        public string SystemName;
        public string TableName;
        public string UserDefinedName;
    }// end of public class UserDefinedFieldsDTO

}// end of namespace TC.DAL.DataMGT.DTO
