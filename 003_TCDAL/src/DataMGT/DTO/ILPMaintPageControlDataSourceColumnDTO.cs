/*
 * Describes one column of a control's data source with width, heading and a descending flag; the
 * JSON class keeps only name, width and heading under longer names.
 */
namespace TC.DAL.DataMGT.DTO
{

    public class ILPMaintPageControlDataSourceColumnDTO
    {
        public int     Id                    { get; set; }
        public int     DataSourceId          { get; set; }
        public string  TableViewName         { get; set; }
        public string  ColName               { get; set; }
        public int     ColWidth              { get; set; }
        public string  ColHeading            { get; set; }
        public bool    IsDescending          { get; set; }
    }
    public class ILPMaintPageControlDataSourceColumnJSON
    {
        public string ColumnName { get; set; }
        public int ColumnWidth { get; set; }
        public string ColumnHeading { get; set; }
    }
}
