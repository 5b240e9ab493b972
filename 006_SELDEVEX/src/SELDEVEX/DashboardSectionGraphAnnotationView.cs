/*
 * Carries one graph annotation for a dashboard section: event series, date, number, summary and
 * detail. Its text fields have validation length limits, and it declares no audit columns.
 */
using System.Web.Mvc;
using System;
using System.ComponentModel.DataAnnotations;

namespace SELDEVEX
{
    public class DashboardSectionGraphAnnotationView : baseView
    {
        [Required]        
        public int EventSeriesID { get; set; }       
        [StringLength(304)]
        public string EventSeriesName { get; set; }       
        public DateTime? EventDate { get; set; }       
        [StringLength(250)]
        public string EventNumber { get; set; }       
        [StringLength(13), Required]
        public string EventSummary { get; set; }
        /// <summary>
        /// Using the largest int as the length leaves EventDetail effectively unbounded.
        /// </summary>
        [StringLength(2147483647)]
        public string EventDetail { get; set; }       
        public bool IsEvent { get; set; } 

        /// <summary>
        /// Both overrides return false, marking this view as having neither created nor
        /// last-modified columns.
        /// </summary>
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
