/*
 * Records one run of a process agent task, with its title, start and end times, a status ID and an
 * error message.
 */
namespace SELDEVEX
{
    using System;

    using System.ComponentModel.DataAnnotations;
    using System.Web;

    public class ProcessAgentTaskHistoryView : baseView
    {
        [Required]
        public int ProcessAgentTaskHistoryID { get; set; }
        [Required]
        public int ProcessAgentTaskID { get; set; }
        /// <summary>
        /// Required rejects a null, empty or whitespace-only title, and StringLength caps it at 100
        /// characters. On the DateTime and int members, Required can never fail because they cannot
        /// be null.
        /// </summary>
        [Required]
        [StringLength(100)]
        public string ProcessAgentTaskTitle { get; set; }
        [Required]
        public DateTime StartTime { get; set; }
        [Required]
        public DateTime EndTime { get; set; }
        [Required]
        public int ProcessAgentTaskHistoryStatusID { get; set; }
        /// <summary>
        /// Set only for a failed run.
        /// </summary>
        [StringLength(8000)]
        public string ErrorMessage { get; set; }
    }
}
