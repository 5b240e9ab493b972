/*
 * Holds a permission group type's ID and name, and maps the ID onto
 * Permission.PermissionGroupType.
 */
using System.ComponentModel.DataAnnotations;

namespace SELDEVEX
{
    public class PermissionGroupTypeView : baseView
    {
        [Required]
        public int PermissionGroupTypeID { get; set; }

        [StringLength(50)]
        [Required]
        public string PermissionGroupTypeName { get; set; }

        public override bool HasCreatedColumns
        {
            get { return false; }
        }

        public override bool HasLastModifiedColumns
        {
            get { return false; }
        }

        public Permission.PermissionGroupType GetPermissionGroupType()
        {
            // This is a plain cast with no range check, so an ID that matches no enum member gives
            // an undefined enum value rather than an exception.
            return (Permission.PermissionGroupType)PermissionGroupTypeID;
        }
    }
}
