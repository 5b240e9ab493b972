/*
 * Model for a user-details page. The profile fields are marked as read-only text for display. The
 * three password fields are required, capped at 100 characters and marked as password inputs for a
 * change-password form.
 */
using System.ComponentModel.DataAnnotations;
using System.Web;

namespace BrileDor.Models
{
    public class UserDetailsViewModel
    {
        /// <summary>
        /// UserID has no display or validation attributes and travels with the model as a plain
        /// value.
        /// </summary>
        public int UserID { get; set; }

        [Display(Name = "UserType")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string UserType { get; set; }

        [Display(Name = "GroupType")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string GroupType { get; set; }

        [Display(Name = "Username")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string Username { get; set; }

        [Display(Name = "StaffCode")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string StaffCode { get; set; }

        [Display(Name = "Title")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string Title { get; set; }

        [Display(Name = "Forename")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string Forename { get; set; }

        [Display(Name = "Surname")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string Surname { get; set; }

        [Display(Name = "Email")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string Email { get; set; }

        [Display(Name = "Mobile Telephone")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string MobileTelephone { get; set; }

        /// <summary>
        /// Each Required message replaces the default text when the field is left empty, and
        /// MaxLength(100) rejects longer input. The same pair of rules applies to both new-password
        /// fields below.
        /// </summary>
        [Required(ErrorMessage = "Please enter your Current Password")]
        [MaxLength(100)]
        [Display(Name = "Current Password")]
        [DataType(DataType.Password)]
        public string CurrentPassword { get; set; }

        [Required(ErrorMessage = "Please enter a New Password")]
        [MaxLength(100)]
        [Display(Name = "New Password")]
        [DataType(DataType.Password)]
        public string NewPassword1 { get; set; }

        [Required(ErrorMessage = "Please Confirm your New Password")]
        [MaxLength(100)]
        [Display(Name = "Confirm Password")]
        [DataType(DataType.Password)]
        public string NewPassword2 { get; set; }
    }
}
