/*
 * Builds the admin tools page: an error-log grid read from vErrorLog, a page panel with one Clear
 * Cache action, a system information model, and two actions that replace the licence file or
 * expire cached data. Initialise fills only the grid and the panel. The static builders can be
 * called on their own, but the grid builder and the licence upload read the current HTTP request,
 * so they need a live request. UpdateLicence and ClearCache both end by rechecking the licence
 * keys and report their outcome through a MessageViewer.
 */
using System;
using System.Collections.Generic;
using System.Configuration;
using System.Data;
using System.Linq;
using System.Web;

namespace SELDEVEX
{
    public class AdminToolsViewModel
    {
        public Grid GridErrorLog { get; set; }
        public PagePanel PagePanel { get; set; }
        public SystemInfoModel SystemInfoModel { get; set; }

        /// <summary>
        /// The panel is created here so that SetupPagePanel, which only assigns its action list,
        /// has an object to fill.
        /// </summary>
        public AdminToolsViewModel()
        {
            PagePanel = new PagePanel();
        }

        /// <summary>
        /// SystemInfoModel is not set here or in the constructor; it stays null until it is
        /// assigned from GenerateSystemInfoTab.
        /// </summary>
        public void Initialise()
        {
            GridErrorLog = GenerateGridErrorLog();
            SetupPagePanel();
        }

        /// <summary>
        /// Builds a read-only error log grid with a popup detail button, filter, pager and
        /// Excel/PDF export. Rows are keyed on Sequence, and the grid reloads through the Home
        /// controller's GridErrorLog method.
        /// </summary>
        public static Grid GenerateGridErrorLog()
        {
            List<GridColumn> GridColumns = new List<GridColumn>
            {
                new GridColumn() { ColumnID = nameof(vErrorLog.Type), ColumnName = "Type", Tooltip = "", Width = 0 },
                new GridColumn() { ColumnID = nameof(vErrorLog.Message), ColumnName = "Message", Tooltip = "", Width = 2 },
                new GridColumn() { ColumnID = nameof(vErrorLog.ShortError), ColumnName = "Message Detail", Tooltip = "", Width = 3 },
                new GridColumn() { ColumnID = nameof(vErrorLog.URL), ColumnName = "URL", Tooltip = "", Width = 2 },
                new GridColumn() { ColumnID = nameof(vErrorLog.User), ColumnName = "User", Tooltip = "", Width = 2 },
                new GridColumn() { ColumnID = nameof(vErrorLog.TimeUtc), ColumnName = "Time", Tooltip = "", Width = 2 },
            };

            List<GridButton> GridButtons = new List<GridButton>
            {
                new GridButton() { ButtonType = GridButton.buttonType.Popup , CommandName = "Popup", URL = "~/Views/Home/ErrorLogDetails.cshtml"},
            };

            Grid gf = new Grid()
            {
                AddNewPopUpFile = "~/Views/Home/ErrorLogDetails.cshtml",
                HasFilter = true,
                HasPager = true,
                IsEditable = false,
                HasExportExcelButton = true,
                HasExportPDFButton = true,
                Title = "Error Log",
                ID = "GridErrorLog",
                DataListName = nameof(vErrorLog),
                PrimaryKeyColumn = nameof(vErrorLog.Sequence),
                MethodController = "Home",
                MethodLoad = "GridErrorLog",

                SQLQueryLoad = "SELECT TOP 500 * FROM vErrorLog ORDER BY TimeUTC DESC"
            };

            // Only the exact string "true" turns on the full list. A missing parameter, "false" or
            // "True" all keep the 500-row limit.
            bool showAllRecords = false;

            if (HttpContext.Current.Request.Params["chkShowAllRecords"] != null)
            {
                showAllRecords = HttpContext.Current.Request.Params["chkShowAllRecords"].ToString() == "true";
            }

            // This replaces the query set in the initialiser. Both versions sort newest first, so
            // the capped query keeps the 500 most recent entries.
            gf.SQLQueryLoad = showAllRecords ? "SELECT * FROM vErrorLog ORDER BY TimeUTC DESC" : "SELECT TOP 500 * FROM vErrorLog ORDER BY TimeUTC DESC";
            // Names the same checkbox element whose request value was read above.
            gf.PostBackSelector = "#chkShowAllRecords";
            gf.GridButtonWidth = "1";
            gf.GridColumns = GridColumns;
            gf.GridButtons = GridButtons;

            // Columns and buttons are assigned before InitialiseGrid so that the grid is
            // initialised with them.
            gf.InitialiseGrid<vErrorLog>();

            return gf;
        }

        private void SetupPagePanel()
        {
            // A new list is made on each call, so running Initialise twice still leaves one Clear
            // Cache action, not two.
            PagePanel.PanelPageActions = new List<PagePanelAction>();
            PagePanel.PanelPageActions.Add(new PagePanelAction
            {
                Name = "Clear Cache",
                OnClickJQuery = "ClearCache();",
                ID = "ClearCache"
            });
        }

        /// <summary>
        /// Combines two database version rows, connection settings from appSettings and the state
        /// of every licence type into one model.
        /// </summary>
        public static SystemInfoModel GenerateSystemInfoTab()
        {
            SystemInfoModel systemInfoModel = new SystemInfoModel();

            systemInfoModel.ApplicationVersion = ApplicationHelper.GetApplicationValue(ApplicationHelper.ApplicationVariable.ApplicationVersion);

            DataHelper dataHelper = new DataHelper();
            dataHelper.SQLQuery = "SELECT * FROM SystemVersionWeb";
            DataTable data = new DataTable();
            data = dataHelper.CreateDataTable();

            // Only the first row is used, and its four parts are joined with dots; for example
            // Major 3, Minor 1, Build 0, Revision 12 gives 3.1.0.12. An empty result makes Rows[0]
            // throw.
            systemInfoModel.DatabaseVersionWeb = data.Rows[0]["Major"].ToString() + "." + data.Rows[0]["Minor"].ToString() + "." + data.Rows[0]["Build"].ToString() + "." + data.Rows[0]["Revision"].ToString();

            dataHelper.SQLQuery = "SELECT * FROM SystemVersion";
            data = dataHelper.CreateDataTable();

            systemInfoModel.DatabaseVersionWindows = data.Rows[0]["Major"].ToString() + "." + data.Rows[0]["Minor"].ToString() + "." + data.Rows[0]["Build"].ToString() + "." + data.Rows[0]["Revision"].ToString();

            systemInfoModel.DatabaseName = ConfigurationManager.AppSettings["Database"];
            systemInfoModel.ServerName = ConfigurationManager.AppSettings["Server"];
            systemInfoModel.ServerUserName = ConfigurationManager.AppSettings["UserName"];
            // bool.Parse accepts only true or false in any letter case; a missing or different
            // setting throws.
            systemInfoModel.ServerUseWindowsAuthentication = bool.Parse(ConfigurationManager.AppSettings["UseWindowsAuthentication"]);

            // One LicenceKey entry is added per enum value, with the word Licence removed from its
            // name for display.
            foreach (LicenceKey.LicenceType LicenceType in Enum.GetValues(typeof(LicenceKey.LicenceType)))
            {
                LicenceKey licenceKey = new LicenceKey();
                licenceKey.Valid = LicenceKey.IsValid(LicenceType);
                licenceKey.Validity = LicenceKey.GetLicenceValidity(LicenceType);
                licenceKey.Module = LicenceType.ToString().Replace("Licence", "");
                systemInfoModel.LicenceKeys.Add(licenceKey);
            }
            return systemInfoModel;
        }

        /// <summary>
        /// Uses only the first uploaded file in the request.
        /// </summary>
        public static MessageViewer UpdateLicence()
        {
            MessageViewer messageViewer = new MessageViewer();

            if (HttpContext.Current.Request.Files != null)
            {
                var file = HttpContext.Current.Request.Files[0];

                // The test looks at the text after the last dot and is case-sensitive, so a file
                // named Report.LIC is rejected.
                if (file.FileName.Split('.').Last() != "lic")
                {
                    messageViewer.MessageType = MessageViewer.messageType.danger;
                    messageViewer.MessageText = "Unable to update the Licence. The file does not appear to be of the type .lic.";
                    return messageViewer;
                }
                try
                {
                    // The upload is always saved as UserArea/Licence.lic, whatever its original
                    // name, overwriting the previous file. The keys are then rechecked and cached
                    // user permissions are expired. Any failure in these three steps becomes a
                    // danger message that includes the exception text.
                    file.SaveAs(HttpContext.Current.Server.MapPath(System.IO.Path.Combine("~/UserArea/", "Licence.lic")));
                    ApplicationHelper.CheckLicenceKeys();
                    new CacheUserPermission().SetCacheExpired();

                    messageViewer.MessageType = MessageViewer.messageType.success;
                    messageViewer.MessageText = "The Licence file has been successfully updated";
                }
                catch (Exception ex)
                {
                    messageViewer.MessageType = MessageViewer.messageType.danger;
                    messageViewer.MessageText = "The Licence file has not been successfully updated. " + ex.Message;
                }
            }
            return messageViewer;
        }


        /// <summary>
        /// Expires eight website caches in turn and then reruns the licence key check. The returned
        /// message is always success, because nothing here checks a result or catches an error.
        /// </summary>
        public static MessageViewer ClearCache()
        {
            new CacheAcademicYear().SetCacheExpired();
            new CacheAcademicYearStudent().SetCacheExpired();
            new CacheUserDefinedFields().SetCacheExpired();
            new CacheProgressColumn().SetCacheExpired();
            new CacheSystemSettingValue().SetCacheExpired();
            new CacheSystemSettingFlag().SetCacheExpired();
            new CacheUngradedPointsGradeDefault().SetCacheExpired();
            new CacheUserPermission().SetCacheExpired();
            ApplicationHelper.CheckLicenceKeys();
            return new MessageViewer { MessageType = MessageViewer.messageType.success, MessageText = "The Website Cache has been successfully cleared. " };
        }
    }
}
