/*
 * View models for security permissions: a group type lookup, a permission type lookup, and a
 * permission group that links to its type by ID and carries the type name for display. Their only
 * rules are the data annotations on the fields.
 */
using System;
using System.ComponentModel.DataAnnotations;
using System.Web;

namespace BrileDor.Models
{
    public class SecurityPermissionGroupTypeViewModel : BaseViewModel
    {
        [ScaffoldColumn(false)]
        public Int32 ID { get; set; }

        [DataType(DataType.Text)]
        public String PermissionGroupTypeName { get; set; }

    }


    public class SecurityPermissionTypeViewModel : BaseViewModel
    {
        [ScaffoldColumn(false)]
        public Int32 ID { get; set; }

        [DataType(DataType.Text)]
        public String PermissionTypeName { get; set; }
    }


    public class SecurityPermissionGroupViewModel : BaseViewModel
    {
        [ScaffoldColumn(false)]
        public Int32 ID { get; set; }

        public Int32 PermissionGroupID { get; set; }

        public Int32 PermissionGroupTypeID { get; set; }

        /// <summary>
        /// With MinimumLength = 0 and no Required attribute, an empty or null name passes; only
        /// names over 150 characters fail.
        /// </summary>
        [DataType(DataType.Text)]
        [Editable(true)]
        [StringLength(150, ErrorMessage = "'Permission Group Name' Maximum length is 150 characters", MinimumLength = 0)]
        public String PermissionGroupName { get; set; }

        /// <summary>
        /// Not editable: it is shown beside PermissionGroupTypeID, which holds the actual link to
        /// the type.
        /// </summary>
        [DataType(DataType.Text)]
        [Editable(false)]
        public String PermissionGroupTypeName { get; set; }


        [DataType(DataType.Text)]
        public String PermissionGroupDisplayName { get; set; }

        public bool IsActive { get; set; }

    }

}
