/*
 * Holds a permission type's ID and name, gathered in a list that starts empty.
 */
namespace TC.DAL.DataMGT.DTO
{
    using System.Collections.Generic;

    public class PermissionTypeDTO
    {
        public int ID;
        public string PermissionTypeName;
    }

    public class PermissionTypeListDTO : BaseDTO
    {
        public List<PermissionTypeDTO> DTOlist = new List<PermissionTypeDTO>();
    }
}
