/*
 * Holds the mail server settings row with its validation limits, and reports through
 * HasCreatedColumns that the row has no created columns.
 */
using System.ComponentModel.DataAnnotations;

namespace SELDEVEX
{
    public class EmailSettingView : baseView
    {
        /// <summary>
        /// Required on a bool never fails by itself, since a bool can't be null; an unset value
        /// simply reads as false.
        /// </summary>
        [Required]
        public bool Enabled { get; set; }

        [Required]
        public int EmailSettingID { get; set; }

        [StringLength(100)]
        public string ExchangeServer { get; set; }

        [StringLength(100)]
        public string UserName { get; set; }

        /// <summary>
        /// Stored here as entered; EmailViewModel.SaveEmailSetting encrypts it before saving.
        /// </summary>
        [StringLength(200)]
        public string Password { get; set; }

        [StringLength(100)]
        [EmailAddress]
        public string FromAddress { get; set; }

        public int Port { get; set; }
        public bool EnableSSL { get; set; }

        public override bool HasCreatedColumns
        {
            get { return false; }
        }
    }
}
