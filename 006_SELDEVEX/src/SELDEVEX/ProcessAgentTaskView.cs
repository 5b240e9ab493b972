/*
 * Holds one process agent task: a title, description, priority ID, an optional expiry date and an
 * enabled flag. It keeps the base audit column defaults of true.
 */
using System;
using System.ComponentModel.DataAnnotations;

namespace SELDEVEX
{
    public class ProcessAgentTaskView : baseView
    {
        [Required]
        public int ProcessAgentTaskID { get; set; }

        [StringLength(100)]
        [Required]
        public string ProcessAgentTaskTitle { get; set; }

        [StringLength(1000)]
        [Required]
        public string ProcessAgentTaskDescription { get; set; }

        [Required]
        public int ProcessAgentTaskPriorityID { get; set; }

        public DateTime? ExpiryDate { get; set; }

        [Required]
        public bool Enabled { get; set; }
    }
}
