using System;

namespace SELDEVEX
{
    /// <summary>
    /// Grid Sort Class
    /// </summary>
    public class GridSort
    {
        /// <summary>
        /// ColumnID to sort by
        /// </summary>
        public String ColumnID { get; set; }
        private sortDirection _SortDirection;
        /// <summary>
        /// Indicate sort direction
        /// </summary>
        public sortDirection SortDirection
        {
            get { return _SortDirection; }
            set { _SortDirection = value; }
        }

        /// <summary>
        /// Sort direction enumerator
        /// </summary>
        public enum sortDirection
        {
            Ascending,
            Descending
        }
    }
}
