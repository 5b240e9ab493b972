/*
 * Builds the paged "Resources" attachment grid for one wall post and decides whether the current
 * user may edit it. The constructor stores the result of CreateGridWallPostResource, which
 * configures a PagePanelAttachment, has it generate its grid and returns that grid. CanEdit
 * supplies the edit flag by looking up the post's creator and passing it to
 * WallHomeViewModel.CanEditWallPost.
 */
using System;
using System.Linq.Expressions;
using System.Web;
using System.Data;

namespace SELDEVEX
{
    public class WallPostResourceViewModel
    {
        #region Declarations
        /// <summary>
        /// Wall Post Resource
        /// </summary>
        public Grid GridWallPostResource { get; set; }
        #endregion

        #region Initialise
        public WallPostResourceViewModel(Int32 WallPostID, Boolean InPopup, Guid? TemporaryGUID)
        {
            this.GridWallPostResource = CreateGridWallPostResource(WallPostID, InPopup, TemporaryGUID);
        }
        #endregion

        #region Create records

        /// <summary>
        /// Create grid for Wall Post Resource
        /// </summary>
        /// <param name="WallPostID"></param>
        /// <param name="InPopup"></param>
        /// <returns></returns>
        public static Grid CreateGridWallPostResource(Int32 WallPostID, Boolean InPopup, Guid? TemporaryGUID)
        {
            //Grid
            SELDEVEX.PagePanelAttachment PagePanelAttachment = new SELDEVEX.PagePanelAttachment();
            // The id combines post id and popup flag, so post 12 in a popup gives
            // GridWallPostResource_12_True, distinct from the inline grid of the same post.
            PagePanelAttachment.GridID = "GridWallPostResource_" + WallPostID + "_" + InPopup.ToString();
            PagePanelAttachment.GridTitle = "Resources";
            PagePanelAttachment.PagerRowsPerPage = 10;
            PagePanelAttachment.TableName = "WallPost";
            PagePanelAttachment.MethodController = "Wall";
            PagePanelAttachment.MethodLoad = "GridWallPostResource";
            PagePanelAttachment.RecordID = WallPostID;
            // A null TemporaryGUID becomes an empty string here.
            PagePanelAttachment.HiddenVariables = TemporaryGUID.ToString();
            PagePanelAttachment.CanEdit = CanEdit(WallPostID);
            PagePanelAttachment.PostEditJSFunction = "PostWallPostResourceSave('" + WallPostID + "');";
            PagePanelAttachment.TemporaryGUID = TemporaryGUID;
            // GridAttachment is read only after GenerateGrid has run, and InPopup is set on it
            // afterwards.
            PagePanelAttachment.GenerateGrid();
            PagePanelAttachment.GridAttachment.InPopup = InPopup;
            return PagePanelAttachment.GridAttachment;
        }


        /// <summary>
        /// Can I edit this wall post resource
        /// </summary>
        /// <param name="WallPostID"></param>
        /// <returns></returns>
        public static Boolean CanEdit(Int32 WallPostID)
        {
            // A WallPostID of 0 returns true without querying the database.
            if (WallPostID == 0)
            {
                return true;
            }

            DataHelper dataHelper = new DataHelper { SQLQuery = "SELECT * FROM WallPost WHERE WallPostID = @WallPostID" };
            dataHelper.AddParameter("WallPostID", WallPostID, SqlDbType.Int);
            vWallPostView vWallPostView = dataHelper.CreateRecord<vWallPostView>();

            // Edit rights depend only on the post's CreatedByUserID.
            return WallHomeViewModel.CanEditWallPost(vWallPostView.CreatedByUserID);
        }

        #endregion
    }
}
