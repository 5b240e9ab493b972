/*
 * Carries one skills answer for editing, with its rules checked by model validation.
 */
using System.Collections.Generic;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using TC.DAL.DataMGT.DTO;

namespace BrileDor.Models
{
    /// <summary> 
    /// Class <c>SkillsAnswersViewModel</c> 
    /// </summary> 
    public class SkillsAnswersViewModel
    {
        public int ID { get; set; }

        /// <summary>
        /// Required rejects null, empty or whitespace-only input and shows the message given.
        /// </summary>
        [Required(ErrorMessage = "The response category is required.")]
        public string? SkillsAnswerTypeID { get; set; }

        [Required(ErrorMessage = "Answer Description is required")]
        public string? SkillsAnswerDesc { get; set; }

        /// <summary>
        /// Range rejects negative values; zero up to int.MaxValue is valid.
        /// </summary>
        [Range(0, int.MaxValue, ErrorMessage = "Value must not be less than zero")]
        public int Value { get; set; }

        [Range(0, int.MaxValue, ErrorMessage = "Order must not be less than zero")]
        [Display(Name = "Order By")]
        public int SkillsAnswerOrderBy { get; set; }

        [Display(Name = "Obsolete")]
        public bool SkillsAnswerIsObsolete { get; set; }

        public bool InUse { get; set; }

        /// <summary>
        /// Starts as an empty list, so changes can be added without a null check.
        /// </summary>
        public List<TC.DAL.DataMGT.DTO.Change> Changes { get; set; } = new List<TC.DAL.DataMGT.DTO.Change>();

    }
}
