/*
 * Assembles the detail page for one permission group: the group record, three grids for its users,
 * permissions and dashboard permissions, and a record selector for moving between groups. Each of
 * the three grids carries a GridSelect whose add grid loads with the same group ID and saves
 * against the same PermissionGroupID-filtered table as its parent grid. Each add grid's
 * ForeignKeyColumn names the item ID that links a listed row to the group. The group ID comes from
 * the current request, either through RecordID() or by parsing the RecordID request value, so the
 * builders work only while a request for one group is being handled. SavePermissionDetail writes
 * the edited group record back and turns any error into a message.
 */
using System.Collections.Generic;
using System.Data;
using System.Web;
using static SELDEVEX.URLHelper;

namespace SELDEVEX
{
    public class PermissionGroupDetailViewModel
    {
        public PermissionGroupView PermissionGroupView { get; set; }
        public MessageViewer MessageViewer { get; set; }
        public Grid GridPermissionGroupPermission { get; set; }
        public Grid GridPermissionGroupPermissionDashboard { get; set; }
        public Grid GridPermissionGroupUser { get; set; }
        public PagePanel PagePanel { get; set; }

        /// <summary>
        /// Loads the group record by ID first; the grid builders do not use PermissionGroupView and
        /// read the same ID from the request themselves.
        /// </summary>
        public void Initialise()
        {
            DataHelper dataHelper = new DataHelper();
            dataHelper.SQLQuery = "SELECT * FROM PermissionGroup WHERE PermissionGroupID = @PermissionGroupID";
            // The ID is passed as a typed Int parameter rather than joined into the SQL text.
            dataHelper.AddParameter("PermissionGroupID", RecordID(), SqlDbType.Int);
            PermissionGroupView = dataHelper.CreateRecord<PermissionGroupView>();
            GridPermissionGroupUser = CreateGridUserPermissionGroup();
            GridPermissionGroupPermission = CreateGridPermissionGroupPermission();
            GridPermissionGroupPermissionDashboard = CreateGridPermissionGroupPermissionDashboard();
            // PagePanel is replaced on every call, so selectors from an earlier call are dropped.
            PagePanel = new PagePanel();

            // This wrapper only holds the grid returned by PermissionGroupDetailRecordSelector,
            // which builds and discards a selector object of its own.
            PagePanelRecordSelector pagePanelRecordSelector = new PagePanelRecordSelector();
            pagePanelRecordSelector.RecordSelectorGrid = PermissionGroupDetailRecordSelector();
            PagePanel.PagePanelRecordSelectors = new List<PagePanelRecordSelector>();
            PagePanel.PagePanelRecordSelectors.Add(pagePanelRecordSelector);
        }

        /// <summary>
        /// Lists every permission group by name, with no filter on group type, and links each one
        /// to Account/PermissionGroupDetail. Only RecordSelectorGrid is returned, read after
        /// GenerateGrid&lt;PermissionGroupView&gt; has run on the settings above.
        /// </summary>
        public Grid PermissionGroupDetailRecordSelector()
        {
            PagePanelRecordSelector pagePanelRecordSelector = new PagePanelRecordSelector()
            {
                SQLQuery = "SELECT PermissionGroupID, PermissionGroupName FROM PermissionGroup"
            };

            pagePanelRecordSelector.GridColumn = new GridColumn() { ColumnName = "Permission Group", ColumnID = "PermissionGroupName", Width = 9 };
            pagePanelRecordSelector.URL = "Account/PermissionGroupDetail";
            pagePanelRecordSelector.DataListName = "PermissionGroupView";
            pagePanelRecordSelector.PrimaryKeyColumn = "PermissionGroupID";
            pagePanelRecordSelector.MethodController = "Account";
            pagePanelRecordSelector.MethodLoad = "PermissionGroupDetailRecordSelector";
            pagePanelRecordSelector.GenerateGrid<PermissionGroupView>();
            return pagePanelRecordSelector.RecordSelectorGrid;
        }

        /// <summary>
        /// Builds the grid of permissions held by the group. It is editable, has one Delete button
        /// per row, and has a select panel holding the add grid from
        /// CreateGridAddPermissionGroupPermission.
        /// </summary>
        public static Grid CreateGridPermissionGroupPermission()
        {
            List<GridColumn> GridColumns = new List<GridColumn>
            {
                new GridColumn() { ColumnID = nameof(vPermissionGroupPermissionView.Products), ColumnName = "Products", Tooltip = "The products where this permission applies e.g. Planning Live, Observation Live", Width = 2 },
                new GridColumn() { ColumnID = nameof(vPermissionGroupPermissionView.PermissionCategory), ColumnName = "Category", Tooltip = "The category of the permission e.g. Page, Process", Width = 2 },
                new GridColumn() { ColumnID = nameof(vPermissionGroupPermissionView.PermissionType), ColumnName = "Type", Tooltip = "The type of the permission e.g. Open, Edit", Width = 2 },
                new GridColumn() { ColumnID = nameof(vPermissionGroupPermissionView.PermissionName), ColumnName = "Name", Tooltip = "The name of the permission", Width = 2 },
                new GridColumn() { ColumnID = nameof(vPermissionGroupPermissionView.Location), ColumnName = "Location", Tooltip = "The website url where the permission applies", Width = 2 },
            };

            // The single row button is Delete; new permissions are added only through the select
            // panel, since HasAddNewButton is false.
            List<GridButton> GridButtons = new List<GridButton>
            {
                new GridButton() { ButtonType = GridButton.buttonType.Delete , CommandName = "Delete"},
            };

            // The load procedure receives the group ID and the string from
            // LicenceKey.ValidLicenceString() as @Products. int.Parse throws if the RecordID
            // request value is missing or not a number. Saves go through this group's
            // PermissionGroupPermission rows, keyed by PermissionGroupPermissionID.
            Grid gf = new Grid
            {
                HasAddNewButton = false,
                HasFilter = true,
                HasPager = true,
                HasExportPDFButton = true,
                HasExportExcelButton = true,
                IsEditable = true,
                IsSelectable = true,
                GridButtonWidth = "1",
                Title = "Permissions",
                ID = "GridPermissionGroupPermission",
                DataListName = "vPermissionGroupPermissionView",
                PrimaryKeyColumn = nameof(vPermissionGroupPermissionView.PermissionGroupPermissionID),
                MethodController = "Account",
                MethodLoad = "GridPermissionGroupPermission",
                SQLQueryLoad = "EXEC spPermissionGroupDetailPermission @PermissionGroupID , @Products",
                SQLQueryParameters = new List<QueryParameter>()
                {
                    new QueryParameter{ Tag = "PermissionGroupID" , ReplaceValue = int.Parse(GetRequestValue(RequestParameter.RecordID)) , DataType = SqlDbType.Int },
                    new QueryParameter{ Tag = "Products" , ReplaceValue = LicenceKey.ValidLicenceString(), DataType = SqlDbType.VarChar }
                },
                SQLQuerySave = "SELECT * FROM PermissionGroupPermission WHERE PermissionGroupID = @PermissionGroupID",
                GridColumns = GridColumns,
                GridButtons = GridButtons,
            };
            GridSelect gridSelect = new GridSelect();
            gridSelect.GridAdd = CreateGridAddPermissionGroupPermission();
            List<GridButton> GridSelectButtons = new List<GridButton>();
            GridSelectButtons.Add(new GridButton() { ButtonType = GridButton.buttonType.Delete, CommandName = "Delete" });
            GridSelectButtons.Add(new GridButton() { ButtonType = GridButton.buttonType.Add, CommandName = "Add" });
            gridSelect.GridButtons = GridSelectButtons;
            // Select is attached before InitialiseGrid so that the grid is initialised with its
            // add grid and its Add/Delete buttons in place.
            gf.Select = gridSelect;
            gf.InitialiseGrid<vPermissionGroupPermissionView>();
            return gf;
        }

        /// <summary>
        /// Add grid for the permission grid. It is read-only and loads from
        /// spPermissionGroupDetailPermissionAdd with the same group ID and licence string as the
        /// parent. ForeignKeyColumn names PermissionID as the link between a listed permission and
        /// a PermissionGroupPermission row.
        /// </summary>
        public static Grid CreateGridAddPermissionGroupPermission()
        {
            List<GridColumn> GridColumns = new List<GridColumn>
            {
                new GridColumn() { ColumnID = nameof(vPermissionGroupPermissionView.Products), ColumnName = "Products", Tooltip = "The products where this permission applies e.g. Planning Live, Observation Live", Width = 2 },
                new GridColumn() { ColumnID = nameof(vPermissionGroupPermissionView.PermissionCategory), ColumnName = "Category", Tooltip = "The category of the permission e.g. Page, Process", Width = 2 },
                new GridColumn() { ColumnID = nameof(vPermissionGroupPermissionView.PermissionType), ColumnName = "Type", Tooltip = "The type of the permission e.g. Open, Edit", Width = 2 },
                new GridColumn() { ColumnID = nameof(vPermissionGroupPermissionView.PermissionName), ColumnName = "Name", Tooltip = "The name of the permission", Width = 3 },
                new GridColumn() { ColumnID = nameof(vPermissionGroupPermissionView.Location), ColumnName = "Location", Tooltip = "The website url where the permission applies", Width = 2 },
            };

            // The empty list leaves rows without buttons; HasAddNewButton is set instead.
            List<GridButton> GridButtons = new List<GridButton>();

            Grid gf = new Grid
            {
                HasAddNewButton = true,
                HasFilter = true,
                HasPager = true,
                GridButtonWidth = "0",
                HasExportPDFButton = true,
                HasExportExcelButton = true,
                IsEditable = false,
                IsSelectable = true,
                Title = "Unassigned Permissions",
                ID = "GridAddPermissionGroupPermission",
                DataListName = "vPermissionGroupPermissionView",
                PrimaryKeyColumn = nameof(vPermissionGroupPermissionView.PermissionGroupPermissionID),
                ForeignKeyColumn = nameof(vPermissionGroupPermissionView.PermissionID),
                MethodController = "Account",
                MethodLoad = "GridAddPermissionGroupPermission",
                SQLQueryLoad = "EXEC spPermissionGroupDetailPermissionAdd @PermissionGroupID , @Products",
                SQLQueryParameters = new List<QueryParameter>()
                {
                    new QueryParameter{ Tag = "PermissionGroupID" , ReplaceValue = int.Parse(GetRequestValue(RequestParameter.RecordID)) , DataType = SqlDbType.Int },
                    new QueryParameter{ Tag = "Products" , ReplaceValue = LicenceKey.ValidLicenceString(), DataType = SqlDbType.VarChar }
                },
                SQLQuerySave = "SELECT * FROM PermissionGroupPermission WHERE PermissionGroupID = @PermissionGroupID",
                GridColumns = GridColumns,
                GridButtons = GridButtons,
            };
            // No PreSave handler is attached here, unlike the dashboard add grid.
            gf.InitialiseGrid<vPermissionGroupPermissionView>();
            return gf;
        }

        /// <summary>
        /// Dashboard permissions come straight from the vDashboardPermissionGroup view filtered by
        /// group. Unlike the permission grids, no licence string is passed. Saves target this
        /// group's DashboardPermissionGroup rows.
        /// </summary>
        public static Grid CreateGridPermissionGroupPermissionDashboard()
        {
            List<GridColumn> GridColumns = new List<GridColumn>
            {
                new GridColumn() { ColumnID = nameof(vDashboardPermissionGroupView.DashboardName), ColumnName = "Dashboard Name", Tooltip = "The Name of the Dashboard", Width = 5 },
                new GridColumn() { ColumnID = nameof(vDashboardPermissionGroupView.PermissionType), ColumnName = "Type", Tooltip = "The type of the permission e.g. Open, Edit", Width = 5 },
            };

            // One Delete button per row, as on the other parent grids.
            List<GridButton> GridButtons = new List<GridButton>()
            {
                new GridButton() { ButtonType = GridButton.buttonType.Delete , CommandName = "Delete"},
            };

            Grid gf = new Grid
            {
                HasAddNewButton = false,
                HasFilter = true,
                HasPager = true,
                HasExportPDFButton = true,
                HasExportExcelButton = true,
                IsEditable = true,
                IsSelectable = true,
                GridButtonWidth = "1",
                Title = "Dashboard Permissions",
                ID = "GridPermissionGroupPermissionDashboard",
                DataListName = "vDashboardPermissionGroupView",
                PrimaryKeyColumn = nameof(vDashboardPermissionGroupView.DashboardPermissionGroupID),
                MethodController = "Account",
                MethodLoad = "GridPermissionGroupPermissionDashboard",

                SQLQueryLoad = "SELECT * FROM vDashboardPermissionGroup WHERE PermissionGroupID = @PermissionGroupID",
                SQLQueryParameters = new List<QueryParameter>
                {
                    new QueryParameter{ Tag = "PermissionGroupID" , ReplaceValue = int.Parse(GetRequestValue(RequestParameter.RecordID)) , DataType = SqlDbType.Int },
                },
                SQLQuerySave = "SELECT * FROM DashboardPermissionGroup WHERE PermissionGroupID = @PermissionGroupID",
                GridColumns = GridColumns,
                GridButtons = GridButtons,
            };
            // Same select panel shape as the permission grid: the add grid plus Delete and Add
            // buttons.
            GridSelect gridSelect = new GridSelect();
            gridSelect.GridAdd = CreateGridAddPermissionGroupPermissionDashboard();
            List<GridButton> GridSelectButtons = new List<GridButton>();
            GridSelectButtons.Add(new GridButton() { ButtonType = GridButton.buttonType.Delete, CommandName = "Delete" });
            GridSelectButtons.Add(new GridButton() { ButtonType = GridButton.buttonType.Add, CommandName = "Add" });
            gridSelect.GridButtons = GridSelectButtons;
            gf.Select = gridSelect;
            gf.InitialiseGrid<vDashboardPermissionGroupView>();
            return gf;
        }

        /// <summary>
        /// Add grid for dashboard permissions. Its procedure receives only the group ID, and
        /// ForeignKeyColumn names DashboardID.
        /// </summary>
        public static Grid CreateGridAddPermissionGroupPermissionDashboard()
        {
            List<GridColumn> GridColumns = new List<GridColumn>
            {
                new GridColumn() { ColumnID = nameof(vDashboardPermissionGroupView.DashboardName), ColumnName = "Dashboard Name", Tooltip = "The Name of the Dashboard", Width = 6 },
                new GridColumn() { ColumnID = nameof(vDashboardPermissionGroupView.PermissionType), ColumnName = "Type", Tooltip = "The type of the permission e.g. Open, Edit", Width = 6 },
            };

            // No row buttons; HasAddNewButton is set instead.
            List<GridButton> GridButtons = new List<GridButton>();

            Grid gf = new Grid
            {
                HasAddNewButton = true,
                HasFilter = true,
                HasPager = true,
                GridButtonWidth = "0",
                HasExportPDFButton = true,
                HasExportExcelButton = true,
                IsEditable = false,
                IsSelectable = true,
                Title = "Unassigned Permissions",
                ID = "GridAddPermissionGroupPermissionDashboard",
                DataListName = "vDashboardPermissionGroupView",
                PrimaryKeyColumn = nameof(vDashboardPermissionGroupView.DashboardPermissionGroupID),
                ForeignKeyColumn = nameof(vDashboardPermissionGroupView.DashboardID),
                MethodController = "Account",
                MethodLoad = "GridAddPermissionGroupPermissionDashboard",
                SQLQueryLoad = "EXEC spPermissionGroupDetailPermissionDashboardAdd @PermissionGroupID",
                SQLQueryParameters = new List<QueryParameter>
                {
                    new QueryParameter{ Tag = "PermissionGroupID" , ReplaceValue = int.Parse(GetRequestValue(RequestParameter.RecordID)) , DataType = SqlDbType.Int },
                },
                SQLQuerySave = "SELECT * FROM DashboardPermissionGroup WHERE PermissionGroupID = @PermissionGroupID",
                GridColumns = GridColumns,
                GridButtons = GridButtons,
            };
            gf.InitialiseGrid<vDashboardPermissionGroupView>();
            // The handler is attached after InitialiseGrid, so it fires only for PreSave events
            // raised from then on.
            gf.PreSave += GridAddPermissionGroupPermissionDashboard_PreSave;
            return gf;
        }

        /// <summary>
        /// Removes every "Open" and "Edit" substring from DashboardID before the row is saved; for
        /// example, 7Open and 7Edit both become 7. ContinueSave is never changed, so this handler
        /// never stops a save.
        /// </summary>
        private static void GridAddPermissionGroupPermissionDashboard_PreSave(ref Grid grid, baseView row, ref bool ContinueSave)
        {
            ((vDashboardPermissionGroupView)row).DashboardID = ((vDashboardPermissionGroupView)row).DashboardID.Replace("Open", string.Empty).Replace("Edit", string.Empty);
        }

        /// <summary>
        /// Lists the group's users from vPermissionGroupUser, with one Delete button per row and a
        /// select panel holding the unassigned-users grid. The group ID comes from RecordID()
        /// directly, not from int.Parse on the request value.
        /// </summary>
        public static Grid CreateGridUserPermissionGroup()
        {
            List<GridColumn> GridColumns = new List<GridColumn>
            {
                new GridColumn() { ColumnID = nameof(vPermissionGroupUser.UserName), ColumnName = "User Name", Tooltip = "This is the name which the user logs into the system with", Width = 2 },
                new GridColumn() { ColumnID = nameof(vPermissionGroupUser.Title), ColumnName = "Title", Tooltip = "The title of the user", Width = 1 },
                new GridColumn() { ColumnID = nameof(vPermissionGroupUser.Forenames), ColumnName = "Forenames", Tooltip = "The forenames of the user", Width = 1 },
                new GridColumn() { ColumnID = nameof(vPermissionGroupUser.Surname), ColumnName = "Surname", Tooltip = "The surname of the user", Width = 1 },
                new GridColumn() { ColumnID = nameof(vPermissionGroupUser.EmailAddress), ColumnName = "Email Address", Tooltip = "The email address of the user", Width = 2 },
                new GridColumn() { ColumnID = nameof(vPermissionGroupUser.MobileTelephone), ColumnName = "Mobile Telephone", Tooltip = "The mobile number of the user", Width = 2 },
                new GridColumn() { ColumnID = nameof(vPermissionGroupUser.Enabled), ColumnName = "Enabled", Tooltip = "A flag to say whether the user can login to the system", Width = 1 },
            };

            // The command name is taken from the commandName enum with nameof, so it reads
            // "Delete", the same literal used in the other grids.
            List<GridButton> GridButtons = new List<GridButton>
            {
                new GridButton() { ButtonType = GridButton.buttonType.Delete , CommandName = nameof(GridButton.commandName.Delete)},
            };

            Grid gf = new Grid
            {
                HasAddNewButton = false,
                HasFilter = true,
                HasPager = true,
                HasExportPDFButton = true,
                HasExportExcelButton = true,
                IsEditable = true,
                IsSelectable = true,
                GridButtonWidth = "1",
                Title = "Users",
                ID = "GridUserPermissionGroup",
                DataListName = nameof(vPermissionGroupUser),
                PrimaryKeyColumn = nameof(vPermissionGroupUser.PermissionGroupUserID),
                MethodController = "Account",
                MethodLoad = "GridUserPermissionGroup",
                SQLQueryLoad = "SELECT * FROM vPermissionGroupUser WHERE PermissionGroupID = @PermissionGroupID",
                SQLQueryParameters = new List<QueryParameter>()
                {
                     new QueryParameter { Tag = "PermissionGroupID" , ReplaceValue = RecordID() , DataType = SqlDbType.Int},
                },
                SQLQuerySave = "SELECT * FROM PermissionGroupUser WHERE PermissionGroupID = @PermissionGroupID",
                GridColumns = GridColumns,
                GridButtons = GridButtons,
            };
            // Select is attached before InitialiseGrid, as in the other parent grids.
            GridSelect gridSelect = new GridSelect();
            gridSelect.GridAdd = CreateGridAddUserPermissionGroup();
            List<GridButton> GridSelectButtons = new List<GridButton>();
            GridSelectButtons.Add(new GridButton() { ButtonType = GridButton.buttonType.Delete, CommandName = nameof(GridButton.commandName.Delete) });
            GridSelectButtons.Add(new GridButton() { ButtonType = GridButton.buttonType.Add, CommandName = "Add" });
            gridSelect.GridButtons = GridSelectButtons;
            gf.Select = gridSelect;
            gf.InitialiseGrid<vPermissionGroupUser>();
            return gf;
        }

        public static Grid CreateGridAddUserPermissionGroup()
        {
            List<GridColumn> GridColumns = new List<GridColumn>
            {
                new GridColumn() { ColumnID = nameof(vPermissionGroupUser.UserName), ColumnName = "User Name", Tooltip = "This is the name which the user logs into the system with", Width = 2 },
                new GridColumn() { ColumnID = nameof(vPermissionGroupUser.Title), ColumnName = "Title", Tooltip = "The title of the user", Width = 2 },
                new GridColumn() { ColumnID = nameof(vPermissionGroupUser.Forenames), ColumnName = "Forenames", Tooltip = "The forenames of the user", Width = 2 },
                new GridColumn() { ColumnID = nameof(vPermissionGroupUser.Surname), ColumnName = "Surname", Tooltip = "The surname of the user", Width = 2 },
                new GridColumn() { ColumnID = nameof(vPermissionGroupUser.EmailAddress), ColumnName = "Email Address", Tooltip = "The email address of the user", Width = 2 },
            };

            // The empty list means rows have no buttons, although GridButtonWidth is still "1".
            List<GridButton> GridButtons = new List<GridButton>();

            // ForeignKeyColumn is UserID, the key the load query returns, while PrimaryKeyColumn
            // is PermissionGroupUserID from the save table.
            Grid gf = new Grid
            {
                HasAddNewButton = true,
                HasFilter = true,
                HasPager = true,
                GridButtonWidth = "1",
                HasExportPDFButton = true,
                HasExportExcelButton = true,
                IsEditable = false,
                IsSelectable = true,
                Title = "Unassigned Users",
                ID = "GridAddUserPermissionGroup",
                DataListName = nameof(vPermissionGroupUser),
                PrimaryKeyColumn = nameof(vPermissionGroupUser.PermissionGroupUserID),
                ForeignKeyColumn = nameof(vPermissionGroupUser.UserID),
                MethodController = "Account",
                MethodLoad = "GridAddUserPermissionGroup",
                SQLQueryLoad = "SELECT UserID, UserName, Title, Forenames, Surname, EmailAddress, MobileTelephone, [Enabled] " +
                                "FROM [User] " +
                                "WHERE UserID NOT IN (SELECT UserID FROM PermissionGroupUser WHERE PermissionGroupID = @PermissionGroupID) "+ 
                                "AND PermissionGroupTypeID = (SELECT PermissionGroupTypeID FROM PermissionGroup WHERE PermissionGroupID = @PermissionGroupID) ",
                SQLQueryParameters = new List<QueryParameter>()
                {
                     new QueryParameter { Tag = "PermissionGroupID" , ReplaceValue = RecordID() , DataType = SqlDbType.Int},
                },
                SQLQuerySave = "SELECT * FROM PermissionGroupUser WHERE PermissionGroupID = @PermissionGroupID",
                GridColumns = GridColumns,
                GridButtons = GridButtons,
            };
            gf.InitialiseGrid<vPermissionGroupUser>();
            return gf;
        }

        /// <summary>
        /// Writes the edited group back through UpdateTable, which receives a query naming four
        /// PermissionGroup columns and PermissionGroupID as the key column.
        /// </summary>
        public static MessageViewer SavePermissionDetail(PermissionGroupDetailViewModel model)
        {
            MessageViewer messageViewer = new MessageViewer();

            try
            {
                DataHelper dataHelper = new DataHelper();
                dataHelper.SQLQuery = "SELECT PermissionGroupID, PermissionGroupName, LastModifiedDate, LastModifiedBy FROM PermissionGroup";
                dataHelper.UpdateTable(model.PermissionGroupView, nameof(PermissionGroupView.PermissionGroupID));
                messageViewer.MessageType = MessageViewer.messageType.success;
                messageViewer.MessageText = "The Permission Group Details have been saved successfully";
            }
            catch (System.Exception ex)
            {
                // Any exception becomes a danger message showing only the exception text.
                messageViewer.MessageType = MessageViewer.messageType.danger;
                messageViewer.MessageText = ex.Message;
            }
            // The caller always gets a message, success or danger; nothing is rethrown.
            return messageViewer;
        }
    }
}
