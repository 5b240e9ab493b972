/*
 * Holds one staff member: a row id and a staff id, the name, an owner flag and the FAO_Note_OptIn
 * flag.
 */
namespace TC.DAL.DataMGT.DTO
{
    public class StaffDTO : BaseDTO
    {
        public int ID;
        public int StaffID;
        public string Surname;
        public string Forenames;
        public bool IsOwner;
        public bool FAO_Note_OptIn;
    }
}
