/*
 * Holds a wall post comment with its author's user name, full name and optional staff ID. On add
 * it stamps the current session user as the author, and any add or edit marks the parent post as
 * modified.
 */
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Data.SqlClient;
using System.ComponentModel.DataAnnotations;
using System.Security.Cryptography;

namespace SELDEVEX
{
	public class vWallPostCommentView : baseView
	{
		[Required]
		public int WallPostCommentID { get; set; }
		[Required]
		public int WallPostID { get; set; }
		[Required]
		public string WallPostCommentText { get; set; }
        public int CreatedByUserID { get; set; }
		[StringLength(50), Required]
		public string CreatedByUserName { get; set; }
		[StringLength(201), Required]
		public string CreatedByFullName { get; set; }
		public int? CreatedByStaffID { get; set; }
        public override void PreAddNew()
        {
            // int.Parse throws if the session does not hold a numeric user ID.
            this.CreatedByUserID = int.Parse(SessionHelper.GetUserID());
        }
        public override void PostAddNew()
        {
            WallHomeViewModel.UpdateWallPostLastModified(this.WallPostID);
        }
        public override void PostEdit()
        {
            WallHomeViewModel.UpdateWallPostLastModified(this.WallPostID);
        }
    }


	
}
