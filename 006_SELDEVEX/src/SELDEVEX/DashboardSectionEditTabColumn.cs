/*
 * Builds the editable grid that lists a dashboard section's column definitions, loaded from
 * DashboardSectionColumn in ColumnOrder. Initialise stores the ID and builds the grid through the
 * static CreateGridColumn. That method defines the grid columns and row buttons, points loading at
 * the Reporting controller's GridDashboardSectionEditTabColumn action, and calls InitialiseGrid
 * last.
 */
using System.Collections.Generic;
using System.Web;

namespace SELDEVEX
{
    public class DashboardSectionEditTabColumn
    {
        public int DashboardSectionID { get; set; }
        public Grid GridColumn { get; set; }

        public void Initialise(int DashboardSectionID)
        {
            this.DashboardSectionID = DashboardSectionID;
            this.GridColumn = DashboardSectionEditTabColumn.CreateGridColumn(DashboardSectionID);
        }

        public static Grid CreateGridColumn(int DashboardSectionID)
        {
            List<GridColumn> GridColumnColumns = new List<GridColumn>();
            // ColumnID is the only grid column without CanDirectlySaveOnGrid set; the other five
            // have it set to true.
            GridColumnColumns.Add(new GridColumn { ColumnID = "ColumnID", ColumnName = "ColumnID", Width = 2 });
            GridColumnColumns.Add(new GridColumn { ColumnID = "ColumnName", ColumnName = "Name", Width = 3, CanDirectlySaveOnGrid = true});
            GridColumnColumns.Add(new GridColumn { ColumnID = "ColumnDescription", ColumnName = "Description", Width = 3, CanDirectlySaveOnGrid = true });
            GridColumnColumns.Add(new GridColumn { ColumnID = "ColumnColour", ColumnName = "Colour", Width = 3, CanDirectlySaveOnGrid = true });
            GridColumnColumns.Add(new GridColumn { ColumnID = "ColumnOrder", ColumnName = "Order", Width = 1, CanDirectlySaveOnGrid = true });
            GridColumnColumns.Add(new GridColumn { ColumnID = "ColumnWidth", ColumnName = "Width", Width = 1, CanDirectlySaveOnGrid = true });

            List<GridButton> GridColumnButtons = new List<GridButton>();
            // One command button handles reordering, and one popup button opens the same detail
            // view that is named as AddNewPopUpFile.
            GridColumnButtons.Add(new GridButton { ButtonType = GridButton.buttonType.Command, CommandName = "Reorder", ButtonClass = "glyphicon-resize-vertical", ToolTip = "Reorder Columns" });
            GridColumnButtons.Add(new GridButton { ButtonType = GridButton.buttonType.Popup, CommandName = "Popup", URL = "~/Views/Reporting/DashboardSectionColumnGridDetail.cshtml" });

            // HiddenVariables and the Int query parameter both carry the section ID; the parameter
            // fills @DashboardSectionID in SQLQueryLoad.
            Grid GridColumn = new Grid
            {
                HasAddNewButton = false,
                AddNewPopUpFile = "~/Views/Reporting/DashboardSectionColumnGridDetail.cshtml",
                HasFilter = true,
                PagerRowsPerPage = 500,
                HasPager = false,
                HasExportPDFButton = true,
                HasExportExcelButton = true,
                IsEditable = true,
                HasSaveDirectlyOnGrid = true,
                InPopup = true,
                Title = "Columns",
                ID = "GridDashboardSectionEditTabColumn",
                HiddenVariables = DashboardSectionID.ToString(),
                DataListName = "DashboardSectionColumnView",
                PrimaryKeyColumn = "DashboardSectionColumnID",
                MethodController = "Reporting",
                MethodLoad = "GridDashboardSectionEditTabColumn",
                SQLQueryLoad = "SELECT * FROM DashboardSectionColumn WHERE DashboardSectionID = @DashboardSectionID ORDER BY ColumnOrder",
                SQLQueryParameters =  new List<SELDEVEX.QueryParameter>() { new QueryParameter { Tag = "DashboardSectionID", ReplaceValue = DashboardSectionID, DataType = System.Data.SqlDbType.Int } },
                GridColumns = GridColumnColumns,
                GridButtons = GridColumnButtons
            };
            // InitialiseGrid is called only after every property above is set, so it works from
            // the finished configuration, typed to DashboardSectionColumnView.
            GridColumn.InitialiseGrid<DashboardSectionColumnView>();

            return GridColumn;
        }
    }
}
