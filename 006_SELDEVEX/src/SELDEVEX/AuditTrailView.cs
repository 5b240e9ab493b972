/*
 * Holds one audit-trail entry for a single field change: when and by whom it was made, the kind of
 * change, the table, row and field touched, and the old and new values with their readable
 * descriptions. Both base-class flags for created and last-modified columns are overridden to
 * false, and the entry keeps its own AuditDate and AuditBy instead.
 */
using System;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Data.SqlClient;
using System.ComponentModel.DataAnnotations;
using System.Security.Cryptography;

namespace SELDEVEX
{
	public class AuditTrailView : baseView
	{
		[Required]
		public int ID { get; set; }
		[Required]
		public DateTime AuditDate { get; set; }
		[StringLength(50), Required]
		public string AuditBy { get; set; }
		[StringLength(50), Required]
		public string AuditChange { get; set; }
		[StringLength(100), Required]
		public string TableName { get; set; }
		[StringLength(100), Required]
		public string RowID { get; set; }
		[StringLength(5000), Required]
		public string RowDescription { get; set; }
		[StringLength(100), Required]
		public string FieldName { get; set; }
		[StringLength(5000)]
		public string OldValue { get; set; }
		[StringLength(5000)]
		public string NewValue { get; set; }
		[StringLength(5000)]
		public string OldValueDescription { get; set; }
		[StringLength(5000)]
		public string NewValueDescription { get; set; }
        public override bool HasCreatedColumns { get { return false; } }
        public override bool HasLastModifiedColumns { get { return false; } }
    }


	
}
