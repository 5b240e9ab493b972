/*
 * Backs the theme detail page: the theme record, a record selector over all themes, and an
 * editable grid of the theme's values. Initialise builds the selector, loads the theme by URL
 * record ID, then builds the values grid, which reads the same URL ID itself. A RowCreating
 * handler colours the Value cell for colour items, and SaveThemeDetail writes the theme header
 * back.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Linq;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;

namespace SELDEVEX
{
    public class ThemeDetailViewModel
    {
        #region Templet Methods
        public Grid GridThemeValue { get; set; }
        public ThemeView ThemeView { get; set; }
        public PagePanel PagePanel { get; set; }
        /// <summary>
        /// Selector grid listing every theme by name; choosing one opens Manage/ThemeDetail for
        /// that ThemeID.
        /// </summary>
        public static Grid ThemeDetailRecordSelector()
        {
            PagePanelRecordSelector PagePanelRecordSelector = new PagePanelRecordSelector();
            PagePanelRecordSelector.SQLQuery = @"SELECT ThemeID, ThemeName FROM Theme";

            PagePanelRecordSelector.GridColumn = new GridColumn();
            PagePanelRecordSelector.GridColumn.ColumnName = "ThemeName";
            PagePanelRecordSelector.GridColumn.ColumnID = "ThemeName";
            PagePanelRecordSelector.GridColumn.Width = 9;

            PagePanelRecordSelector.URL = "Manage/ThemeDetail";
            PagePanelRecordSelector.DataListName = "ThemeView";
            PagePanelRecordSelector.PrimaryKeyColumn = "ThemeID";
            PagePanelRecordSelector.MethodController = "Manage";
            PagePanelRecordSelector.MethodLoad = "ThemeDetailRecordSelector";

            PagePanelRecordSelector.GenerateGrid<ThemeView>();
            return PagePanelRecordSelector.RecordSelectorGrid;
        }

        /// <summary>
        /// PagePanel is created here rather than in a constructor, so it is null until Initialise
        /// runs.
        /// </summary>
        public void Initialise()
        {
            PagePanel = new PagePanel();
            PagePanelRecordSelector PagePanelRecordSelector = new PagePanelRecordSelector();
            PagePanelRecordSelector.RecordSelectorGrid = ThemeDetailRecordSelector();
            PagePanel.PagePanelRecordSelectors = new List<PagePanelRecordSelector>();
            PagePanel.PagePanelRecordSelectors.Add(PagePanelRecordSelector);

            DataHelper DataHelper = new DataHelper();
            DataHelper.SQLQuery = @"SELECT * FROM Theme WHERE ThemeID = @ThemeID";
            DataHelper.AddParameter("ThemeID", URLHelper.RecordID(), SqlDbType.Char);
            ThemeView = DataHelper.CreateRecord<ThemeView>();


            // The values grid is built after the theme loads, but it takes its ThemeID from the
            // URL rather than from ThemeView.
            GridThemeValue = CreateGridThemeValue();
        }
        public static Grid CreateGridThemeValue()
        {
            List<GridColumn> _gridColumns = new List<GridColumn>();
            _gridColumns.Add(new GridColumn { ColumnID = "ThemeItemCode", ColumnName = "Code", Width = 2 });
            _gridColumns.Add(new GridColumn { ColumnID = "ThemeItemName", ColumnName = "Name", Width = 3 });
            _gridColumns.Add(new GridColumn { ColumnID = "ThemeItemDescription", ColumnName = "Description", Width = 4 });
            _gridColumns.Add(new GridColumn { ColumnID = "ThemeValue", ColumnName = "Value", Width = 2 });
            // ThemeTypeName is in the column set with zero width, so it takes no layout share.
            _gridColumns.Add(new GridColumn { ColumnID = "ThemeTypeName", ColumnName = "ThemeTypeName", Width = 0 });

            List<GridButton> _gridButtons = new List<GridButton>();

            DataHelper _dataHelper = new DataHelper();
            _dataHelper.SQLQuery = @"SELECT ThemeName FROM Theme WHERE ThemeID = @ThemeID";
            _dataHelper.AddParameter("ThemeID", URLHelper.RecordID(), System.Data.SqlDbType.Int);
            // The popup edit button is added only when the theme's name is not exactly "Default",
            // so that theme's values cannot be opened for editing from this grid.
            if (_dataHelper.ExecuteScalar() != "Default")
            {
                _gridButtons.Add(new GridButton { ButtonType = GridButton.buttonType.Popup, CommandName = "Popup", URL = "~/Views/Manage/ThemeValueGridDetail.cshtml" });
            }
            
            GridSort _gridSort = new GridSort();
            Grid _grid = new Grid();
            _grid.AddNewPopUpFile = "~/Views/Manage/ThemeValueGridDetail.cshtml";
            _grid.HasPager = true;
            _grid.HasAddNewButton = false;
            _grid.GridButtonWidth = "1";
            _grid.HasExportPDFButton = true;
            _grid.HasExportExcelButton = true;
            _grid.IsEditable = true;
            _grid.IsSelectable = false;
            _grid.Title = "Theme Values";
            _grid.ID = "GridThemeValue";
            _grid.DataListName = "vThemeValueView";
            _grid.PrimaryKeyColumn = "ThemeValueID";
            _grid.MethodController = "Manage";
            _grid.MethodLoad = "GridThemeValue";
            // The single ThemeID parameter serves both the load and the save queries below,
            // limiting both to the theme in the URL.
            _grid.SQLQueryParameters = new List<QueryParameter>();
            _grid.SQLQueryParameters.Add(new QueryParameter()
            {
                Tag = "ThemeID",
                ReplaceValue = URLHelper.RecordID(),
                DataType = SqlDbType.Int
            });
            _grid.SQLQueryLoad = @"SELECT * 
                            FROM vThemeValue 
                            WHERE ThemeID = @ThemeID
                            ORDER BY ThemeItemID";
            _grid.SQLQuerySave = @"SELECT * FROM ThemeValue WHERE ThemeID = @ThemeID";

            _grid.GridColumns = _gridColumns;
            _grid.GridButtons = _gridButtons;
            // The RowCreating handler runs per row and restyles the shared Value column before
            // that row is drawn.
            _grid.RowCreating += GridThemeValue_RowCreating;

            _grid.InitialiseGrid<vThemeValueView>();
            return _grid;
        }
        /// <summary>
        /// Colour items get an inline background of their own value; for example, "#FF0000" gives
        /// "background-color:#FF0000". Other items clear the style. Clearing matters because the
        /// grid's column objects are shared across rows, so a colour would otherwise carry into the
        /// next rows.
        /// </summary>
        private static void GridThemeValue_RowCreating(ref Grid grid, ref baseView Row)
        {
            vThemeValueView _vThemeValueView = (vThemeValueView)Row;
            // ThemeItemType.Colour.ToString() yields "Colour", so the match is against that exact
            // item type name.
            if (_vThemeValueView.ThemeItemTypeName == ThemeItemType.Colour.ToString())
            {
                foreach (GridColumn _gridColumn in grid.GridColumns.Where(a => a.ColumnID == "ThemeValue"))
                {
                    _gridColumn.Style = "background-color:" + _vThemeValueView.ThemeValue;
                }
            }
            else
            {
                foreach (GridColumn _gridColumn in grid.GridColumns.Where(a => a.ColumnID == "ThemeValue"))
                {
                    _gridColumn.Style = string.Empty;
                }
            }
        }
        /// <summary>
        /// With a null ThemeName, the column list leaves out ThemeName and ThemeDescription, so
        /// UpdateTable keeps their stored values. Otherwise both are written. A failure is caught
        /// and returned as a danger message with the exception text.
        /// </summary>
        public static MessageViewer SaveThemeDetail(ThemeView ThemeView)
        {
            DataHelper DataHelper = new DataHelper();
            if (ThemeView.ThemeName == null)
            {
                DataHelper.SQLQuery = @"SELECT ThemeID, ThemeIsDefault, CreatedBy, CreatedDate, LastModifiedBy, LastModifiedDate FROM Theme WHERE ThemeID = @ThemeID";
            }
            else
            {
                DataHelper.SQLQuery = @"SELECT ThemeID, ThemeName, ThemeDescription, ThemeIsDefault, CreatedBy, CreatedDate, LastModifiedBy, LastModifiedDate FROM Theme WHERE ThemeID = @ThemeID";
            }
            DataHelper.AddParameter("ThemeID", ThemeView.ThemeID, System.Data.SqlDbType.Int);
            MessageViewer MessageViewer = new MessageViewer();
            try
            {
                DataHelper.UpdateTable(ThemeView, "ThemeID");
                MessageViewer.MessageText = "The Theme Details Saved Successfully";
                MessageViewer.MessageType = SELDEVEX.MessageViewer.messageType.success;
            }
            catch (Exception ex)
            {
                MessageViewer.MessageText = "The Theme Details were not successfully saved: " + ex.Message;
                MessageViewer.MessageType = SELDEVEX.MessageViewer.messageType.danger;
            }
            return MessageViewer;
        }
        
        #endregion

        #region Private Variables
        /// <summary>
        /// Colour is 1 and Text follows as 2; only the Colour name is compared in
        /// GridThemeValue_RowCreating.
        /// </summary>
        public enum ThemeItemType
        {
            Colour = 1,
            Text
        }
        #endregion
    }
}
