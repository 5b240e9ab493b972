using System.ComponentModel.DataAnnotations;
using System.Web;
using System.Web.Mvc;
using TC.DAL.DataMGT.DTO;

namespace BrileDor.Models
{
    /// <summary>
    /// One band row in a banding table. Every field except Seq is marked read only. MinimumValue
    /// and MaximumValue are strings, so any numeric comparison has to parse them first.
    /// </summary>
    public class DeltaCategoryBandingViewModel
    {
        /// <summary>
        /// ID - hidden field used to refer to DB record
        /// </summary>
        [ScaffoldColumn(false)]
        public int ID { get; set; }

        /// <summary>
        /// Seq - Sequence number.
        /// </summary>
        public int Seq { get; set; }

        /// <summary>
        /// DeltaScore - read only
        /// </summary>
        [Display(Name = "DeltaScore")]
        [Editable(false)]
        public int DeltaScore { get; set; }

        /// <summary>
        /// DeltaScoreName - read only
        /// </summary>
        [Display(Name = "DeltaScoreName")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string DeltaScoreName { get; set; }

        /// <summary>
        /// MinimumValue - read only
        /// </summary>
        [Display(Name = "MinimumValue")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string MinimumValue { get; set; }

        /// <summary>
        /// MaximumValue - read only
        /// </summary>
        [Display(Name = "MaximumValue")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string MaximumValue { get; set; }
    }
}
