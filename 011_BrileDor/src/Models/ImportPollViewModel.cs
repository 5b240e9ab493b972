/*
 * Carries one scheduled import job to a view: its import name and poll details with display
 * captions and read-only marks, the job name, type and reference, start, stop and last-run
 * details, the last execution message, and one string for each weekday from Sunday to Saturday.
 */
using System.ComponentModel.DataAnnotations;

namespace BrileDor.Models
{
    public class ImportPollViewModel
    {
        public int ID { get; set; }

        [Display(Name = "ImportName")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string? ImportName { get; set; }

        [Display(Name = "PollDetails")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string? PollDetails { get; set; }

        public string? JobName { get; set; }
        public string? JobType { get; set; }
        public string? JobTypeRefID { get; set; }
        public string? StartDetails { get; set; }
        public string? StopDetails { get; set; }
        public string? LastExecuted { get; set; }
        public string? ExecutionMessage { get; set; }
        public string? ExecuteSun { get; set; }
        public string? ExecuteMon { get; set; }
        public string? ExecuteTue { get; set; }
        public string? ExecuteWed { get; set; }
        public string? ExecuteThu { get; set; }
        public string? ExecuteFri { get; set; }
        public string? ExecuteSat { get; set; }
    }
}
