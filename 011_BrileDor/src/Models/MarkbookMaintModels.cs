/*
 * Two plain view models for markbook maintenance: one grade colour row for an element type,
 * checked only by its data annotations on edit, and a light element type listing. Neither class
 * has behaviour.
 */
using System;
using System.ComponentModel.DataAnnotations;
using System.Web;

namespace BrileDor.Models
{
    public class MarkbookMaintGradeColoursViewModel
    {
        /// <summary>
        /// Kept out of scaffolded views; it is the row key, while ElementTypeID links the grade to
        /// its element type.
        /// </summary>
        [ScaffoldColumn(false)]
        public Int32 ID { get; set; }

        public Int32 ElementTypeID { get; set; }

        [Display(Name = "Element Name")]
        [Editable(false)]
        public String ElementTypeName { get; set; }


        /// <summary>
        /// Required and MinimumLength = 1 both reject an empty grade, and 12 is the upper limit:
        /// "A*" passes, a 13-character grade fails.
        /// </summary>
        [DataType(DataType.Text)]
        [Required(ErrorMessage = "'Grade' is a required field")]
        [Editable(true)]
        [StringLength(12, ErrorMessage = "'Grade' Maximum length is 12 characters", MinimumLength = 1)]
        public String Grade { get; set; }

        [DataType(DataType.Text)]
        [Required(ErrorMessage = "'Grade Description' is a required field")]
        [Editable(true)]
        [StringLength(50, ErrorMessage = "'Grade Description' Maximum length is 50 characters", MinimumLength = 1)]
        public String Description { get; set; }

        /// <summary>
        /// The colour fields accept any text from 1 to 15 characters; nothing here checks the
        /// format of the colour value.
        /// </summary>
        [DataType(DataType.Text)]
        [Required(ErrorMessage = "'BackgroundColour' is a required field")]
        [Editable(true)]
        [StringLength(15, ErrorMessage = "'BackgroundColour' Maximum length is 15 characters", MinimumLength = 1)]
        public String BackgroundColour { get; set; }

        [DataType(DataType.Text)]
        [Required(ErrorMessage = "'FontColour' is a required field")]
        [Editable(true)]
        [StringLength(15, ErrorMessage = "'FontColour' Maximum length is 15 characters", MinimumLength = 1)]
        public String FontColour { get; set; }


        /// <summary>
        /// Zero is allowed and any negative sort position fails validation.
        /// </summary>
        [Range(0, Int32.MaxValue, ErrorMessage = "'Order' cannot be less than zero")]
        [Editable(true)]
        public Int32 OrderBy { get; set; }

    }

    public class MarkbookMaintTypeViewModel
    {
        public Int32 ElementTypeID { get; set; }

        public String ElementType { get; set; }

        public string ElementTypeName { get; set; }

        public string ElementBackgroundColour { get; set; }

    }
}
