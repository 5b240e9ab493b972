namespace TC.DAL.DataMGT.DTO
{
    using System;

    public class AuditTrailDTO
    {
        public int ID { get; set; }

        /// <summary>
        /// The date/time the Audit Entry was made
        /// </summary>
        public DateTime AuditDate { get; set; }

        /// <summary>
        /// The username that made the entry
        /// </summary>
        public string AuditBy { get; set; }

        /// <summary>
        /// The type of change
        /// </summary>
        public string AuditChange { get; set; }

        /// <summary>
        /// The table the row resides in
        /// </summary>
        public string TableName { get; set; }

        /// <summary>
        /// The id of the affected record
        /// </summary>
        public string RowID { get; set; }

        /// <summary>
        /// Optional. A descriptive text about the associated row
        /// </summary>
        public string RowDescription { get; set; }

        /// <summary>
        /// The column or field name that changed
        /// </summary>
        public string FieldName { get; set; }

        /// <summary>
        /// The original value of the data item
        /// </summary>
        public string OldValue { get; set; }

        /// <summary>
        /// The new/updated value of the data item
        /// </summary>
        public string NewValue { get; set; }

        /// <summary>
        /// A descriptive replacement for OldValue, e.g. a code and item description
        /// </summary>
        public string OldValueDescription { get; set; }

        /// <summary>
        /// A descriptive replacement for NewValue, e.g. a code and item description
        /// </summary>
        public string NewValueDescription { get; set; }

        public string CourseName { get; set; }

        public string GroupCode { get; set; }

        public string ElementName { get; set; }

        public AuditTrailDTO()
        {

        }
    }

    /// <summary>
    /// This class corresponds to a page of results (a list of audit trail entries)
    /// </summary>
    public class AuditTrailPageDTO
    {
        public System.Collections.Generic.List<AuditTrailDTO> AuditTrailList { get; set; }
        public int Total { get; set; }

        public AuditTrailPageDTO()
        {
            AuditTrailList = new System.Collections.Generic.List<AuditTrailDTO>();
            Total = 0;
        }
    }
}
