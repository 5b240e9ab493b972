/*
 * Builds a read-only, paged, single-column grid over a caller-supplied query, with a link button
 * on each row for moving between records. Set the properties first, then call GenerateGrid<T>. It
 * builds the grid, and on GET requests it moves the pager to the page that holds the record named
 * in the URL. GenerateToolTip reads RecordSelectorGrid, so it works only after GenerateGrid has
 * run.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Web;


namespace SELDEVEX
{
    public class PagePanelRecordSelector
    {
        public string SQLQuery { get; set; }

        public GridColumn GridColumn { get; set; }

        public string URL { get; set; }

        public string DataListName { get; set; }

        public string PrimaryKeyColumn { get; set; }

        public string MethodController { get; set; }

        public string MethodLoad { get; set; }

        public Grid RecordSelectorGrid { get; set; }

        public GridButton AdditionalButton { get; set; }

        public Dictionary<string, string> ExtraLinkParameters { get; set; }

        public List<QueryParameter> SQLQueryParameters { get; set; }

        bool _HasToolTip;

        /// <summary>
        /// This is the title of the panel.
        /// </summary>
        string _GridTitle = "Record Navigator";
        public string GridTitle
        {
            get { return _GridTitle; }
            set { _GridTitle = value; }
        }

        /// <summary>
        /// This is the currently selected record id. 
        /// </summary>
        private string _RecordID = URLHelper.RecordID();
        public string RecordID
        {
            get { return _RecordID; }
            set { _RecordID = value; }
        }

        /// <summary>
        /// This option will automatically navigate to the page the currently selected record is on 
        /// by setting the current page number
        /// </summary>
        private bool _NavigateToGridPage = true;
        public bool NavigateToGridPage
        {
            get { return _NavigateToGridPage; }
            set { _NavigateToGridPage = value; }
        }

        /// <summary>
        /// This option will show a tooltip if the cursor hovers over a record.
        /// </summary>
        public bool HasToolTip
        {
            get { return _HasToolTip; }
            set { _HasToolTip = value; }
        }

        public bool _IsExpanded = true;
        public bool IsExpanded
        {
            get { return _IsExpanded; }
            set { _IsExpanded = value; }
        }

        public string EncryptPassphrase { get; set; } = "YOUR_ENCRYPT_PASSPHRASE";
        public bool EncrpytRecordID { get; set; }


        /// <summary>
        /// This is the function that generates a new grid that can be used on any page.
        /// </summary>
        public void GenerateGrid<T>() where T : baseView
        {
            List<GridButton> GridButtons = new List<GridButton>();
            // The link button carries the target URL, the extra query parameters and the record ID
            // encryption settings.
            GridButtons.Add(new GridButton { ButtonType = GridButton.buttonType.Link, CommandName = "Link", URL = this.URL, ToolTip = "Click to show record", ButtonClass = "glyphicon-option-horizontal PaddingReduced-LeftRight",
                                             ExtraLinkParameters = this.ExtraLinkParameters, EncrpytRecordID = this.EncrpytRecordID, EncryptPassphrase = this.EncryptPassphrase });

            // An optional second button, appended after the link button.
            if (AdditionalButton != null) GridButtons.Add(AdditionalButton);

            List<GridColumn> GridColumns = new List<GridColumn>();
            // The grid shows exactly one column, the one supplied in GridColumn.
            GridColumns.Add(this.GridColumn);

            Grid gridRecordSelector = new Grid();
            gridRecordSelector.HasAddNewButton = false;
            gridRecordSelector.HasPager = true;
            gridRecordSelector.HasFilterDelete = false;
            gridRecordSelector.IsEditable = false;
            gridRecordSelector.PagerRowsPerPage = 10;
            gridRecordSelector.HasExportPDFButton = false;
            gridRecordSelector.HasExportExcelButton = false;
            gridRecordSelector.Title = GridTitle;
            gridRecordSelector.ID = "GridRecordSelector";
            gridRecordSelector.DataListName = DataListName;
            gridRecordSelector.PrimaryKeyColumn = PrimaryKeyColumn;
            gridRecordSelector.MethodController = this.MethodController;
            gridRecordSelector.MethodLoad = this.MethodLoad;
            gridRecordSelector.SQLQueryLoad = SQLQuery;
            gridRecordSelector.SQLQueryParameters = SQLQueryParameters;
            gridRecordSelector.GridButtonWidth = "3";
            gridRecordSelector.GridColumns = GridColumns;
            gridRecordSelector.GridButtons = GridButtons;

            gridRecordSelector.InitialiseGrid<T>();
            // Only GET requests move the pager; posted requests keep the page as the grid set it.
            // The match is made against URLHelper.RecordID() rather than the RecordID property.
            if (HttpContext.Current.Request.RequestType == "GET" && NavigateToGridPage)
            {
                // The page number is the row position, counted from 1, divided by the page size
                // and rounded up: index 23 with 10 rows per page gives ceil(24 / 10) = 3. A record
                // that is not found gives index -1, so the page becomes 0.
                int CurrentPageNumber = (int)Math.Ceiling(((decimal)gridRecordSelector.DataListFilter.FindIndex(a => a.GetType().GetProperty(PrimaryKeyColumn).GetValue(a, null).ToString() == URLHelper.RecordID()) + 1)
                                                                                                   / (decimal)gridRecordSelector.PagerRowsPerPage);
                gridRecordSelector.PagerCurrentPage = CurrentPageNumber;
            }

            // The filter is switched on only when the rows fill more than one page: 25 rows give
            // ceil(2.5) = 3, while 10 rows give 1 and leave the filter as it was.
            if ((int)Math.Ceiling((double)gridRecordSelector.DataListFilter.Count / (double)gridRecordSelector.PagerRowsPerPage) > 1)
            {
                gridRecordSelector.HasPager = true;
                gridRecordSelector.HasFilter = true;
            }
            RecordSelectorGrid = gridRecordSelector;
        }

        /// <summary>
        /// This is the optional tooltip that appears on this record navigator
        /// </summary>
        public string GenerateToolTip(baseView row)
        {
            if (HasToolTip)
            {
                // Reads, through reflection, the property named by the first column's
                // TooltipColumnID.
                return row.GetType().GetProperty(RecordSelectorGrid.GridColumns[0].TooltipColumnID).GetValue(row, null).ToString();
            }
            else
            {
                return null;
            }
        }
    }
}
