using System.ComponentModel.DataAnnotations;
using System.Web;
using System.Web.Mvc;
using TC.DAL.DataMGT.DTO;

namespace BrileDor.Models
{
    /// <summary>
    /// Result returned after a timed check. TimeSinceLastOperation is a total in minutes, so 90
    /// means an hour and a half. The three message fields are separate texts.
    /// </summary>
    public class CheckTimerViewModel
    {
        /// <summary>
        /// IsSuccess - read only save success
        /// </summary>
        public bool IsSuccess { get; set; }

        /// <summary>
        /// TimeSinceLastOperation - total mins since last operation
        /// </summary>
        public double TimeSinceLastOperation { get; set; }

        /// <summary>
        /// SuccessMsg - success message text
        /// </summary>
        public string SuccessMsg { get; set; }

        /// <summary>
        /// ErrorMsg - error message text
        /// </summary>
        public string ErrorMsg { get; set; }

        /// <summary>
        /// FriendlyMsg - friendly message text
        /// </summary>
        public string FriendlyMsg { get; set; }
    }
}
