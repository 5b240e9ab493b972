/*
 * Holds one email row: the recipient, subject and body, a status ID, and the time it was sent or
 * the error from sending it.
 */
using System;
using System.ComponentModel.DataAnnotations;

namespace SELDEVEX
{
    public class EmailView : baseView
    {
        [Required]
        public int EmailID { get; set; }

        [StringLength(100)]
        [Required]
        public string ToAddress { get; set; }

        [StringLength(800)]
        [Required]
        public string Subject { get; set; }

        /// <summary>
        /// StringLength(int.MaxValue) lets a string of any length pass, so only Required can reject
        /// the body.
        /// </summary>
        [StringLength(int.MaxValue)]
        [Required]
        public string Body { get; set; }

        [Required]
        public int EmailStatusID { get; set; }

        public DateTime? SentDate { get; set; }

        [StringLength(int.MaxValue)]
        public string SentErrorMessage { get; set; }
    }
}
