/*
 * Holds one version row as four separate integers, Major, Minor, Revision and Build, keyed by ID,
 * with neither created nor last-modified columns.
 */
using System.ComponentModel.DataAnnotations;

namespace SELDEVEX
{
    public class VersionView : baseView
    {
        [Required]
        public int ID { get; set; }

        [Required]
        public int Major { get; set; }

        [Required]
        public int Minor { get; set; }

        [Required]
        public int Revision { get; set; }

        [Required]
        public int Build { get; set; }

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
