/*
 * Builds the model for one dashboard page and handles copying, exporting and importing its
 * sections. Initialise reads the dashboard, its sections and its filters for the record ID in the
 * URL. It then sets up the page panel with a record selector limited to dashboards the user may
 * open, and with actions chosen by debugger, permission and licence checks. LoadDashboardFilter
 * resolves each filter's display name, current value and dropdown text from request values and
 * lookups. The static methods each open their own DataHelper. DashboardCopyIntoSave and
 * DashboardImport write to the dashboard in the URL, and DashboardImport runs its deletes and the
 * file import in one transaction.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Web;

namespace SELDEVEX
{
    /// <summary>
    /// Holds the view state rendered for one dashboard. Call Initialise before reading its
    /// properties, since all four are set only there, DashboardFilters by way of
    /// LoadDashboardFilter.
    /// </summary>
    public class Dashboard
    {
        public PagePanel PagePanel { get; set; }
        public List<DashboardSection> DashboardSections { get; set; }
        /// <summary>
        /// Holds only enabled filters, sorted by their resolved display names.
        /// </summary>
        public List<DashboardFilter> DashboardFilters { get; set; }
        public DashboardView DashboardView { get; set; }

        /// <summary>
        /// Loads everything for the dashboard whose ID is the URL record ID. DashboardView is
        /// loaded first because the permission checks below read its DashboardID and DashboardFixed
        /// values.
        /// </summary>
        public void Initialise()
        {
            DataHelper dh = new DataHelper();
            dh.SQLQuery = "SELECT * FROM Dashboard WHERE DashboardID = @DashboardID";
            dh.AddParameter("DashboardID", URLHelper.RecordID(), SqlDbType.Int);
            DashboardView = dh.CreateRecord<DashboardView>();

            // The same DataHelper is reused, so the DashboardID parameter added above still binds
            // this query; only the SQL text changes.
            dh.SQLQuery = "SELECT * FROM vDashboardSection WHERE DashboardID = @DashboardID";
            List<DashboardSectionView> dashboardSectionViewList = dh.CreateList<DashboardSectionView>();

            LoadDashboardFilter();

            // Each section view is wrapped in a DashboardSection in the order the view returns
            // them; nothing is sorted here.
            DashboardSections = new List<DashboardSection>();
            foreach (DashboardSectionView dsv in dashboardSectionViewList)
            {
                DashboardSection dashboardSection = new DashboardSection();
                dashboardSection.DashboardSectionView = dsv;
                DashboardSections.Add(dashboardSection);
            }

            PagePanel = new PagePanel();
            // The selector grid lists only dashboards the current user may open;
            // DashboardRecordSelector does that filtering.
            PagePanelRecordSelector pprs = new PagePanelRecordSelector();
            pprs.RecordSelectorGrid = DashboardRecordSelector();
            PagePanel.PagePanelRecordSelectors = new List<PagePanelRecordSelector>();
            PagePanel.PagePanelRecordSelectors.Add(pprs);

            PagePanel.PanelPageActions = new List<PagePanelAction>();

            CacheUserPermission cup = new CacheUserPermission();
            // isValidWM and canEdit together decide whether the Import action is offered below.
            bool isValidWM = LicenceKey.IsValid(LicenceKey.LicenceType.WM);
            bool canEdit = cup.HasDashboardPermission(DashboardView.DashboardID, Permission.PermissionType.Edit);

            // Edit Mode, Export and Copy Into are added only while a debugger is attached to the
            // process, so a normal run offers Full Screen and Print, plus Import when allowed.
            if (System.Diagnostics.Debugger.IsAttached)
            {
                PagePanel.PanelPageActions.Add(new PagePanelAction { Name = "Edit Mode", OnClickJQuery = "TurnOnEditMode();", ID = "EditMode" });
            }
            PagePanel.PanelPageActions.Add(new PagePanelAction { Name = "Full Screen Mode", OnClickJQuery = "TurnOnFullScreenMode();", ID = "FullScreenMode" });
            PagePanel.PanelPageActions.Add(new PagePanelAction { Name = "Print Dashboard", OnClickJQuery = "DashboardPrint();" });
            if (System.Diagnostics.Debugger.IsAttached)
            {
                PagePanel.PanelPageActions.Add(new PagePanelAction { Name = "Export Dashboard", OnClickJQuery = "DashboardExport();" });
            }
            // Import needs Edit permission on this dashboard, and a fixed dashboard also needs a
            // valid WM licence. For example, canEdit true and DashboardFixed true with no valid
            // licence gives no Import action.
            if (canEdit && (!DashboardView.DashboardFixed || isValidWM))
            {
                PagePanel.PanelPageActions.Add(new PagePanelAction { Name = "Import Dashboard", OnClickJQuery = "DashboardImportLoad();" });
            }
            if (System.Diagnostics.Debugger.IsAttached)
            {
                PagePanel.PanelPageActions.Add(new PagePanelAction { Name = "Copy Into", OnClickJQuery = "DashboardCopyIntoLoad();", ToolTip = "Copy a dashboard section from another dashboard into this dashboard." });
            }
        }

        /// <summary>
        /// Fills DashboardFilters from the DashboardFilter rows for the URL record ID.
        /// DefaultFilter is selected as Filter, so each row starts with its default as the current
        /// value, which a request value under the same FilterCode then overrides.
        /// </summary>
        private void LoadDashboardFilter()
        {
            DataHelper dh = new DataHelper();
            dh.AddParameter("DashboardID", URLHelper.RecordID(), SqlDbType.Int);
            dh.SQLQuery = "SELECT DashboardFilterID, DashboardID, FilterCode, FilterName, FilterDescription, DefaultFilter AS Filter, ControlType, DropdownListSQL, DropdownAllowMultipleSelection " +
                "FROM DashboardFilter WHERE DashboardID = @DashboardID";
            // This first sort uses the stored names, which the loop can rewrite, so the list is
            // sorted again at the end of the method.
            List<DashboardFilter> dashboardFilterList = dh.CreateList<DashboardFilter>().OrderBy(a => a.FilterName).ToList();

            DashboardFilters = new List<DashboardFilter>();

            // One cache instance serves every user-defined field lookup in the loop.
            CacheUserDefinedFields cudf = new CacheUserDefinedFields();
            foreach (DashboardFilter df in dashboardFilterList)
            {
                bool enabled = true;

                // The request value keyed by the filter's own code; when it is not null it takes
                // precedence over the stored default below.
                string filterRequest = URLHelper.GetRequestValue(df.FilterCode);
                if (df.FilterCode.StartsWith("OrgStructure"))
                {
                    // The character after the twelve-letter prefix "OrgStructure" is the structure
                    // level, so "OrgStructure2" is named "Org2. " plus the level-2 name for the
                    // viewed academic year. A non-digit in that place makes int.Parse throw.
                    df.FilterName = "Org" + df.FilterCode.Substring(12, 1) + ". " + new CacheOrganisationStructureDefinition().OrganisationStructureLevelName(URLHelper.GetViewedAcademicYearID(), int.Parse(df.FilterCode.Substring(12, 1)));
                }

                // Course, then Enrolment, then Student are checked, and the first word found is
                // removed from the code to form the key for the field cache. A field the cache
                // reports as disabled sets enabled to false, which keeps the filter out of
                // DashboardFilters.
                if (df.FilterCode.Contains("UserDefinedString"))
                {
                    string fieldType = string.Empty;
                    if (df.FilterCode.Contains("Course"))
                    {
                        fieldType = "Course";
                    }
                    else if (df.FilterCode.Contains("Enrolment"))
                    {
                        fieldType = "Enrolment";
                    }
                    else if (df.FilterCode.Contains("Student"))
                    {
                        fieldType = "Student";
                    }

                    // Replace removes every occurrence of the word, not only a prefix; for example
                    // "StudentUserDefinedString1" becomes "UserDefinedString1".
                    string user_definedData = df.FilterCode.Replace(fieldType, string.Empty);           

                    df.FilterName = cudf.UserDefinedFieldsText(user_definedData, fieldType);
                    enabled = cudf.UserDefinedFieldsEnabled(user_definedData, fieldType);
                }

                // The request value comes first, then the stored default. An empty request string
                // is not null, so it is chosen, then fails the check below; df.Filter keeps its
                // default but no dropdown text is looked up.
                string filter = filterRequest ?? (df.Filter ?? null);

                if (!string.IsNullOrEmpty(filter))
                {
                    df.Filter = filter;
                    // Only a single dropdown value is looked up. A value containing "|" holds
                    // several selections and leaves FilterDataText unset.
                    if (df.ControlType == DashboardFilter.controlType.Dropdown.ToString() && !filter.Contains("|"))
                    {
                        // The filter's own DropdownListSQL becomes a derived table, and the
                        // DataText of the row whose DataValue equals the filter value is read.
                        // Clearing the parameters drops the DashboardID one, and then the academic
                        // year and staff values that dropdown queries can reference are bound.
                        dh.SQLQuery = "SELECT DataText FROM (" + df.DropdownListSQL + ")A WHERE DataValue = @DataValue";
                        dh.QueryParameters.Clear();
                        dh.AddParameter("DataValue", filter, SqlDbType.VarChar);
                        dh.AddParameter("AcademicYearCode", URLHelper.GetViewedAcademicYearCode(), SqlDbType.Char);
                        dh.AddParameter("AcademicYearID", URLHelper.GetViewedAcademicYearID(), SqlDbType.Char);
                        dh.AddParameter("LoggedOnStaffID", SessionHelper.GetSessionValue(SessionHelper.SessionVariable.StaffID), SqlDbType.Int);
                        try
                        {
                            df.FilterDataText = dh.ExecuteScalar();
                        }
                        catch
                        {
                            // Any failure in the lookup clears both the value and its text, so the
                            // filter shows as unset instead of the page failing.
                            df.Filter = null;
                            df.FilterDataText = null;
                        }
                    }
                }

                if (enabled)
                {
                    DashboardFilters.Add(df);
                }
            }
            // Final sort by display name, taken after the OrgStructure and user-defined names were
            // rewritten in the loop.
            DashboardFilters = DashboardFilters.OrderBy(a => a.FilterName).ToList();
        }

        /// <summary>
        /// Builds the "Dashboards" selector grid from vDashboard, then replaces its full data list
        /// with only the rows the current user has Open permission on, keeping the query's
        /// PageMenuDescription order. Every row's DashboardID needs a value, since .Value is read.
        /// </summary>
        public static Grid DashboardRecordSelector()
        {
            PagePanelRecordSelector pprs = new PagePanelRecordSelector();
            pprs.SQLQuery = "SELECT DashboardID,PageMenuDescription FROM vDashboard ORDER BY PageMenuDescription";
            pprs.GridColumn = new GridColumn { ColumnName = "Name", ColumnID = "PageMenuDescription", Width = 9 };
            pprs.GridTitle = "Dashboards";
            pprs.URL = "Reporting/Dashboard";
            pprs.DataListName = "PageMenuView";
            pprs.PrimaryKeyColumn = "DashboardID";
            pprs.MethodController = "Reporting";
            pprs.MethodLoad = "DashboardRecordSelector";
            // GenerateGrid fills RecordSelectorGrid.DataListAll, which the loop below narrows.
            pprs.GenerateGrid<PageMenuView>();

            CacheUserPermission cup = new CacheUserPermission();

            List<baseView> dashboardAccessiable = new List<baseView>();
            foreach (PageMenuView pm in pprs.RecordSelectorGrid.DataListAll)
            {
                if (cup.HasDashboardPermission(pm.DashboardID.Value, Permission.PermissionType.Open))
                {
                    dashboardAccessiable.Add(pm);
                }
            }
            pprs.RecordSelectorGrid.DataListAll = dashboardAccessiable;

            return pprs.RecordSelectorGrid;
        }

        /// <summary>
        /// Returns an unloaded list definition: only the query is set, giving every dashboard's ID
        /// as DataValue and name as DataText.
        /// </summary>
        public static DropDownList LoadDDLDashboard()
        {
            DropDownList ddlMenuPageSubCategory = new DropDownList();
            ddlMenuPageSubCategory.SQLQuery = "SELECT DashboardID AS DataValue, DashboardName AS DataText FROM Dashboard";
            return ddlMenuPageSubCategory;
        }

        public static DropDownList LoadDDLDashboardSection()
        {
            DropDownList ddlMenuPageSubCategory = new DropDownList();
            ddlMenuPageSubCategory.SQLQuery = "SELECT DashboardSectionID AS DataValue, DashboardSectionName AS DataText FROM DashboardSection WHERE DashboardID = @ControlValueField1";
            return ddlMenuPageSubCategory;
        }

        /// <summary>
        /// Copies the section whose ID is in the argument's DashboardSectionID, along with its
        /// columns, into the dashboard given by the URL record ID; no other field of the argument
        /// is read. Returns a success or danger message instead of throwing.
        /// </summary>
        public static MessageViewer DashboardCopyIntoSave(DashboardSectionView DashboardSectionView)
        {
            MessageViewer mv = new MessageViewer();

            DataHelper dh = new DataHelper();
            try
            {
                dh.SQLQuery = "SELECT * FROM DashboardSection WHERE DashboardSectionID = @DashboardSectionIDCopyFrom";
                dh.AddParameter("DashboardSectionIDCopyFrom", DashboardSectionView.DashboardSectionID, SqlDbType.Int);
                DashboardSectionView dsv = dh.CreateRecord<DashboardSectionView>();

                // The ID is zeroed and the row pointed at the current dashboard before it is saved
                // as a new section.
                dsv.DashboardSectionID = 0;
                dsv.DashboardID = int.Parse(URLHelper.RecordID());

                // The copy goes after the last section: an existing maximum order of 4 gives 5,
                // and a dashboard with no sections gets 0 from COALESCE, so 1.
                dh.SQLQuery = "SELECT COALESCE(MAX(DashboardSectionOrder),0) FROM DashboardSection WHERE DashboardID = @DashboardID";
                // The source-ID parameter from the first query is still bound and is used again by
                // the column query below.
                dh.AddParameter("DashboardID", dsv.DashboardID, SqlDbType.Int);
                int currentRow = int.Parse(dh.ExecuteScalar());
                dsv.DashboardSectionOrder = currentRow + 1;

                // WHERE 1 = 0 gives UpdateTable the DashboardSection columns without reading any
                // rows.
                dh.SQLQuery = "SELECT * FROM DashboardSection WHERE 1 = 0";
                dh.UpdateTable(dsv, "DashboardSectionID");

                int dashboardSectionID = dh.NewRecordID.Value;

                // Reads the source section's columns through the still-bound
                // @DashboardSectionIDCopyFrom, then moves each one to the new section with a zero
                // ID before the whole list is saved.
                dh.SQLQuery = "SELECT * FROM DashboardSectionColumn WHERE DashboardSectionID = @DashboardSectionIDCopyFrom";
                List<DashboardSectionColumnView> dsvList = dh.CreateList<DashboardSectionColumnView>();
                foreach (DashboardSectionColumnView dscv in dsvList)
                {
                    dscv.DashboardSectionColumnID = 0;
                    dscv.DashboardSectionID = dashboardSectionID;
                }
                dh.UpdateTable(dsvList, "DashboardSectionColumnID");

                mv.MessageType = MessageViewer.messageType.success;
                mv.MessageText = "The Dashboard Section was successfully added.";
            }
            catch (Exception e)
            {
                // An exception in any step above becomes a danger message that carries the
                // exception text.
                mv.MessageType = MessageViewer.messageType.danger;
                mv.MessageText = "The Dashboard Section was not successfully added.: " + e.Message;
            }

            return mv;
        }

        /// <summary>
        /// Writes an XML file named after the dashboard, holding its sections, filters and section
        /// columns. Each table gets its own query and a DashboardID replacement parameter taken
        /// from the URL record ID.
        /// </summary>
        public static void DashboardExport()
        {
            XMLTableGenerator xml = new XMLTableGenerator();

            DataHelper dh = new DataHelper();
            dh.SQLQuery = "SELECT DashboardName FROM Dashboard WHERE DashboardID = @DashboardID";
            dh.AddParameter("DashboardID", URLHelper.RecordID(), SqlDbType.Int);
            xml.Filename = dh.ExecuteScalar();

            XMLTable DashboardSection = new XMLTable();
            DashboardSection.SQLQuery = "SELECT * FROM DashboardSection WHERE DashboardID = @DashboardID";
            DashboardSection.TableName = "DashboardSection";
            DashboardSection.DataViewName = "SELDEVEX.DashboardSectionView";
            // The key column is flagged, and DashboardID is marked UseRecordID; the filter table
            // below is set up the same way.
            DashboardSection.Columns.Add(new XMLColumn { ColumnName = "DashboardSectionID", IsPrimaryKey = true});
            DashboardSection.Columns.Add(new XMLColumn { ColumnName = "DashboardID", UseRecordID = true});
            DashboardSection.QueryParameters.Add(new QueryParameter { Tag = "DashboardID", ReplaceValue = URLHelper.RecordID(), DataType = SqlDbType.Int });
            xml.XMLTables.Add(DashboardSection);

            XMLTable DashboardFilter = new XMLTable();
            DashboardFilter.SQLQuery = "SELECT * FROM DashboardFilter WHERE DashboardID = @DashboardID";
            DashboardFilter.TableName = "DashboardFilter";
            DashboardFilter.DataViewName = "SELDEVEX.DashboardFilter";
            DashboardFilter.Columns.Add(new XMLColumn { ColumnName = "DashboardFilterID", IsPrimaryKey = true});
            DashboardFilter.Columns.Add(new XMLColumn { ColumnName = "DashboardID", UseRecordID = true});
            DashboardFilter.QueryParameters.Add(new QueryParameter { Tag = "DashboardID", ReplaceValue = URLHelper.RecordID(), DataType = SqlDbType.Int });
            xml.XMLTables.Add(DashboardFilter);

            XMLTable DashboardSectionColumn = new XMLTable();
            // Section columns are selected through their sections. Their DashboardSectionID is
            // exported as a foreign-key reference to DashboardSection by DashboardSectionName, not
            // as the numeric ID.
            DashboardSectionColumn.SQLQuery = "SELECT * FROM DashboardSectionColumn WHERE DashboardSectionID IN (SELECT DashboardSectionID FROM DashboardSection WHERE DashboardID =  @DashboardID)";
            DashboardSectionColumn.TableName = "DashboardSectionColumn";
            DashboardSectionColumn.DataViewName = "SELDEVEX.DashboardSectionColumnView";
            DashboardSectionColumn.Columns.Add(new XMLColumn { ColumnName = "DashboardSectionColumnID", IsPrimaryKey = true });
            DashboardSectionColumn.Columns.Add(new XMLColumn { ColumnName = "DashboardSectionID", UseForeignKey = true, ForeignKeyTable = "DashboardSection", ForeignKeyColumn = "DashboardSectionName" });
            DashboardSectionColumn.QueryParameters.Add(new QueryParameter { Tag = "DashboardID", ReplaceValue = URLHelper.RecordID(), DataType = SqlDbType.Int });
            xml.XMLTables.Add(DashboardSectionColumn);

            xml.CreateFile();
        }

        /// <summary>
        /// Replaces the current dashboard's sections, section columns and filters with those in an
        /// imported file.
        /// </summary>
        public static MessageViewer DashboardImport()
        {
            // The delete and the import share one transaction, so an import that fails leaves the
            // dashboard's sections, columns and filters as they were.
            using System.Transactions.TransactionScope scope = new System.Transactions.TransactionScope();

            // Delete
            DataHelper dh = new DataHelper();
            // Section columns are deleted first because they are found through a subquery on
            // DashboardSection. Deleting the sections first would leave that subquery empty and
            // the columns in place.
            dh.SQLQuery = "DELETE FROM DashboardSectionColumn WHERE DashboardSectionID IN (SELECT DashboardSectionID FROM DashboardSection WHERE DashboardID =  @DashboardID) " +
                "DELETE FROM DashboardSection WHERE DashboardID = @DashboardID " +
                "DELETE FROM DashboardFilter WHERE DashboardID = @DashboardID";
            dh.AddParameter("DashboardID", URLHelper.RecordID(), SqlDbType.Int);
            dh.RunSQL();

            // Import
            XMLTableSave xts = new XMLTableSave();
            MessageViewer mv = xts.ImportFile();
            // A returned non-success message leaves Complete uncalled, just as an exception would.
            if (mv.MessageType == MessageViewer.messageType.success) { scope.Complete(); }
            return mv;
        }
    }
}
