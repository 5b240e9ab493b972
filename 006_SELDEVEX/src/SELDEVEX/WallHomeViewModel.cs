/*
 * Builds the wall page and serves its post actions: listing posts by category, adding posts,
 * liking and unliking them, and checking who may edit. Initialise builds the side panel, which
 * holds a category selector and, for users with the "Wall" page edit permission, an add-post
 * action. It then sets the page title from the category ID in the URL and builds the post grid.
 * The grid gets the same category ID as a default filter, not as a condition in its SQL. Both the
 * selector and the category dropdown only offer enabled categories that the current user's
 * permission groups are linked to.
 */
using System;
using System.Collections.Generic;
using System.Web;
using System.IO;
using System.Data;

namespace SELDEVEX
{
    public class WallHomeViewModel
    {

        public Grid GridWallPost { get; set; }

        public PagePanel PagePanel { get; set; }

        public string PageTitle { get; set; }

        public void Initialise()
        {
            LoadPanel();
            LoadPageTitle();

            this.GridWallPost = WallHomeViewModel.CreateGridWallPost();
        }

        /// <summary>
        /// Lists the enabled categories the user's groups may view, each with its post count, then
        /// adds a fixed "All Categories" row with ID 0. The CASE in ORDER BY puts that row last,
        /// and the rest are sorted by their display text. For example, "Events" with no posts and
        /// "News" with 3 posts show as "Events (0)", "News (3)", "All Categories".
        /// </summary>
        public static Grid ObservationEvidenceDetailRecordSelector()
        {
            PagePanelRecordSelector recordSelector = new PagePanelRecordSelector();
            recordSelector.SQLQuery = "SELECT * FROM (" +
                "SELECT DISTINCT C.WallPostCategoryID, C.WallPostCategoryName + ' (' + CAST(COALESCE(CountOfWallPost,0) AS VARCHAR(10)) + ')' AS WallPostCategoryName FROM WallPostCategory C " +
                "LEFT JOIN (" +
                "SELECT WallPostCategoryID, COUNT(WallPostID) AS CountOfWallPost FROM WallPost GROUP BY WallPostCategoryID" +
                ") W ON C.WallPostCategoryID = W.WallPostCategoryID WHERE C.WallPostCategoryEnabled = 1 AND C.WallPostCategoryID IN " +
                "(SELECT WallPostCategoryID FROM WallPostCategoryPermissionGroupView WHERE PermissionGroupID IN (SELECT PermissionGroupID FROM PermissionGroupUser WHERE UserID = @UserID)) " +
                "UNION " +
                "SELECT 0, 'All Categories') A ORDER BY CASE WHEN WallPostCategoryID = 0 THEN 1 ELSE 0 END, WallPostCategoryName";

            recordSelector.SQLQueryParameters = new List<QueryParameter>();
            recordSelector.SQLQueryParameters.Add(new QueryParameter() { Tag = "UserID", ReplaceValue = SessionHelper.GetUserID(), DataType = SqlDbType.Int });

            recordSelector.GridColumn = new GridColumn() { ColumnName = "WallPostCategoryName", ColumnID = "WallPostCategoryName", Width = 9 };
            recordSelector.URL = "Wall/WallHome";
            recordSelector.DataListName = "vWallPostCategoryView";
            recordSelector.PrimaryKeyColumn = "WallPostCategoryID";
            recordSelector.GridTitle = "Wall Categories";
            recordSelector.GenerateGrid<vWallPostCategoryView>();
            return recordSelector.RecordSelectorGrid;
        }

        /// <summary>
        /// PanelPageActions is only set when the user can edit the wall. Otherwise it is left
        /// unset, not given an empty list.
        /// </summary>
        public void LoadPanel()
        {
            this.PagePanel = new PagePanel();
            PagePanelRecordSelector PanelRecordSelector = new PagePanelRecordSelector();
            PanelRecordSelector.RecordSelectorGrid = WallHomeViewModel.ObservationEvidenceDetailRecordSelector();
            this.PagePanel.PagePanelRecordSelectors = new List<PagePanelRecordSelector>();
            this.PagePanel.PagePanelRecordSelectors.Add(PanelRecordSelector);
            if (CanEditWall())
            {
                this.PagePanel.PanelPageActions = new List<PagePanelAction>();
                this.PagePanel.PanelPageActions.Add(new PagePanelAction() { Name = "Add New Post", OnClickJQuery = "ShowNewWallPost();" });
            }
        }

        /// <summary>
        /// Only runs the lookup for a positive category ID. For ID 0 ("All Categories") or no ID,
        /// PageTitle is not set.
        /// </summary>
        public void LoadPageTitle()
        {
            if (URLHelper.RecordIntID() > 0)
            {
                DataHelper PageTitleData = new DataHelper();
                PageTitleData.SQLQuery = "SELECT WallPostCategoryName FROM WallPostCategory WHERE WallPostCategoryID = @WallPostCategoryID";
                PageTitleData.AddParameter("WallPostCategoryID", URLHelper.RecordID(), System.Data.SqlDbType.Int);
                this.PageTitle = PageTitleData.ExecuteScalar();
            }
        }

        /// <summary>
        /// Builds the editable, paged post grid, 50 rows per page. Its rows are drawn by a custom
        /// partial view, and DisplayExpandWallPost() runs on load. Visible widths
        /// 1+2+2+1+1+1+1+1+1+1 add up to 12 with a button width of 0. The three zero-width columns
        /// carry WallPostCategoryID, CreatedByUserID and TemporaryGUID; the default category filter
        /// below depends on WallPostCategoryID.
        /// </summary>
        public static Grid CreateGridWallPost()
        {
            List<GridColumn> tempGridColumns = new List<GridColumn>();
            tempGridColumns.Add(new GridColumn() { ColumnID = "WallPostTitle", ColumnName = "Title", Width = 1 });
            tempGridColumns.Add(new GridColumn() { ColumnID = "WallPostCategoryName", ColumnName = "Category", Width = 2, HasDropdownFilter = true });
            tempGridColumns.Add(new GridColumn() { ColumnID = "WallPostText", ColumnName = "Post Text", Width = 2 });
            tempGridColumns.Add(new GridColumn() { ColumnID = "CreatedByFullName", ColumnName = "Created By", Width = 1, HasDropdownFilter = true });
            // The format shows the day, then the month, then a four-digit year, with a two-digit
            // day and month.
            tempGridColumns.Add(new GridColumn() { ColumnID = "CreatedDate", ColumnName = "Created Date", Width = 1, Format = "{0:dd/MM/yyyy}" });
            tempGridColumns.Add(new GridColumn() { ColumnID = "LastModifiedDate", ColumnName = "Last Modified Date", Width = 1, Format = "{0:dd/MM/yyyy}" });
            tempGridColumns.Add(new GridColumn() { ColumnID = "CountOfComment", ColumnName = "No. Comments", Width = 1 });
            tempGridColumns.Add(new GridColumn() { ColumnID = "CountOfLike", ColumnName = "No. Likes", Width = 1 });
            tempGridColumns.Add(new GridColumn() { ColumnID = "HasUserLike", ColumnName = "Liked By Me?", Width = 1 });
            tempGridColumns.Add(new GridColumn() { ColumnID = "CountOfAttachment", ColumnName = "No. Attachments", Width = 1 });
            tempGridColumns.Add(new GridColumn() { ColumnID = "WallPostCategoryID", ColumnName = "WallPostCategoryID", Width = 0 });
            tempGridColumns.Add(new GridColumn() { ColumnID = "CreatedByUserID", ColumnName = "CreatedByUserID", Width = 0 });
            tempGridColumns.Add(new GridColumn() { ColumnID = "TemporaryGUID", ColumnName = "TemporaryGUID", Width = 0 });


            List<GridButton> tempGridButtons = new List<GridButton>();
            tempGridButtons.Add(new GridButton() { ButtonType = GridButton.buttonType.Delete, CommandName = "Delete" });
            tempGridButtons.Add(new GridButton() { ButtonType = GridButton.buttonType.Popup, CommandName = "Popup", URL = "Wall/WallPostEdit", ButtonClass = "glyphicon-option-horizontal", ToolTip = "Click to see more details of the Category" });

            Grid NewGrid = new Grid();
            // The add-new button is shown by the same wall edit permission that controls the
            // panel's "Add New Post" action.
            NewGrid.HasAddNewButton = CanEditWall();
            NewGrid.AddNewPopUpFile = "~/Views/Wall/WallPostEdit.cshtml";
            NewGrid.HasFilter = true;
            NewGrid.HasPager = true;
            NewGrid.HasExportPDFButton = true;
            NewGrid.HasExportExcelButton = true;
            NewGrid.HasForwardBackButtons = false;
            NewGrid.AllowHTML = true;
            NewGrid.IsEditable = true;
            NewGrid.Title = "Wall Posts";
            NewGrid.ID = "GridWallPost";
            NewGrid.DataListName = "vWallPostView";
            NewGrid.PrimaryKeyColumn = "WallPostID";
            NewGrid.MethodController = "Wall";
            NewGrid.MethodLoad = "GridWallPost";
            NewGrid.GridButtonWidth = "0";
            NewGrid.PagerRowsPerPage = 50;
            // The load SQL is read from a file under the site root on every build, so this needs a
            // live HttpContext. The query must accept the @UserID parameter added below.
            NewGrid.SQLQueryLoad = File.ReadAllText(HttpContext.Current.Server.MapPath("~/Scripts/SQL/WallHome_Grid.txt"));

            int CategoryID = URLHelper.RecordIntID();
            
            NewGrid.SQLQueryParameters = new List<QueryParameter>();
            NewGrid.SQLQueryParameters.Add(new QueryParameter() { Tag = "UserID", ReplaceValue = SessionHelper.GetUserID(), DataType = SqlDbType.Int });

            // A category ID of 0 is the selector's "All Categories" row. It adds no filter, so
            // posts from all categories are shown.
            if (CategoryID > 0)
            {
                NewGrid.GridDefaultFilters = new List<GridFilter>();
                NewGrid.GridDefaultFilters.Add(new GridFilter() { ColumnID = "WallPostCategoryID", Filter = CategoryID.ToString() });
            }
            
            NewGrid.SQLQuerySave = "SELECT TOP 100 PERCENT * FROM WallPost";
            NewGrid.ReloadSavedRow = true;
            NewGrid.HasCustomDataView = true;
            NewGrid.LoadJSFunction = "DisplayExpandWallPost();";
            NewGrid.CustomDataPartialView = "~/Views/Wall/WallPostGridData.cshtml";
            NewGrid.GridColumns = tempGridColumns;
            NewGrid.GridButtons = tempGridButtons;
            NewGrid.InitialiseGrid<vWallPostView>();
            return NewGrid;
        }

        /// <summary>
        /// Offers enabled categories linked to the user's groups through
        /// WallPostCategoryPermissionGroupUse. The side selector checks
        /// WallPostCategoryPermissionGroupView instead.
        /// </summary>
        public static DropDownList LoadDDLWallCategory()
        {
            DropDownList newDDL = new DropDownList();
            newDDL.SQLQuery = "SELECT DISTINCT W.WallPostCategoryID AS DataValue, W.WallPostCategoryName AS DataText FROM WallPostCategory W " +
                "WHERE W.WallPostCategoryEnabled = 1 " +
                "AND WallPostCategoryID IN (SELECT WallPostCategoryID FROM WallPostCategoryPermissionGroupUse WHERE PermissionGroupID IN (SELECT PermissionGroupID FROM PermissionGroupUser WHERE UserID = @UserID))";
            newDDL.SQLQueryParameters = new List<QueryParameter>();
            newDDL.SQLQueryParameters.Add(new QueryParameter() { Tag = "UserID", ReplaceValue = SessionHelper.GetUserID(), DataType = SqlDbType.Int });
            return newDDL;
        }

        /// <summary>
        /// WHERE 1=0 selects no existing rows, so UpdateTable gets the WallPost table layout with
        /// no rows to match against.
        /// </summary>
        public static MessageViewer SaveNewWallPost(vWallPostView model)
        {
            MessageViewer newMessageViewer = new MessageViewer();
            try
            {
                DataHelper DataHelper = new DataHelper();
                DataHelper.SQLQuery = "SELECT * FROM WallPost WHERE 1=0";
                DataHelper.UpdateTable(model, "WallPostID");
                newMessageViewer.MessageType = MessageViewer.messageType.success;
                newMessageViewer.MessageText = "The Wall Post has been successfully added.";
            }
            catch (Exception ex)
            {
                newMessageViewer.MessageType = MessageViewer.messageType.danger;
                newMessageViewer.MessageText = "The Wall Post has not been successfully added." + ex.Message;
            }
            return newMessageViewer;

        }

        /// <summary>
        /// Both branches work through the same query, which is limited to this post and the session
        /// user. Liking writes a new WallPostLike row. Unliking deletes whatever rows that query
        /// matches, so only the current user's like on this post is removed.
        /// </summary>
        public static MessageViewer ChangeWallPostLike(int WallPostID, bool IsLike)
        {
            MessageViewer newMessageViewer = new MessageViewer();
            try
            {
                DataHelper DataHelper = new DataHelper();
                DataHelper.SQLQuery = "SELECT * FROM WallPostLike WHERE WallPostID = @WallPostID AND UserID = @UserID";
                DataHelper.AddParameter("WallPostID", WallPostID, System.Data.SqlDbType.Int);
                DataHelper.AddParameter("UserID", SessionHelper.GetUserID(), System.Data.SqlDbType.VarChar);

                if (IsLike)
                {
                    WallPostLikeView WallPostLikeView = new WallPostLikeView();
                    WallPostLikeView.WallPostID = WallPostID;
                    // The session user ID is a string and is parsed to int here. A value that
                    // isn't numeric throws and is reported through the catch block.
                    WallPostLikeView.UserID = int.Parse(SessionHelper.GetUserID());
                    DataHelper.UpdateTable(WallPostLikeView, "WallPostLikeID");
                }
                else
                {
                    DataHelper.DeleteRecords<WallPostLikeView>("WallPostLikeID");
                }
                newMessageViewer.MessageType = MessageViewer.messageType.success;
                newMessageViewer.MessageText = "The Wall Post has been successfully " + (!IsLike ? "un" : string.Empty) + "liked.";
            }
            catch (Exception ex)
            {
                newMessageViewer.MessageType = MessageViewer.messageType.danger;
                newMessageViewer.MessageText = "The Wall Post has been successfully " + (!IsLike ? "un" : string.Empty) + "liked." + ex.Message;
            }
            return newMessageViewer;
        }

        /// <summary>
        /// Loads only the key and last-modified columns of the post, then hands that record to
        /// UpdateTable keyed on WallPostID.
        /// </summary>
        public static void UpdateWallPostLastModified(int WallPostID)
        {
            DataHelper DataHelper = new DataHelper();
            DataHelper.SQLQuery = "SELECT WallPostID, LastModifiedDate, LastModifiedBy FROM WallPost WHERE WallPostID = @WallPostID";
            DataHelper.AddParameter("WallPostID", WallPostID, System.Data.SqlDbType.Int);
            vWallPostView WallPostView = DataHelper.CreateRecord<vWallPostView>();
            DataHelper.UpdateTable(WallPostView, "WallPostID");
        }

        /// <summary>
        /// The creator of a post can always edit it. The session user ID is compared as a string
        /// against CreatedByUserID. Anyone else needs the Process-category edit permission "Can
        /// Edit All Wall Posts".
        /// </summary>
        public static bool CanEditWallPost(int CreatedByUserID)
        {
            bool CanEdit = CreatedByUserID.ToString() == SessionHelper.GetUserID();
            if (!CanEdit)
            {
                CacheUserPermission userpermission = new CacheUserPermission();
                if (userpermission.HasPermission(Permission.PermissionCategory.Process, Permission.PermissionType.Edit, "Can Edit All Wall Posts"))
                {
                    CanEdit = true;
                }
            }
            return CanEdit;
        }

        /// <summary>
        /// A Page-category edit permission named "Wall" controls the add-post action, the grid's
        /// add button and the comment list's CanEditWall flag.
        /// </summary>
        public static bool CanEditWall()
        {
            CacheUserPermission userpermission = new CacheUserPermission();
            return userpermission.HasPermission(Permission.PermissionCategory.Page, Permission.PermissionType.Edit, "Wall");
        }

    }
}
