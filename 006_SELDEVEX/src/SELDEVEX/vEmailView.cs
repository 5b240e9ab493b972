/*
 * Holds an email row as EmailView does, plus a required short body, the status name that goes with
 * EmailStatusID, and a ProcessAgentTaskTitle with no annotations.
 */
using System;
using System.ComponentModel.DataAnnotations;

namespace SELDEVEX
{
    public class vEmailView : baseView
    {
        [Required]
        public int EmailID { get; set; }

        [StringLength(100)]
        [Required]
        public string ToAddress { get; set; }

        [StringLength(800)]
        [Required]
        public string Subject { get; set; }

        [StringLength(int.MaxValue)]
        [Required]
        public string Body { get; set; }

        /// <summary>
        /// Capped at 500 while Body has no practical limit, so a BodyShort longer than 500
        /// characters fails validation.
        /// </summary>
        [StringLength(500)]
        [Required]
        public string BodyShort { get; set; }

        [Required]
        public int EmailStatusID { get; set; }

        [StringLength(50)]
        [Required]
        public string EmailStatusName { get; set; }

        public DateTime? SentDate { get; set; }

        [StringLength(int.MaxValue)]
        public string SentErrorMessage { get; set; }

        public string ProcessAgentTaskTitle { get; set; }
    }
}
