/*
 * Holds one grade entry with its text, description, points, number and flags; Grade and
 * Description must each hold at least one character.
 */
using System;
using System.ComponentModel.DataAnnotations;
using System.Web;

namespace BrileDor.Models
{
    public class SystemMaintNoGradeGradeViewModel
    {
        [ScaffoldColumn(false)]
        public Int32 ID { get; set; }


        /// <summary>
        /// Required and MinimumLength = 1 together reject null and empty: "Pass" passes, a
        /// 21-character grade fails.
        /// </summary>
        [Display(Name = "Grade")]
        [DataType(DataType.Text)]
        [Editable(true)]
        [Required(ErrorMessage = "The Grade field is required")]
        [StringLength(20, ErrorMessage = "'Grade' Maximum length is 20 characters", MinimumLength = 1)]
        public String Grade { get; set; }



        [Display(Name = "Description")]
        [DataType(DataType.Text)]
        [Editable(true)]
        [Required(ErrorMessage = "The Description field is required")]
        [StringLength(100, ErrorMessage = "'Description' Maximum length is 100 characters", MinimumLength = 1)]
        public String Description { get; set; }

        /// <summary>
        /// Points is a decimal with no range check, so fractional and negative values are accepted.
        /// </summary>
        [Editable(true)]
        public decimal Points { get; set; }

        /// <summary>
        /// DefaultGrade is marked not editable, unlike GradeNo and IsObsolete.
        /// </summary>
        [Editable(false)]
        public bool DefaultGrade { get; set; }

        [Editable(true)]
        public Int32 GradeNo { get; set; }

        [Editable(true)]
        public bool IsObsolete { get; set; }
    }
}
