/*
 * Holds a permission group with its group type's ID and name and an active flag, gathered in a
 * list that starts empty.
 */
namespace TC.DAL.DataMGT.DTO
{
    using System.Collections.Generic;

    public class ILPMaintPermissionGroupDTO
    {
        public int      PermissionGroupID;
        public int      PermissionGroupTypeID;
        public string   PermissionGroupName;
        public string   PermissionGroupTypeName;
        public bool     IsActive;
    }

    public class ILPMaintPermissionGroupListDTO : BaseDTO
    {
        public List<ILPMaintPermissionGroupDTO> DTOlist = new List<ILPMaintPermissionGroupDTO>();
    }
}
