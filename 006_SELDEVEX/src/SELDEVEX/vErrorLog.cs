/*
 * Maps one error log record, with identity, host, exception type and source, message, user, status
 * code, UTC time, sequence, the full XML and a short error and URL. The length and Required
 * attributes set the limits that model validation enforces on each field.
 */
using System;
using System.ComponentModel.DataAnnotations;

    //Elmah Error Log

namespace SELDEVEX
{
    public class vErrorLog : baseView
    {
        [Required]
        public Guid ErrorId { get; set; }
        [Required]
        [StringLength(60)]
        public string Application { get; set; }
        [Required]
        [StringLength(50)]
        public string Host { get; set; }
        [Required]
        [StringLength(100)]
        public string Type { get; set; }
        [Required]
        [StringLength(60)]
        public string Source { get; set; }
        [Required]
        [StringLength(500)]
        public string Message { get; set; }
        [Required]
        [StringLength(50)]
        public string User { get; set; }
        [Required]
        public int StatusCode { get; set; }
        [Required]
        public DateTime TimeUtc { get; set; }
        [Required]
        public int Sequence { get; set; }
        /// <summary>
        /// This length limit also applies to URL, so only a value longer than it fails validation.
        /// </summary>
        [Required]
        [StringLength(1073741823)]
        public string AllXml { get; set; }
        [StringLength(500)]
        public string ShortError { get; set; }
        [StringLength(1073741823)]
        public string URL { get; set; }
        /// <summary>
        /// Overriding both flags to false marks this record as having neither created nor
        /// last-modified columns.
        /// </summary>
        public override bool HasCreatedColumns
        {
            get { return false; }
        }
        public override bool HasLastModifiedColumns
        {
            get { return false; }
        }
    }
}
