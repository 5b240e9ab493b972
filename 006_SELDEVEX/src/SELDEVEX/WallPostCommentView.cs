/*
 * Holds a wall post comment: the post it belongs to, its text, and an optional creating user ID.
 * The text's int.MaxValue length cap sets no practical limit.
 */
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Data.SqlClient;
using System.ComponentModel.DataAnnotations;
using System.Security.Cryptography;

namespace SELDEVEX
{
	public class WallPostCommentView : baseView
	{
		[Required]
		public int WallPostCommentID { get; set; }
		[Required]
		public int WallPostID { get; set; }
		[StringLength(2147483647), Required]
		public string WallPostCommentText { get; set; }
		public int? CreatedByUserID { get; set; }
	}


	
}
