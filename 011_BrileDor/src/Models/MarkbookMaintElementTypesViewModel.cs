using System.ComponentModel.DataAnnotations;
using System.Web;
using System.Web.Mvc;
using TC.DAL.DataMGT.DTO;

namespace BrileDor.Models
{
    /// <summary>
    /// Three alternative names, each paired by number with a colour. The pairs are independent
    /// strings with no validation on length or on colour format.
    /// </summary>
    public class MarkbookMaintElementTypesViewModel : BaseViewModel
    {
        /// <summary>
        /// AltName1 - read/write alt name 1
        /// </summary>
        public string AltName1 { get; set; }

        /// <summary>
        /// AltName2 - read/write alt name 2
        /// </summary>
        public string AltName2 { get; set; }

        /// <summary>
        /// AltName3 - read/write alt name 3
        /// </summary>
        public string AltName3 { get; set; }

        /// <summary>
        /// Colour1 - read/write alt colour 1
        /// </summary>
        public string Colour1 { get; set; }

        /// <summary>
        /// Colour2 - read/write alt colour 2
        /// </summary>
        public string Colour2 { get; set; }

        /// <summary>
        /// Colour3 - read/write alt colour 3
        /// </summary>
        public string Colour3 { get; set; }
    }
}
