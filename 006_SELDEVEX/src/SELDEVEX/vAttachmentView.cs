/*
 * Carries the same attachment fields as AttachmentView, but FileName is optional and capped at 250
 * and AttachmentDocument is optional. It overrides none of the audit members, so ShouldAudit and
 * SaveTableName keep the base behaviour.
 */
using System;
using System.ComponentModel.DataAnnotations;

namespace SELDEVEX
{
    public class vAttachmentView : baseView
    {
        [Required]
        public int AttachmentID { get; set; }

        [StringLength(100)]
        [Required]
        public string TableName { get; set; }

        [Required]
        public int ForeignKeyID { get; set; }

        [StringLength(1000)]
        [Required]
        public string AttachmentDescription { get; set; }

        [StringLength(250)]
        public string FileName { get; set; }

        public byte[] AttachmentDocument { get; set; }

        public int? LinkAttachmentID { get; set; }

        public Guid? TemporaryGUID { get; set; }

        public string DescriptionWithFileName { get; set; }
    }
}
