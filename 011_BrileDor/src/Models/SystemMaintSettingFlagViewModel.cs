using System.ComponentModel.DataAnnotations;
using System.Web;
using System.Web.Mvc;
using TC.DAL.DataMGT.DTO;

namespace BrileDor.Models
{
    /// <summary>
    /// Row for one boolean system setting. Name and category are marked read only; only
    /// SettingFlagValue is editable. Being a non-nullable bool, a missing posted value binds as
    /// false rather than failing validation.
    /// </summary>
    public class SystemMaintSettingFlagViewModel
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
        /// SettingCategory - read only category
        /// </summary>
        [Display(Name = "Setting category")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string SettingCategory { get; set; }

        /// <summary>
        /// SettingFlagValue - read/write flag value
        /// </summary>
        [Display(Name = "Setting Value")]
        [Editable(true)]
        public bool SettingFlagValue { get; set; }
    }
}
