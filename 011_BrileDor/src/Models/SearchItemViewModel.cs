/*
 * Describes one search hit, with two integer identifiers and several text fields for display.
 */
using System;
using System.ComponentModel.DataAnnotations;
using System.Web;


namespace BrileDor.Models
{    
    public class SearchItemViewModel : BaseViewModel
    {
        /// <summary>
        /// ID and AltID are non-nullable ints, so an unset identifier reads as 0.
        /// </summary>
        public int ID { get; set; }
        public int AltID { get; set; }
        public string Name { get; set; }
        public string FullNameRef { get; set; }
        public string Ref { get; set; }
        public string Description { get; set; }
        public string Category { get; set; }
        public string Type { get; set; }

    }
}
