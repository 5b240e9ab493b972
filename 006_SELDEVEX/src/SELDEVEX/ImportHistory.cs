/*
 * Records one run of an import: its start and end times, a status ID and any error text. Both
 * audit column flags are overridden to false, so the row has neither created nor last-modified
 * columns.
 */
using System;
using System.ComponentModel.DataAnnotations;

namespace SELDEVEX
{
    public class ImportHistory : baseView
    {
        [Required]
        public int ImportHistoryID { get; set; }

        [Required]
        public int ImportID { get; set; }

        [Required]
        public DateTime ImportStartTime { get; set; }

        [Required]
        public DateTime ImportEndTime { get; set; }

        [Required]
        public int ImportHistoryStatusID { get; set; }

        [StringLength(int.MaxValue)]
        public string ErrorMessage { get; set; }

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
