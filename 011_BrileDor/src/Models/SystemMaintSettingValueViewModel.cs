using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using System.Web;
using System.Web.Mvc;
using TC.DAL.DataMGT.DTO;

namespace BrileDor.Models
{
    /// <summary>
    /// Row for one text system setting. Name, description and default are read only. SettingValue
    /// is the only editable field, capped at 8000 characters; with no Required attribute, an empty
    /// or null value passes validation.
    /// </summary>
    public class SystemMaintSettingValueViewModel
    {
        /// <summary>
        /// ID - hidden field used to refer to DB record
        /// </summary>
        [ScaffoldColumn(false)]
        public int ID { get; set; }

        /// <summary>
        /// SettingName - read only setting name
        /// </summary>
        [Display(Name = "Setting Name")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string SettingName { get; set; }

        /// <summary>
        /// Description - read only description
        /// </summary>
        [Display(Name = "Description")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string Description { get; set; }

        /// <summary>
        /// DefaultValue - read only default value
        /// </summary>
        [Display(Name = "Default Value")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string DefaultValue { get; set; }

        /// <summary>
        /// SettingValue - read/write setting value
        /// </summary>
        [Display(Name = "Setting Value")]
        [DataType(DataType.Text)]
        [Editable(true)]
        [StringLength(8000, MinimumLength = 0, ErrorMessage = "'Setting Value' Maximum length is 8000 characters")]
        public string SettingValue { get; set; }
    }
}
