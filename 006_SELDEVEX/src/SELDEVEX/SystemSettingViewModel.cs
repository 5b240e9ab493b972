/*
 * Builds the editable settings grid for one category or for all of them. The category's enum name
 * goes into the load query as a VarChar parameter, and the query's first condition lets the value
 * 'All' match every row. Edits are written back through the save query. That query selects only
 * the key, the value and the last-modified columns, so those are the only columns a save can
 * change.
 */
using System.Collections.Generic;
using System.Data;

namespace SELDEVEX
{
    /// <summary>
    /// The Manage/SystemSetting page: a grid of the system settings, of one category or of all.
    /// </summary>
    public class SystemSettingViewModel
    {
        public Grid GridSystemSetting { get; set; }

        public PagePanel PagePanel { get; set; }

        public void Initialise()
        {
            this.PagePanel = new PagePanel();
            // The page's own grid uses its ID and the Manage controller, with no category limit.
            this.GridSystemSetting = CreateGridSystemSetting(SystemSetting.SystemSettingCategory.All, "GridSystemSetting", "Manage");
        }

        /// <summary>
        /// GridID is also the load action that reloads the grid on MethodController.
        /// </summary>
        public static Grid CreateGridSystemSetting(SystemSetting.SystemSettingCategory Category, string GridID, string MethodController)
        {
            List<GridColumn> gridColumns = new List<GridColumn>()
            {
                new GridColumn() { ColumnID = "SystemSettingCategoryName", ColumnName = "Category", Width = 2 },
                new GridColumn() { ColumnID = "SystemSettingName", ColumnName = "Setting", Width = 3 },
                new GridColumn() { ColumnID = "SystemSettingDescription", ColumnName = "Description", Width = 4 },
                new GridColumn() { ColumnID = "SystemSettingValue", ColumnName = "Value", Width = 3 },
            };

            // For example, Category = SystemSettingCategory.All gives @SystemSettingCategoryName =
            // 'All', so the WHERE clause's first test is true for every row. Any other category
            // lists only rows with that category name.
            var grid = new Grid
            {
                HasAddNewButton = false,
                HasFilter = true,
                HasPager = true,
                IsEditable = true,
                Title = "System Settings",
                ID = GridID,
                DataListName = "vSystemSettingValueView",
                PrimaryKeyColumn = "SystemSettingID",
                MethodController = MethodController,
                MethodLoad = GridID,
                SQLQueryLoad = "SELECT * FROM vSystemSettingValue WHERE @SystemSettingCategoryName = 'All' OR SystemSettingCategoryName = @SystemSettingCategoryName ORDER BY SystemSettingCategoryName, SystemSettingName",
                SQLQueryParameters = new List<QueryParameter>() { new QueryParameter { Tag = "SystemSettingCategoryName", ReplaceValue = Category.ToString(), DataType = SqlDbType.VarChar } },
                SQLQuerySave = "SELECT SystemSettingID, SystemSettingValue, LastModifiedBy, LastModifiedDate FROM SystemSetting",
                GridColumns = gridColumns,
                GridButtons = new List<GridButton>()
            };
            // Rows are loaded from the vSystemSettingValue view into vSystemSettingValueView.
            // Saves go to the SystemSetting table, keyed by SystemSettingID.
            grid.InitialiseGrid<vSystemSettingValueView>();
            return grid;
        }
    }
}
