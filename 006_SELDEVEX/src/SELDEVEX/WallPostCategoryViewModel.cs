/*
 * Builds the management grid for wall post categories and looks up the permission groups linked to
 * a category. The grid loads from vWallPostCategory, saves to the WallPostCategory table, and
 * opens a detail popup for adding or editing. The two list methods run the same query against two
 * link tables, one for groups that may use a category and one for groups that may view it. Each
 * returns them as value/text pairs.
 */
using System.Collections.Generic;
using System.Web;
using System.Data;

namespace SELDEVEX
{
    public class WallPostCategoryViewModel
    {
        public Grid GridWallPostCategory { get; set; }

        public PagePanel PagePanel { get; set; }

        public void Initialise()
        {
            this.PagePanel = new PagePanel();
            // Initialise gives the page an empty panel, with no selectors or actions.
            GridWallPostCategory = WallPostCategoryViewModel.CreateGridWallPostCategory();
        }


        /// <summary>
        /// The widths 4+3+3+1 add up to 11. The two zero-width ID columns carry the group IDs
        /// behind the displayed group names.
        /// </summary>
        public static Grid CreateGridWallPostCategory()
        {
            List<GridColumn> tempGridColumns = new List<GridColumn>();
            tempGridColumns.Add(new GridColumn() { ColumnID = "WallPostCategoryName", ColumnName = "Category Name", Width = 4 });
            tempGridColumns.Add(new GridColumn() { ColumnID = "PermissionGroupViewName", ColumnName = "Permission Group View", Width = 3 });
            tempGridColumns.Add(new GridColumn() { ColumnID = "PermissionGroupUseName", ColumnName = "Permission Group Use", Width = 3});
            tempGridColumns.Add(new GridColumn() { ColumnID = "WallPostCategoryEnabled", ColumnName = "Enabled", Width = 1 });
            tempGridColumns.Add(new GridColumn() { ColumnID = "PermissionGroupViewID", ColumnName = "PermissionGroupViewID", Width = 0 });
            tempGridColumns.Add(new GridColumn() { ColumnID = "PermissionGroupUseID", ColumnName = "PermissionGroupUseID", Width = 0 });

            List<GridButton> tempGridButtons = new List<GridButton>();
            tempGridButtons.Add(new GridButton() { ButtonType = GridButton.buttonType.Delete, CommandName = "Delete" });
            tempGridButtons.Add(new GridButton() { ButtonType = GridButton.buttonType.Popup, CommandName = "Popup", URL = "Manage/WallPostCategoryGridDetail", ButtonClass = "glyphicon-option-horizontal", ToolTip = "Click to see more details of the Category" });

            Grid NewGrid = new Grid
            {
                HasAddNewButton = true,
                AddNewPopUpFile = "~/Views/Manage/WallPostCategoryGridDetail.cshtml",
                HasFilter = true,
                HasPager = true,
                HasExportPDFButton = true,
                HasExportExcelButton = true,
                IsEditable = true,
                Title = "Wall Post Category",
                ID = "GridWallPostCategory",
                DataListName = "vWallPostCategoryView",
                PrimaryKeyColumn = "WallPostCategoryID",
                MethodController = "Manage",
                MethodLoad = "GridWallPostCategory",
                SQLQueryLoad = "SELECT * FROM vWallPostCategory",
                SQLQuerySave = "SELECT * FROM WallPostCategory",
                GridColumns = tempGridColumns,
                GridButtons = tempGridButtons
            };
      
            NewGrid.InitialiseGrid<vWallPostCategoryView>();
            return NewGrid;
        }


        public static List<DropDownListData> PermissionGroupUse(int WallPostCategoryID)
        {
            // get a list of the Permission Groups
            DataHelper DataHelper = new DataHelper();
            // The group ID is cast to VARCHAR(10) because DataValue is filled from text. A
            // category with no linked groups gives an empty list.
            DataHelper.SQLQuery = "SELECT CAST(W.PermissionGroupID AS VARCHAR(10)) AS DataValue, PG.PermissionGroupName AS DataText FROM WallPostCategoryPermissionGroupUse W INNER JOIN PermissionGroup PG ON W.PermissionGroupID = PG.PermissionGroupID " +
                " WHERE W.WallPostCategoryID = @WallPostCategoryID";
            DataHelper.AddParameter("WallPostCategoryID", WallPostCategoryID, SqlDbType.Int);
            return DataHelper.CreateList<DropDownListData>();
        }

        public static List<DropDownListData> PermissionGroupView(int WallPostCategoryID)
        {
            // get a list of the Permission Groups
            DataHelper DataHelper = new DataHelper();
            // This is the same as PermissionGroupUse but reads the view-permission link table.
            DataHelper.SQLQuery = "SELECT CAST(W.PermissionGroupID AS VARCHAR(10)) AS DataValue, PG.PermissionGroupName AS DataText FROM WallPostCategoryPermissionGroupView W INNER JOIN PermissionGroup PG ON W.PermissionGroupID = PG.PermissionGroupID " +
                " WHERE W.WallPostCategoryID = @WallPostCategoryID";
            DataHelper.AddParameter("WallPostCategoryID", WallPostCategoryID, SqlDbType.Int);
            return DataHelper.CreateList<DropDownListData>();
        }

    }
}
