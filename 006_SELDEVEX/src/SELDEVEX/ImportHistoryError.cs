/*
 * Holds one error raised during an import run, tied to that run by ImportHistoryID, with an
 * optional record number and details. Like ImportHistory, it reports no created or last-modified
 * columns.
 */
using System.ComponentModel.DataAnnotations;

namespace SELDEVEX
{
    public class ImportHistoryError : baseView
    {
        [Required]
        public int ImportHistoryErrorID { get; set; }

        [Required]
        public int ImportHistoryID { get; set; }

        [Required]
        [StringLength(8000)]
        public string ErrorMessage { get; set; }

        public int? ProblemRecordNumber { get; set; }

        [StringLength(8000)]
        public string ProblemRecordInformation { get; set; }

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
