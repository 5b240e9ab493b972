/*
 * Describes how one column of a dashboard section is shown: its source column ID, name,
 * description, colour, width, order and type, whether it is statistical, and format strings for
 * the number, back colour, text colour and bold. The row also carries the owning DashboardID and
 * DashboardSectionName, and it overrides no base-class hook.
 */
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Data.SqlClient;
using System.ComponentModel.DataAnnotations;
using System.Security.Cryptography;

namespace SELDEVEX
{
	public class DashboardSectionColumnView : baseView
	{
		[Required]
		public int DashboardSectionColumnID { get; set; }
		[Required]
		public int DashboardSectionID { get; set; }
		[StringLength(500), Required]
		public string ColumnID { get; set; }
		[StringLength(100), Required]
		public string ColumnName { get; set; }
		[StringLength(250)]
		public string ColumnDescription { get; set; }
		[StringLength(50)]
		public string ColumnColour { get; set; }
		/// <summary>
		/// Width and order are nullable, so a column can leave both unset.
		/// </summary>
		public int? ColumnWidth { get; set; }
		public int? ColumnOrder { get; set; }
		[StringLength(50)]
		public string ColumnType { get; set; }
		[Required]
		public bool IsStatisticalColumn { get; set; }
		[Required]
		public int DashboardID { get; set; }
		[StringLength(100), Required]
		public string DashboardSectionName { get; set; }
		[StringLength(100)]
		public string FormatString { get; set; }
		[StringLength(250)]
		public string FormatColumnBackColour { get; set; }
		[StringLength(250)]
		public string FormatColumnTextColour { get; set; }
		[StringLength(250)]
		public string FormatColumnBold { get; set; }
	}
}
