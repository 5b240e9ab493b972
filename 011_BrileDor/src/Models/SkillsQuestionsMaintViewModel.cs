/*
 * Carries one skills question for editing: a required answer type and description, a non-negative
 * sort order, obsolete and in-use flags, and a change list that starts empty.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using TC.DAL.DataMGT.DTO;

namespace BrileDor.Models
{
    /// <summary> 
    /// Class <c>SkillsQuestionsMaintViewModel</c> 
    /// </summary> 
    public class SkillsQuestionsMaintViewModel
    {
        public int ID { get; set; }

        [Required(ErrorMessage = "Response Category is required")]
        public string? SkillsAnswerTypeID { get; set; }

        [Required(ErrorMessage = "Answer Description is required")]
        public string? SkillsQuestionDesc { get; set; }

        /// <summary>
        /// Range allows 0 through int.MaxValue, so only negative orders are rejected.
        /// </summary>
        [Range(0, int.MaxValue, ErrorMessage = "Order must not be less than zero")]
        [Display(Name = "Order By")]
        public int SkillsQuestionOrderBy { get; set; }

        [Display(Name = "Obsolete")]
        public bool SkillsQuestionIsObsolete { get; set; }

        public bool InUse { get; set; }

        public List<TC.DAL.DataMGT.DTO.Change> Changes { get; set; } = new List<TC.DAL.DataMGT.DTO.Change>();
    }
}
