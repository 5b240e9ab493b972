/*
 * Holds one in-year grade setting: a fixed default description, an editable description of up to
 * 35 characters and three flags. InYearGradeID is held apart from the row key ID.
 */
using System;
using System.ComponentModel.DataAnnotations;
using System.Web;

namespace BrileDor.Models
{
    public class SystemMaintInYearGradeViewModel
    {
        [ScaffoldColumn(false)]
        public Int32 ID { get; set; }


        public Int32 InYearGradeID { get; set; }

        [Display(Name = "Default Description")]
        [Editable(false)]
        public String DefaultDescription { get; set; }

        /// <summary>
        /// No Required attribute and MinimumLength 0, so an empty description is allowed.
        /// </summary>
        [Display(Name = "Description")]
        [DataType(DataType.Text)]
        [Editable(true)]
        [StringLength(35, ErrorMessage = "'Description' Maximum length is 35 characters", MinimumLength = 0)]
        public String Description { get; set; }
        [Editable(true)]
        public bool ShowByDefault { get; set; }
        [Editable(true)]
        public bool IsEditable { get; set; }
        [Editable(true)]
        public bool IsObsolete { get; set; }
    }
}
