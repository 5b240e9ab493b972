/*
 * Holds one menu entry: its page type, name, order, enabled flag, optional parent, level, colour
 * and dashboard link. The row has neither created nor last-modified columns.
 */
using System.ComponentModel.DataAnnotations;

namespace SELDEVEX
{
    public class PageMenuView : baseView
    {
        [Required]
        public int PageMenuID { get; set; }

        [Required]
        public int PageTypeID { get; set; }

        [StringLength(100)]
        [Required]
        public string PageMenuName { get; set; }

        [StringLength(250)]
        public string PageMenuDescription { get; set; }

        [Required]
        public int PageMenuOrder { get; set; }

        [Required]
        public bool PageMenuEnabled { get; set; }

        /// <summary>
        /// Null when the entry has no parent; PageMenuLevel is a separate required value and is not
        /// worked out from this one.
        /// </summary>
        public int? PageMenuParentID { get; set; }

        [Required]
        public int PageMenuLevel { get; set; }

        [StringLength(20)]
        public string PageMenuColour { get; set; }

        public int? DashboardID { get; set; }

        public override bool HasCreatedColumns
        {
            get { return false; }
        }

        public override bool HasLastModifiedColumns
        {
            get { return false; }
        }
    }
}
