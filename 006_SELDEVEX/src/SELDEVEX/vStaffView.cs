/*
 * Holds a staff record as StaffView does, plus the linked user name, two 201-character name fields
 * and an organisation structure ID and name.
 */
using System.ComponentModel.DataAnnotations;

namespace SELDEVEX
{
    public class vStaffView : baseView
    {
        [Required]
        public int StaffID { get; set; }

        [StringLength(24)]
        [Required]
        public string StaffCode { get; set; }

        public int? UserID { get; set; }

        [StringLength(24)]
        public string UserName { get; set; }

        [StringLength(10)]
        [Required]
        public string Title { get; set; }

        [StringLength(100)]
        [Required]
        public string Forenames { get; set; }

        [StringLength(100)]
        [Required]
        public string Surname { get; set; }

        /// <summary>
        /// 201 equals the two 100-character name fields plus one character, as with Forenames and
        /// Surname here.
        /// </summary>
        [StringLength(201)]
        [Required]
        public string FullName { get; set; }

        [StringLength(201)]
        [Required]
        public string StaffName { get; set; }


        [StringLength(100)]
        [Required]
        public string EmailAddress { get; set; }

        [StringLength(15)]
        public string MobileTelephone { get; set; }

        [Required]
        public bool Enabled { get; set; }

        //from Org Structure records
        public int OrgStructureID { get; set; }
        /// <summary>
        /// Null when unset, while OrgStructureID reads 0 because it is not nullable.
        /// </summary>
        public string OrgStructureName { get; set; }
    }
}
