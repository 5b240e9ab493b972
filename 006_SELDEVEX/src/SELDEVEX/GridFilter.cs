using System;

namespace SELDEVEX
{
    /// <summary>
    /// Grid filter class
    /// For pop up filter options
    /// </summary>
    public class GridFilter
    {
        /// <summary>
        /// Column name used as a filter
        /// </summary>
        public String ColumnID { get; set; }
        /// <summary>
        /// Filter option
        /// </summary>
        public String Filter { get; set; }
    }
}
