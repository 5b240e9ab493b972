/*
 * Describes when a process agent task is scheduled: a time of day plus one flag for each weekday
 * from Sunday to Saturday.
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
	public class vProcessAgentTask_ReadyForQueueView : baseView
	{
		[Required]
		public int ProcessAgentTaskID { get; set; }
		[StringLength(100), Required]
		public string ProcessAgentTaskTitle { get; set; }
		[Required]
		public TimeSpan TimeOfDay { get; set; }
		[Required]
		public bool Sunday { get; set; }
		[Required]
		public bool Monday { get; set; }
		[Required]
		public bool Tuesday { get; set; }
		[Required]
		public bool Wednesday { get; set; }
		[Required]
		public bool Thursday { get; set; }
		[Required]
		public bool Friday { get; set; }
		[Required]
		public bool Saturday { get; set; }
		/// <summary>
		/// Both audit-column flags return false, so the record is treated as having no created or
		/// last-modified columns.
		/// </summary>
		public override bool HasCreatedColumns { get { return false; } }
		public override bool HasLastModifiedColumns { get { return false; } }
	}
	
}
