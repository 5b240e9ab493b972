
/*
 * Describes one row type by its id, a code and a description.
 */
namespace TC.DAL.DataMGT.DTO
{
    public class RowTypeDTO : BaseDTO
    {
        public int ID;
        public string RowTypeCode;
        public string RowTypeDesc;
    }
}
