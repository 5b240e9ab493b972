/*
 * Keeps the whole state of one data grid: its loaded rows, filters, sort, paging, popup record and
 * selection settings. InitialiseGrid<T> loads rows through DataHelper into DataListAll and
 * DataListFilter, then builds the filters, sort object and width. On each postback UserInteraction
 * takes the new and old grid states plus a submitted button value of the form
 * "Action|Command|Key". It carries filters, sort and paging across, reapplies filters and sort,
 * then runs the matching save, delete, add, paging, popup, sort or selection handler. Rows are
 * reached by reflection through property names held in PrimaryKeyColumn, ForeignKeyColumn and each
 * GridColumn, and posted values are read from the current HTTP request with keys built from
 * DataListName or ID; the Pre events can veto saves and deletes.
 */
#region using statements
using System;
using System.Collections.Generic;
using System.ComponentModel.DataAnnotations;
using System.Data;
using System.Linq;
using System.Text.RegularExpressions;
using System.Web;
using System.Web.Mvc;
using static SELDEVEX.PageBuilderEnum;

#endregion

namespace SELDEVEX
{
    /// <summary>
    /// Many handlers read this instance's own DataListFilter, DataListAll, PrimaryKeyColumn,
    /// PagerRowsPerPage and events rather than gridNew's, so UserInteraction has to be called on an
    /// instance that holds the current rows and the event handlers.
    /// </summary>
    public class Grid
    {
        /// <summary>
        /// Raised by SaveData and SaveSelectedRow just before the database write; the handler gets
        /// gridNew by ref, the record about to be written and a ref flag, and setting the flag to
        /// false cancels that save.
        /// </summary>
        public event GridPreSaveEventHandler PreSave;
        /// <summary>
        /// Raised after a successful write: in SaveData after the success message is set, and in
        /// SaveSelectedRow after the row has been taken out of gridNew.DataListFilter.
        /// </summary>
        public event GridPostSaveEventHandler PostSave;
        /// <summary>
        /// Raised by DeleteRow before the null-row check, so a handler can receive a null row when
        /// the key was not found in DataListAll; setting the ref flag to false cancels the delete.
        /// </summary>
        public event GridPreDeleteEventHandler PreDelete;
        /// <summary>
        /// Raised by DeleteRow after the database delete, the removal from DataListFilter and the
        /// success message.
        /// </summary>
        public event GridPostDeleteEventHandler PostDelete;
        /// <summary>
        /// Drives the "Command", "Export" and "SelectCommand" buttons; with no handler attached
        /// those buttons do nothing. The row passed can be null when its key is not in DataListAll.
        /// </summary>
        public event GridCommandEventHandler Command;
        /// <summary>
        /// Raised only through GridRowCreating, which passes refs to its own parameters.
        /// </summary>
        public event GridRowCreatingEventHandler RowCreating;
        public event GridTotalRowCreatingEventHandler TotalRowCreating;
        /// <summary>
        /// Raised as the last step of UserInteraction whenever a button value was submitted, after
        /// the matching handler has run.
        /// </summary>
        public event GridPostInteractionEventHandler PostInteraction;
        /// <summary>
        /// Receives by ref the list of changed and new inline rows, so a handler can edit or
        /// replace that list, or veto the write with the ref flag.
        /// </summary>
        public event GridPreSaveDirectlyEventHandler PreSaveDirectly;
        /// <summary>
        /// Raised by SaveDirectlyOnGrid even when the write was vetoed or the list is empty.
        /// </summary>
        public event GridPostSaveDirectlyEventHandler PostSaveDirectly;
        public event GridPrePopupLoadEventHandler PrePopup;

        /// <summary>
        /// Rows currently on show, after filters and sort. Paging, record navigation, inline saving
        /// and index lookups all work on this list.
        /// </summary>
        public List<baseView> DataListFilter { get; set; }
        /// <summary>
        /// Every loaded row; primary and foreign key lookups search this list, so they can find a
        /// row that the filters hide. InitialiseGrid points both lists at one List instance, so
        /// removing a row from one removes it from the other until a filter or sort assigns
        /// DataListFilter a new list.
        /// </summary>
        public List<baseView> DataListAll { get; set; }

        /// <summary>
        /// Row type name: joined to DataListNamespace for Type.GetType when creating rows, and used
        /// as the prefix of popup form keys, e.g. "Customer.Name".
        /// </summary>
        public string DataListName { get; set; }
        public string DataListNamespace { get; set; }

        public List<GridColumn> GridColumns { get; set; }
        public List<GridButton> GridButtons { get; set; }
        public List<GridButton> GridHeaderButtons { get; set; }
        /// <summary>
        /// Each filter's ColumnID names a row property and its Filter text is parsed by
        /// ApplyFilters; a null Filter means that column is not filtered.
        /// </summary>
        public List<GridFilter> GridFilters { get; set; }
        public List<GridFilter> GridDefaultFilters { get; set; }
        /// <summary>
        /// A null ColumnID means no sorting; UserInteraction hands gridOld's GridSort object to
        /// gridNew without copying it.
        /// </summary>
        public GridSort GridSort { get; set; }

        /// <summary>
        /// Chooses between Edit and Details mode whenever a popup is opened or record navigation is
        /// used.
        /// </summary>
        public bool IsEditable { get; set; }

        /// <summary>
        /// When false, ApplyFilters returns at once, so filter text is neither carried over nor
        /// applied.
        /// </summary>
        public bool HasFilter { get; set; }
        public bool HasFilterOpen { get; set; }

        private bool _HasFilterDelete = true;
        public bool HasFilterDelete
        {
            get
            {
                return _HasFilterDelete;
            }
            set
            {
                _HasFilterDelete = value;
            }
        }

        public bool _ShowAppliedFilter { get; set; }
        /// <summary>
        /// When true, ApplyFilters appends one "[Column name: filter]" block per non-empty filter
        /// to AppliedFilterText, e.g. filter "ab*" on a column titled Customer gives " - [Customer:
        /// ab*]".
        /// </summary>
        public bool ShowAppliedFilter
        {
            get
            {
                return _ShowAppliedFilter;
            }
            set
            {
                _ShowAppliedFilter = value;
            }
        }
        public string AppliedFilterText { get; set; }

        private bool _HasSort = true;
        public bool HasSort
        {
            get
            {
                return _HasSort;
            }
            set
            {
                _HasSort = value;
            }
        }

        public bool HasAddNewButton { get; set; }
        public bool HasSaveAndRefreshButton { get; set; }
        public string AddNewPopUpFile { get; set; }
        public string AddNewDetailsURL { get; set; }
        /// <summary>
        /// When true, every postback saves the inline-edited rows of the current page before any
        /// button-specific handling.
        /// </summary>
        public bool HasSaveDirectlyOnGrid { get; set; }
        public bool HasExportPDFButton { get; set; }
        public bool HasExportExcelButton { get; set; }
        public bool HasRefreshButton { get; set; }
        /// <summary>
        /// The default comes from GlobalSetting, so each new Grid starts with the site-wide
        /// setting.
        /// </summary>
        public bool HasTallMode { get; set; } = GlobalSetting.GridHasTallModeDefault;
        private bool _HasColumnHeader = true;
        public bool HasColumnHeader
        {
            get
            {
                return _HasColumnHeader;
            }
            set
            {
                _HasColumnHeader = value;
            }
        }        

        private bool _HasForwardBackButtons = true;
        public bool HasForwardBackButtons
        {
            get
            {
                return _HasForwardBackButtons;
            }
            set
            {
                _HasForwardBackButtons = value;
            }
        }

        public bool HasPager { get; set; }
        /// <summary>
        /// The Range attribute only matters to validation; the setter stores any value. Page n
        /// covers DataListFilter indexes (n-1)*rows to n*rows-1, e.g. page 3 at 20 rows is indexes
        /// 40 to 59.
        /// </summary>
        private int _PagerRowsPerPage = 20;
        [Range(10, 100, ErrorMessage = "10-100")]
        public int PagerRowsPerPage 
        {
            get
            {
                return _PagerRowsPerPage;
            }
            set
            {
                _PagerRowsPerPage = value;
            }
        }
        /// <summary>
        /// Read from the old grid on "PagerGo": when set, the page is reset to 1 so the user does
        /// not land on a page past the end after switching to more rows per page.
        /// </summary>
        public bool PagerRowsPerPageDirty { get; set; }
        /// <summary>
        /// One-based page number; UserInteraction sets it on every paging, popup and save path from
        /// gridOld's value.
        /// </summary>
        private int _PagerCurrentPage = 1;
        public int PagerCurrentPage
        {
            get
            {
                return _PagerCurrentPage;
            }
            set
            {
                _PagerCurrentPage = value;
            }
        }

        public string Title { get; set; }
        /// <summary>
        /// Prefix for inline-edit form keys such as "Orders[42].Qty" and
        /// "Orders.CountOfNewRecords".
        /// </summary>
        public string ID { get; set; }
        public string MethodLoad { get; set; }
        public string MethodController { get; set; }
        public string SQLQueryLoad { get; set; }
        public List<QueryParameter> SQLQueryParameters { get; set; }
        private String _SQLQuerySave;
        /// <summary>
        /// Query used for writes: SaveData and DeleteRow wrap it as a subquery filtered by the key,
        /// while SaveSelectedRow and SaveDirectlyOnGrid pass it to DataHelper unchanged.
        /// </summary>
        public string SQLQuerySave
        {
            get
            {
                return CodeLibrary.NZ(_SQLQuerySave, SQLQueryLoad);
            }
            set
            {
                _SQLQuerySave = value;
            }
        }

        /// <summary>
        /// Holds the primary key value of the record in the popup, not a row index; SaveData resets
        /// it to -1 after a save, and DeleteRow only restores the popup mode when it is 0 or more.
        /// </summary>
        private int _PopupRowToDisplay = -1;
        public int PopupRowToDisplay
        {
            get
            {
                return _PopupRowToDisplay;
            }
            set
            {
                _PopupRowToDisplay = value;
            }
        } // -1 is the default
        /// <summary>
        /// Record bound to the popup; after a "Popup" lookup it is null when the key was not found,
        /// which switches the popup off and shows an error.
        /// </summary>
        public baseView PopUpData { get; set; }
        /// <summary>
        /// Name of the row property holding the key. Navigation, SaveData and deletion cast or
        /// parse it as int, so the property must hold an int.
        /// </summary>
        public string PrimaryKeyColumn { get; set; }
        /// <summary>
        /// Property matched against the checkbox key suffix in SaveSelected, compared as strings.
        /// </summary>
        public string ForeignKeyColumn { get; set; }
        public PopUpMode? GridPopUpMode { get; set; }
        public enum PopUpMode { Edit, Add, Details, None }
        /// <summary>
        /// Held as text but parsed with int.Parse in SetTotalPercentageGridWidth, so it must hold a
        /// whole number.
        /// </summary>
        private string _GridButtonWidth = "1";
        public string GridButtonWidth
        {
            get
            {
                return _GridButtonWidth;
            }
            set
            {
                _GridButtonWidth = value;
            }
        }
        /// <summary>
        /// Key of the record created by the last Add-mode save, as text; SaveAndReload uses it to
        /// reopen the new row and AddAnotherAndGoToURL passes it as the RecordID URL parameter.
        /// </summary>
        private string AddedRowID
        {
            get;
            set;
        }
        /// <summary>
        /// When set, the key of a newly added record is read from this property of the saved record
        /// instead of from DataHelper.NewRecordID.
        /// </summary>
        public string AddedRequestColumn { get; set; }
        public string PostEditJSFunction { get; set; }
        public string PostSubmitJSFunction { get; set; }
        public string PreSubmitJSFunction { get; set; }
        public string LoadJSFunction { get; set; }
        public GridReportGenerator.ExportType ExportType { get; set; }
        /// <summary>
        /// SaveData only adds its success message when this is null, so a message set earlier, e.g.
        /// by a PreSave handler, is kept.
        /// </summary>
        public MessageViewer MessageViewer { get; set; }
        public GridSelect Select { get; set; }
        /// <summary>
        /// Adds one width unit for the selection column in SetTotalPercentageGridWidth.
        /// </summary>
        public bool IsSelectable { get; set; }
        private GridSelectMode _SelectMode = GridSelectMode.Multi;
        public enum GridSelectMode { Multi, Single }
        public GridSelectMode SelectMode
        {
            get
            {
                return _SelectMode;
            }
            set
            {
                _SelectMode = value;
            }
        }
        /// <summary>
        /// Flipped by "ToggleCustomDataView" and otherwise copied from the old grid on every
        /// postback.
        /// </summary>
        public bool HasCustomDataView { get; set; }
        public string CustomDataPartialView { get; set; }
        public bool HasToggleCustomDataView { get; set; }
        public bool AllowHTML { get; set; }
        public string HiddenVariables { get; set; }
        public string HiddenVariables2 { get; set; }
        public string HiddenVariables3 { get; set; }
        public string HiddenVariables4 { get; set; }
        public string HiddenVariables5 { get; set; }
        public string HiddenVariables6 { get; set; }
        public string HiddenVariables7 { get; set; }
        public string HiddenVariables8 { get; set; }
        /// <summary>
        /// Stored on the instance UserInteraction is called on, not on gridNew.
        /// </summary>
        public string SubmitButtonValue {get; set; }
        /// <summary>
        /// When set, SaveData reads the saved row back through SQLQueryLoad so the grid shows
        /// values as the database returns them rather than as posted.
        /// </summary>
        public bool ReloadSavedRow { get; set; }
        private bool _HasRecordCount = true;
        public bool HasRecordCount
        {
            get
            {
                return _HasRecordCount;
            }
            set
            {
                _HasRecordCount = value;
            }
        }
        private bool _InPopup = false;
        public bool InPopup
        {
            get
            {
                return _InPopup;
            }
            set
            {
                _InPopup = value;
            }
        }
        /// <summary>
        /// Number of new inline rows posted, read from the form key "&lt;ID&gt;.CountOfNewRecords";
        /// the rows use RowIDs New1 to NewN.
        /// </summary>
        public int CountOfNewRecords { get; set; }
        /// <summary>
        /// Switches SetTotalPercentageGridWidth between a computed width and a flat 100.
        /// </summary>
        private bool _HasScrollHeader;
        public bool HasScrollHeader 
        {
            get
            {
                return _HasScrollHeader;
            }
            set
            {
                _HasScrollHeader = value;
            }
        }
        public int TotalPercentageGridWidth { get; set; }
        /// <summary>
        /// InitialiseGrid prefixes a non-empty value with a comma, e.g. "#x" becomes ",#x".
        /// </summary>
        public string PostBackSelector { get; set; }
        public bool HasColumnFooter { get; set; }
        /// <summary>
        /// Set from DataHelper.NewRecordID on an Add-mode save without AddedRequestColumn, and
        /// carried from the old grid on each postback.
        /// </summary>
        public int? LastAddedRowID { get; set; }

        public string HTMLAfterGrid { get; set; }

        #region InitialiseGrid
        /// <summary>
        /// GridColumns must be set before this call, because filter creation and the width
        /// calculation read it; DataListName is not derived here, only the namespace of T.
        /// </summary>
        public void InitialiseGrid<T>() where T : baseView
        {
            // Get the first resultset's data
            List<baseView> resultListBaseView = new List<baseView>();

            DataHelper dh = new DataHelper();
            dh.SQLQuery = SQLQueryLoad;
            // The helper's own parameter list is only replaced when parameters were supplied.
            if (SQLQueryParameters != null)
            {
                dh.QueryParameters = SQLQueryParameters;
            }

            List<T> dataSet = dh.CreateList<T>();
            // Rows are copied one by one because a List<T> cannot be used as a List<baseView>
            // directly.
            foreach (T row in dataSet)
            {
                resultListBaseView.Add(row);
            }

            // Both properties get the same list instance, so until filtering or sorting builds a
            // new list they stay in step.
            DataListFilter = resultListBaseView;
            DataListAll = resultListBaseView;

            // Initialise the filter classes
            InitialiseGridFilters();

            // Initialise the sort class
            GridSort = new GridSort();

            // Try to get the namespace
            DataListNamespace = typeof(T).Namespace;

            // Runs after the columns are known; HasScrollHeader, IsSelectable and GridButtonWidth
            // must already be set for the result to be right.
            SetTotalPercentageGridWidth();

            // Each call adds another leading comma, so this should run once per grid.
            if (!string.IsNullOrEmpty(PostBackSelector))
            {
                PostBackSelector = "," + PostBackSelector;
            }
        }
        #endregion

        #region InitialiseGridFilters
        /// <summary>
        /// Builds one empty filter per visible column when none exist; otherwise reapplies the
        /// existing filters to DataListFilter. Default filters are then appended and applied, so a
        /// default filter narrows the rows on top of any user filter on the same column.
        /// </summary>
        public void InitialiseGridFilters()
        {
            if (GridFilters == null)
            {
                GridFilters = new List<GridFilter>();
                foreach (GridColumn column in GridColumns.Where(m => m.Width != 0)) // Columns with no width will not have filters because the filter would not be visible
                {
                    GridFilter f = new GridFilter();
                    f.ColumnID = CodeLibrary.NZ(column.FilterColumnID, column.ColumnID);
                    GridFilters.Add(f);
                }
            }
            else
            {
                // this cannot be passed by ref, so a local holds the reference; old and new are
                // the same grid, so filters carry over to themselves.
                Grid grid = this;
                ApplyFilters(ref grid, grid);
            }

            if (GridDefaultFilters != null)
            {
                // Appended after the column filters, so a column can end up with two filters, and
                // ApplyFilters applies both in turn.
                GridFilters.AddRange(GridDefaultFilters);
                Grid grid = this;
                ApplyFilters(ref grid, grid);
            }
        }
        #endregion

        #region SetTotalPercentageGridWidth
        /// <summary>
        /// With a scroll header the width is the sum of column widths, the button width and one for
        /// a selection column, times 8.33. E.g. widths 2, 3 and 4, button "1" and selectable give
        /// 11 × 8.33 = 91.63, which Convert.ToInt32 rounds to 92.
        /// </summary>
        public void SetTotalPercentageGridWidth()
        {
            if (HasScrollHeader)
            {
                TotalPercentageGridWidth = Convert.ToInt32((GridColumns.Sum(a => a.Width) + int.Parse(GridButtonWidth) + (IsSelectable ? 1 : 0)) * 8.33);
            }
            else
            {
                TotalPercentageGridWidth = 100;
            }
        }
        #endregion

        #region UserInteraction
        // Decide what to do next depending on the past interaction by the user
        public Grid UserInteraction(Grid gridNew, Grid gridOld, string SubmitButton, FormCollection form)
        {
            // New values carried over from the last Grid state
            gridNew.GridFilters = gridOld.GridFilters;
            // gridNew gets the very same filter list and sort object as gridOld, so changes made
            // through either grid are seen by both.
            gridNew.GridSort = gridOld.GridSort;

            // No actions have been performed
            if (SubmitButton == null)
            {
                // On a plain load nothing is reapplied and PostInteraction is not raised.
                return gridNew;
            }

            // Drives one postback: after carrying state across and reapplying filters and sort,
            // exactly one handler in the else-if chain runs for the action part of the button
            // value, and the returned grid is the one rendered next.
            SubmitButtonValue = SubmitButton;

            // Each button action Value is appended with additional details to determine what needs to be done i.e. button action + primary key value
            string[] ButtonSplit = SubmitButton.Split('|');
            // The value has the form "Action|CommandName|PrimaryKey", e.g. "Delete|Delete|42"
            // gives action Delete, command name Delete and key 42.
            string ButtonAction = ButtonSplit[0]; // The button type i.e. Add, Edit, Delete
            string ButtonCommandName = "";
            int ButtonPrimaryKeyValue = 0;

            if (ButtonSplit.Length > 1)
            {
                ButtonCommandName = ButtonSplit[1];
            }

            if (ButtonSplit.Length > 2)
            {
                // The third part must be an integer, since int.Parse throws on anything else.
                ButtonPrimaryKeyValue = int.Parse(ButtonSplit[2]);
            }

            // Remove all filters
            if (ButtonAction == "RemoveFilter")
            {
                // Clears every filter's text and the sort column; because the filter list is
                // shared with gridOld, the old grid's filters are cleared as well.
                foreach (GridFilter gf in gridNew.GridFilters)
                {
                    gf.Filter = null;
                }
                gridNew.GridSort.ColumnID = null;
            }

            // Reapply New the Filters (do not reset the filter textbox data)
            ApplyFilters(ref gridOld, gridNew);

            // Reapply the Sort
            ApplySort(ref gridNew);

            // Carry over the LastAddedRowID
            gridNew.LastAddedRowID = gridOld.LastAddedRowID;

            // Carry over HasCustomDataView
            gridNew.HasCustomDataView = gridOld.HasCustomDataView;

            // Set HasFilterOpen
            gridNew.HasFilterOpen = gridOld.HasFilterOpen;

            // Set RowsPerPage, so paging is consistent
            gridNew.PagerRowsPerPage = gridOld.PagerRowsPerPage;

            // Inline editing
            if (gridNew.HasSaveDirectlyOnGrid || ButtonAction == "SaveDirectlyOnGrid")
            {
                // Runs before the action handlers, so inline edits on the current page are saved
                // whatever button was pressed, including paging and sorting.
                SaveDirectlyOnGrid(gridOld, ref gridNew, form);
            }

            // Filter has been updated by user
            if (ButtonAction == "Filter")
            {
                // A new filter can shrink the result, so the user is sent back to page 1; this is
                // a separate if, so the else-if chain below is still checked.
                gridNew.PagerCurrentPage = 1;

            }

            // Refresh the grid
            if (ButtonAction == "Refresh")
            {
                // Starts the else-if chain: at most one of the following handlers runs per
                // postback.
                gridNew.PagerCurrentPage = 1;
            }

            // Change which page of records is current
            else if (ButtonAction == "PagerGo")
            {
                // Keeps the old page; when the rows-per-page value changed the page goes back to
                // 1, e.g. page 5 of 5 at 10 rows becomes page 1 at 50 rows.
                gridNew.PagerCurrentPage = gridOld.PagerCurrentPage;

                if (gridOld.PagerRowsPerPageDirty == true) // reset page so if user now has less pages to choose from as results don't disappear
                {
                    gridNew.PagerCurrentPage = 1;
                }
            }

            // Go back one page - must have had records to enable the button to go here
            else if (ButtonAction == "PagerBackward")
            {
                gridNew.PagerCurrentPage = gridOld.PagerCurrentPage - 1;
            }

            // Go forward one page - must have had records to enable the button to go here
            else if (ButtonAction == "PagerForward")
            {
                gridNew.PagerCurrentPage = gridOld.PagerCurrentPage + 1;
            }

            // Go back one record
            else if (ButtonAction == "RecordBackward")
            {
                // Record navigation opens the popup in Edit mode for editable grids and in Details
                // mode otherwise.
                if (gridNew.IsEditable)
                {
                    gridNew.GridPopUpMode = PopUpMode.Edit;
                }
                else
                {
                    gridNew.GridPopUpMode = PopUpMode.Details;
                }

                gridNew.PagerCurrentPage = gridOld.PagerCurrentPage;
                // Position of the record now in the popup within this instance's DataListFilter,
                // found by comparing key values as strings; FindIndex gives -1 when it is absent.
                int PopUpRowPosition = DataListFilter.FindIndex(a => a.GetType().GetProperty(PrimaryKeyColumn).GetValue(a, null).ToString() == gridOld.PopupRowToDisplay.ToString());

                // Moving back from the first row of a page moves to the previous page, e.g. at 20
                // rows per page position 20 gives 20 % 20 = 0, so position 19 shows on the page
                // before.
                if ((PopUpRowPosition) % gridNew.PagerRowsPerPage == 0)
                {
                    gridNew.PagerCurrentPage = gridNew.PagerCurrentPage - 1;
                }

                // The key of the preceding row becomes the new popup key; the cast needs an int
                // key property.
                int PrimaryKeyValue = (int)DataListFilter[PopUpRowPosition - 1].GetType().GetProperty(PrimaryKeyColumn).GetValue(DataListFilter[PopUpRowPosition - 1], null);
                gridNew.PopupRowToDisplay = PrimaryKeyValue;
                gridNew.PopUpData = GetRowFromPrimaryKey(PrimaryKeyValue);

            }
            else if (ButtonAction == "RecordForward")
            {
                if (gridNew.IsEditable)
                {
                    gridNew.GridPopUpMode = PopUpMode.Edit;
                }
                else
                {
                    gridNew.GridPopUpMode = PopUpMode.Details;
                }

                gridNew.PagerCurrentPage = gridOld.PagerCurrentPage;
                // Same lookup as for RecordBackward, comparing key values as strings against the
                // old popup key.
                int PopUpRowPosition = DataListFilter.FindIndex(a => a.GetType().GetProperty(PrimaryKeyColumn).GetValue(a, null).ToString() == gridOld.PopupRowToDisplay.ToString());

                // Moving forward from the last row of a page moves to the next page, e.g. position
                // 19 gives (19 + 1) % 20 = 0, so position 20 is the first row of the next page.
                if ((PopUpRowPosition + 1) % gridNew.PagerRowsPerPage == 0)
                {
                    gridNew.PagerCurrentPage = gridNew.PagerCurrentPage + 1;
                }

                // The key of the following row becomes the new popup key, and its data is fetched
                // from DataListAll.
                int PrimaryKeyValue = (int)DataListFilter[PopUpRowPosition + 1].GetType().GetProperty(PrimaryKeyColumn).GetValue(DataListFilter[PopUpRowPosition + 1], null);
                gridNew.PopupRowToDisplay = PrimaryKeyValue;
                gridNew.PopUpData = GetRowFromPrimaryKey(PrimaryKeyValue);
            }

            // Display a saved record in a popup
            else if (ButtonAction == "Popup")
            {
                if (gridNew.IsEditable)
                {
                    gridNew.GridPopUpMode = PopUpMode.Edit;
                }
                else
                {
                    gridNew.GridPopUpMode = PopUpMode.Details;
                }

                gridNew.PagerCurrentPage = gridOld.PagerCurrentPage;
                // The value from GridButton.GetRowNumber is used both as the popup key and as the
                // DataListAll lookup key.
                gridNew.PopupRowToDisplay = GridButton.GetRowNumber(SubmitButton, ButtonAction, ButtonCommandName);
                gridNew.PopUpData = GetRowFromPrimaryKey(GridButton.GetRowNumber(SubmitButton, ButtonAction, ButtonCommandName));

                // A key that matches no row in DataListAll closes the popup and shows an error
                // instead of an empty form.
                if (gridNew.PopUpData == null)
                {
                    gridNew.GridPopUpMode = PopUpMode.None;
                    MessageViewer m = new MessageViewer();
                    m.MessageText = "Unable to access the record. The data appears to have been deleted since the page was first loaded.";
                    m.MessageType = MessageViewer.messageType.danger;
                    gridNew.MessageViewer = m;
                }
            }

            // Delete a row
            else if (ButtonAction == "Delete")
            {
                // The key comes from the third part of the button value; DeleteData resolves it to
                // a row and DeleteRow handles a missing one.
                DeleteData(gridOld, ref gridNew, ButtonCommandName, ButtonPrimaryKeyValue);
            }

            // Add a new record
            else if (ButtonAction == "AddNew")
            {
                AddNew(gridOld, ref gridNew);
            }

            // Add a new record and select this row
            else if (ButtonAction == "AddNewSelect")
            {
                // Behaves exactly like "AddNew" here.
                AddNew(gridOld, ref gridNew);
            }

            // Save data
            else if (ButtonAction == "Save")
            {
                SaveData(gridOld, ref gridNew, form);
            }

            // Save and edit
            else if (ButtonAction == "SaveAndReload")
            {
                // After a successful save the first filtered row is added to DataListAll if
                // missing, so the popup lookup, which searches DataListAll, can find it. The
                // recursive call then reopens the popup with the new key for an add or the old key
                // for an edit; it raises PostInteraction itself, and the outer call raises it
                // again.
                if (SaveData(gridOld, ref gridNew, form))
                {
                    if (!gridNew.DataListAll.Contains(gridNew.DataListFilter.FirstOrDefault()))
                        gridNew.DataListAll.Add(gridNew.DataListFilter.FirstOrDefault());

                    UserInteraction(gridNew, gridNew, "Popup|Popup|" + (gridOld.GridPopUpMode == PopUpMode.Add ? AddedRowID : gridOld.PopupRowToDisplay.ToString()), null);
                }
            }

            // Save and add another record
            else if (ButtonAction == "AddAnother")
            {
                // A new blank record is opened only when the save succeeded; on failure SaveData
                // has already put the failed record back in the popup.
                if (SaveData(gridOld, ref gridNew, form))
                {
                    AddNew(gridOld, ref gridNew);
                }
            }

            // Save and add another record but shift the user to another location
            else if (ButtonAction == "AddAnotherAndGoToURL")
            {
                if (SaveData(gridOld, ref gridNew, form))
                {
                    // The key of the record just added is passed on as a RecordID parameter of
                    // AddNewDetailsURL.
                    URLParameter up = new URLParameter();
                    up.ParameterName = "RecordID";
                    up.ParameterValue = AddedRowID;

                    URLHelper.ServerTransfer(URLHelper.AddParameter(gridNew.AddNewDetailsURL, up));
                }
            }
                        
            // Custom user command
            else if (ButtonAction == "Command" || ButtonAction == "Export")
            {
                // Does nothing without a Command handler. The row is looked up in DataListAll by
                // key and may be null when the key is 0 or unknown.
                if (Command != null)
                {
                    gridNew.PagerCurrentPage = gridOld.PagerCurrentPage;
                    baseView Row = GetRowFromPrimaryKey(ButtonPrimaryKeyValue);
                    Command(gridNew, Row, ButtonCommandName);

                    // After the handler, the DataListAll instance is written to the row's position
                    // in DataListFilter, searched with gridNew's PrimaryKeyColumn.
                    if (Row != null)
                    {
                        int Index = DataListFilter.FindIndex(a => a.GetType().GetProperty(gridNew.PrimaryKeyColumn).GetValue(a, null).ToString() == ButtonPrimaryKeyValue.ToString());
                        DataListFilter[Index] = Row;
                    }
                }
            }

            // Sort Column
            else if (ButtonAction == "Sort")
            {
                // The direction flips on every click, whichever column was clicked, e.g. ascending
                // on column A then clicking column B sorts B descending.
                if (gridNew.GridSort.SortDirection == GridSort.sortDirection.Ascending)
                {
                    gridNew.GridSort.SortDirection = GridSort.sortDirection.Descending;
                }
                else
                {
                    gridNew.GridSort.SortDirection = SELDEVEX.GridSort.sortDirection.Ascending;
                }

                gridNew.GridSort.ColumnID = ButtonCommandName;

                // Sorts again because the reapplied sort above used the old column and direction.
                ApplySort(ref gridNew);
            }

            // Delete selected rows
            else if (ButtonAction == "DeleteSelected")
            {
                // Deletes either every filtered row or the ticked rows, depending on the posted
                // SelectCheckBox_All value.
                DeleteSelected(gridOld, ref gridNew, form);
            }

            // Save selected rows
            else if (ButtonAction == "SaveSelected")
            {
                // Saves the selected rows and then hands the referrer URL to URLHelper.
                SaveSelected(ref gridNew, form);
            }

            // Command on all rows selected
            else if (ButtonAction == "SelectCommand")
            {
                if (Command != null)
                {
                    // Runs the Command handler once per selected row with the same command name.
                    CommandSelected(ref gridNew, ButtonCommandName, form);

                }
            }

            else if (ButtonAction == "ToggleCustomDataView")
            {
                // Based on gridOld's flag, overriding the copy made earlier.
                gridNew.HasCustomDataView = !gridOld.HasCustomDataView;
            }

            if (PostInteraction != null)
            {
                // Receives gridNew by ref, so a handler can replace the grid that is returned.
                PostInteraction(ref gridNew);
            }

            // Return the grid configuration to be rendered on the next page refresh
            return gridNew;
        }
        #endregion

        #region ApplyFilters
        /// <summary>
        /// Narrows gridNew.DataListFilter, not DataListAll, so it only ever removes rows from the
        /// list it is given. Each filter's text is split on " AND " and every term removes more
        /// rows; matching is case-insensitive against each row's property value as text.
        /// </summary>
        public void ApplyFilters(ref Grid gridOld, Grid gridNew)
        {
            // With filtering switched off even the filter list is left as it is on gridNew.
            if (!gridNew.HasFilter)
            {
                return;
            }

            // Carry landing state over to the new state
            gridNew.GridFilters = gridOld.GridFilters;

            // Reads this instance's GridFilters and GridColumns; a filter matches a column through
            // either its ColumnID or its FilterColumnID.
            if (ShowAppliedFilter == true)
            {
                foreach (GridFilter filter in GridFilters.Where(a => !String.IsNullOrEmpty(a.Filter)))
                {
                    AppliedFilterText = AppliedFilterText + "[" + GridColumns.Where(a => a.ColumnID == filter.ColumnID || a.FilterColumnID == filter.ColumnID).FirstOrDefault().ColumnName + ": " + filter.Filter + "]";
                }

                // The leading " - " is only added when at least one filter produced text.
                if (!String.IsNullOrEmpty(AppliedFilterText))
                {
                    AppliedFilterText = " - " + AppliedFilterText;
                }
            }

            //Filter on criteria
            var ItemsForDisplay = gridNew.DataListFilter;

            // Only filters with text take part; a null Filter means the column is not filtered.
            foreach (var gf in gridNew.GridFilters.Where(a => a.Filter != null))
            {
                // No records, do not continue
                if (ItemsForDisplay.Count == 0)
                {
                    break;
                }

                string[] FilterSplit;

                // Splitting is case-insensitive, e.g. "a* and *z" gives the terms "a*" and "*z",
                // and a row must satisfy both.
                FilterSplit = Regex.Split(gf.Filter, " AND ", RegexOptions.IgnoreCase);

                foreach (string FilterValue in FilterSplit)
                {
                    // Terms are lowercased and rows are compared through their lowercased
                    // ToString, so "ABC*" and "abc*" filter alike.
                    string filterValue = FilterValue.ToLower();

                    // Remove the nulls
                    ItemsForDisplay = ItemsForDisplay.Where(a => a.GetType().GetProperty(gf.ColumnID).GetValue(a, null) != null).ToList();

                    if (ItemsForDisplay.Count == 0) // No records, do not continue
                    {
                        break;
                    }
                    // Several wildcard searches on the same column joined by " or " (e.g. *asd* or *qwe*)
                    else if (filterValue.Length >= 6 && filterValue.Contains("* or *"))
                    {

                        // Must be tested before the plain contains case, because "*asd* or *qwe*"
                        // also starts and ends with a star. It becomes "asd" and "qwe", and a row
                        // stays when its value contains either one.
                        var filters = new List<string>();

                        foreach (var filter in Regex.Split(filterValue, " or ", RegexOptions.IgnoreCase))
                        {
                            filters.Add(filter.Replace("*", "").ToLower());
                        }

                        ItemsForDisplay = ItemsForDisplay.Where(a => filters.Any(b => a.GetType().GetProperty(gf.ColumnID).GetValue(a, null).ToString().ToLower().Contains(b))).ToList();
                    }
                    // Check for a not condition
                    else if (filterValue.Length >= 4 && filterValue.Substring(0, 4) == "not " && filterValue.Substring(4, 1) == "*" && filterValue.Substring(filterValue.Length - 1, 1) == "*")
                    {
                        // "not *abc*" drops rows whose value contains "abc"; every star and every
                        // "not " in the term are removed before comparing.
                        ItemsForDisplay = ItemsForDisplay.Where(a => a.GetType().GetProperty(gf.ColumnID).GetValue(a, null).ToString().ToLower().Contains(filterValue.Replace("*", "").Replace("not ", "").ToLower()) == false).ToList();
                    }
                    else if (filterValue.Length >= 4 && filterValue.Substring(0, 4).ToLower() == "not " && filterValue.Substring(4, 1) == "*")
                    {
                        // "not *abc" drops rows ending in "abc"; tested after "not *abc*", so only
                        // terms without a closing star reach it.
                        ItemsForDisplay = ItemsForDisplay.Where(a => a.GetType().GetProperty(gf.ColumnID).GetValue(a, null).ToString().ToLower().EndsWith(filterValue.Replace("*", "").Replace("not ", "").ToLower()) == false).ToList();
                    }
                    else if (filterValue.Length >= 4 && filterValue.Substring(0, 4) == "not " && filterValue.Substring(filterValue.Length - 1, 1) == "*")
                    {
                        // "not abc*" drops rows starting with "abc".
                        ItemsForDisplay = ItemsForDisplay.Where(a => a.GetType().GetProperty(gf.ColumnID).GetValue(a, null).ToString().ToLower().StartsWith(filterValue.Replace("*", "").Replace("not ", "").ToLower()) == false).ToList();
                    }
                    // Contains
                    else if (filterValue.Substring(0, 1) == "*" && filterValue.Substring(filterValue.Length - 1, 1) == "*")
                    {
                        // "*abc*" keeps rows containing "abc"; all stars are stripped, so a star
                        // inside the term matches nothing special.
                        ItemsForDisplay = ItemsForDisplay.Where(a => a.GetType().GetProperty(gf.ColumnID).GetValue(a, null).ToString().ToLower().Contains(filterValue.Replace("*", "").ToLower())).ToList();
                    }
                    // Ends with
                    else if (filterValue.Substring(0, 1) == "*")
                    {
                        // "*abc" keeps rows ending in "abc".
                        ItemsForDisplay = ItemsForDisplay.Where(a => a.GetType().GetProperty(gf.ColumnID).GetValue(a, null).ToString().ToLower().EndsWith(filterValue.Replace("*", "").ToLower())).ToList();
                    }
                    // Starts with
                    else if (filterValue.Substring(filterValue.Length - 1, 1) == "*")
                    {
                        // "abc*" keeps rows starting with "abc". The star tests come before the
                        // comparisons, so a term such as ">5*" is treated as a starts-with match.
                        ItemsForDisplay = ItemsForDisplay.Where(a => a.GetType().GetProperty(gf.ColumnID).GetValue(a, null).ToString().ToLower().StartsWith(filterValue.Replace("*", "").ToLower())).ToList();
                    }
                    // Greater Than or Equal To
                    else if (filterValue.Length >= 2 && filterValue.Substring(0, 2) == ">=")
                    {
                        // The column type is taken from the first remaining row; int, decimal and
                        // DateTime columns are compared numerically or by time, and any other type
                        // leaves the list unchanged. E.g. ">=5" keeps int values 5 and above.
                        if (ItemsForDisplay[0].GetType().GetProperty(gf.ColumnID).PropertyType.Name == "Int32" || ItemsForDisplay[0].GetType().GetProperty(gf.ColumnID).PropertyType == typeof(int?))
                        {
                            ItemsForDisplay = ItemsForDisplay.Where(a => int.Parse(a.GetType().GetProperty(gf.ColumnID).GetValue(a, null).ToString()) >= int.Parse(filterValue.Replace(">=", ""))).ToList();
                        }
                        else if (ItemsForDisplay[0].GetType().GetProperty(gf.ColumnID).PropertyType.Name == "Decimal" || ItemsForDisplay[0].GetType().GetProperty(gf.ColumnID).PropertyType == typeof(decimal?))
                        {
                            ItemsForDisplay = ItemsForDisplay.Where(a => decimal.Parse(a.GetType().GetProperty(gf.ColumnID).GetValue(a, null).ToString()) >= decimal.Parse(filterValue.Replace(">=", ""))).ToList();
                        }
                        else if (ItemsForDisplay[0].GetType().GetProperty(gf.ColumnID).PropertyType.Name == "DateTime" || ItemsForDisplay[0].GetType().GetProperty(gf.ColumnID).PropertyType == typeof(DateTime?))
                        {
                            ItemsForDisplay = ItemsForDisplay.Where(a => DateTime.Parse(a.GetType().GetProperty(gf.ColumnID).GetValue(a, null).ToString()) >= DateTime.Parse(filterValue.Replace(">=", ""))).ToList();
                        }
                    }
                    // Greater Than
                    else if (filterValue.Substring(0, 1) == ">")
                    {
                        // Checked after ">=" because Replace(">", "") on ">=5" would leave "=5",
                        // which cannot be parsed. E.g. ">5" keeps values above 5.
                        if (ItemsForDisplay[0].GetType().GetProperty(gf.ColumnID).PropertyType.Name == "Int32" || ItemsForDisplay[0].GetType().GetProperty(gf.ColumnID).PropertyType == typeof(int?))
                        {
                            ItemsForDisplay = ItemsForDisplay.Where(a => int.Parse(a.GetType().GetProperty(gf.ColumnID).GetValue(a, null).ToString()) > int.Parse(filterValue.Replace(">", ""))).ToList();
                        }
                        else if (ItemsForDisplay[0].GetType().GetProperty(gf.ColumnID).PropertyType.Name == "Decimal" || ItemsForDisplay[0].GetType().GetProperty(gf.ColumnID).PropertyType == typeof(decimal?))
                        {
                            ItemsForDisplay = ItemsForDisplay.Where(a => decimal.Parse(a.GetType().GetProperty(gf.ColumnID).GetValue(a, null).ToString()) > decimal.Parse(filterValue.Replace(">", ""))).ToList();
                        }
                        else if (ItemsForDisplay[0].GetType().GetProperty(gf.ColumnID).PropertyType.Name == "DateTime" || ItemsForDisplay[0].GetType().GetProperty(gf.ColumnID).PropertyType == typeof(DateTime?))
                        {
                            ItemsForDisplay = ItemsForDisplay.Where(a => DateTime.Parse(a.GetType().GetProperty(gf.ColumnID).GetValue(a, null).ToString()) > DateTime.Parse(filterValue.Replace(">", ""))).ToList();
                        }
                    }
                    // Less Than or Equal To
                    else if (filterValue.Length >= 2 && filterValue.Substring(0, 2) == "<=")
                    {
                        // Must come before the "<" test for the same reason; "<=5" keeps values up
                        // to and including 5.
                        if (ItemsForDisplay[0].GetType().GetProperty(gf.ColumnID).PropertyType.Name == "Int32" || ItemsForDisplay[0].GetType().GetProperty(gf.ColumnID).PropertyType == typeof(int?))
                        {
                            ItemsForDisplay = ItemsForDisplay.Where(a => int.Parse(a.GetType().GetProperty(gf.ColumnID).GetValue(a, null).ToString()) <= int.Parse(filterValue.Replace("<=", ""))).ToList();
                        }
                        else if (ItemsForDisplay[0].GetType().GetProperty(gf.ColumnID).PropertyType.Name == "Decimal" || ItemsForDisplay[0].GetType().GetProperty(gf.ColumnID).PropertyType == typeof(decimal?))
                        {
                            ItemsForDisplay = ItemsForDisplay.Where(a => decimal.Parse(a.GetType().GetProperty(gf.ColumnID).GetValue(a, null).ToString()) <= decimal.Parse(filterValue.Replace("<=", ""))).ToList();
                        }
                        else if (ItemsForDisplay[0].GetType().GetProperty(gf.ColumnID).PropertyType.Name == "DateTime" || ItemsForDisplay[0].GetType().GetProperty(gf.ColumnID).PropertyType == typeof(DateTime?))
                        {
                            ItemsForDisplay = ItemsForDisplay.Where(a => DateTime.Parse(a.GetType().GetProperty(gf.ColumnID).GetValue(a, null).ToString()) <= DateTime.Parse(filterValue.Replace("<=", ""))).ToList();
                        }
                    }
                    // Less Than
                    else if (filterValue.Substring(0, 1) == "<")
                    {
                        // "<5" keeps values below 5; every "<" character is removed from the term
                        // before parsing.
                        if (ItemsForDisplay[0].GetType().GetProperty(gf.ColumnID).PropertyType.Name == "Int32" || ItemsForDisplay[0].GetType().GetProperty(gf.ColumnID).PropertyType == typeof(int?))
                        {
                            ItemsForDisplay = ItemsForDisplay.Where(a => int.Parse(a.GetType().GetProperty(gf.ColumnID).GetValue(a, null).ToString()) < int.Parse(filterValue.Replace("<", ""))).ToList();
                        }
                        else if (ItemsForDisplay[0].GetType().GetProperty(gf.ColumnID).PropertyType.Name == "Decimal" || ItemsForDisplay[0].GetType().GetProperty(gf.ColumnID).PropertyType == typeof(decimal?))
                        {
                            ItemsForDisplay = ItemsForDisplay.Where(a => decimal.Parse(a.GetType().GetProperty(gf.ColumnID).GetValue(a, null).ToString()) < decimal.Parse(filterValue.Replace("<", ""))).ToList();
                        }
                        else if (ItemsForDisplay[0].GetType().GetProperty(gf.ColumnID).PropertyType.Name == "DateTime" || ItemsForDisplay[0].GetType().GetProperty(gf.ColumnID).PropertyType == typeof(DateTime?))
                        {
                            ItemsForDisplay = ItemsForDisplay.Where(a => DateTime.Parse(a.GetType().GetProperty(gf.ColumnID).GetValue(a, null).ToString()) < DateTime.Parse(filterValue.Replace("<", ""))).ToList();
                        }
                    }
                    // Not Equal
                    else if (filterValue.Length >= 4 && filterValue.Substring(0, 4) == "not ")
                    {
                        // "not abc" keeps rows whose whole value is not "abc"; the value is not
                        // trimmed here, unlike the exact match below.
                        ItemsForDisplay = ItemsForDisplay.Where(a => a.GetType().GetProperty(gf.ColumnID).GetValue(a, null).ToString().ToLower() != filterValue.Replace("not ", "").ToLower()).ToList();
                    }
                    // Or
                    else if (filterValue.Length >= 4 && filterValue.Contains(" or "))
                    {
                        // Reached only after the "not " tests, so "not a or b" is a not-equal on
                        // "a or b". "a or b" keeps rows whose whole value equals "a" or "b", with
                        // no trimming of either side.
                        var filters = new List<string>();

                        foreach (var filter in Regex.Split(filterValue, " or ", RegexOptions.IgnoreCase))
                        {
                            filters.Add(filter);
                        }

                        ItemsForDisplay = ItemsForDisplay.Where(a => filters.Contains(a.GetType().GetProperty(gf.ColumnID).GetValue(a, null).ToString().ToLower())).ToList();
                    }
                    // No operator specified - a DateTime column uses Like
                    else if (ItemsForDisplay[0].GetType().GetProperty(gf.ColumnID).PropertyType.Name == "DateTime" || ItemsForDisplay[0].GetType().GetProperty(gf.ColumnID).PropertyType == typeof(DateTime?))
                    {
                        // A DateTime term without an operator matches part of the value's ToString
                        // text, whose format follows the current culture, so e.g. a year typed
                        // alone matches every date in that year.
                        ItemsForDisplay = ItemsForDisplay.Where(a => a.GetType().GetProperty(gf.ColumnID).GetValue(a, null).ToString().ToLower().Contains(filterValue)).ToList();
                    }
                    // No operator specified - Use Exact Search
                    else
                    {
                        // Exact match after trimming the row's value but not the term, so a term
                        // with a trailing space matches nothing.
                        ItemsForDisplay = ItemsForDisplay.Where(a => a.GetType().GetProperty(gf.ColumnID).GetValue(a, null).ToString().ToLower().Trim() == filterValue).ToList();
                    }
                }
            }

            // Carry the result over to the new gridConfig
            gridNew.DataListFilter = ItemsForDisplay;
        }
        #endregion

        #region ApplySort
        /// <summary>
        /// Orders by the property named in GridSort.ColumnID through reflection, using the default
        /// comparer on the boxed values, so every value must be comparable with the others; nulls
        /// sort first when ascending. A new list is built, so DataListFilter stops sharing its
        /// instance with DataListAll.
        /// </summary>
        public void ApplySort(ref Grid gridNew)
        {
            // No data sorting
            if (gridNew.GridSort.ColumnID == null)
            {
                // Without a sort column the current order, e.g. the load order, is kept.
                return;
            }

            string ColumnSort = gridNew.GridSort.ColumnID;

            List<baseView> Sorted = new List<baseView>();

            if (gridNew.GridSort.SortDirection == GridSort.sortDirection.Ascending)
            {
                // OrderBy keeps rows with equal values in their existing order.
                Sorted = gridNew.DataListFilter.Select(a => a).OrderBy(i => i.GetType().GetProperty(ColumnSort).GetValue(i, null)).ToList();
            }
            else
            {
                Sorted = gridNew.DataListFilter.Select(a => a).OrderByDescending(i => i.GetType().GetProperty(ColumnSort).GetValue(i, null)).ToList();
            }

            // Carry the result over to the new gridConfig
            gridNew.DataListFilter = Sorted;
        }
        #endregion

        #region SaveData
        // Update existing record or save new one
        public bool SaveData(Grid gridOld, ref Grid gridNew, FormCollection form)
        {
            // Use reflection to create an object the same type as the grid result
            Type baseViewType = Type.GetType(DataListNamespace + "." + gridNew.DataListName);
            // Builds the row to save from the posted popup form. Values are read from
            // HttpContext.Current.Request under "<DataListName>.<ColumnID>", not from the form
            // parameter, and converted to each property's type. Returns true after a successful
            // write, false when PreSave cancels or any step throws. Type.GetType needs the row
            // type to be found from its namespace-qualified name, or CreateInstance fails.
            baseView Record = (baseView)Activator.CreateInstance(baseViewType);
            baseView SavedRecord = (baseView)Activator.CreateInstance(baseViewType);

            // Get the saved record if it exists
            if (gridOld.GridPopUpMode == PopUpMode.Edit)
            {
                // In Edit mode the row object from DataListAll itself is filled with the posted
                // values, so the grid's copy changes even when the save is later cancelled or
                // fails.
                Record = gridNew.DataListAll.Where(a => a.GetType().GetProperty(PrimaryKeyColumn).GetValue(a, null).ToString() == gridOld.PopupRowToDisplay.ToString()).FirstOrDefault();
                SavedRecord = (baseView)Record.Clone();
            }

            try
            {

                // The page is kept so the grid reopens where the user was.
                gridNew.PagerCurrentPage = gridOld.PagerCurrentPage;

                // Get the HTML Form Data           
                foreach (GridColumn c in gridNew.GridColumns)
                {
                    // Check if the column was included in our form
                    if (System.Web.HttpContext.Current.Request.Form[gridNew.DataListName + "." + c.ColumnID] != null)
                    {

                        // An MVC checkbox posts "true,false" when ticked and "false" when not, so
                        // a ticked box is stored as "true" in a string column.
                        if (Record.GetType().GetProperty(c.ColumnID).PropertyType == typeof(string))
                        {
                            string value = System.Web.HttpContext.Current.Request.Form[gridNew.DataListName + "." + c.ColumnID];
                            if (value == "true,false")
                                value = "true";
                            Record.GetType().GetProperty(c.ColumnID).SetValue(Record, value);
                        }

                        else if (Record.GetType().GetProperty(c.ColumnID).PropertyType == typeof(int) || Record.GetType().GetProperty(c.ColumnID).PropertyType == typeof(int?))
                        {
                            // An empty value stores null; for a non-nullable int reflection then
                            // sets 0.
                            if (!string.IsNullOrEmpty(System.Web.HttpContext.Current.Request.Form[gridNew.DataListName + "." + c.ColumnID]))
                            {
                                Record.GetType().GetProperty(c.ColumnID).SetValue(Record, int.Parse(System.Web.HttpContext.Current.Request.Form[gridNew.DataListName + "." + c.ColumnID]));
                            }
                            else
                            {
                                Record.GetType().GetProperty(c.ColumnID).SetValue(Record, null);
                            }
                        }
                        else if (Record.GetType().GetProperty(c.ColumnID).PropertyType == typeof(decimal) || Record.GetType().GetProperty(c.ColumnID).PropertyType == typeof(decimal?))
                        {
                            if (!string.IsNullOrEmpty(System.Web.HttpContext.Current.Request.Form[gridNew.DataListName + "." + c.ColumnID]))
                            {
                                Record.GetType().GetProperty(c.ColumnID).SetValue(Record, decimal.Parse(System.Web.HttpContext.Current.Request.Form[gridNew.DataListName + "." + c.ColumnID]));
                            }
                            else
                            {
                                Record.GetType().GetProperty(c.ColumnID).SetValue(Record, null);
                            }
                        }
                        else if (Record.GetType().GetProperty(c.ColumnID).PropertyType == typeof(DateTime) || Record.GetType().GetProperty(c.ColumnID).PropertyType == typeof(DateTime?))
                        {
                            if (!string.IsNullOrEmpty(System.Web.HttpContext.Current.Request.Form[gridNew.DataListName + "." + c.ColumnID]))
                            {
                                Record.GetType().GetProperty(c.ColumnID).SetValue(Record, DateTime.Parse(System.Web.HttpContext.Current.Request.Form[gridNew.DataListName + "." + c.ColumnID]));
                            }
                            else
                            {
                                Record.GetType().GetProperty(c.ColumnID).SetValue(Record, null);
                            }
                        }
                        else if (Record.GetType().GetProperty(c.SaveColumnID).PropertyType == typeof(TimeSpan) || Record.GetType().GetProperty(c.SaveColumnID).PropertyType == typeof(TimeSpan?))
                        {
                            Record.GetType().GetProperty(c.SaveColumnID).SetValue(Record, TimeSpan.Parse(System.Web.HttpContext.Current.Request.Form[gridNew.DataListName + "." + c.ColumnID]));
                        }
                        else if (Record.GetType().GetProperty(c.ColumnID).PropertyType == typeof(bool))
                        {
                            // Only the first posted value counts, so a ticked checkbox posting
                            // "true,false" parses as true.
                            Record.GetType().GetProperty(c.ColumnID).SetValue(Record, bool.Parse(HttpContext.Current.Request.Form.GetValues(gridNew.DataListName + "." + c.ColumnID)[0]));
                        }
                        else if (Record.GetType().GetProperty(c.ColumnID).PropertyType == typeof(byte[]))
                        {
                            // Binary columns are expected as Base64 text in the form.
                            Record.GetType().GetProperty(c.ColumnID).SetValue(Record, Convert.FromBase64String(HttpContext.Current.Request.Form[gridNew.DataListName + "." + c.ColumnID]));
                        }
                        else if (Record.GetType().GetProperty(c.ColumnID).PropertyType == typeof(Guid) || Record.GetType().GetProperty(c.ColumnID).PropertyType == typeof(Guid?))
                        {
                            // An empty value stores null, or an all-zero Guid for a non-nullable
                            // property.
                            if (!string.IsNullOrEmpty(System.Web.HttpContext.Current.Request.Form[gridNew.DataListName + "." + c.ColumnID]))
                            {
                                Record.GetType().GetProperty(c.ColumnID).SetValue(Record, Guid.Parse(HttpContext.Current.Request.Form[gridNew.DataListName + "." + c.ColumnID]));
                            }
                            else
                            {
                                Record.GetType().GetProperty(c.ColumnID).SetValue(Record, null);
                            }
                        }
                    }
                }

                // Set the primary key of the new record or current record
                Record.GetType().GetProperty(gridNew.PrimaryKeyColumn).SetValue(Record, int.Parse(System.Web.HttpContext.Current.Request.Form[gridNew.DataListName + "." + gridNew.PrimaryKeyColumn]));

                // Should the save proceed?
                bool Save = true;

                if (PreSave != null)
                {
                    // The handler sees the fully populated record, including the primary key read
                    // from the form.
                    PreSave(ref gridNew, Record, ref Save);

                    // If we have cancelled the save we want to come back to this page next time
                    if (gridNew.GridPopUpMode != PopUpMode.None && Save == false)
                    {
                        // A cancelled save keeps the previous popup mode so the same form is shown
                        // again.
                        gridNew.GridPopUpMode = gridOld.GridPopUpMode;
                    }
                }

                // Rollback the editing
                if (!Save)
                {
                    // The popup is refilled with the edited record so the user's input is not
                    // lost.
                    gridNew.PopupRowToDisplay = gridOld.PopupRowToDisplay;
                    gridNew.PopUpData = Record;
                    return false;
                }

                // Update DB
                DataHelper dbh = new DataHelper();
                // The update query selects the target row by gridOld.PopupRowToDisplay from
                // SQLQuerySave wrapped as subquery A; DataHelper.UpdateTable receives the record
                // and the key column name.
                dbh.SQLQuery = "SELECT * FROM (" + gridNew.SQLQuerySave + ")A WHERE A." + gridNew.PrimaryKeyColumn + " = " + gridOld.PopupRowToDisplay;
                dbh.QueryParameters = SQLQueryParameters;
                dbh.UpdateTable(Record, gridNew.PrimaryKeyColumn);

                if (gridOld.GridPopUpMode == PopUpMode.Edit)
                {
                    // A popup key of 0 uses the id DataHelper reports after the update; otherwise
                    // the popup key itself, e.g. editing row 42 reloads row 42.
                    int ReloadRecordID = gridOld.PopupRowToDisplay == 0 ? Convert.ToInt32(dbh.NewRecordID): gridOld.PopupRowToDisplay;

                    // Reload the updated record from the db to update the grid. A blank popuprow to display is used on "Save And Add Another" and popup reloading
                    if (ReloadSavedRow)
                    {
                        // Reloading goes through SQLQueryLoad, the same query the grid was filled
                        // from, with the key as an int parameter.
                        dbh.SQLQuery = "SELECT * FROM (" + SQLQueryLoad + ")A WHERE A." + PrimaryKeyColumn + " = @RecordID";
                        dbh.AddParameter("RecordID", ReloadRecordID, SqlDbType.Int);
                        Record = dbh.CreateRecord(baseViewType);
                    }

                    // Replace the corresponding record
                    if (GetRowIndexFromPrimaryKey(ReloadRecordID) >= 0)
                    {
                        // The index is searched in this instance's DataListFilter; a row hidden by
                        // the filters is not replaced.
                        gridNew.DataListFilter[GetRowIndexFromPrimaryKey(ReloadRecordID)] = Record;
                    }
                }

                // Add the new record to the grid consistent with the sort decision and start of page (Add another)
                if (gridOld.GridPopUpMode == PopUpMode.Add)
                {
                    // Without AddedRequestColumn the new key is the id reported by DataHelper
                    // after the insert.
                    if (string.IsNullOrEmpty(AddedRequestColumn))
                    {
                        AddedRowID = dbh.NewRecordID.ToString();
                        LastAddedRowID = dbh.NewRecordID;

                        if (ReloadSavedRow)
                        {
                            dbh.SQLQuery = "SELECT * FROM (" + SQLQueryLoad + ")A WHERE A." + PrimaryKeyColumn + " = @RecordID";
                            dbh.AddParameter("RecordID", AddedRowID, SqlDbType.Int);
                            Record = dbh.CreateRecord(baseViewType);
                        }
                        else
                        {
                            // Without a reload the new key is stamped onto the posted record so
                            // later lookups by key find it.
                            Record.GetType().GetProperty(gridNew.PrimaryKeyColumn).SetValue(Record, int.Parse(AddedRowID));
                        }
                    }
                    else
                    {
                        // Here the key is whatever value the posted record holds in
                        // AddedRequestColumn, not a value read back from the database.
                        AddedRowID = Record.GetType().GetProperty(AddedRequestColumn).GetValue(Record, null).ToString();

                        if (ReloadSavedRow)
                        {
                            dbh.SQLQuery = "SELECT * FROM (" + SQLQueryLoad + ")A WHERE A." + PrimaryKeyColumn + " = @RecordID";
                            dbh.AddParameter("RecordID", AddedRowID, SqlDbType.Int);
                            Record = dbh.CreateRecord(baseViewType);
                        }
                    }

                    // The new row is put at the top of the current page, e.g. page 3 at 20 rows
                    // per page inserts at index 40.
                    gridNew.DataListFilter.Insert((PagerCurrentPage - 1) * PagerRowsPerPage, Record);
                }

                // Turn off any displayed popup record
                gridNew.PopupRowToDisplay = -1;

                // Only set when no message exists, so one from PreSave survives.
                if (gridNew.MessageViewer == null)
                {
                    MessageViewer m = new MessageViewer();
                    m.MessageText = "Data Successfully Saved. ";
                    m.MessageType = MessageViewer.messageType.success;
                    gridNew.MessageViewer = m;
                }

                if (PostSave != null)
                {
                    // Receives the record as saved, or as reloaded when ReloadSavedRow is set.
                    PostSave(ref gridNew, Record);
                }

                return true;
            }

            catch (Exception ex)
            {
                // The exception text is shown to the user, and the popup key, mode and data are
                // restored so the form reopens with the entered values.
                MessageViewer m = new MessageViewer();
                m.MessageText = "Unable to save data. " + ex.Message;
                m.MessageType = MessageViewer.messageType.danger;
                gridNew.MessageViewer = m;

                gridNew.PopupRowToDisplay = gridOld.PopupRowToDisplay;
                gridNew.GridPopUpMode = gridOld.GridPopUpMode;
                gridNew.PopUpData = Record;

                return false;
            }
        }
        #endregion

        #region AddNew
        /// <summary>
        /// Opens the popup in Add mode on an empty instance of the row type, keeping the page the
        /// user was on.
        /// </summary>
        private void AddNew(Grid gridOld, ref Grid gridNew)
        {
            gridNew.GridPopUpMode = PopUpMode.Add;
            gridNew.PagerCurrentPage = gridOld.PagerCurrentPage;
            baseView Record = (baseView)Activator.CreateInstance(Type.GetType(DataListNamespace + "." + gridNew.DataListName));
            gridNew.PopUpData = Record;
        }
        #endregion

        #region DeleteData
        /// <summary>
        /// Looks the row up in DataListAll by the button key and lets DeleteRow deal with a key
        /// that no longer matches any row.
        /// </summary>
        private void DeleteData(Grid gridOld, ref Grid gridNew, string ButtonCommandName, int ButtonPrimaryKeyValue)
        {
            // Get the record to delete from the list
            gridNew.PagerCurrentPage = gridOld.PagerCurrentPage;
            baseView RowRemove = GetRowFromPrimaryKey(ButtonPrimaryKeyValue);
            DeleteRow(ref gridNew, gridOld, RowRemove, ButtonCommandName, ButtonPrimaryKeyValue);
        }
        #endregion

        #region GetRowFromPrimaryKey
        /// <summary>
        /// Returns the first row in DataListAll whose key, as text, equals the given value, or null
        /// when none does.
        /// </summary>
        private baseView GetRowFromPrimaryKey(int ButtonPrimaryKeyValue)
        {
            baseView Record = (baseView)Activator.CreateInstance(Type.GetType(DataListNamespace + "." + DataListName));
            // Comparing as strings lets int and other key types be matched against the int
            // argument.
            Record = DataListAll.Where(a => a.GetType().GetProperty(PrimaryKeyColumn).GetValue(a, null).ToString() == ButtonPrimaryKeyValue.ToString()).FirstOrDefault();

            return Record;
        }
        #endregion

        #region GetRowFromForeignKey
        /// <summary>
        /// Like GetRowFromPrimaryKey but matches ForeignKeyColumn against the string key from a
        /// selection checkbox.
        /// </summary>
        private baseView GetRowFromForeignKey(string ButtonForeignKeyValue)
        {
            baseView Record = (baseView)Activator.CreateInstance(Type.GetType(DataListNamespace + "." + DataListName));
            Record = DataListAll.Where(a => a.GetType().GetProperty(ForeignKeyColumn).GetValue(a, null).ToString() == ButtonForeignKeyValue.ToString()).FirstOrDefault();

            return Record;
        }
        #endregion

        #region DeleteRow
        /// <summary>
        /// Deletes one row from the database and from this instance's DataListFilter and reports
        /// the result in gridNew.MessageViewer; any exception is caught and shown as a message,
        /// leaving the row in the list because removal comes after the database call.
        /// </summary>
        private void DeleteRow(ref Grid gridNew, Grid gridOld, baseView RowToRemove, string ButtonCommandName, int ButtonPrimaryKeyValue)
        {
            try
            {
                MessageViewer m = new MessageViewer();

                bool save;

                if (PreDelete != null)
                {
                    // The flag is only initialised when a handler exists, since only then is it
                    // read.
                    save = true;
                    PreDelete(ref gridNew, RowToRemove, ButtonCommandName, ref save);

                    // Delete was cancelled
                    if (!save)
                    {
                        gridNew.PopupRowToDisplay = gridOld.PopupRowToDisplay;
                        // The popup mode is only restored when a popup record was open, i.e. a key
                        // of 0 or more.
                        if (gridNew.PopupRowToDisplay >= 0)
                        {
                            gridNew.GridPopUpMode = gridOld.GridPopUpMode;
                        }
                        gridNew.PopUpData = RowToRemove;
                        return;
                    }
                }

                // Has this row been deleted since the grid page was loaded (e.g. sp deleting record if it has not been used)
                if (RowToRemove == null)
                {
                    m.MessageText = "Unable to delete data. The record appears to no longer exist. It is likely that the record has been deleted since the page was loaded.";
                    m.MessageType = MessageViewer.messageType.danger;
                    gridNew.MessageViewer = m;
                    return;
                }

                DataHelper dbh = new DataHelper();
                // The delete targets the row in SQLQuerySave whose key equals the @PrimaryKey
                // parameter.
                dbh.SQLQuery = "SELECT * FROM (" + gridNew.SQLQuerySave + ")A WHERE " + gridNew.PrimaryKeyColumn + " = @PrimaryKey";

                if (SQLQueryParameters != null)
                {
                    foreach (QueryParameter qp in SQLQueryParameters)
                    {
                        // Each parameter is copied into a new QueryParameter with the same Tag,
                        // ReplaceValue and DataType, rather than sharing the grid's list as
                        // SaveData does.
                        dbh.QueryParameters.Add(new QueryParameter
                        {
                            Tag = qp.Tag,
                            ReplaceValue = qp.ReplaceValue,
                            DataType = qp.DataType
                        });
                    }
                }

                // The key is read from the row itself, so the value sent to the database is the
                // row's real key.
                dbh.AddParameter("@PrimaryKey", RowToRemove.GetType().GetProperty(gridNew.PrimaryKeyColumn).GetValue(RowToRemove, null), SqlDbType.Int);
                dbh.DeleteData(RowToRemove, gridNew.PrimaryKeyColumn);

                // Searches this instance's DataListFilter using the button key; -1 when the row is
                // filtered out.
                int RowIndex = DataListFilter.FindIndex(a => a.GetType().GetProperty(PrimaryKeyColumn).GetValue(a, null).ToString() == ButtonPrimaryKeyValue.ToString());

                if (RowIndex >= 0)
                {
                    DataListFilter.RemoveAt(RowIndex);
                }

                // Get the page number back if we have deleted the last record on the last page
                if (RowIndex >= DataListFilter.Count() && DataListFilter.Count() > 0 && RowIndex % gridNew.PagerRowsPerPage == 0)
                {
                    // Steps back a page when the deleted row was the only one on the last page,
                    // e.g. 41 rows at 20 per page: deleting index 40 leaves 40 rows, and 40 % 20 =
                    // 0 moves page 3 to page 2.
                    gridNew.PagerCurrentPage -= 1;
                }

                m.MessageText = "Data Successfully Deleted. ";
                m.MessageType = MessageViewer.messageType.success;
                gridNew.MessageViewer = m;

                if (PostDelete != null)
                {
                    // Raised only after a successful database delete.
                    PostDelete(ref gridNew, RowToRemove, ButtonCommandName);
                }
            }
            catch (Exception ex)
            {
                MessageViewer m = new MessageViewer();
                m.MessageText = "Unable to delete data. " + ex.Message;
                m.MessageType = MessageViewer.messageType.danger;
                gridNew.MessageViewer = m;
            }
        }
        #endregion

        #region DeleteSelected
        /// <summary>
        /// The "all" checkbox is read from its first posted value, so "true,false" means every
        /// filtered row is deleted; otherwise each ticked "SelectCheckBox_&lt;key&gt;" entry is
        /// deleted.
        /// </summary>
        private void DeleteSelected(Grid gridOld, ref Grid gridNew, FormCollection form)
        {
            bool SelectAll = bool.Parse(form.GetValues("SelectCheckBox_All")[0]);

            List<baseView> DataListFilterOld = new List<baseView>(gridNew.DataListFilter);

            // Delete the selected records
            if (SelectAll)
            {
                // Walks backwards so rows removed by DeleteRow do not shift the indexes still to
                // be visited.
                for (int i = gridNew.DataListFilter.Count() - 1; i >= 0; i--)
                {
                    baseView Row = gridNew.DataListFilter[i];
                    // The key property must hold an int for this cast.
                    int ButtonPrimaryKeyValue = (int)Row.GetType().GetProperty(PrimaryKeyColumn).GetValue(Row, null);

                    baseView RowToRemove = GetRowFromPrimaryKey(ButtonPrimaryKeyValue);
                    DeleteRow(ref gridNew, gridOld, RowToRemove, "DeleteSelected", ButtonPrimaryKeyValue);
                }
            }
            else
            {
                // Using reverse order to remove from the bottom of the grid, otherwise the index of the remainder changes when one is deleted
                foreach (var a in form.AllKeys.Where(a => a.StartsWith("SelectCheckBox")).Where(a => a != "SelectCheckBox_All").OrderByDescending(a => int.Parse(a.Replace("SelectCheckBox_", ""))))
                {
                    // Just checking if the checkbox has been selected 
                    if (form.GetValues(a)[0] != "false")
                    {
                        // The key is the part after the underscore, e.g. "SelectCheckBox_15"
                        // deletes key 15; a checkbox counts as ticked unless its first value is
                        // "false".
                        int ButtonPrimaryKeyValue = int.Parse(a.Split('_')[1]);
                        baseView RowToRemove = GetRowFromPrimaryKey(ButtonPrimaryKeyValue);
                        DeleteRow(ref gridNew, gridOld, RowToRemove, "DeleteSelected", ButtonPrimaryKeyValue);

                        DataListFilterOld.Remove(RowToRemove);
                    }
                }
            }
        }
        #endregion

        #region SaveSelected
        /// <summary>
        /// Saves either every filtered row or each ticked row found by foreign key, one at a time
        /// through SaveSelectedRow.
        /// </summary>
        private void SaveSelected(ref Grid gridNew, FormCollection form)
        {
            bool SelectAll = bool.Parse(form.GetValues("SelectCheckBox_All")[0]);

            // A copy is iterated because SaveSelectedRow removes rows from gridNew.DataListFilter,
            // and changing the list being enumerated would throw.
            List<baseView> RowsToBeAdded = new List<baseView>(gridNew.DataListFilter);

            if (SelectAll)
            {
                foreach (baseView SelectedRow in RowsToBeAdded)
                {
                    SaveSelectedRow(gridNew, SelectedRow);
                }
            }
            else
            {
                // Keys are ordered as text here, not as numbers, so "9" comes before "10".
                foreach (var a in form.AllKeys.Where(a => a.StartsWith("SelectCheckBox")).Where(a => a != "SelectCheckBox_All").OrderByDescending(a => a.Replace("SelectCheckBox_", "")))
                {
                    // Just checking if the checkbox has been selected 
                    if (form.GetValues(a)[0] != "false")
                    {
                        string ForeignKeyValue = a.Split('_')[1];
                        // The checkbox suffix is a foreign key value looked up in DataListAll; the
                        // row can be null when nothing matches.
                        baseView SelectedRow = GetRowFromForeignKey(ForeignKeyValue);
                        SaveSelectedRow(gridNew, SelectedRow);
                    }
                }
            }

            // Called once after every selected row has been processed, with the request's referrer
            // URL.
            URLHelper.ServerTransferAbsolute(System.Web.HttpContext.Current.Request.UrlReferrer.ToString());
        }

        /// <summary>
        /// Writes one selected row with SQLQuerySave as given and the grid's key column, then drops
        /// it from gridNew.DataListFilter; a PreSave veto leaves the row in place and switches the
        /// grid to Add mode.
        /// </summary>
        private void SaveSelectedRow(Grid gridNew, baseView RowToAdd)
        {
            baseView Record = RowToAdd;

            Record.GetType().GetProperty(ForeignKeyColumn).SetValue(Record, RowToAdd.GetType().GetProperty(ForeignKeyColumn).GetValue(RowToAdd, null));

            // Should the save proceed?
            bool Save = true;

            if (PreSave != null)
            {
                PreSave(ref gridNew, Record, ref Save);
            }

            // Rollback the editing
            if (!Save)
            {
                // The remaining selected rows are still processed after a veto, since only this
                // row's save returns early.
                gridNew.GridPopUpMode = PopUpMode.Add;
                return;
            }

            // Update DB
            DataHelper dbh = new DataHelper();
            dbh.SQLQuery = gridNew.SQLQuerySave;
            dbh.QueryParameters = SQLQueryParameters;

            dbh.UpdateTable(Record, this.PrimaryKeyColumn);

            // Removal is by reference, so it only takes effect when the same row object is in
            // DataListFilter.
            gridNew.DataListFilter.Remove(RowToAdd);

            if (PostSave != null)
            {
                PostSave(ref gridNew, Record);
            }
        }
        #endregion

        #region CommandSelected
        /// <summary>
        /// Calls the Command handler for every filtered row or for each ticked key looked up in
        /// DataListAll; a key not found passes a null row.
        /// </summary>
        private void CommandSelected(ref Grid gridNew, string ButtonCommandName, FormCollection form)
        {
            bool SelectAll = bool.Parse(form.GetValues("SelectCheckBox_All")[0]);

            if (SelectAll)
            {
                foreach (baseView Row in gridNew.DataListFilter)
                {
                    if (Command != null)
                    {
                        Command(gridNew, Row, ButtonCommandName);
                    }
                }
            }
            else
            {
                // Checkbox names are ordered by their numeric suffix, highest first, and a box
                // counts unless its first value is "false".
                foreach (var a in form.AllKeys.Where(a => a.StartsWith("SelectCheckBox")).Where(a => a != "SelectCheckBox_All").OrderByDescending(a => int.Parse(a.Replace("SelectCheckBox_", ""))))
                {
                    // Just checking if the checkbox has been selected 
                    if (form.GetValues(a)[0] != "false")
                    {
                        int ButtonPrimaryKeyValue = int.Parse(a.Split('_')[1]);
                        baseView Row = GetRowFromPrimaryKey(ButtonPrimaryKeyValue);

                        if (Command != null)
                        {
                            Command(gridNew, Row, ButtonCommandName);
                        }
                    }
                }
            }
        }
        #endregion

        #region HasSelectDelete
        /// <summary>
        /// True when the selection settings include at least one Delete button; false when there
        /// are no selection settings.
        /// </summary>
        public bool SelectHasDelete()
        {
            if (Select == null)
            {
                return false;
            }

            return Select.GridButtons.Where(a => a.ButtonType == GridButton.buttonType.Delete).Any();
        }
        #endregion

        #region HasSelectAdd
        /// <summary>
        /// True when the selection settings include at least one Add button.
        /// </summary>
        public bool SelectHasAdd()
        {
            if (Select == null)
            {
                return false;
            }

            return Select.GridButtons.Where(a => a.ButtonType == GridButton.buttonType.Add).Any();
        }
        #endregion

        #region SaveDirectlyOnGrid
        /// <summary>
        /// Collects the current page's rows plus posted new rows that are flagged as changed, fills
        /// them from the form and writes them in one UpdateTable call.
        /// </summary>
        private void SaveDirectlyOnGrid(Grid gridOld, ref Grid gridNew, FormCollection form)
        {
            // The page slice uses the old page number, e.g. 20 rows per page on page 3 skips 40
            // and takes up to 20 rows.
            List<baseView> DataListPage = new List<baseView>(DataListFilter.Skip(PagerRowsPerPage * (gridOld.PagerCurrentPage - 1)).Take(PagerRowsPerPage).ToList());

            // Get saved data
            for (int i = DataListPage.Count(); i >= 1; i--)
            {
                // Iterates from the end so RemoveAt on unchanged rows does not shift the rows
                // still to be visited; kept rows are the same objects as in DataListFilter, so the
                // grid shows the edits.
                baseView Record = DataListPage[i - 1];
                // The key text forms the form key, e.g. key 42 in grid "Orders" reads
                // "Orders[42].<column>".
                string RowID = Record.GetType().GetProperty(PrimaryKeyColumn).GetValue(Record, null).ToString();

                if (!SaveDirectlyUpdateSavedRecord(ref Record, gridNew, RowID))
                {
                    // Remove the row because no update was made, better performance to not try and save all the records in the first instance
                    DataListPage.RemoveAt(i - 1);
                }
            }

            // Get new records
            if (System.Web.HttpContext.Current.Request.Form[gridOld.ID + ".CountOfNewRecords"] != null)
            {
                // New rows are posted as New1 to NewN, e.g. a count of 2 checks "New1" and "New2",
                // and each is kept only if flagged as changed.
                CountOfNewRecords = int.Parse(System.Web.HttpContext.Current.Request.Form[gridOld.ID + ".CountOfNewRecords"]);

                for (int i = 1; i <= CountOfNewRecords; i++)
                {
                    // Use reflection to create an object the same type as the grid result
                    baseView Record = (baseView)Activator.CreateInstance(Type.GetType(DataListNamespace + "." + gridNew.DataListName));
                    if (SaveDirectlyUpdateSavedRecord(ref Record, gridNew, "New" + i))
                    {
                        DataListPage.Add(Record);
                    }
                }
            }

            // Update db
            DataHelper dbh = new DataHelper();
            // The query is used as given, without the key subquery that SaveData adds.
            dbh.SQLQuery = gridNew.SQLQuerySave;
            dbh.QueryParameters = SQLQueryParameters;

            // Should the save proceed?
            bool Save = true;

            if (PreSaveDirectly != null)
            {
                PreSaveDirectly(ref gridNew, ref DataListPage, ref Save);
            }

            if (Save)
            {
                // Nothing is written and no message shown when no row changed.
                if (DataListPage.Any())
                {
                    dbh.UpdateTable(DataListPage, gridNew.PrimaryKeyColumn);

                    MessageViewer m = new MessageViewer();
                    m.MessageText = "Data Successfully Saved.";
                    m.MessageType = MessageViewer.messageType.success;
                    gridNew.MessageViewer = m;
                }
            }

            if (PostSaveDirectly != null)
            {
                PostSaveDirectly(gridNew, DataListPage);
            }

            // The grid stays on the page the user edited.
            gridNew.PagerCurrentPage = gridOld.PagerCurrentPage;
        }
        #endregion

        #region SaveDirectlyUpdateSavedRecord
        /// <summary>
        /// Returns false when the row's GridRowHasChanged flag is "false" or absent; otherwise
        /// copies each posted column into the property named by SaveColumnID and returns true, even
        /// if no column was posted.
        /// </summary>
        private bool SaveDirectlyUpdateSavedRecord(ref baseView Record, Grid gridNew, string RowID)
        {
            // Has this row been edited
            if (System.Web.HttpContext.Current.Request.Form[gridNew.ID + "[" + RowID + "]" + ".GridRowHasChanged"] == "false" || System.Web.HttpContext.Current.Request.Form[gridNew.ID + "[" + RowID + "]" + ".GridRowHasChanged"] == null)
            {
                return false;
            }

            foreach (GridColumn c in gridNew.GridColumns)
            {
                // E.g. grid "Orders", row "42" and column "Qty" read "Orders[42].Qty".
                string formColumnName = gridNew.ID + "[" + RowID + "]" + "." + c.ColumnID;

                // Check if the column was included in our form
                if (System.Web.HttpContext.Current.Request.Form[formColumnName] != null)
                {
                    if (Record.GetType().GetProperty(c.SaveColumnID).PropertyType == typeof(string))
                    {
                        // A ticked checkbox posts "true,false", which is stored as "true"; an
                        // unticked one posts "false".
                        if (c.InputControlType == PageControlType.CheckBox)
                        {
                            if (System.Web.HttpContext.Current.Request.Form[formColumnName] == "true,false")
                            { 
                                Record.GetType().GetProperty(c.SaveColumnID).SetValue(Record, "true");
                            }
                            else
                            {
                                Record.GetType().GetProperty(c.SaveColumnID).SetValue(Record, System.Web.HttpContext.Current.Request.Form[formColumnName]);
                            }
                        }
                        else
                        {
                            Record.GetType().GetProperty(c.SaveColumnID).SetValue(Record, System.Web.HttpContext.Current.Request.Form[formColumnName]);
                        }
                    }
                    else if (Record.GetType().GetProperty(c.SaveColumnID).PropertyType == typeof(int) || Record.GetType().GetProperty(c.SaveColumnID).PropertyType == typeof(int?))
                    {
                        // An empty value stores null, which reflection turns into 0 for a
                        // non-nullable int.
                        if (!string.IsNullOrEmpty(System.Web.HttpContext.Current.Request.Form[formColumnName]))
                        {
                            Record.GetType().GetProperty(c.SaveColumnID).SetValue(Record, int.Parse(System.Web.HttpContext.Current.Request.Form[formColumnName]));
                        }
                        else
                        {
                            Record.GetType().GetProperty(c.SaveColumnID).SetValue(Record, null);
                        }
                    }
                    else if (Record.GetType().GetProperty(c.SaveColumnID).PropertyType == typeof(decimal) || Record.GetType().GetProperty(c.SaveColumnID).PropertyType == typeof(decimal?))
                    {
                        if (!string.IsNullOrEmpty(System.Web.HttpContext.Current.Request.Form[formColumnName]))
                        {
                            Record.GetType().GetProperty(c.SaveColumnID).SetValue(Record, decimal.Parse(System.Web.HttpContext.Current.Request.Form[formColumnName]));
                        }
                        else
                        {
                            Record.GetType().GetProperty(c.SaveColumnID).SetValue(Record, null);
                        }
                    }
                    else if (Record.GetType().GetProperty(c.SaveColumnID).PropertyType == typeof(Guid) || Record.GetType().GetProperty(c.SaveColumnID).PropertyType == typeof(Guid?))
                    {
                        if (!string.IsNullOrEmpty(System.Web.HttpContext.Current.Request.Form[formColumnName]))
                        {
                            Record.GetType().GetProperty(c.SaveColumnID).SetValue(Record, Guid.Parse(System.Web.HttpContext.Current.Request.Form[formColumnName]));
                        }
                        else
                        {
                            Record.GetType().GetProperty(c.SaveColumnID).SetValue(Record, null);
                        }
                    }
                    else if (Record.GetType().GetProperty(c.SaveColumnID).PropertyType == typeof(DateTime) || Record.GetType().GetProperty(c.SaveColumnID).PropertyType == typeof(DateTime?))
                    {
                        if (!string.IsNullOrEmpty(System.Web.HttpContext.Current.Request.Form[formColumnName]))
                        {
                            Record.GetType().GetProperty(c.SaveColumnID).SetValue(Record, DateTime.Parse(System.Web.HttpContext.Current.Request.Form[formColumnName]));
                        }
                        else
                        {
                            Record.GetType().GetProperty(c.SaveColumnID).SetValue(Record, null);
                        }
                    }
                    else if (Record.GetType().GetProperty(c.SaveColumnID).PropertyType == typeof(TimeSpan) || Record.GetType().GetProperty(c.SaveColumnID).PropertyType == typeof(TimeSpan?))
                    {
                        // No empty check here, so an empty value makes TimeSpan.Parse throw.
                        Record.GetType().GetProperty(c.SaveColumnID).SetValue(Record, TimeSpan.Parse(System.Web.HttpContext.Current.Request.Form[formColumnName]));
                    }
                    else if (Record.GetType().GetProperty(c.SaveColumnID).PropertyType == typeof(bool))
                    {
                        // The first posted value decides, so "true,false" from a ticked checkbox
                        // parses as true.
                        Record.GetType().GetProperty(c.SaveColumnID).SetValue(Record, bool.Parse(HttpContext.Current.Request.Form.GetValues(formColumnName)[0]));
                    }
                    else if (Record.GetType().GetProperty(c.SaveColumnID).PropertyType == typeof(byte[]))
                    {
                        Record.GetType().GetProperty(c.SaveColumnID).SetValue(Record, Convert.FromBase64String(HttpContext.Current.Request.Form[formColumnName]));
                    }

                }
            }

            return true;
        }
        #endregion

        #region GridColumnTitle
        /// <summary>
        /// Adds an up or down arrow entity to the title of the sorted column, then HTML-decodes the
        /// text, e.g. "Name" sorted ascending becomes "Name ↑"; any entities in the column name are
        /// decoded too.
        /// </summary>
        public static string GridColumnTitle(GridColumn gridColumn, GridSort gridSort)
        {
            string ColumnTitle = gridColumn.ColumnName;

            // Title includes sort indicator
            if (gridColumn.ColumnID == gridSort.ColumnID)
            {
                if (gridSort.SortDirection == GridSort.sortDirection.Ascending)
                {
                    ColumnTitle += " &uarr;";
                };
                // The two ifs are independent, so a direction that is neither value leaves the
                // title without an arrow.
                if (gridSort.SortDirection == GridSort.sortDirection.Descending)
                {
                    ColumnTitle += " &darr;";
                };
            }

            // Needs a live HttpContext, so it cannot be called outside a request.
            return System.Web.HttpContext.Current.Server.HtmlDecode(ColumnTitle);
        }
        #endregion

        #region SortSMButtonTitle
        /// <summary>
        /// Produces the same text as GridColumnTitle for the same inputs.
        /// </summary>
        public static string SortSMButtonTitle(GridColumn gridColumn, GridSort gridSort)
        {
            string ColumnTitle = gridColumn.ColumnName;

            // Title includes sort indicator
            if (gridColumn.ColumnID == gridSort.ColumnID)
            {
                if (gridSort.SortDirection == GridSort.sortDirection.Ascending)
                {
                    ColumnTitle += " &uarr;";
                };
                if (gridSort.SortDirection == GridSort.sortDirection.Descending)
                {
                    ColumnTitle += " &darr;";
                };
            }

            return System.Web.HttpContext.Current.Server.HtmlDecode(ColumnTitle);
        }
        #endregion
        #region GetRowIndexFromPrimaryKey
        /// <summary>
        /// Index of the row in this instance's DataListFilter whose key, as text, equals the value,
        /// or -1 when it is filtered out or absent.
        /// </summary>
        public int GetRowIndexFromPrimaryKey(int PrimaryKeyValue)
        {
            return DataListFilter.FindIndex(a => a.GetType().GetProperty(PrimaryKeyColumn).GetValue(a, null).ToString() == PrimaryKeyValue.ToString());
        }
        #endregion

        #region GridRowCreating
        /// <summary>
        /// The handler gets refs to this method's own parameters, so replacing the grid or the row
        /// inside the handler does not reach the caller's variables; changes to the objects
        /// themselves do.
        /// </summary>
        public void GridRowCreating(Grid Grid, baseView row)
        {
            if (RowCreating != null)
            {
                RowCreating(ref Grid, ref row);
            }
        }
        #endregion

        #region GridTotalRowCreating
        /// <summary>
        /// As with GridRowCreating, only changes to the grid object reach the caller; reassigning
        /// the ref does not.
        /// </summary>
        public void GridTotalRowCreating(Grid Grid)
        {
            if (TotalRowCreating != null)
            {
                TotalRowCreating(ref Grid);
            }
        }
        #endregion

        #region GridPrePopup
        /// <summary>
        /// The handler can change the row's properties before the popup is shown; reassigning the
        /// ref stays local to this method.
        /// </summary>
        public void GridPrePopup(Grid Grid, baseView row)
        {
            if (PrePopup != null)
            {
                PrePopup(ref Grid, ref row);
            }
        }
        #endregion  

        /// <summary>
        /// Returns the value of the named property as text, e.g. a column holding "red" gives
        /// "red", and "black" when no column name is given or the value is null.
        /// </summary>
        public string GetPhotoBorderColour(baseView row, string PhotoBorderColourIDColumn)
        {
            if (PhotoBorderColourIDColumn != null)
            {
                if (row.GetType().GetProperty(PhotoBorderColourIDColumn).GetValue(row, null) != null)
                {
                    return row.GetType().GetProperty(PhotoBorderColourIDColumn).GetValue(row, null).ToString();
                }
                else
                {
                    return "black";
                }
            }
            else
            {
                return "black";
            }
        }     

    }
}
