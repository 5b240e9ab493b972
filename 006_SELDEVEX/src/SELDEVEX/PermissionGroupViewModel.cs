/*
 * Builds the permission group list page: one tab per group type read from PermissionGroupType, and
 * a grid of the groups of one type that can be added, edited, deleted or opened in detail.
 * Initialise must call CreateTabs before building the grid, because CreateTabs sets
 * PermissionGroupType to the first tab's type. The type travels with the grid as its
 * HiddenVariables string, and PreSave copies it back onto each saved row, so new groups take the
 * type of the grid they were added from.
 */
using System.Collections.Generic;
using System.Data;
using System.Linq;

namespace SELDEVEX
{
    public class PermissionGroupViewModel
    {
        public Grid GridPermissionGroup { get; set; }
        public PagePanel PagePanel { get; set; }
        public List<PermissionGroupTypeView> TabPermissionGroupType { get; set; }

        /// <summary>
        /// Set by CreateTabs; decides which groups the grid loads.
        /// </summary>
        public Permission.PermissionGroupType PermissionGroupType { get; set; }

        public void Initialise()
        {
            PagePanel = new PagePanel();
            CreateTabs();
            GridPermissionGroup = CreatePermissionGroupGrid(PermissionGroupType);
        }

        /// <summary>
        /// Filters on the type's integer value; for example, a type whose enum value is 2 loads
        /// rows with PermissionGroupTypeID 2 and stores HiddenVariables as "2".
        /// </summary>
        [Permission(Permission.PermissionCategory.Page, Permission.PermissionType.Edit, "Permission Group")]
        public static Grid CreatePermissionGroupGrid(Permission.PermissionGroupType PermissionGroupType)
        {
            List<GridColumn> GridColumns = new List<GridColumn>
            {
                new GridColumn() { ColumnID = nameof(PermissionGroupView.PermissionGroupName), ColumnName = "Permission Group Name", Tooltip = "The name of the permission group", Width = 11 },
            };

            List<GridButton> GridButtons = new List<GridButton>
            {
                new GridButton() { ButtonType = GridButton.buttonType.Delete , CommandName = "Delete"},
                new GridButton() { ButtonType = GridButton.buttonType.Link , CommandName = "Link", URL = "Account/PermissionGroupDetail", ButtonClass = "glyphicon-option-horizontal", ToolTip = "Click to see more details of user"},
            };

            Grid gf = new Grid
            {
                HasAddNewButton = true,
                AddNewPopUpFile = "~/Views/Account/PermissionGroupGridDetail.cshtml",
                AddNewDetailsURL= "Account/PermissionGroupDetail",
                HasFilter = true,
                HasPager = true,
                HasExportPDFButton = true,
                HasExportExcelButton = true,
                IsEditable = true,
                GridButtonWidth = "1",
                Title = "Permission Groups",
                ID = "GridPermissionGroup",
                DataListName = nameof(PermissionGroupView),
                PrimaryKeyColumn = nameof(PermissionGroupView.PermissionGroupID),
                MethodController = "Account",
                MethodLoad = "GridPermissionGroup",
                HiddenVariables = ((int)PermissionGroupType).ToString(),
                SQLQueryLoad = "SELECT * FROM PermissionGroup WHERE PermissionGroupTypeID = @PermissionGroupTypeID",
                SQLQueryParameters = new List<QueryParameter>()
                {
                     new QueryParameter { Tag = "@PermissionGroupTypeID" , ReplaceValue = ((int)PermissionGroupType).ToString() , DataType = SqlDbType.Int},
                },
                SQLQuerySave = "SELECT * FROM PermissionGroup",
                GridColumns = GridColumns,
                GridButtons = GridButtons,
            };
            // The handler is attached before InitialiseGrid here, unlike the dashboard add grid on
            // the detail page.
            gf.PreSave += GridPermissionGroup_PreSave;
            gf.InitialiseGrid<PermissionGroupView>();
            return gf;
        }

        /// <summary>
        /// Parses HiddenVariables back to an int for every saved row, replacing whatever type the
        /// row held. int.Parse throws if the value is not a number.
        /// </summary>
        private static void GridPermissionGroup_PreSave(ref Grid grid, baseView row, ref bool ContinueSave)
        {
            ((PermissionGroupView)row).PermissionGroupTypeID = int.Parse(grid.HiddenVariables);
        }

        /// <summary>
        /// Tabs are ordered by PermissionGroupTypeID, so the first tab has the lowest ID. First()
        /// throws if the table has no rows.
        /// </summary>
        private void CreateTabs()
        {
            DataHelper dataHelper = new DataHelper();
            dataHelper.SQLQuery = "SELECT * FROM PermissionGroupType ORDER BY PermissionGroupTypeID";
            TabPermissionGroupType = dataHelper.CreateList<PermissionGroupTypeView>();
            PermissionGroupType = TabPermissionGroupType.First().GetPermissionGroupType();
        }
    }
}
