/*
 * Links a message creator history row to its process agent task history entry and to its message.
 * Its override declares that the view has no last-modified columns.
 */
using System.ComponentModel.DataAnnotations;
using System.Web.Mvc;

namespace SELDEVEX
{
    public class MessageCreatorHistoryView : baseView
    {
        [Required]        
        public int MessageCreatorHistoryID { get; set; }
        [Required]        
        public int ProcessAgentTaskHistoryID { get; set; }
        [Required]        
        public int MessageID { get; set; }

        public override bool HasLastModifiedColumns
        {
            get { return false; }
        }
    }
}
