/*
 * Holds one theme value together with its theme item's code, name, description and type, and calls
 * ThemeHelper.SetApplicationTheme from its PostEdit hook.
 */
using System.ComponentModel.DataAnnotations;

namespace SELDEVEX
{
    public class vThemeValueView : baseView
    {
        [Required]
        public int ThemeValueID { get; set; }

        [Required]
        public int ThemeID { get; set; }

        [Required]
        public int ThemeItemID { get; set; }

        [StringLength(150)]
        [Required]
        public string ThemeItemCode { get; set; }

        [StringLength(150)]
        [Required]
        public string ThemeItemName { get; set; }

        [StringLength(1000)]
        [Required]
        public string ThemeItemDescription { get; set; }

        /// <summary>
        /// ThemeItemTypeID is a plain int and ThemeItemTypeName is optional, unlike the other item
        /// fields, which are Required.
        /// </summary>
        public int ThemeItemTypeID { get; set; }

        [StringLength(50)]
        public string ThemeItemTypeName { get; set; }

        [StringLength(1000)]
        [Required]
        public string ThemeValue { get; set; }

        public override void PostEdit()
        {
            ThemeHelper.SetApplicationTheme();
        }
    }
}
