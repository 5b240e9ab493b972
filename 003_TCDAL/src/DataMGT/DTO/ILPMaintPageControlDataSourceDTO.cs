/*
 * Describes a named data source on a page control: the table or view it names, its columns, sort
 * order and filters, kept both as text and as lists.
 */
namespace TC.DAL.DataMGT.DTO
{
    using System.Collections.Generic;

    public class ILPMaintPageControlDataSourceDTO : BaseDTO
    {
        public int Id                    { get; set; }
        public int PageControlId         { get; set; }
        public string  Name              { get; set; }
        public string  TableViewName     { get; set; }
        public string  ColumnsCSV        { get; set; }
        public string  ColumnsJSON       { get; set; }
        public string  OrderBy           { get; set; }
        public int     DataSourceId      { get; set; }
        public bool    IsActive          { get; set; }
        /// <summary>
        /// The three lists start empty rather than null; ColumnList and OrderList share one column
        /// type, and nothing here keeps them in step with ColumnsCSV, ColumnsJSON or OrderBy.
        /// </summary>
        public List<ILPMaintPageControlDataSourceColumnDTO> ColumnList = new List<ILPMaintPageControlDataSourceColumnDTO>();
        public List<ILPMaintPageControlDataSourceColumnDTO> OrderList = new List<ILPMaintPageControlDataSourceColumnDTO>();
        public List<ILPMaintPageControlDataSourceFilterDTO> FilterList = new List<ILPMaintPageControlDataSourceFilterDTO>();
    }

    public class ILPMaintPageControlDataSourceListDTO : BaseDTO
    {
        public List<ILPMaintPageControlDataSourceDTO> DTOlist = new List<ILPMaintPageControlDataSourceDTO>();
    }
}
