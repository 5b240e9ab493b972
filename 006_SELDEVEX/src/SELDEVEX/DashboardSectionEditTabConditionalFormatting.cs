/*
 * Builds the editable conditional-formatting grid for a dashboard section. It reads the section's
 * column rows with the same load query, row type and key as the column tab. It offers three
 * directly saveable dropdown columns, for back colour, text colour and bold, and each lists the
 * section's column IDs from DropDownListColumns. The grid has no row buttons and a button width of
 * "0".
 */
using System.Collections.Generic;
using System.Web;

namespace SELDEVEX
{
    public class DashboardSectionEditTabConditionalFormatting
    {
        public int DashboardSectionID { get; set; }
        public Grid GridConditionalFormatting { get; set; }

        public void Initialise(int DashboardSectionID)
        {
            this.DashboardSectionID = DashboardSectionID;
            this.GridConditionalFormatting = CreateGridConditionalFormatting(DashboardSectionID);
        }

        public static Grid CreateGridConditionalFormatting(int DashboardSectionID)
        {

            List<GridColumn> GridColumnColumns = new List<GridColumn>();

            // One list is built and shared by all three dropdown columns, so each shows the same
            // options, in ColumnOrder.
            List<DropDownListData> cColumns = DashboardSectionEditTabConditionalFormatting.DropDownListColumns(DashboardSectionID);
            GridColumnColumns.Add(new GridColumn { ColumnID = "ColumnID", ColumnName = "ColumnID", Width = 3 });
            GridColumnColumns.Add(new GridColumn { ColumnID = "FormatColumnBackColour", ColumnName = "Back Colour", Width = 3, CanDirectlySaveOnGrid = true, InputControlType = PageBuilderEnum.PageControlType.DropDownListSingleSelect, SelectListData = cColumns });
            GridColumnColumns.Add(new GridColumn { ColumnID = "FormatColumnTextColour", ColumnName = "Text Colour", Width = 3, CanDirectlySaveOnGrid = true, InputControlType = PageBuilderEnum.PageControlType.DropDownListSingleSelect, SelectListData = cColumns });
            GridColumnColumns.Add(new GridColumn { ColumnID = "FormatColumnBold", ColumnName = "Bold", Width = 3, CanDirectlySaveOnGrid = true, InputControlType = PageBuilderEnum.PageControlType.DropDownListSingleSelect, SelectListData = cColumns });

           List<GridButton> GridColumnButtons = new List<GridButton>();
            

            // Apart from ID, Title, MethodLoad, GridButtonWidth and having no AddNewPopUpFile,
            // these settings match the column tab's grid.
            Grid GridConditionalFormatting = new Grid
            {
                HasAddNewButton = false,
                HasFilter = true,
                PagerRowsPerPage = 500,
                GridButtonWidth = "0",
                HasPager = false,
                HasExportPDFButton = true,
                HasExportExcelButton = true,
                IsEditable = true,
                HasSaveDirectlyOnGrid = true,
                InPopup = true,
                Title = "ConditionalFormatting",
                ID = "GridDashboardSectionEditTabConditionalFormatting",
                HiddenVariables = DashboardSectionID.ToString(),
                DataListName = "DashboardSectionColumnView",
                PrimaryKeyColumn = "DashboardSectionColumnID",
                MethodController = "Reporting",
                MethodLoad = "GridDashboardSectionEditTabConditionalFormatting",
                SQLQueryLoad = "SELECT * FROM DashboardSectionColumn WHERE DashboardSectionID = @DashboardSectionID ORDER BY ColumnOrder",
                SQLQueryParameters = new List<SELDEVEX.QueryParameter>() { new QueryParameter { Tag = "DashboardSectionID", ReplaceValue = DashboardSectionID, DataType = System.Data.SqlDbType.Int } },
                GridColumns = GridColumnColumns,
                GridButtons = GridColumnButtons
            };
            GridConditionalFormatting.InitialiseGrid<DashboardSectionColumnView>();

            return GridConditionalFormatting;
        }

        /// <summary>
        /// Returns one option per column row of the section, using ColumnID as both value and text.
        /// A section with no columns gives an empty list, which leaves every dropdown without
        /// options.
        /// </summary>
        public static List<DropDownListData> DropDownListColumns(int DashboardSectionID)
        {
            List<DropDownListData> cds = new List<DropDownListData>();

            DataHelper helper = new DataHelper();
            helper.SQLQuery = "SELECT * FROM DashboardSectionColumn WHERE DashboardSectionID = @DashboardSectionID ORDER BY ColumnOrder";
            helper.AddParameter("DashboardSectionID", DashboardSectionID, System.Data.SqlDbType.Int);
            List<DashboardSectionColumnView> Columns = helper.CreateList<DashboardSectionColumnView>();
            foreach (DashboardSectionColumnView dsc in Columns)
            {
                cds.Add(new DropDownListData { DataValue = dsc.ColumnID, DataText = dsc.ColumnID });
                
            }

            return cds;
        }
    }
}
