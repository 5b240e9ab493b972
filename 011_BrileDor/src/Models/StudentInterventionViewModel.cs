/*
 * Holds one intervention entry for a student, with its identifiers, week number, text, date and
 * course, and DataAnnotations labels for views.
 */
using System.ComponentModel.DataAnnotations;

namespace BrileDor.Models
{
    public class StudentInterventionViewModel
    {
        [ScaffoldColumn(false)]
        public int InterventionID { get; set; }

        public int InterventionSeq { get; set; }
        public int InterventionWeekNum { get; set; }

        [Display(Name = "InterventionInformation"), DataType(DataType.Text)]
        [Editable(false)]
        public string InterventionInformation { get; set; }

        /// <summary>
        /// InterventionDate holds text, so the value is kept exactly as supplied; the Date hint
        /// only guides templates.
        /// </summary>
        [Display(Name = "InterventionDate"), DataType(DataType.Date)]
        [Editable(false)]
        public string InterventionDate { get; set; }

        [Display(Name = "Course"), DataType(DataType.Text)]
        [Editable(false)]
        public string Course { get; set; }

    }
}
