/*
 * Describes one filter on a data source: a column, an operator code, a value as text and a join
 * code, ordered by OrderBy and switched by IsActive; a list wrapper gathers filters.
 */
namespace TC.DAL.DataMGT.DTO
{
    using System.Collections.Generic;

    public class ILPMaintPageControlDataSourceFilterDTO : BaseDTO
    {
        public int     Id           { get; set; }
        public int     DataSourceId { get; set; }
        public string  ColumnName   { get; set; }
        public string  OperatorCode { get; set; }
        public string  ValueText    { get; set; }
        public string  JoinCode     { get; set; }
        public int     OrderBy      { get; set; }
        public bool    IsActive     { get; set; }
    }

    public class ILPMaintPageControlDataSourceFilterListDTO : BaseDTO
    {
        public List<ILPMaintPageControlDataSourceFilterDTO> DTOlist = new List<ILPMaintPageControlDataSourceFilterDTO>();
    }
}
