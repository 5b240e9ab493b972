/*
 * Form model for maintaining one skills answer type. Description is required and OrderBy must be
 * zero or more. Changes starts as an empty list, so it can be added to without a null check.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel.DataAnnotations;
using System.Web;
using TC.DAL.DataMGT.DTO;

namespace BrileDor.Models.Skills
{
    public class SkillsAnswerTypeMaintViewModel
    {
        public int ID { get; set; }
        public bool IsObsolete { get; set; }
        [Required]
        public string Description { get; set; }
        [Range(0, int.MaxValue, ErrorMessage = "Order must not be less than zero")]
        public int OrderBy { get; set; }
        public bool InUse { get; set; }
        public List<Change> Changes { get; set; } = new List<Change>();
    }
}
