/*
 * Carries one audit entry to a view: when and by whom a change was made, which table row and field
 * it touched, the old and new values with readable descriptions, and course and group context.
 */
using System;

namespace BrileDor.Models
{
    public class AuditViewModel
    {
        public int ID { get; set; }
        public DateTime AuditDate { get; set; }
        public string? AuditBy { get; set; }
        public string? AuditChange { get; set; }
        public string? TableName { get; set; }
        public string? RowID { get; set; }
        public string? RowDescription { get; set; }
        public string? FieldName { get; set; }
        public string? OldValue { get; set; }
        public string? NewValue { get; set; }
        public string? OldValueDescription { get; set; }
        public string? NewValueDescription { get; set; }
        public string? CourseName { get; set; }
        public string? GroupCode { get; set; }

        public string? ElementName { get; set; }
    }
}
