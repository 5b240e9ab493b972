/*
 * Carries one skills period for editing: default and custom descriptions, default open and close
 * dates, an editable flag and a change list.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using TC.DAL.DataMGT.DTO;

namespace BrileDor.Models
{
    /// <summary> 
    /// Class <c>SkillsPeriodViewModel</c> 
    /// </summary> 
    public class SkillsPeriodViewModel
    {
        public int ID { get; set; }

        [Display(Name = "Default Description")]
        public string? DefaultDescription { get; set; }

        [Display(Name = "Skills Period Description")]
        public string? SkillsPeriodDescription { get; set; }

        /// <summary>
        /// The dd/MM/yyyy format also applies in edit mode, so the date shows day first, as
        /// two-digit day, two-digit month and four-digit year, both on display and in input fields;
        /// DataType.Date marks it as a date without time.
        /// </summary>
        [Display(Name = "Show By Default Open Date")]
        [DisplayFormat(DataFormatString = "{0:dd/MM/yyyy}", ApplyFormatInEditMode = true)]
        [DataType(DataType.Date)]
        [Editable(true)]
        public DateTime ShowByDefaultOpenDate { get; set; }

        [Display(Name = "Show By Default Close Date")]
        [DisplayFormat(DataFormatString = "{0:dd/MM/yyyy}", ApplyFormatInEditMode = true)]
        [DataType(DataType.Date)]
        [Editable(true)]
        public DateTime ShowByDefaultCloseDate { get; set; }

        [Display(Name = "Editable")]
        public bool IsEditable { get; set; }

        /// <summary>
        /// Starts empty, so it is never null unless replaced.
        /// </summary>
        public List<TC.DAL.DataMGT.DTO.Change> Changes { get; set; } = new List<TC.DAL.DataMGT.DTO.Change>();
    }
}
