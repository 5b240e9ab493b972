/*
 * Carries one attachment row, the file bytes plus the table name and key of the record it belongs
 * to, and checks each field with data annotations. Its fixed overrides of the baseView audit
 * members turn ShouldAudit on, give Attachment as the save table and join on ForeignKeyID to
 * whichever table TableName holds.
 */
using System;
using System.ComponentModel.DataAnnotations;

namespace SELDEVEX
{
    public class AttachmentView : baseView
    {
        [Required]
        public int AttachmentID { get; set; }

        [StringLength(100)]
        [Required]
        public string TableName { get; set; }

        [Required]
        public int ForeignKeyID { get; set; }

        [Required]
        public string FileName { get; set; }

        [StringLength(1000)]
        [Required]
        public string AttachmentDescription { get; set; }

        [Required]
        public byte[] AttachmentDocument { get; set; }

        public int? LinkAttachmentID { get; set; }

        public Guid? TemporaryGUID { get; set; }

        public string DescriptionWithFileName { get; set; }

        public override bool ShouldAudit
        {
            get { return true; }
        }

        public override string SaveTableName
        {
            get
            {
                return "Attachment";
            }
        }

        /// <summary>
        /// Returns the record's own TableName, so the parent table differs from one attachment to
        /// the next, and an unset TableName gives null here.
        /// </summary>
        public override string ParentTableName
        {
            get
            {
                return TableName;
            }
        }

        public override string ParentColumnName
        {
            get
            {
                return "ForeignKeyID";
            }
        }

        public override string DescriptionColumnName
        {
            get
            {
                return "AttachmentDescription";
            }
        }
    }
}
