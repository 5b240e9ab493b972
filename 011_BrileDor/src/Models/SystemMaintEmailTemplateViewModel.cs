/*
 * Holds one email template for system maintenance: its name, description, subject and content,
 * plus the template type it belongs to. The type name and description are marked not editable,
 * while the type ID and its read-only flag are marked editable.
 */
using System;
using System.ComponentModel.DataAnnotations;
using System.Web;

namespace BrileDor.Models
{
    public class SystemMaintEmailTemplateViewModel
    {
        [ScaffoldColumn(false)]
        public Int32 ID { get; set; }


        /// <summary>
        /// Required rejects an empty name; no length limit is set here.
        /// </summary>
        [Display(Name = "Email Template Name")]
        [Editable(true)]
        [DataType(DataType.Text)]
        [Required(ErrorMessage = "'Email Template Name' is a required field")]
        public String Name { get; set; }


        /// <summary>
        /// Optional, with MinimumLength 0 and up to 1000 characters.
        /// </summary>
        [Display(Name = "Email Template Description")]
        [Editable(true)]
        [DataType(DataType.Text)]
        [StringLength(1000, ErrorMessage = "'Email Template Description' Maximum length is 1000 characters", MinimumLength = 0)]
        public String Description { get; set; }


        /// <summary>
        /// Required rejects an empty body despite MinimumLength 0; StringLength accepts up to 10000
        /// characters.
        /// </summary>
        [Display(Name = "Email Content")]
        [Editable(true)]
        [DataType(DataType.Text)]
        [Required(ErrorMessage = "'Email Content' is a required field")]
        [StringLength(10000, ErrorMessage = "'Email Content' Maximum length is 5000 characters", MinimumLength = 0)]
        public String EmailContent { get; set; }





        /// <summary>
        /// Optional; only a length over 200 characters fails.
        /// </summary>
        [Display(Name = "Email Subject")]
        [DataType(DataType.Text)]
        [Editable(true)]
        [StringLength(200, ErrorMessage = "'Email Subject' Maximum length is 200 characters", MinimumLength = 0)]
        public String EmailSubject { get; set; }

        [Editable(true)]
        public int EmailTemplateTypeID { get; set; }

        [Editable(false)]
        public string EmailTemplateTypeName { get; set; }

        [Editable(false)]
        public string EmailTemplateTypeDescription { get; set; }

        [Editable(true)]
        public bool EmailTemplateTypeReadonly { get; set; }

        [Editable(true)]
        public bool IsActive { get; set; }

    }
}
