/*
 * Read-only display model for one attainment record of a qualification. Each value shown is a
 * string marked as text and not editable, so scaffolded views render it as plain text.
 */
using System.ComponentModel.DataAnnotations;
using System.Web;

namespace BrileDor.Models
{
    public class StudentCompAttainViewModel
    {


        #region Display properties and only those for display 
        /// <summary>
        /// ScaffoldColumn(false) keeps the ID out of scaffolded display and edit views while the
        /// model still carries it.
        /// </summary>
        [ScaffoldColumn(false)]
        public int ID { get; set; }


        /// <summary>
        /// Each Display name repeats its property name, so labels show these identifiers as
        /// written, not friendly text.
        /// </summary>
        [Display(Name = "MostRecentNationalDataYear")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string MostRecentNationalDataYear { get; set; }

        [Display(Name = "AcademicYearID")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string AcademicYearID { get; set; }

        [Display(Name = "CA_QualificationCode")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string CA_QualificationCode { get; set; }

        [Display(Name = "QualificationCodeName")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string QualificationCodeName { get; set; }

        [Display(Name = "Size")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string Size { get; set; }

        [Display(Name = "SizeEquivalence")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string SizeEquivalence { get; set; }

        /// <summary>
        /// AvgPoints and AvgGrade are strings, so this model applies no numeric formatting,
        /// rounding or ordering to them.
        /// </summary>
        [Display(Name = "AvgPoints")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string AvgPoints { get; set; }

        [Display(Name = "AvgGrade")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string AvgGrade { get; set; }


        #endregion
    }
}
