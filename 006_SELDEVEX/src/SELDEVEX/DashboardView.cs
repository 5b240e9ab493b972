/*
 * Holds a dashboard header: its ID, the page menu it sits under, a name, a description and a flag
 * for whether the dashboard is fixed.
 */
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Data.SqlClient;
using System.ComponentModel.DataAnnotations;
using System.Security.Cryptography;

namespace SELDEVEX
{
	public class DashboardView : baseView
	{
		[Required]
		public int DashboardID { get; set; }
		[Required]
		public int PageMenuID { get; set; }
		[StringLength(100), Required]
		public string DashboardName { get; set; }
		[StringLength(250), Required]
		public string DashboardDescription { get; set; }
		[Required]
		public bool DashboardFixed { get; set; }
	}
}
