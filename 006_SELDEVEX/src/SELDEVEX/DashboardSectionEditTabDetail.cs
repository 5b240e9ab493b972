/*
 * Backs the detail tab of the section editor. LoadData reads the section from vDashboardSection,
 * and SaveData writes it back to DashboardSection keyed on DashboardSectionID, with its query
 * limited to the general, grid and reload columns plus audit fields. Static helpers configure the
 * section type dropdown and rebuild a section's column rows. RefreshColumns reads the stored SQL,
 * expands its tokens through DashboardSection.ApplyFilterToSQL, runs it, and creates one
 * DashboardSectionColumn row per result column. DashboardRefreshColumn wraps that rebuild and
 * reports success or failure in a MessageViewer.
 */
using System;
using System.Collections.Generic;
using System.Web;
using System.Data;

namespace SELDEVEX
{
    public class DashboardSectionEditTabDetail
    {

        public int DashboardSectionID { get; set; }
        public DashboardSectionView DashboardSectionView { get; set; }

        public void Initialise(int DashboardSectionID)
        {
            
            this.DashboardSectionID = DashboardSectionID;
            LoadData();
        }

        public void LoadData()
        {
            DataHelper helper = new DataHelper();
            helper.SQLQuery = "SELECT * FROM vDashboardSection WHERE DashboardSectionID = @DashboardSectionID";
            helper.AddParameter("DashboardSectionID", this.DashboardSectionID, System.Data.SqlDbType.Int);
            DashboardSectionView = helper.CreateRecord<DashboardSectionView>();
        }

        public void SaveData()
        {
            DataHelper helper = new DataHelper();
            helper.SQLQuery = "SELECT DashboardSectionID, DashboardSectionTypeID, DashboardSectionName, DashboardSectionDescription, SQLQuery, DashboardSectionOrder, DashboardSectionEnabled, Width, ShowOnPageLoad, AutoReload, AutoReloadMinute, GridPagerRowsPerPage, GridHasFilter, LastModifiedBy, LastModifiedDate, CreatedBy, CreatedDate FROM DashboardSection WHERE DashboardSectionID = @DashboardSectionID";
            helper.AddParameter("DashboardSectionID", this.DashboardSectionID, System.Data.SqlDbType.Int);
            helper.UpdateTable(this.DashboardSectionView, "DashboardSectionID");
        }

        #region Static

        public static DropDownList LoadDDLDashboardType()
        {
            DropDownList ddl = new DropDownList();
            ddl.LoadController = "Reporting";
            ddl.LoadAction = "LoadDDLDashboardType";
            // The field names join the model path DashboardSectionEditTabDetail,
            // DashboardSectionView and the property name with underscores.
            ddl.DataValueField = "DashboardSectionEditTabDetail_DashboardSectionView_DashboardSectionTypeID";
            ddl.DataTextField = "DashboardSectionEditTabDetail_DashboardSectionView_DashboardSectionTypeName";
            // The type name is selected a second time under its own name, which is the column
            // OrderByColumn names.
            ddl.SQLQuery = "SELECT DashboardSectionTypeID AS DataValue, DashboardSectionTypeName AS DataText, DashboardSectionTypeName FROM DashboardSectionType";
            ddl.OrderByColumn = "DashboardSectionTypeName";
            return ddl;
        }

        public static MessageViewer DashboardRefreshColumn(int DashboardSectionID)
        {
            MessageViewer MessageViewer = new MessageViewer();
            try
            {
               RefreshColumns(DashboardSectionID);
                MessageViewer.MessageType = MessageViewer.messageType.success;
                MessageViewer.MessageText = "The Columns were successfully refreshed.";
            }
            catch (Exception ex)
            {
                MessageViewer.MessageType = MessageViewer.messageType.danger;
                MessageViewer.MessageText = "The Columns were not successfully refreshed: " + ex.Message;
            }
            return MessageViewer;
        }

        private static void RefreshColumns(int DashboardSectionID)
        {
            DataHelper helper = new DataHelper();
            // One batch returns the stored SQL and deletes the section's existing column rows, so
            // the old rows are gone before the new query runs. A failure from here on leaves the
            // section with no column rows.
            helper.SQLQuery = "SELECT SQLQuery FROM DashboardSection WHERE DashboardSectionID = @DashboardSectionID DELETE FROM DashboardSectionColumn WHERE DashboardSectionID = @DashboardSectionID";
            helper.AddParameter("DashboardSectionID", DashboardSectionID, System.Data.SqlDbType.Int);
            string SQL = helper.ExecuteScalar();
            // A new DashboardSection with no filters or parameters is used only for its token
            // expansion. @DashboardSectionID stays on the helper while the section's SQL runs.
            DashboardSection Dashboard = new DashboardSection();
            helper.SQLQuery = Dashboard.ApplyFilterToSQL(SQL);
            DataTable DashboardData = helper.CreateDataTable();
            List <DashboardSectionColumnView> CollectionToCreate = new List<DashboardSectionColumnView>();
            int Count = 1;
            foreach (DataColumn DC in DashboardData.Columns)
            {

                DashboardSectionColumnView DSC = new DashboardSectionColumnView();
                DSC.DashboardSectionID = DashboardSectionID;
                DSC.ColumnID = DC.ColumnName;
                DSC.ColumnName = CodeLibrary.SplitStringByCapitalLetter(DC.ColumnName);
                // Strings get width 2 and other types width 1. Columns are numbered 1..n in result
                // order, all get the type 'Bar', and they are marked statistical for Decimal,
                // Double, Int16, Int32 or Int64.
                DSC.ColumnWidth = DC.DataType == typeof(string) ? 2 : 1;
                DSC.ColumnOrder = Count;
                DSC.ColumnType = "Bar";
                DSC.IsStatisticalColumn = (DC.DataType == typeof(System.Decimal) || DC.DataType == typeof(System.Double) || DC.DataType == typeof(System.Int16) || DC.DataType == typeof(System.Int32) || DC.DataType == typeof(System.Int64));
                Count = Count + 1;
                CollectionToCreate.Add(DSC);
            }

            // WHERE 1 = 0 returns the table's columns with no existing rows, and UpdateTable then
            // works against that.
            helper.SQLQuery = "SELECT * FROM DashboardSectionColumn WHERE 1 = 0";
            helper.UpdateTable(CollectionToCreate, "DashboardSectionColumnID");
        }
        #endregion
    }
}
