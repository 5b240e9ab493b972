/*
 * Holds a dashboard section type as an ID, a short code of up to 20 characters and a display name,
 * with both base-class audit-column flags set to false.
 */
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Data.SqlClient;
using System.ComponentModel.DataAnnotations;
using System.Security.Cryptography;

namespace SELDEVEX
{
	public class DashboardSectionTypeView : baseView
	{
		[Required]
		public int DashboardSectionTypeID { get; set; }
		[StringLength(20), Required]
		public string DashboardSectionTypeCode { get; set; }
		[StringLength(100), Required]
		public string DashboardSectionTypeName { get; set; }
        public override bool HasCreatedColumns { get { return false; } }
        public override bool HasLastModifiedColumns { get { return false; } }
    }


	
}
