/*
 * Builds a read-only, paged grid for one dashboard section. The section's filtered SQL query is
 * run, and each result column is given a generic property name by data type (String1, Int1,
 * Decimal1 and so on), so rows of any shape fit one fixed view class, DashboardSectionGridView.
 * CreateGrid sets up columns, buttons and paging, then InitialiseGrid loads the data, renames each
 * matching grid column to its generated name and fills the rows by reflection. MappedColumns links
 * these steps: Grid_RowCreating reads it backwards to find each column's colour settings.
 * GridDashboardSectionReload rebuilds the whole grid from request values.
 */
#region libraries
using System;
using System.Data;
using System.Web;
using System.Linq;
using System.Reflection;
using System.Collections.Generic;
using System.Web.UI.WebControls;
using System.Web.Mvc;
using System.Data.SqlClient;
using System.Data.Common;
using System.ComponentModel.DataAnnotations;
#endregion

namespace SELDEVEX
{
    public class DashboardSectionGrid
    {
        #region "Attributes"
        public DashboardSection DashboardSection { get; set; }
        public Grid Grid { get; set; }
        /// <summary>
        /// Maps each SQL result column name to its generated property name, e.g. "Surname" to
        /// "String1". It is rebuilt by InitialiseGrid and read by Grid_RowCreating, so it must be
        /// filled before any row is created.
        /// </summary>
        public Dictionary<string, string> MappedColumns { get; set; }
        #endregion

        /// <summary>
        /// Filters must be applied first because CreateGrid copies SQLQuery into SQLQueryLoad and
        /// runs it at once. Exceptions are recorded on the section rather than thrown, so callers
        /// check HasError. If the filter step fails, CreateGrid never runs and Grid is not created.
        /// </summary>
        public void Initialise()
        {
            try
            {
                // Apply the dashboard filters to the query before the grid is created
                DashboardSection.DashboardSectionView.SQLQuery = DashboardSection.ApplyFilterToSQL(DashboardSection.DashboardSectionView.SQLQuery);
                CreateGrid();
            }
            catch (Exception ex)
            {
                DashboardSection.HasError = true;
                DashboardSection.ErrorMessage = ex.Message;
                DashboardSection.ErrorStackTrace = ex.StackTrace;
            }
        }

        public void CreateGrid()
        {
            // A new Grid is built on each call, so nothing from an earlier call is kept.
            Grid = new Grid();

            List<GridColumn> GridColumns = new List<GridColumn>();

            // If using the special Org Structure columns, then set the column names to be the level names for this academic year
            if (DashboardSection.DashboardSectionColumns.Any(a => a.ColumnID.StartsWith("OrgStructure")))
            {
                CacheOrganisationStructureDefinition OSD = new CacheOrganisationStructureDefinition();

                // Levels 0 to 4 match columns OrgStructure0 to OrgStructure4. Each column present
                // takes that level's name for the viewed academic year, and a level disabled for
                // that year gets width 0.
                for (int OrgStructureLevelOrder = 0; OrgStructureLevelOrder <= 4; OrgStructureLevelOrder++)
                {
                    if (DashboardSection.DashboardSectionColumns.Any(a => a.ColumnID == "OrgStructure" + OrgStructureLevelOrder))
                    {
                        DashboardSection.DashboardSectionColumns.Where(a => a.ColumnID == "OrgStructure" + OrgStructureLevelOrder).FirstOrDefault().ColumnName = OSD.OrganisationStructureLevelName(URLHelper.GetViewedAcademicYearID(), OrgStructureLevelOrder);

                        if (!OSD.OrganisationStructureLevelEnabled(URLHelper.GetViewedAcademicYearID(), OrgStructureLevelOrder))
                            DashboardSection.DashboardSectionColumns.Where(a => a.ColumnID == "OrgStructure" + OrgStructureLevelOrder).FirstOrDefault().ColumnWidth = 0;
                    }
                }
            }

            // Add columns in column order
            foreach (DashboardSectionColumnView R in DashboardSection.DashboardSectionColumns.OrderBy(a => a.ColumnOrder))
            {
                // Width reads ColumnWidth.Value, so a column with no width throws, and Initialise
                // records the error. A FormatString such as "N2" becomes the composite format
                // "{0:N2}". An empty one leaves Format null.
                GridColumns.Add(new GridColumn()
                {
                    ColumnID = R.ColumnID
                  ,
                    ColumnName = R.ColumnName
                  ,
                    Tooltip = R.ColumnDescription
                  ,
                    Width = R.ColumnWidth.Value
                  ,
                    Format = string.IsNullOrEmpty(R.FormatString) ? null : "{0:" + R.FormatString + "}"
                });
            }

            // Link button
            if (DashboardSection.DashboardSectionView.GridHasLink)
            {
                // The button column gets width "1" only when there is a link, and that link opens
                // GridLinkURL in a new tab.
                Grid.GridButtonWidth = "1";
                List<GridButton> GridButtons = new List<GridButton>();
                GridButtons.Add(new GridButton() { ButtonType = GridButton.buttonType.Link, CommandName = "Link", URL = DashboardSection.DashboardSectionView.GridLinkURL, URLOpenInNewTab = true, ButtonClass = "glyphicon-option-horizontal", ToolTip = "Click to see more details" });
                Grid.GridButtons = GridButtons;
            }
            else
            {
                Grid.GridButtonWidth = "0";
            }

            Grid.HasFilter = DashboardSection.DashboardSectionView.GridHasFilter;
            Grid.HasPager = true;

            // Falls back to 20 rows per page when the view leaves the count unset.
            if (DashboardSection.DashboardSectionView.GridPagerRowsPerPage != null)
                Grid.PagerRowsPerPage = DashboardSection.DashboardSectionView.GridPagerRowsPerPage.Value;
            else
                Grid.PagerRowsPerPage = 20;

            Grid.HasAddNewButton = false;
            Grid.HasExportPDFButton =  true;
            Grid.HasExportExcelButton = true;
            Grid.IsEditable = false;
            Grid.HasScrollHeader = true;
            Grid.HasRefreshButton = true;
            Grid.AllowHTML = true;
            Grid.Title = DashboardSection.DashboardSectionView.DashboardSectionName;
            Grid.HiddenVariables = DashboardSection.DashboardSectionView.DashboardID.ToString();
            // GridDashboardSectionReload strips the "DashboardGrid" prefix from this ID to get the
            // section number, so the two must stay in step. For example, section 7 gives
            // "DashboardGrid7".
            Grid.ID = "DashboardGrid" + DashboardSection.DashboardSectionView.DashboardSectionID;
            Grid.DataListName = "DashboardGridView";
            Grid.PrimaryKeyColumn = "PrimaryKey";
            Grid.MethodController = "Reporting";
            Grid.PostBackSelector = "#divDashboardFilter input";
            // Both script hooks get the section ID as their argument, e.g. PreSubmitGrid(7) and
            // PostSubmitGrid(7).
            Grid.PreSubmitJSFunction = "PreSubmitGrid(" + DashboardSection.DashboardSectionView.DashboardSectionID + ")";
            Grid.PostSubmitJSFunction = "PostSubmitGrid(" + DashboardSection.DashboardSectionView.DashboardSectionID + ")";
            Grid.MethodLoad = "GridDashboardSectionLoad";
            Grid.SQLQueryLoad = DashboardSection.DashboardSectionView.SQLQuery;
            Grid.GridColumns = GridColumns;
            // Runs for each row and sets column styles from that row's values.
            Grid.RowCreating += Grid_RowCreating;

            // Must come last, because InitialiseGrid reads SQLQueryLoad, GridColumns and
            // PostBackSelector as set above.
            InitialiseGrid(Grid);
        }

        /// <summary>
        /// Runs the query with the section's parameters and gives each result column a generated
        /// name. It renames matching grid columns to that name and builds one
        /// DashboardSectionGridView per row.
        /// </summary>
        private void InitialiseGrid(Grid Grid)
        {
            DataTable DT = new DataHelper() { SQLQuery = Grid.SQLQueryLoad, QueryParameters = DashboardSection.SQLQueryParameters }.CreateDataTable();

            List<DashboardSectionGridView> lstDataList = new List<DashboardSectionGridView>();
            List<baseView> DataListAll = new List<baseView>();
            MappedColumns = new Dictionary<string, string>();

            // Determine the data types of the columns
            foreach (DataColumn column in DT.Columns)
            {
                // Column types not listed here (for example Guid or Byte) get no mapping, and their
                // values are not loaded into the rows.
                switch (column.DataType.Name)
                {
                    case "String":
                        MappedColumns.Add(column.ColumnName, "String" + NextColumnNumber(MappedColumns, "String"));
                        break;
                    case "Char":
                        MappedColumns.Add(column.ColumnName, "String" + NextColumnNumber(MappedColumns, "String"));
                        break;
                    // Single, Int16, Int32 and Int64 share the Int sequence, so a query with one
                    // Int32 and one Int64 column yields Int1 and Int2.
                    case "Single":
                        MappedColumns.Add(column.ColumnName, "Int" + NextColumnNumber(MappedColumns, "Int"));
                        break;
                    case "Int16":
                        MappedColumns.Add(column.ColumnName, "Int" + NextColumnNumber(MappedColumns, "Int"));
                        break;
                    case "Int32":
                        MappedColumns.Add(column.ColumnName, "Int" + NextColumnNumber(MappedColumns, "Int"));
                        break;
                    case "Int64":
                        MappedColumns.Add(column.ColumnName, "Int" + NextColumnNumber(MappedColumns, "Int"));
                        break;
                    case "Decimal":
                        MappedColumns.Add(column.ColumnName, "Decimal" + NextColumnNumber(MappedColumns, "Decimal"));
                        break;
                    case "Double":
                        MappedColumns.Add(column.ColumnName, "Double" + NextColumnNumber(MappedColumns, "Double"));
                        break;
                    case "Boolean":
                        MappedColumns.Add(column.ColumnName, "Boolean" + NextColumnNumber(MappedColumns, "Boolean"));
                        break;
                    case "DateTime":
                        MappedColumns.Add(column.ColumnName, "DateTime" + NextColumnNumber(MappedColumns, "DateTime"));
                        break;
                    case "TimeSpan":
                        MappedColumns.Add(column.ColumnName, "TimeSpan" + NextColumnNumber(MappedColumns, "TimeSpan"));
                        break;
                }

                // Grid columns are matched by their configured ColumnID against the SQL column
                // name. A match is renamed to the generated name, e.g. "Surname" becomes
                // "String1", so the grid binds to that property. If the column's type had no
                // mapping, the lookup returns an empty pair and ColumnID becomes null.
                if (Grid.GridColumns.Where(a => a.ColumnID == column.ColumnName).Any())
                {
                    GridColumn GridColumn = Grid.GridColumns.Where(a => a.ColumnID == column.ColumnName).FirstOrDefault();
                    // Update the columns list
                    KeyValuePair<string, string> GenColumnID = MappedColumns.Where(a => a.Key == column.ColumnName).FirstOrDefault();
                    GridColumn.ColumnID = GenColumnID.Value;
                }
            }

            // Create data list the standard columns
            foreach (DataRow R in DT.Rows)
            {
                // Each row gets a new view object, and its properties are set by the names held in
                // MappedColumns.
                DashboardSectionGridView DR = (DashboardSectionGridView)Activator.CreateInstance(typeof(DashboardSectionGridView));

                foreach (DataColumn column in DT.Columns)
                {
                    // DBNull and empty strings both give "" here, so those cells leave the
                    // property at its default.
                    if (R[column.ColumnName].ToString() != "")
                    {
                        // Set the properties of the object to have the value of the field field in the database.
                        KeyValuePair<string, string> GenColumnID = MappedColumns.Where(a => a.Key == column.ColumnName).FirstOrDefault();

                        // Columns with no mapping are skipped. SetValue needs the generated
                        // property to exist on DashboardSectionGridView and to accept the cell's
                        // type, or it throws and Initialise records the error. When a PrimaryKey
                        // column is present, it must hold an int because of the cast below.
                        if (GenColumnID.Value != null)
                            DR.GetType().GetProperty(GenColumnID.Value).SetValue(DR, R[column.ColumnName], null);
                    }
                }

                // Setup the Primary Key for each row, which is used for both Edit and Delete
                if (DT.Columns.Contains("PrimaryKey"))
                    DR.PrimaryKey = (int)R["PrimaryKey"];

                lstDataList.Add(DR);
            }

            // Convert generic list to baseview

            foreach (DashboardSectionGridView baseR in lstDataList)
            {
                DataListAll.Add(baseR);
            }

            // The filtered list and the full list start as the same list instance.
            Grid.DataListFilter = DataListAll;
            Grid.DataListAll = DataListAll;

            Grid.SetTotalPercentageGridWidth();

            // The selector set in CreateGrid gets a leading comma before InitialiseGridFilters
            // runs.
            Grid.PostBackSelector = "," + Grid.PostBackSelector;
            Grid.InitialiseGridFilters();

            Grid.GridSort = new GridSort();

            Grid.DataListNamespace = typeof(DashboardSectionGridView).Namespace;
        }

        /// <summary>
        /// Returns one more than the highest number among names containing ColumnType, or 1 if
        /// there are none. With String1 and String2 already mapped, "String" gives "3". With
        /// nothing mapped to Decimal yet, "Decimal" gives "1".
        /// </summary>
        private string NextColumnNumber(Dictionary<string, string> MappedColumns, string ColumnType)
        {
            int NewColumnNumber = 1;

            // Get the next number to use for a ColumnID
            if (MappedColumns.Where(a => a.Value.Contains(ColumnType)).Any())
            {
                NewColumnNumber = MappedColumns.Where(a => a.Value.Contains(ColumnType)).Max(a => Convert.ToInt32(a.Value.Replace(ColumnType, string.Empty))) + 1;
            }

            return NewColumnNumber.ToString();
        }

        /// <summary>
        /// InitialiseGrid replaced each matched ColumnID with its generated name. So for each
        /// column, this looks up MappedColumns backwards to recover the SQL column name, which is
        /// the ID DashboardSectionColumns holds.
        /// </summary>
        private void Grid_RowCreating(ref Grid grid, ref baseView Row)
        {
            DashboardSectionGridView DataList = (DashboardSectionGridView)Row;

            // Check for any formatting for this column
            foreach (GridColumn GridColumn in grid.GridColumns)
            {
                // The same column objects are reused for every row, so Style is cleared first or
                // one row's colours would carry into the next.
                GridColumn.Style = string.Empty;

                // Check if a background colour was specified
                // This can be either a static value or based on the value of another column in the data table
                string GenColumnID = MappedColumns.Where(a => a.Value == GridColumn.ColumnID).FirstOrDefault().Key;

                // FormatColumnBackColour names another SQL column whose value in this row becomes
                // the CSS colour, and it takes precedence over the static ColumnColour.
                string BackColourColumnID = DashboardSection.DashboardSectionColumns.Where(a => a.ColumnID == GenColumnID).FirstOrDefault().FormatColumnBackColour;
                string BackColourStatic = DashboardSection.DashboardSectionColumns.Where(a => a.ColumnID == GenColumnID).FirstOrDefault().ColumnColour;

                // For example, if FormatColumnBackColour is "StatusColour", mapped to String3, and
                // this row's String3 is "#ff0000", the style becomes "background-color:#ff0000;".
                // A null value adds no background.
                if(!string.IsNullOrEmpty(BackColourColumnID))
                {
                    string ColumnValue = MappedColumns.Where(a => a.Key == BackColourColumnID).FirstOrDefault().Value;

                    if (DataList.GetType().GetProperty(ColumnValue).GetValue(DataList, null) != null)
                    {
                        GridColumn.Style = "background-color:" + DataList.GetType().GetProperty(ColumnValue).GetValue(DataList, null).ToString() + ";";
                    }
                }
                else if(!string.IsNullOrEmpty(BackColourStatic))
                {
                    GridColumn.Style = "background-color:" + BackColourStatic + ";";
                }


                // Check if a text colour was specified

                string TextColourColumnID = DashboardSection.DashboardSectionColumns.Where(a => a.ColumnID == GenColumnID).FirstOrDefault().FormatColumnTextColour;

                // Text colour is added after any background, e.g.
                // "background-color:red;color:white;", and it comes only from another column's
                // value, never from a static setting.
                if (!string.IsNullOrEmpty(TextColourColumnID))
                {                    
                    string ColumnValue = MappedColumns.Where(a => a.Key == TextColourColumnID).FirstOrDefault().Value;

                    if (DataList.GetType().GetProperty(ColumnValue).GetValue(DataList, null) != null)
                    {
                        GridColumn.Style += "color:" + DataList.GetType().GetProperty(ColumnValue).GetValue(DataList, null).ToString() + ";";
                    }
                }
            }
        }

        /// <summary>
        /// Rebuilds a section's grid from the current request alone, with no earlier
        /// DashboardSectionGrid instance needed.
        /// </summary>
        public static Grid GridDashboardSectionReload()
        {
            DashboardSection DashboardSection = new DashboardSection();

            // Reopen the saved filters
            List<DashboardFilter> DashboardFilters = new List<DashboardFilter>();

            int FilterNumber = 0;
            bool MoreParams = true;

            // Filters are read as DashboardFilter[0], DashboardFilter[1] and so on, stopping at
            // the first index with no FilterCode. A gap therefore ends the list: indexes 0, 1 and
            // 3 load only 0 and 1.
            while(MoreParams)
            {
                DashboardFilter DashboardFilter = new DashboardFilter();

                if (HttpContext.Current.Request.Params["DashboardFilter[" + FilterNumber + "].FilterCode"] != null)
                {
                    DashboardFilter.FilterCode = HttpContext.Current.Request.Params["DashboardFilter[" + FilterNumber + "].FilterCode"];
                    DashboardFilter.Filter = HttpContext.Current.Request.Params["DashboardFilter[" + FilterNumber + "].Filter"];
                    FilterNumber = FilterNumber + 1;
                    DashboardFilters.Add(DashboardFilter);
                }
                else
                {
                    MoreParams = false;
                }
            }           

            DashboardSection.DashboardFilters = DashboardFilters;

            // The ID can come through as a Post, or a QueryString
            int DashboardSectionID = 0;

            // The ID is read through URLHelper first, then from the form, and the "DashboardGrid"
            // prefix is removed either way, so "DashboardGrid7" gives 7. A missing or non-numeric
            // ID throws here, outside Initialise's error handling.
            if (!string.IsNullOrEmpty(URLHelper.GetRequestValue("ID")))
                DashboardSectionID = int.Parse(URLHelper.GetRequestValue("ID").Replace("DashboardGrid", string.Empty));
            else
                DashboardSectionID = int.Parse(HttpContext.Current.Request.Form["ID"].Replace("DashboardGrid", string.Empty));

            DashboardSection.Initialise(DashboardSectionID);

            DashboardSectionGrid DG = new DashboardSectionGrid();
            DG.DashboardSection = DashboardSection;

            DG.Initialise();

            // Errors from building the grid are held on DashboardSection rather than thrown. The
            // result is null when filtering fails before CreateGrid runs.
            return DG.Grid;
        }
    }
}
