/*
 * Backs the detail page for one import datasource. Initialise loads the record named by the URL's
 * record ID and adds a record selector for moving between datasources. SaveDatasource and
 * TestDatasource both work on the loaded vImportDatasourceView and report through the shared
 * MessageViewer property instead of returning a result. A blank password means the stored one is
 * kept on save and is fetched and decrypted for the connection test.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;

namespace SELDEVEX
{
    public class ImportDatasourceDetailViewModel
    {
        public PagePanel PagePanel { get; set; }
        public MessageViewer MessageViewer { get; set; }
        public vImportDatasourceView vImportDatasourceView { get; set; }

        /// <summary>
        /// MessageViewer is created here so SaveDatasource and TestDatasource can set its text and
        /// type directly.
        /// </summary>
        public ImportDatasourceDetailViewModel()
        {
            PagePanel = new PagePanel();
            MessageViewer = new MessageViewer();
        }
        public void Initialise()
        {
            DataHelper DataHelper = new DataHelper();
            DataHelper.SQLQuery = @"SELECT * FROM vImportDatasource WHERE ImportDatasourceID = @ImportDatasourceID";
            // The record ID comes from the current request URL, so Initialise only works in a
            // request for a specific datasource.
            DataHelper.AddParameter("ImportDatasourceID", URLHelper.RecordID(), SqlDbType.Int);

            PagePanelRecordSelector PagePanelRecordSelector = new PagePanelRecordSelector();
            PagePanelRecordSelector.RecordSelectorGrid = ImportDatasourceDetailViewModel.DetailRecordSelector();
            PagePanel.PagePanelRecordSelectors = new List<PagePanelRecordSelector>();
            PagePanel.PagePanelRecordSelectors.Add(PagePanelRecordSelector);

            vImportDatasourceView = DataHelper.CreateRecord<vImportDatasourceView>();
        }
        public void SaveDatasource()
        {
            try
            {
                DataHelper _dataHelper = new DataHelper();
                // A blank password drops Password from the column list, so UpdateTable leaves the
                // stored encrypted password untouched.
                if (string.IsNullOrEmpty(vImportDatasourceView.Password))
                {
                    _dataHelper.SQLQuery = "SELECT ImportDatasourceID, Server, DatabaseName, Username, WindowsAuthentication, LastModifiedBy, LastModifiedDate FROM ImportDatasource";
                }
                else
                {
                    // The plain password is replaced in place by its encrypted form before saving,
                    // so the view holds the encrypted text afterwards.
                    vImportDatasourceView.Password = Security.EncrytPassword(vImportDatasourceView.Password);
                    _dataHelper.SQLQuery = "SELECT ImportDatasourceID, Server, DatabaseName, Username, Password, WindowsAuthentication, LastModifiedBy, LastModifiedDate FROM ImportDatasource";
                }
                _dataHelper.UpdateTable(vImportDatasourceView, "ImportDatasourceID");
                MessageViewer.MessageType = SELDEVEX.MessageViewer.messageType.success;
                MessageViewer.MessageText = "The Import Schedule has saved successfully";
            }
            catch (Exception ex)
            {
                MessageViewer.MessageType = SELDEVEX.MessageViewer.messageType.danger;
                // On failure only the raw exception message is shown, with no leading explanation.
                MessageViewer.MessageText = ex.Message;
            }
        }
        /// <summary>
        /// A password typed on the page is used as entered. Otherwise the stored value is read by
        /// ID and decrypted. The same DataHelper then gets its connection string replaced, so the
        /// validation targets the datasource and not the application database.
        /// </summary>
        public void TestDatasource()
        {   
            DataHelper _dataHelper = new DataHelper();

            string Password;
            if (string.IsNullOrEmpty(vImportDatasourceView.Password))
            {
                _dataHelper.SQLQuery = @"SELECT Password FROM ImportDatasource where ImportDatasourceID = @ImportDatasourceID";
                _dataHelper.AddParameter("ImportDatasourceID", vImportDatasourceView.ImportDatasourceID, SqlDbType.Int);
                Password = Security.DecrytPassword(_dataHelper.ExecuteScalar());
            }
            else
            {
                Password = vImportDatasourceView.Password;
            }
            _dataHelper.SQLConnectionString = DatabaseConnection.BuildSQLConnectionString(vImportDatasourceView.Server, vImportDatasourceView.DatabaseName, vImportDatasourceView.Username, Password, vImportDatasourceView.WindowsAuthentication, 30);
            string result = _dataHelper.ValidateConnection();
            // ValidateConnection reports success as the literal string "true"; any other text is
            // treated as the failure reason and appended to the message.
            if (result == "true")
            {
                MessageViewer.MessageType = SELDEVEX.MessageViewer.messageType.success;
                MessageViewer.MessageText = "Successfully connected to the datasource";
            }
            else
            {
                MessageViewer.MessageType = SELDEVEX.MessageViewer.messageType.danger;
                MessageViewer.MessageText = "Unable to connect to datasource:" + result;
            }
        }
        /// <summary>
        /// Selector grid listing every datasource as "Server;DatabaseName", for example
        /// "SRV1;Imports". Picking one goes to the Manage/ImportDatasourceDetail page.
        /// </summary>
        public static Grid DetailRecordSelector()
        {
            PagePanelRecordSelector PagePanelRecordSelector = new PagePanelRecordSelector();
            PagePanelRecordSelector.SQLQuery = "SELECT ImportDatasourceID, Server + ';' + DatabaseName AS RecordSelectorDescription FROM ImportDatasource";

            PagePanelRecordSelector.GridColumn = new GridColumn();
            PagePanelRecordSelector.GridColumn.ColumnName = "Datasource";
            PagePanelRecordSelector.GridColumn.ColumnID = "RecordSelectorDescription";
            PagePanelRecordSelector.GridColumn.Width = 9;

            PagePanelRecordSelector.URL = "Manage/ImportDatasourceDetail";
            PagePanelRecordSelector.DataListName = "vImportDatasourceView";
            PagePanelRecordSelector.PrimaryKeyColumn = "ImportDatasourceID";
            PagePanelRecordSelector.MethodController = "Manage";
            PagePanelRecordSelector.MethodLoad = "ImportDatasourceDetailRecordSelector";

            PagePanelRecordSelector.GenerateGrid<vImportDatasourceView>();
            return PagePanelRecordSelector.RecordSelectorGrid;
        }
    }
}
