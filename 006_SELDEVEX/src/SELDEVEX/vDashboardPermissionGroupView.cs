/*
 * Links a dashboard to a permission group with a permission type. It expires the user permission
 * cache whenever a link is added or deleted.
 */
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Data.SqlClient;
using System.ComponentModel.DataAnnotations;
using System.Security.Cryptography;

namespace SELDEVEX
{
	public class vDashboardPermissionGroupView : baseView
	{
		[Required]
		public int DashboardPermissionGroupID { get; set; }
		[Required]
		public string DashboardID { get; set; }
		[StringLength(100), Required]
		public string DashboardName { get; set; }
		[StringLength(250), Required]
		public string DashboardDescription { get; set; }
		[Required]
		public int PermissionGroupID { get; set; }
		[StringLength(150), Required]
		public string PermissionGroupName { get; set; }
		[StringLength(50), Required]
		public string PermissionType { get; set; }

		public override bool HasLastModifiedColumns { get { return false; } }

        public override void PreAddNew()
        {
            // A zero group ID means none was bound, so the ID is read from the request's RecordID
            // value instead; int.Parse throws if that value is missing or not numeric.
            if (this.PermissionGroupID == 0)
            {
                this.PermissionGroupID = int.Parse(URLHelper.GetRequestValue(URLHelper.RequestParameter.RecordID));
            }

			CacheUserPermission cup = new CacheUserPermission();
			cup.SetCacheExpired();
		}

        public override void PostDelete()
        {
			CacheUserPermission cup = new CacheUserPermission();
			cup.SetCacheExpired();
		}
	}
}
