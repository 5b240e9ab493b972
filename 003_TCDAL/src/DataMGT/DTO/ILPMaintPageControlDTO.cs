/*
 * Describes one control on a maintained page: how it is shown (label, help, placeholder, order,
 * width, position, font styling, image), its kind and validation, extra name-value properties, and
 * the table, columns, order and filters of its data source. ILPMaintPageControlListDTO collects
 * these.
 */
namespace TC.DAL.DataMGT.DTO
{

    public class ILPMaintPageControlDTO
    {
        public int    PageControlId         { get; set; }
        public int    PageId                { get; set; }
        public string SystemName            { get; set; }
        public string Label                 { get; set; }
        public string HelpText              { get; set; }
        public string Placeholder           { get; set; }
        public bool   IsUsed                { get; set; }
        public bool   IsRequired            { get; set; }
        public bool   IsSystemVisibleLock   { get; set; }
        public bool   IsVisible             { get; set; }
        /// <summary>
        /// IsVisibleDisplay is a text form kept beside the IsVisible flag; nothing here keeps the
        /// two in step.
        /// </summary>
        public string IsVisibleDisplay      { get; set; }
        public int    OrderBy               { get; set; }
        public int    ControlKindId         { get; set; }
        public string ControlKindName       { get; set; }
        public string ControlKindDescription { get; set; }
        /// <summary>
        /// Length and ValidationId are nullable, so null means unset, unlike the plain int ID
        /// fields that default to 0.
        /// </summary>
        public int?   Length                { get; set; }
        public int?   ValidationId          { get; set; }
        public int    WidthID               { get; set; }
        public int    PositionID            { get; set; }
        public int    FontsizeID            { get; set; }
        public string Fontcolour            { get; set; }
        public bool   IsBold                { get; set; }
        public bool   IsItalic              { get; set; }
        public bool   IsUnderline           { get; set; }
        public int    ImageId               { get; set; }
        public bool   IsShowOnGroupProfile  { get; set; }
        public string DateTimeFormat        { get; set; }
        public string AdditionalInfo        { get; set; }
        /// <summary>
        /// PropertyList has no initializer, so it is null until a caller assigns a list.
        /// </summary>
        public ILPMaintPageControlPropertyListDTO PropertyList { get; set; }
        /// <summary>
        /// DataSourceChanged is a plain flag; setting the data source strings does not change it.
        /// </summary>
        public bool                               DataSourceChanged     { get; set; }
        public string                             DataSourceTableName   { get; set; }
        public string                             DataSourceColumnsCsv  { get; set; }
        public string                             DataSourceOrderBy     { get; set; }
        public string                             DataSourceColumnsJson { get; set; }
        public string                             DataSourceFilters     { get; set; }
        public int                                ControlDataSourceId   { get; set; }
        public int                                OGPDataSourceId       { get; set; }
    }
}
