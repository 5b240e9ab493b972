/*
 * Holds one schedule for a process agent task: a bool for each day of the week plus a time of day,
 * with ProcessAgentTaskID linking it to the task.
 */
using System;
using System.ComponentModel.DataAnnotations;

namespace SELDEVEX
{
    public class ProcessAgentTaskScheduleView : baseView
    {
        [Required]
        public int ProcessAgentTaskScheduleID { get; set; }

        [Required]
        public int ProcessAgentTaskID { get; set; }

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

        [Required]
        public bool Sunday { get; set; }

        /// <summary>
        /// A TimeSpan is a value type, so Required never rejects it; left unset, it is
        /// TimeSpan.Zero.
        /// </summary>
        [Required]
        public TimeSpan TimeOfDay { get; set; }
    }
}
