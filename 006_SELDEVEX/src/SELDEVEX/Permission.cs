/*
 * Holds a permission's type, category and name, along with the permission group enums used by the
 * authorization attributes.
 */
using System;
using System.Web;

namespace SELDEVEX
{
    public class Permission
    {
        public PermissionType permissionType { get; set; }
        public PermissionCategory permissionCategory { get; set; }
        public String PermissionName { get; set; }

        public enum PermissionType
        {
            Open, Edit
        }

        public enum PermissionCategory
        {
            Page, Section, Process, Dashboard
        }

        public enum PermissionGroupType
        {
            Staff = 1,
            Student = 2,
            Parent = 3
        }

        public static PermissionGroupType GetPermissionGroupType(Int32 PermissionGroupTypeID)
        {
            // A plain cast does not validate its input, so an id such as 4 gives an undefined
            // PermissionGroupType value.
            return (PermissionGroupType)PermissionGroupTypeID;
        }
    }
}
