using System.ComponentModel.DataAnnotations;
using System.Web;
using System.Web.Mvc;
using TC.DAL.DataMGT.DTO;

namespace BrileDor.Models
{
    /// <summary>
    /// Grid row for a stored file. Size and modified date are preformatted strings. OrderField is a
    /// separate string that the grid can sort on, since sorting the display text would not follow
    /// size or date order.
    /// </summary>
    public class FileViewModel : BaseViewModel
    {
        /// <summary>
        /// Id
        /// </summary>
        [ScaffoldColumn(false)]
        public int ID { get; set; }

        /// <summary>
        /// FileName - read only filename
        /// </summary>
        [Display(Name = "File Code")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string FileName { get; set; }

        /// <summary>
        /// FileSize - read only filesize
        /// </summary>
        [Display(Name = "File Size")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string FileSize { get; set; }

        /// <summary>
        /// DateModified - read only datemodified
        /// </summary>
        [Display(Name = "Date Modified")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string DateModified { get; set; }

        /// <summary>
        /// OrderField - hidden readonly orderfield
        /// </summary>
        [Display(Name = "OrderField")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string OrderField { get; set; }
    }
}
