/*
 * Links a live page and a control to a permission type and group, carrying the type, group and
 * group type names for display; a list wrapper gathers the links.
 */
using System.Collections.Generic;

namespace TC.DAL.DataMGT.DTO
{
    public class ILPMaintPagePermissionDTO
    {
        public int      ID;
        public int      LivePageID;
        public int      ControlID;
        public int      PermissionTypeID;
        public int      PermissionGroupID;
        public string   PermissionTypeName;
        public string   PermissionGroupName;
        public string   PermissionGroupTypeName;
    }

    public class ILPMaintPagePermissionListDTO : BaseDTO
    {
        public List<ILPMaintPagePermissionDTO> DTOlist = new List<ILPMaintPagePermissionDTO>();
    }
}
