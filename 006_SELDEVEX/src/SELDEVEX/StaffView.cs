/*
 * Holds one staff record with a code, name parts, contact details and an enabled flag, each
 * checked by length and Required annotations. It keeps the base defaults, so created and
 * last-modified columns are expected.
 */
using System.ComponentModel.DataAnnotations;

namespace SELDEVEX
{
    public class StaffView : baseView
    {
        [Required]
        public int StaffID { get; set; }

        [StringLength(24)]
        [Required]
        public string StaffCode { get; set; }

        /// <summary>
        /// Nullable, so a staff record may have no UserID.
        /// </summary>
        public int? UserID { get; set; }

        [StringLength(10)]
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
        public string EmailAddress { get; set; }

        [StringLength(15)]
        public string MobileTelephone { get; set; }

        [Required]
        public bool Enabled { get; set; }
    }
}
