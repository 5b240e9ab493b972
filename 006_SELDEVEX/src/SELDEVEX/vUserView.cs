/*
 * Holds a user with name, contact, permission group, linked staff and student details and login
 * counts, plus password fields that only their annotations check. It keeps the base defaults for
 * created and last-modified columns.
 */
using System;
using System.ComponentModel.DataAnnotations;

namespace SELDEVEX
{
    public class vUserView : baseView
    {
        [Required]
        public int UserID { get; set; }

        [StringLength(50)]
        [Required]
        public string UserName { get; set; }

        [StringLength(24)]
        [Required]
        public string Title { get; set; }

        [StringLength(100)]
        [Required]
        public string Forenames { get; set; }

        [StringLength(100)]
        [Required]
        public string Surname { get; set; }

        [StringLength(100)]
        [Required]
        [EmailAddress]
        public string EmailAddress { get; set; }

        [StringLength(15)]
        public string MobileTelephone { get; set; }

        [Required]
        public bool Enabled { get; set; }

        /// <summary>
        /// Capped at 500, unlike the 8 to 255 character password entry fields below.
        /// </summary>
        [StringLength(500)]
        public string Password { get; set; }

        public int? PermissionGroupTypeID { get; set; }

        [StringLength(50)]
        [Required]
        public string PermissionGroupTypeName { get; set; }

        public DateTime? PasswordEmailDate { get; set; }

        public int? StaffID { get; set; }

        public string StaffCode { get; set; }

        [StringLength(int.MaxValue)]
        public string StudentRef { get; set; }

        public bool IsStaff { get; set; }

        /// <summary>
        /// StringLength with MinimumLength 8 rejects a seven-character entry such as abcdefg; a
        /// null value passes StringLength and only Required catches it.
        /// </summary>
        [StringLength(255, MinimumLength = 8)]
        [Required]
        [DataType(DataType.Password)]
        public string NewPasswordEdit { get; set; }

        [StringLength(255, MinimumLength = 8)]
        [Required]
        [DataType(DataType.Password)]
        public string CurrentPassword { get; set; }


        /// <summary>
        /// Compare fails unless this equals NewPasswordEdit exactly, so Secret123 against Secret124
        /// is rejected. Since all three edit fields are Required, validating every property fails
        /// whenever any one of them is empty.
        /// </summary>
        [StringLength(255, MinimumLength = 8)]
        [Required]
        [DataType(DataType.Password)]
        [Compare("NewPasswordEdit")]
        public string ConfirmPasswordEdit { get; set; }

        /// <summary>
        /// Not Required, so these two may be left null, but any value given must be 8 to 255
        /// characters, and ConfirmPasswordAdd must match NewPasswordAdd.
        /// </summary>
        [StringLength(255, MinimumLength = 8)]
        [DataType(DataType.Password)]
        public string NewPasswordAdd { get; set; }

        [StringLength(255, MinimumLength = 8)]
        [DataType(DataType.Password)]
        [Compare("NewPasswordAdd")]
        public string ConfirmPasswordAdd { get; set; }

        public int? StudentID { get; set; }

        public string StudentFullName { get; set; }

        public int? EngMatStudentID { get; set; }

        public string EngMatStudentFullName { get; set; }

        public int CountOfLogins { get; set; }

        public DateTime? LastLogin { get; set; }

        public int? PermissionGroupID { get; set; }

        public string PermissionGroupName { get; set; }
    }
}
