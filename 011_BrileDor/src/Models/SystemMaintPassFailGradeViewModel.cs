using System.ComponentModel.DataAnnotations;
using System.Web;
using System.Web.Mvc;
using TC.DAL.DataMGT.DTO;

namespace BrileDor.Models
{
    /// <summary>
    /// Grid row for one pass/fail grade. Grade is required and capped at 100 characters;
    /// DefaultGrade and InflatedGrade are marked not editable, so only Grade, Points, GradeNo,
    /// ViewOnWebsite and IsObsolete are meant to come back from the editor. GradeNo is nullable, so
    /// a grade may have no number.
    /// </summary>
    public class SystemMaintPassFailGradeViewModel
    {
        /// <summary>
        /// ID - hidden field used to refer to DB record
        /// </summary>
        [ScaffoldColumn(false)]
        public int ID { get; set; }

        /// <summary>
        /// Grade - read/write grade
        /// </summary>
        [Display(Name = "Grade")]
        [DataType(DataType.Text)]
        [Editable(true)]
        [Required(ErrorMessage = "The Grade field is required")]
        [StringLength(100, MinimumLength = 0, ErrorMessage = "'Grade' Maximum length is 100 characters")]
        public string Grade { get; set; }

        /// <summary>
        /// Points - read/write points
        /// </summary>
        [Editable(true)]
        public decimal Points { get; set; }

        /// <summary>
        /// DefaultGrade - system read only default grade
        /// </summary>
        [Editable(false)]
        public bool DefaultGrade { get; set; }

        /// <summary>
        /// InflatedGrade - system read only inflated grade
        /// </summary>
        [Editable(false)]
        public bool InflatedGrade { get; set; }

        /// <summary>
        /// GradeNo - read/write grade no
        /// </summary>
        [Editable(true)]
        public int? GradeNo { get; set; }

        /// <summary>
        /// ViewOnWebsite - read/write view on website
        /// </summary>
        [Editable(true)]
        public bool ViewOnWebsite { get; set; }

        /// <summary>
        /// IsObsolete - read/write isobsolete
        /// </summary>
        [Editable(true)]
        public bool IsObsolete { get; set; }
    }
}
