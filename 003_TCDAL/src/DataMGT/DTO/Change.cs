/*
 * Records one changed column, with its old and new values held as strings.
 */
namespace TC.DAL.DataMGT.DTO
{
    public class Change
    {
        public string ColumnChanged { get; set; }
        public string OldValue { get; set; }
        public string NewValue { get; set; }

        public Change()
        {
        }
    }
}
