/*
 * Holds a permission group type's ID and name, gathered in a list that starts empty.
 */
namespace TC.DAL.DataMGT.DTO
{
    using System.Collections.Generic;

    public class PermissionGroupTypeDTO
    {
        public int                   ID;
        public string                PermissionGroupTypeName;
    }

    public class PermissionGroupTypeListDTO : BaseDTO
    {
        public List<PermissionGroupTypeDTO> DTOlist = new List<PermissionGroupTypeDTO>();
    }
}
