/*
 * Holds one delta category for system maintenance: a fixed system name, editable display names, a
 * weighting, taper days, an order and several flags. Validation comes only from the data
 * annotations; ExternalDataSourceIsReadOnly carries no attribute.
 */
using System;
using System.ComponentModel.DataAnnotations;

namespace BrileDor.Models
{
    public class SystemMaintDeltaCategoryViewModel : BaseViewModel
    {
        [ScaffoldColumn(false)]
        public Int32 ID { get; set; }

        [Editable(false)]
        public String SystemName { get; set; }

        /// <summary>
        /// Required rejects an empty value even though MinimumLength is 0, so the accepted length
        /// is 1 to 100 characters.
        /// </summary>
        [DataType(DataType.Text)]
        [Editable(true)]
        [Required(ErrorMessage = "'DisplayName' is required")]
        [StringLength(100, ErrorMessage = "'Display Name' Maximum length is 100 characters", MinimumLength = 0)]
        public String DisplayName { get; set; }

        /// <summary>
        /// As with DisplayName, Required makes the effective range 1 to 12 characters: "Attend"
        /// passes, an empty string fails.
        /// </summary>
        [DataType(DataType.Text)]
        [Editable(true)]
        [Required(ErrorMessage = "'Short Display Name' is required")]
        [StringLength(12, ErrorMessage = "'Short Display Name' Maximum length is 12 characters", MinimumLength = 0)]
        public String ShortDisplayName { get; set; }

        /// <summary>
        /// The weighting must be zero or more; the Currency data type only shapes display and
        /// editing.
        /// </summary>
        [DataType(DataType.Currency)]
        [Editable(true)]
        [Required]
        [Range(0, int.MaxValue)]
        public decimal Weighting { get; set; }

        /// <summary>
        /// No range attribute applies, so any Int32 is accepted.
        /// </summary>
        [Editable(true)]
        public Int32 TaperDays { get; set; }

        [Editable(true)]
        public bool IsActive { get; set; }

        /// <summary>
        /// IsFixed is marked not editable, unlike the other flags.
        /// </summary>
        [Editable(false)]
        public bool IsFixed { get; set;
        }
        [Editable(true)]
        public bool IsExternalDataSource { get; set; }
        [Editable(true)]
        public bool ContributeToStudentScore { get; set; }

        // Hide some fields if the DateSource is VA or AH
        public bool ExternalDataSourceIsReadOnly { get; set; }


        /// <summary>
        /// Zero is allowed and a negative order fails validation.
        /// </summary>
        [Range(0, Int32.MaxValue, ErrorMessage = "'Order' cannot be less than zero")]
        [Editable(true)]
        public Int32 OrderBy { get; set; }
    }
}
