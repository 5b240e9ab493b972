/*
 * Holds one message queue entry with its foreign key, type ID and type name.
 */
using System.ComponentModel.DataAnnotations;

namespace SELDEVEX
{
    public class vMessageQueueView : baseView
    {
        [Required]
        public int MessageQueueID { get; set; }

        [Required]
        public int MessageForeignKeyID { get; set; }

        [Required]
        public int MessageTypeID { get; set; }

        [StringLength(50)]
        [Required]
        public string MessageTypeName { get; set; }

        /// <summary>
        /// Only this flag is overridden, so HasCreatedColumns keeps the base default of true.
        /// </summary>
        public override bool HasLastModifiedColumns
        {
            get { return false; }
        }
    }
}
