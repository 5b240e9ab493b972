/*
 * Returns preset DropDownList instances whose queries name their columns DataValue and DataText,
 * since GenerateDropDownList wraps the query and selects those names from it.
 */
using System.Web;

namespace SELDEVEX
{
    /// <summary>
    /// Class returns base setups for commonly used drop down lists
    /// </summary>
    public class DropDownListHelper
    {
        #region Methods

        public static DropDownList LoadStaff()
        {
            return new DropDownList()
            {
                SQLQuery = @"SELECT StaffID AS DataValue, StaffCode + ' - ' + FullName AS DataText FROM vStaff WHERE Enabled = 1"
            };
        }

        public static DropDownList LoadActionCompletion()
        {
            // The inner ORDER BY is valid in the wrapping subquery only because of TOP. Filtering
            // and paging then work on these 10 rows, which are sorted again by DataText.
            return new DropDownList()
            {
                SQLQuery = @"SELECT TOP 10 ActionCompletionID AS DataValue, ActionCompletionName AS DataText FROM ActionCompletion ORDER BY ActionCompletionID"
            };
        }

        #endregion
    }
}
