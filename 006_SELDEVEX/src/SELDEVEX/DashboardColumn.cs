/*
 * Plain data holder for a dashboard column's ID, name and colour.
 */
namespace SELDEVEX
{
    public class DashboardColumn
    {
        public string ColumnID { get; set; }
        public string ColumnName { get; set; }
        public string Colour { get; set; }
    }
}
