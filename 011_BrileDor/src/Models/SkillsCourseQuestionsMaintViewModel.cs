/*
 * Carries one course-specific skills question for editing: its course, description, sort order,
 * obsolete and in-use flags, required answer type and a change list.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using TC.DAL.DataMGT.DTO;

namespace BrileDor.Models
{
    /// <summary> 
    /// Class <c>SkillsCourseQuestionsMaintViewModel</c> 
    /// </summary> 
    public class SkillsCourseQuestionsMaintViewModel
    {
        public int ID { get; set; }

        public int CourseID { get; set; }

        [Required(ErrorMessage = "Description is required")]
        public string? Description { get; set; }

        /// <summary>
        /// Negative orders fail validation; zero is allowed.
        /// </summary>
        [Range(0, int.MaxValue, ErrorMessage = "Order must not be less than zero")]
        [Display(Name = "Order By")]
        public int OrderBy { get; set; }

        [Display(Name = "Obsolete")]
        public bool IsObsolete { get; set; }

        public bool InUse { get; set; }

        [Required(ErrorMessage = "Response Category is required")]
        public string? SkillsAnswerTypeID { get; set; }

        /// <summary>
        /// Begins empty rather than null, so changes can be appended directly.
        /// </summary>
        public List<TC.DAL.DataMGT.DTO.Change> Changes { get; set; } = new List<TC.DAL.DataMGT.DTO.Change>();
    }
}
