/*
 * Describes one banding row of a delta category: a named score checked to lie from 0 to 100 and a
 * Min and Max pair.
 */
using System;
using System.ComponentModel.DataAnnotations;

namespace BrileDor.Models
{
        public class SystemMaintDeltaCategoryBandingViewModel : BaseViewModel
    {

        [ScaffoldColumn(false)]
        public Int32 ID { get; set; }

        public Int32 CategoryID { get; set; }

        [Editable(false)]
        public String CategoryName { get; set; }

        /// <summary>
        /// Required rejects an empty name, and StringLength caps it at 50 characters.
        /// </summary>
        [DataType(DataType.Text)]
        [Editable(true)]
        [Required]
        [StringLength(50, ErrorMessage = "'DeltaScoreName' Maximum length is 50 characters")]
        public String DeltaScoreName { get; set; }

        [Editable(true)]
        [Range(0, 100)]
        public Int32 DeltaScore { get; set; }

        /// <summary>
        /// Each bound only needs to be zero or more and is validated on its own; the Currency data
        /// type affects display and editing, not the range.
        /// </summary>
        [DataType(DataType.Currency)]
        [Editable(true)]
        [Required]
        [Range(0, int.MaxValue)]
        public decimal Min { get; set; }

        [DataType(DataType.Currency)]
        [Editable(true)]
        [Required]
        [Range(0, int.MaxValue)]
        public decimal Max { get; set; }
    }
}
