/*
 * Holds a wall post with its category, its author, and counts of comments, attachments and likes.
 * On add it stamps the session user as the author, then moves attachments uploaded under the
 * post's TemporaryGUID onto the new post. On delete it first removes the post's comments, its
 * likes and its WallPost attachments.
 */
using System;
using System.Collections.Generic;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Data;
using System.Data.SqlClient;
using System.ComponentModel.DataAnnotations;
using System.Security.Cryptography;

namespace SELDEVEX
{
	public class vWallPostView : baseView
	{
		[Required]
		public int WallPostID { get; set; }
		[StringLength(100)]
		public string WallPostTitle { get; set; }
		[Required]
		public string WallPostText { get; set; }
		[Required(ErrorMessage ="The Category is required")]
		public int WallPostCategoryID { get; set; }
		[StringLength(100), Required]
		public string WallPostCategoryName { get; set; }
		[Required]
		public int CreatedByUserID { get; set; }
		[Required]
		public string CreatedByFullName { get; set; }
		[Required]
		public string CreatedByUserName { get; set; }
		public int? CreatedByStaffID { get; set; }
		public int CountOfComment { get; set; }
		public int CountOfAttachment { get; set; }
		public int CountOfLike { get; set; }
		public bool HasUserLike { get; set; }
		public Guid? TemporaryGUID { get; set; }
		public override void PreAddNew()
		{
			this.CreatedByUserID = int.Parse(SessionHelper.GetUserID());
        }
		/// <summary>
		/// Attachments saved before the post existed are found by TemporaryGUID, and their
		/// ForeignKeyID is set to this.WallPostID, which must already hold the new post's ID. For
		/// example, two uploads made under one GUID both receive the new post's ID.
		/// </summary>
		public override void PostAddNew()
        {
            var helper = new DataHelper();
            helper.SQLQuery = @"SELECT AttachmentID, ForeignKeyID, TemporaryGUID, LastModifiedBy, LastModifiedDate FROM Attachment WHERE TemporaryGUID = @TemporaryGUID";
            helper.AddParameter("TemporaryGUID", this.TemporaryGUID, SqlDbType.UniqueIdentifier);
            List<AttachmentView> attachments = helper.CreateList<AttachmentView>();

            foreach (var attachment in attachments)
            {
                attachment.ForeignKeyID = this.WallPostID;
            }
            helper.UpdateTable(attachments, "AttachmentID");
        }
		public override void PreDelete()
        {
			DataHelper dh = new DataHelper();

			// Comments go first, then likes, then attachments, all before the post row itself.
			dh.SQLQuery = "SELECT * FROM WallPostComment WHERE WallPostID = @WallPostID";
			dh.AddParameter("WallPostID", WallPostID, SqlDbType.Int);
			dh.DeleteRecords<WallPostCommentView>("WallPostCommentID");

			dh.SQLQuery = "SELECT * FROM WallPostLike WHERE WallPostID = @WallPostID";
			dh.AddParameter("WallPostID", WallPostID, SqlDbType.Int);
			dh.DeleteRecords<WallPostLikeView>("WallPostLikeID");

			// Only attachments whose TableName is 'WallPost' are deleted, so rows for other tables
			// that share the same ForeignKeyID stay.
			dh.SQLQuery = "SELECT * FROM Attachment WHERE TableName = 'WallPost' AND ForeignKeyID = @WallPostID";
			dh.AddParameter("ForeignKeyID", WallPostID, SqlDbType.Int);
			dh.DeleteRecords<AttachmentView>("AttachmentID");

		}
	}
}
