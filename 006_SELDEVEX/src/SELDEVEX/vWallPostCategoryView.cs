/*
 * Maintains a wall post category together with its two permission-group link tables, one for view
 * and one for use. The first two classes model rows of those link tables. vWallPostCategoryView
 * carries the category with the selected group IDs and their names. After an add or an edit, the
 * selections are written to both link tables and the names are reloaded. On delete, the links are
 * removed only when no wall post still refers to the category.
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
	/// <summary>
	/// One link row pairing a category with a permission group in the view table.
	/// </summary>
	public class WallPostCategoryPermissionGroupViewView: baseView
	{
		[Required]
		public int WallPostCategoryPermissionGroupViewID { get; set; }
		[Required]
		public int WallPostCategoryID { get; set; }
		[Required]
		public int PermissionGroupID { get; set; }
		public override bool HasLastModifiedColumns { get { return false; } }
	}
	
	/// <summary>
	/// One link row pairing a category with a permission group in the use table.
	/// </summary>
	public class WallPostCategoryPermissionGroupUseView: baseView
	{
		[Required]
		public int WallPostCategoryPermissionGroupUseID { get; set; }
		[Required]
		public int WallPostCategoryID { get; set; }
		[Required]
		public int PermissionGroupID { get; set; }
		public override bool HasLastModifiedColumns { get { return false; } }
	}

	public class vWallPostCategoryView : baseView
	{
		[Required]
		public int WallPostCategoryID { get; set; }
		[StringLength(100), Required]
		public string WallPostCategoryName { get; set; }
		[Required]
		public bool WallPostCategoryEnabled { get; set; }
		
		public string PermissionGroupUseName { get; set; }

		public string PermissionGroupViewName { get; set; }

		[Required(ErrorMessage = "At least one permission group is required")]
		public string PermissionGroupUseID { get; set; }
		[Required(ErrorMessage = "At least one permission group is required")]
		public string PermissionGroupViewID { get; set; }
		public override void PreDelete()
        {
			DataHelper dh = new DataHelper();

			dh.SQLQuery = "SELECT COUNT(*) FROM WallPost WHERE WallPostCategoryID = @WallPostCategoryID";
			dh.AddParameter("WallPostCategoryID", WallPostCategoryID, SqlDbType.Int);

			// Link rows are deleted only when the count result compares equal to "0"; while posts
			// remain in the category, nothing is removed here.
			if (dh.ExecuteScalar() == "0")
			{
				dh.SQLQuery = "SELECT * FROM WallPostCategoryPermissionGroupUse WHERE WallPostCategoryID = @WallPostCategoryID";
				dh.DeleteRecords<WallPostCategoryPermissionGroupUseView>("WallPostCategoryPermissionGroupUseID");

				// Reuses the @WallPostCategoryID parameter already added to dh for the count
				// query.
				dh.SQLQuery = "SELECT * FROM WallPostCategoryPermissionGroupView WHERE WallPostCategoryID = @WallPostCategoryID";
				dh.DeleteRecords<WallPostCategoryPermissionGroupViewView>("WallPostCategoryPermissionGroupViewID");
			}
		}
		public override void PostAddNew()
        {
			UpdatePermissionGroup();
        }
		public override void PostEdit()
        {
			UpdatePermissionGroup();
		}
		/// <summary>
		/// Writes each ID list to its link table, keyed by this.WallPostCategoryID. It then reads
		/// the category back from vWallPostCategory so that the Use and View names match what was
		/// just saved.
		/// </summary>
		public void UpdatePermissionGroup()
        {
			DropDownList.SaveMultipleSelection<WallPostCategoryPermissionGroupUseView>("WallPostCategoryPermissionGroupUse", "WallPostCategoryPermissionGroupUseID", "PermissionGroupID", "WallPostCategoryID", this.WallPostCategoryID, this.PermissionGroupUseID);
			DropDownList.SaveMultipleSelection<WallPostCategoryPermissionGroupViewView>("WallPostCategoryPermissionGroupView", "WallPostCategoryPermissionGroupViewID", "PermissionGroupID", "WallPostCategoryID", this.WallPostCategoryID, this.PermissionGroupViewID);
			DataHelper dh = new DataHelper();
			dh.SQLQuery = "SELECT * FROM vWallPostCategory WHERE WallPostCategoryID = @WallPostCategoryID";
			dh.AddParameter("WallPostCategoryID", this.WallPostCategoryID, SqlDbType.Int);
			var record = dh.CreateRecord<vWallPostCategoryView>();

			this.PermissionGroupUseName = record.PermissionGroupUseName;
			this.PermissionGroupViewName = record.PermissionGroupViewName;
		}

	}


}
