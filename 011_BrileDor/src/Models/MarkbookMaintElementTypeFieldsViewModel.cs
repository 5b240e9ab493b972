using System;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using System.Web;
using System.Web.Mvc;
using TC.DAL.DataMGT.DTO;

namespace BrileDor.Models
{
    /// <summary>
    /// Editor row for one markbook element type within a category. Override name and abbreviation
    /// are capped at 50 and 8 characters, and blank overrides are allowed. The Unit, Assessment and
    /// Criteria flags are documented as read only but have no Editable attribute.
    /// </summary>
    public class MarkbookMaintElementTypeFieldsViewModel : BaseViewModel
    {
        /// <summary>
        /// ID - hidden field used to refer to DB record
        /// </summary>
        [ScaffoldColumn(false)]
        public int ID { get; set; }

        /// <summary>
        /// CategoryID - hidden read/write categoryid
        /// </summary>
        public int CategoryID { get; set; }

        /// <summary>
        /// CategoryName - read only category name
        /// </summary>
        [Display(Name = "Category Name")]
        [Editable(false)]
        public string CategoryName { get; set; }

        /// <summary>
        /// SystemName - system name
        /// </summary>
        [Display(Name = "System Name")]
        public string SystemName { get; set; }
        
        /// <summary>
        /// OverrideName - read/write override name
        /// </summary>
        [DataType(DataType.Text)]
        [Editable(true)]
        [StringLength(50, MinimumLength = 0, ErrorMessage = "'Override Name' Maximum length is 50 characters")]
        public string OverrideName { get; set; }

        /// <summary>
        /// SystemAbbvn - readonly system abbreviation
        /// </summary>
        [DataType(DataType.Text)]
        [Editable(false)]
        public string SystemAbbvn { get; set; }

        /// <summary>
        /// OverrideAbbvn - read/write Override Abbreviation
        /// </summary>
        [DataType(DataType.Text)]
        [Editable(true)]
        [StringLength(8, MinimumLength = 0, ErrorMessage = "'Override Abbreviation' Maximum length is 8 characters")]
        public string OverrideAbbvn { get; set; }

        /// <summary>
        /// UnitIsUsed - read only unit is used
        /// </summary>
        public bool UnitIsUsed
        {
            get;
            set;
        }

        /// <summary>
        /// UnitIsVisibleByDefault - read only is visible by default
        /// </summary>
        public bool UnitIsVisibleByDefault { get; set; }

        /// <summary>
        /// AssessmentIsUsed - read only assessment is used
        /// </summary>
        public bool AssessmentIsUsed { get; set; }

        /// <summary>
        /// AssessmentIsVisibleByDefault - read only assessment is visible by default
        /// </summary>
        public bool AssessmentIsVisibleByDefault { get; set; }

        /// <summary>
        /// CriteriaIsUsed - read only criteria is used
        /// </summary>
        public bool CriteriaIsUsed { get; set; }

        /// <summary>
        /// CriteriaIsVisibleByDefault - read only criteria is visible by default
        /// </summary>
        public bool CriteriaIsVisibleByDefault { get; set; }

        /// <summary>
        /// IsVisible - read/write visible
        /// </summary>
        [Editable(true)]
        public bool IsVisible
        {
            get;
            set;
        }

        /// <summary>
        /// OrderBy - read/write order by
        /// </summary>
        [Range(0, Int32.MaxValue, ErrorMessage = "'Order' cannot be less than zero")]   
        [Editable(true)]
        public int OrderBy { get; set; }
    }
}
