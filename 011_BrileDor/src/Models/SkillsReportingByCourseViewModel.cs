/*
 * Holds one report row for a question: the question text and ten nullable per-period values, each
 * shown with two decimals or as N/A when absent.
 */
using System.ComponentModel.DataAnnotations;

namespace BrileDor.Models
{
    public class SkillsReportingByCourseViewModel
    {

        [Display(Name = "Question")]
        public string? Question { get; set; }

        /// <summary>
        /// N2 rounds to two decimal places with digit grouping, so 3.456 shows as 3.46 and 1234.5
        /// as 1,234.50 under a culture that groups with commas; a null value shows the text N/A.
        /// </summary>
        [DisplayFormat(DataFormatString = "{0:N2}", NullDisplayText = "N/A")]
        public decimal? Period01 { get; set; }

        [DisplayFormat(DataFormatString = "{0:N2}", NullDisplayText = "N/A")]
        public decimal? Period02 { get; set; }

        [DisplayFormat(DataFormatString = "{0:N2}", NullDisplayText = "N/A")]
        public decimal? Period03 { get; set; }

        [DisplayFormat(DataFormatString = "{0:N2}", NullDisplayText = "N/A")]
        public decimal? Period04 { get; set; }

        [DisplayFormat(DataFormatString = "{0:N2}", NullDisplayText = "N/A")]
        public decimal? Period05 { get; set; }

        [DisplayFormat(DataFormatString = "{0:N2}", NullDisplayText = "N/A")]
        public decimal? Period06 { get; set; }

        [DisplayFormat(DataFormatString = "{0:N2}", NullDisplayText = "N/A")]
        public decimal? Period07 { get; set; }

        [DisplayFormat(DataFormatString = "{0:N2}", NullDisplayText = "N/A")]
        public decimal? Period08 { get; set; }

        [DisplayFormat(DataFormatString = "{0:N2}", NullDisplayText = "N/A")]
        public decimal? Period09 { get; set; }

        [DisplayFormat(DataFormatString = "{0:N2}", NullDisplayText = "N/A")]
        public decimal? Period10 { get; set; }


    }
}
