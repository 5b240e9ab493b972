/*
 * Edits a wall post category together with its view and use permission-group selections, and both
 * selections are required with the same message. Before the category is deleted, it removes the
 * category's rows in both permission link tables.
 */
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Data;
using System.Data.SqlClient;
using System.ComponentModel.DataAnnotations;
using System.Security.Cryptography;

namespace SELDEVEX
{
	public class WallPostCategoryView : baseView
	{
		[Required]
		public int WallPostCategoryID { get; set; }
		[StringLength(100), Required]
		public string WallPostCategoryName { get; set; }
		[Required]
		public bool WallPostCategoryEnabled { get; set; }
		[Required(ErrorMessage = "At least one permission group is required")]
		public string PermissionGroupViewID { get; set; }
		public string PermissionGroupViewName { get; set; }
		[Required(ErrorMessage = "At least one permission group is required")]
		public string PermissionGroupUseID { get; set; }
		public string PermissionGroupUseName { get; set; }
		public override void PreDelete()
		{
			DataHelper dh = new DataHelper();
			dh.SQLQuery = "SELECT * FROM WallPostCategoryPermissionGroupUse WHERE WallPostCategoryID = @WallPostCategoryID";
			dh.AddParameter("WallPostCategoryID", this.WallPostCategoryID, SqlDbType.Int);
			// Use links are removed first and view links second, both ahead of the category row
			// itself.
			dh.DeleteRecords<WallPostCategoryPermissionGroupUseView>("WallPostCategoryPermissionGroupUseID");

			// No parameter is added for this query; it reuses the @WallPostCategoryID value
			// already added to dh for the first query.
			dh.SQLQuery = "SELECT * FROM WallPostCategoryPermissionGroupView WHERE WallPostCategoryID = @WallPostCategoryID";
			dh.DeleteRecords<WallPostCategoryPermissionGroupViewView>("WallPostCategoryPermissionGroupViewID");
		}
	}
}
