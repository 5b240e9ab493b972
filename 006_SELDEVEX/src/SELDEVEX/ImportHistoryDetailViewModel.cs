/*
 * Backs the detail page for one import history run. Initialise loads the run named by the URL
 * record ID, adds a record selector over all runs, and builds a read-only grid of that run's row
 * errors. Both the record query and the error grid's parameter read the same URL record ID, so
 * they always refer to the same run.
 */
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;

namespace SELDEVEX
{
    public class ImportHistoryDetailViewModel
    {
        public PagePanel PagePanel { get; set; }
        public vImportHistory vImportHistory { get; set; }
        public Grid GridImportHistoryError { get; set; }
        /// <summary>
        /// Only PagePanel is created here; vImportHistory and the error grid stay null until
        /// Initialise runs.
        /// </summary>
        public ImportHistoryDetailViewModel()
        {
            PagePanel = new PagePanel();
        }

        public void Initialise()
        {
            DataHelper DataHelper = new DataHelper();
            DataHelper.SQLQuery = @"SELECT * FROM vImportHistory WHERE ImportHistoryID = @ImportHistoryID";
            DataHelper.AddParameter("ImportHistoryID", URLHelper.RecordID(), SqlDbType.Int);
            vImportHistory = DataHelper.CreateRecord<vImportHistory>();

            PagePanelRecordSelector PagePanelRecordSelector = new PagePanelRecordSelector();
            PagePanelRecordSelector.RecordSelectorGrid = ImportHistoryDetailViewModel.DetailRecordSelector();
            PagePanel.PagePanelRecordSelectors = new List<PagePanelRecordSelector>();
            PagePanel.PagePanelRecordSelectors.Add(PagePanelRecordSelector);

            // The error grid is built last; it reads the record ID from the URL itself rather than
            // from the loaded record.
            GridImportHistoryError = CreateGridImportHistoryError();
        }

        /// <summary>
        /// Read-only, button-free grid of the errors for one import run, ordered by the failing
        /// source row number. Its ImportHistoryID parameter is the URL record ID.
        /// </summary>
        public static Grid CreateGridImportHistoryError()
        {
            List<GridColumn> _gridColumns = new List<GridColumn>();
            _gridColumns.Add(new GridColumn { ColumnID = "ErrorMessage", ColumnName = "Error Message", Width = 4 });
            // ProblemRecordNumber is the row position in the source data, so the ORDER BY below
            // lists errors in source order.
            _gridColumns.Add(new GridColumn { ColumnID = "ProblemRecordNumber", ColumnName = "Problem Row", Tooltip = "The row number in the source datasource which caused the import to fail.", Width = 2 });
            _gridColumns.Add(new GridColumn { ColumnID = "ProblemRecordInformation", ColumnName = "Row Details", Tooltip = "Details about the row which failed to import", Width = 5 });
            
            // The list is left empty on purpose here: no delete, popup or link buttons are offered
            // for error rows.
            List<GridButton> _gridButtons = new List<GridButton>();

            GridSort _gridSort = new GridSort();
            Grid _grid = new Grid();
            _grid.HasAddNewButton = false;
            _grid.HasFilter = true;
            _grid.HasPager = true;
            _grid.HasExportPDFButton = true;
            _grid.HasExportExcelButton = true;
            _grid.IsEditable = false;
            _grid.GridButtonWidth = "1";
            _grid.Title = "Import History Errors";
            _grid.ID = "GridImportHistoryError";
            _grid.DataListName = "ImportHistoryErrorView";
            _grid.PrimaryKeyColumn = "ImportHistoryErrorID";
            _grid.MethodController = "Manage";
            _grid.MethodLoad = "GridImportHistoryError";
            _grid.SQLQueryLoad = @"SELECT * FROM ImportHistoryError WHERE ImportHistoryID = @ImportHistoryID ORDER BY ProblemRecordNumber";
            _grid.SQLQueryParameters = new List<QueryParameter>() {
                new QueryParameter { Tag = "ImportHistoryID", ReplaceValue = URLHelper.RecordID(), DataType = SqlDbType.Int }
            };
            _grid.GridColumns = _gridColumns;
            _grid.GridButtons = _gridButtons;

            _grid.InitialiseGrid<ImportHistoryError>();

            return _grid;
        }
        public static Grid DetailRecordSelector()
        {
            PagePanelRecordSelector PagePanelRecordSelector = new PagePanelRecordSelector();
            // Each run is shown as its import type description and start time cast to text, for
            // example "Customers; Jan  1 2024 10:00AM".
            PagePanelRecordSelector.SQLQuery = @"SELECT ImportHistoryID, ImportTypeDescription + '; ' + CAST(ImportStartTime AS Varchar(20)) AS RecordSelectorDescription FROM vImportHistory";

            PagePanelRecordSelector.GridColumn = new GridColumn();
            PagePanelRecordSelector.GridColumn.ColumnName = "Import History";
            PagePanelRecordSelector.GridColumn.ColumnID = "RecordSelectorDescription";
            PagePanelRecordSelector.GridColumn.Width = 9;

            PagePanelRecordSelector.URL = "Manage/ImportHistoryDetail";
            PagePanelRecordSelector.DataListName = "vImportHistory";
            PagePanelRecordSelector.PrimaryKeyColumn = "ImportHistoryID";
            PagePanelRecordSelector.MethodController = "Manage";
            PagePanelRecordSelector.MethodLoad = "ImportHistoryDetailRecordSelector";

            // Generates the selector grid typed to vImportHistory; the caller takes
            // RecordSelectorGrid from the selector after this call.
            PagePanelRecordSelector.GenerateGrid<vImportHistory>();
            return PagePanelRecordSelector.RecordSelectorGrid;
        }
    }
}
