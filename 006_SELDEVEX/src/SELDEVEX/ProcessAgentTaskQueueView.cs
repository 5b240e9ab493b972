/*
 * Describes a queued run of a process agent task, with its queue status ID and start time.
 */
namespace SELDEVEX
{
    using System;

    using System.ComponentModel.DataAnnotations;
    using System.Web;

    public class ProcessAgentTaskQueueView : baseView
    {
        [Required]
        public int ProcessAgentTaskQueueID { get; set; }
        [Required]
        public int ProcessAgentTaskID { get; set; }
        /// <summary>
        /// This property has no Required. As a non-nullable DateTime, it reads as DateTime.MinValue
        /// when never set.
        /// </summary>
        public DateTime StartTime { get; set; }
        [Required]
        public int ProcessAgentTaskQueueStatusID { get; set; }
    }
}
