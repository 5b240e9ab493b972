/*
 * Describes one column inside a page control: its kind, label, size, order and whether it is
 * required, plus data source settings. A list wrapper gathers columns.
 */
namespace TC.DAL.DataMGT.DTO
{
    using System.Collections.Generic;

    public class ILPMaintPageControlColumnDTO
    {
        public int   Id                    { get; set; }
        public int   PageControlId         { get; set; }
        public int   ControlKindId         { get; set; }
        public string ControlKindName       { get; set; }
        public string SystemName            { get; set; }
        public string Label                 { get; set; }
        /// <summary>
        /// Length and WidthPx are nullable, so null stands for no value set rather than zero.
        /// </summary>
        public int?   Length                { get; set; }
        public int?   WidthPx               { get; set; }
        public int    OrderBy               { get; set; }
        public bool   IsActive              { get; set; }
        public bool IsRequired { get; set; }
        public string ColumnOptionData { get; set; }
        /// <summary>
        /// These data source fields repeat those on ILPMaintPageControlDTO, so a column can carry
        /// its own table, columns, order and filters.
        /// </summary>
        public bool DataSourceChanged { get; set; }
        public string DataSourceTableName { get; set; }
        public string DataSourceColumnsCsv { get; set; }
        public string DataSourceOrderBy { get; set; }
        public string DataSourceColumnsJson { get; set; }
        public string DataSourceFilters { get; set; }
        public int ControlDataSourceId { get; set; }
        public int OGPDataSourceId { get; set; }
    }

    public class ILPMaintPageControlColumnListDTO : BaseDTO
    {
        public List<ILPMaintPageControlColumnDTO> DTOlist = new List<ILPMaintPageControlColumnDTO>();
    }
}
