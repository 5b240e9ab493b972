/*
 * Carries an academic year for display: the numeric ID is hidden from scaffolded views, and the
 * year text is shown read-only.
 */
using System.ComponentModel.DataAnnotations;
using System.Web;

namespace BrileDor.Models
{
    public class YearViewModel
    {
        [ScaffoldColumn(false)]
        public int ID { get; set; }

        [Display(Name = "AcademicYearID")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string AcademicYearID { get; set; }
    }
}
