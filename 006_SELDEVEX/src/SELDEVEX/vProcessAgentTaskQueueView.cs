/*
 * Holds one queued run of a process agent task with its start time, queue status, title,
 * description, priority, enabled flag and event type.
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
	public class vProcessAgentTaskQueueView : baseView
	{
		[Required]
		public int ProcessAgentTaskQueueID { get; set; }
		[Required]
		public int ProcessAgentTaskID { get; set; }
		/// <summary>
		/// StartTime is neither nullable nor Required, so an unset value stays at
		/// DateTime.MinValue.
		/// </summary>
		public DateTime StartTime { get; set; }
		[Required]
		public int ProcessAgentTaskQueueStatusID { get; set; }
		[StringLength(100), Required]
		public string ProcessAgentTaskTitle { get; set; }
		[StringLength(1000), Required]
		public string ProcessAgentTaskDescription { get; set; }
		[Required]
		public int ProcessAgentTaskPriorityID { get; set; }
		[StringLength(50), Required]
		public string ProcessAgentTaskPriorityName { get; set; }
		[Required]
		public bool Enabled { get; set; }
		[StringLength(50), Required]
		public string ProcessAgentTaskQueueStatusName { get; set; }
		[Required]
		public int ProcessAgentTaskEventTypeID { get; set; }
		/// <summary>
		/// The event type name carries no validation attributes, unlike its ID.
		/// </summary>
		public string ProcessAgentTaskEventTypeName { get; set; }
	}
}
