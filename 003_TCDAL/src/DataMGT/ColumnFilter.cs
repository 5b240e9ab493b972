namespace TC.DAL.DataMGT
{
    /// <summary>
    /// One WHERE condition; Field must be a plain identifier or it is ignored.
    /// </summary>
    public class ColumnFilter
    {
        public string Field { get; set; }    // e.g. "AuditBy"
        public string Operator { get; set; } // e.g. "contains", "eq", "gte", etc.
        public object Value { get; set; }
    }
}
