/*
 * Holds one effort grade for system maintenance: a description of at most 100 characters, an
 * obsolete flag and a sort position.
 */
using System;
using System.ComponentModel.DataAnnotations;
using System.Web;

namespace BrileDor.Models
{
    public class SystemMaintEffortGradeViewModel
    {
        [ScaffoldColumn(false)]
        public Int32 ID { get; set; }


        [Display(Name = "Description")]
        [DataType(DataType.Text)]
        [Editable(true)]
        [StringLength(100, ErrorMessage = "'Description' Maximum length is 100 characters", MinimumLength = 0)]
        public String Description { get; set; }

        [Editable(true)]
        public bool IsObsolete { get; set; }

        /// <summary>
        /// No range check applies, so any int, negative included, is accepted as a position.
        /// </summary>
        [Editable(true)] 
        public int OrderBy { get; set; }
    }

}
