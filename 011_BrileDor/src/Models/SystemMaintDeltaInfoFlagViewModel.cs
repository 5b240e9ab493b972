/*
 * Holds one delta information flag: a fixed system name and field type, plus editable short and
 * full display names and an active flag.
 */
using System;
using System.ComponentModel.DataAnnotations;
using System.Web;

namespace BrileDor.Models
{
    public class SystemMaintDeltaInfoFlagViewModel :BaseViewModel
    {
        [ScaffoldColumn(false)]
        public Int32 ID { get; set; }

        [DataType(DataType.Text)]
        [Editable(false)]
        public string SystemName { get; set; }


        [DataType(DataType.Text)]
        [Editable(false)]
        public string FieldType { get; set; }

        /// <summary>
        /// No Required attribute here, so an empty short name passes and only lengths over 12 fail;
        /// the same holds for DisplayName at 100.
        /// </summary>
        [DataType(DataType.Text)]
        [Editable(true)]
        [StringLength(12, ErrorMessage = "'ShortDisplayName' Maximum length is 12 characters", MinimumLength = 0)]
        public String ShortDisplayName { get; set; }


        [DataType(DataType.Text)]
        [Editable(true)]
        [StringLength(100, ErrorMessage = "'DisplayName' Maximum length is 100 characters", MinimumLength = 0)]
        public String DisplayName { get; set; }

        [Editable(true)]
        public bool IsActive { get; set; }
    }
}
