using System;
using System.ComponentModel.DataAnnotations;
using System.Web;

namespace BrileDor.Models
{
    /// <summary>
    /// The delta start date for one academic year.
    /// </summary>
    public class SystemMaintDeltaStartDateViewModel : BaseViewModel
    {
        [ScaffoldColumn(false)]
        public Int32 ID { get; set; }

        [DataType(DataType.Text)]
        [Editable(false)]
        public String AcademicYearID { get; set; }

        [Editable(true)]
        public DateTime StartDate { get; set; }

        /// <summary>
        /// A text form of StartDate for display; it is not kept in step with StartDate
        /// automatically.
        /// </summary>
        public String StartDateString { get; set; }

        //To store the original show the correct delete message depending on if it has getting changed
        public DateTime? StartDateOriginal { get; set; }

    }
}
