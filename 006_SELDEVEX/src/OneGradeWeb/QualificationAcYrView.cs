/*
 * Links a QualificationID to an AcademicYearID of at most five characters, with no column flags
 * overridden.
 */
namespace OneGradeWeb
{
    using System.ComponentModel.DataAnnotations;

    public class QualificationAcYrView : SELDEVEX.baseView
    {
        [Required()]
        public int ID { get; set; }
        [Required()]
        public int QualificationID { get; set; }
        [StringLength(5), Required()]
        public string AcademicYearID { get; set; }
    }
}
