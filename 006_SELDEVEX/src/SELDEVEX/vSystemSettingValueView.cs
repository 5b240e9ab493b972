/*
 * Holds a system setting with its name, description, data type, default value, current value and
 * category. After an edit it calls SetCacheExpired on a new CacheSystemSettingValue.
 */
using System.ComponentModel.DataAnnotations;

namespace SELDEVEX
{
    public class vSystemSettingValueView : baseView
    {
        [Required]
        public int SystemSettingID { get; set; }

        [StringLength(150)]
        [Required]
        public string SystemSettingName { get; set; }

        [StringLength(1000)]
        [Required]
        public string SystemSettingDescription { get; set; }

        [StringLength(50)]
        [Required]
        public string DataType { get; set; }

        [StringLength(8000)]
        [Required]
        public string DefaultValue { get; set; }

        /// <summary>
        /// Unlike DefaultValue this is optional, so a setting may hold no value of its own.
        /// </summary>
        [StringLength(8000)]
        public string SystemSettingValue { get; set; }

        public bool SystemSettingValueBoolean { get; set; }

        [Required]
        public int SystemSettingCategoryID { get; set; }

        [StringLength(50)]
        [Required]
        public string SystemSettingCategoryName { get; set; }

        public override bool HasCreatedColumns
        {
            get { return false; }
        }

        /// <summary>
        /// Builds a fresh CacheSystemSettingValue on each call only to call SetCacheExpired on it.
        /// </summary>
        public override void PostEdit()
        {
            var cssv = new CacheSystemSettingValue();
            cssv.SetCacheExpired();
        }
    }
}
