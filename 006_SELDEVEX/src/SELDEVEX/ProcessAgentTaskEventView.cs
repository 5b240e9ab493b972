/*
 * Holds one event tied to a process agent task: its event type, a foreign key ID, an enabled flag
 * and an order number. All are marked Required, which never fails on these ints and this bool
 * because they cannot be null.
 */
namespace SELDEVEX
{
    using System.ComponentModel.DataAnnotations;
    using System.Web;

    public class ProcessAgentTaskEventView : baseView
    {
        [Required]
        public int ProcessAgentTaskEventID { get; set; }
        [Required]
        public int ProcessAgentTaskID { get; set; }
        [Required]
        public int ProcessAgentTaskEventTypeID { get; set; }
        [Required]
        public int EventForeignKeyID { get; set; }
        [Required]
        public bool Enabled { get; set; }
        [Required]
        public int EventOrder { get; set; }
    }
}
