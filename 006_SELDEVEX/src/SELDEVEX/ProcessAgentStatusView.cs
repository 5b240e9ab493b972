/*
 * Holds a status row with its last contact time, an optional status type and a message, and has no
 * created or last-modified columns.
 */
using System;
using System.ComponentModel.DataAnnotations;

namespace SELDEVEX
{
    public class ProcessAgentStatusView : baseView
    {
        [Required]
        public int ProcessAgentStatusID { get; set; }

        /// <summary>
        /// Not nullable, so an unset time reads as DateTime.MinValue.
        /// </summary>
        public DateTime LastContactTime { get; set; }

        public int? ProcessAgentStatusTypeID { get; set; }

        [StringLength(8000)]
        public string Message { get; set; }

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
