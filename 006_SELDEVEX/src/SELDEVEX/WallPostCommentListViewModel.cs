/*
 * Loads, saves and deletes comments on a single wall post. Initialise stores the post ID and its
 * comments, newest first, together with the wall edit permission from
 * WallHomeViewModel.CanEditWall, for the comment view to use. Loading, saving and deleting are
 * static and run one at a time. Save and delete return a success or danger message instead of
 * throwing.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Web;

namespace SELDEVEX
{
    public class WallPostCommentListViewModel
    {

        public List<vWallPostCommentView> WallPostCommentList { get; set; }

        public int WallPostID { get; set; }

        public Boolean CanEditWall { get; set; }


        public void Initialise(int WallPostID)
        {
            this.WallPostID = WallPostID;
            this.WallPostCommentList = WallPostCommentListViewModel.LoadWallPostCommentList(WallPostID);
            CanEditWall = WallHomeViewModel.CanEditWall();
        }

        public static List<vWallPostCommentView> LoadWallPostCommentList(int WallPostID)
        {
            DataHelper dataHelper = new DataHelper();
            dataHelper.SQLQuery = "SELECT * FROM vWallPostComment WHERE WallPostID = @WallPostID  ORDER BY CreatedDate DESC";
            dataHelper.AddParameter("WallPostID", WallPostID, SqlDbType.Int);
            return dataHelper.CreateList<vWallPostCommentView>();

        }

        /// <summary>
        /// The query matches on both IDs, so a comment that exists but belongs to another post is
        /// not returned. After loading, WallPostID is set on the record from the argument.
        /// </summary>
        public static vWallPostCommentView LoadWallPostComment(int WallPostID, int WallPostCommentID)
        {
            DataHelper dataHelper = new DataHelper();
            dataHelper.SQLQuery = "SELECT * FROM vWallPostComment WHERE WallPostID = @WallPostID AND WallPostCommentID = @WallPostCommentID";
            dataHelper.AddParameter("WallPostID", WallPostID, SqlDbType.Int);
            dataHelper.AddParameter("WallPostCommentID", WallPostCommentID, SqlDbType.Int);
            vWallPostCommentView WallPostCommentView = dataHelper.CreateRecord<vWallPostCommentView>();
            WallPostCommentView.WallPostID = WallPostID;
            return WallPostCommentView;

        }

        public static MessageViewer SaveWallPostComment(vWallPostCommentView model)
        {
            MessageViewer newMessageViewer = new MessageViewer();
            try
            {
                DataHelper dataHelper = new DataHelper();
                // The query is limited to the comment's own ID, so UpdateTable only matches that
                // one comment row. The same message text is used whether a row is added or
                // updated.
                dataHelper.SQLQuery = "SELECT * FROM WallPostComment WHERE WallPostCommentID = @WallPostCommentID";
                dataHelper.AddParameter("WallPostCommentID", model.WallPostCommentID, System.Data.SqlDbType.Int);
                dataHelper.UpdateTable(model, "WallPostCommentID");
                newMessageViewer.MessageType = MessageViewer.messageType.success;
                newMessageViewer.MessageText = "The Wall Post Comment has been successfully added.";
            }
            catch (Exception ex)
            {
                newMessageViewer.MessageType = MessageViewer.messageType.danger;
                newMessageViewer.MessageText = "The Wall Post Comment has not been successfully added." + ex.Message;
            }
            return newMessageViewer;

        }

        public static MessageViewer DeleteWallPostComment(int WallPostCommentID)
        {
            MessageViewer newMessageViewer = new MessageViewer();
            try
            {
                DataHelper dataHelper = new DataHelper();
                dataHelper.SQLQuery = "SELECT * FROM WallPostComment WHERE WallPostCommentID = @WallPostCommentID";
                dataHelper.AddParameter("WallPostCommentID", WallPostCommentID, System.Data.SqlDbType.Int);
                // Deletes whatever rows the query above matches, which is at most the one comment
                // with this ID.
                dataHelper.DeleteRecords<vWallPostCommentView>("WallPostCommentID");
                newMessageViewer.MessageType = MessageViewer.messageType.success;
                newMessageViewer.MessageText = "The Wall Post Comment has been successfully deleted.";
            }
            catch (Exception ex)
            {
                newMessageViewer.MessageType = MessageViewer.messageType.danger;
                newMessageViewer.MessageText = "The Wall Post Comment has not been successfully deleted." + ex.Message;
            }
            return newMessageViewer;
        }

    }
}
