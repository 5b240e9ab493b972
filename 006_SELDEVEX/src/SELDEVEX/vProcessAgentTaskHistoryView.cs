/*
 * Holds one history entry for a process agent task run: the task and its title, the event type and
 * the event's foreign key, the start and end times, an optional duration, a status with its name,
 * any error text and an optional message count. It overrides no base-class hook, so the entry is
 * plain data.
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
	public class vProcessAgentTaskHistoryView : baseView
	{
		[Required]
		public int ProcessAgentTaskHistoryID { get; set; }
		[Required]
		public int ProcessAgentTaskID { get; set; }
		[StringLength(100), Required]
		public string ProcessAgentTaskTitle { get; set; }
		[Required]
		public int ProcessAgentTaskEventTypeID { get; set; }
		[StringLength(50), Required]
		public string ProcessAgentTaskEventTypeName { get; set; }
		[Required]
		public int EventForeignKeyID { get; set; }
		[Required]
		public DateTime StartTime { get; set; }
		[Required]
		public DateTime EndTime { get; set; }
		public int? Duration { get; set; }
		[Required]
		public int ProcessAgentTaskHistoryStatusID { get; set; }
		[StringLength(50), Required]
		public string ProcessAgentTaskHistoryStatusName { get; set; }
		[StringLength(2147483647)]
		public string ErrorMessage { get; set; }
		public int? CountOfMessages { get; set; }
	}


	
}
