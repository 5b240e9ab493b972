/*
 * Maps a user record with validation rules for profile and password fields, and removes the user's
 * staff row before the user is deleted. The edit password trio is required, while the add pair is
 * optional but must match when given.
 */
using System;
using System.ComponentModel.DataAnnotations;
using System.Data;
using System.Security.Claims;

namespace SELDEVEX
{
    public class UserView : baseView
    {
        [Required]
        public int UserID { get; set; }

        [Required]
        [StringLength(50)]
        public string UserName { get; set; }

        [Required()]
        [StringLength(24)]
        public string Title { get; set; }

        [Required]
        [StringLength(100)]
        public string Forenames { get; set; }

        [Required]
        [StringLength(100)]
        public string Surname { get; set; }

        [EmailAddress]
        [StringLength(100)]
        [Required]
        public string EmailAddress { get; set; }

        [StringLength(15)]
        public string MobileTelephone { get; set; }

        [Required]
        public bool Enabled { get; set; }

        [StringLength(500)]
        public string Password { get; set; }

        //New/Edit password fields
        [Required]
        [DataType(DataType.Password)]
        [StringLength(255, MinimumLength = 8)]
        public string NewPasswordEdit { get; set; }
        [Required]
        [DataType(DataType.Password)]
        [StringLength(255, MinimumLength = 8)]
        public string CurrentPassword { get; set; }
        [Compare("NewPasswordEdit")]
        [Required]
        [DataType(DataType.Password)]
        [StringLength(255, MinimumLength = 8)]
        public string ConfirmPasswordEdit { get; set; }

        /// <summary>
        /// Unlike the edit fields, the add fields carry no Required, so they only enforce a length
        /// of 8 to 255 and a matching confirmation.
        /// </summary>
        [DataType(DataType.Password)]
        [StringLength(255, MinimumLength = 8)]
        public string NewPasswordAdd { get; set; }
        [Compare("NewPasswordAdd")]
        [DataType(DataType.Password)]
        [StringLength(255, MinimumLength = 8)]
        public string ConfirmPasswordAdd { get; set; }

        public bool IsStaff { get; set; }

        public int PermissionGroupTypeID { get; set; }

        public DateTime? PasswordEmailDate { get; set; }

        /// <summary>
        /// Runs before the user is deleted and removes the user's staff row, found with a
        /// parameterized query on UserID.
        /// </summary>
        public override void PreDelete()
        {
            SELDEVEX.DataHelper db = new SELDEVEX.DataHelper();

            db.SQLQuery = "SELECT * FROM Staff WHERE UserID = @UserID";
            db.AddParameter("UserID", UserID, SqlDbType.Int);

            SELDEVEX.StaffView Staff = db.CreateRecord<SELDEVEX.StaffView>();
            // A StaffID of 0 is taken to mean there is no staff row, so no delete is issued.
            if (Staff.StaffID != 0)
            {
                db.DeleteData(Staff, "StaffID");
            }
        }
    }
}
