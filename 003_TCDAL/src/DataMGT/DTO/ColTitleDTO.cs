/*
 * Holds one grid column's naming record: the grid and column it belongs to, a heading and two
 * title lines.
 */
namespace TC.DAL.DataMGT.DTO
{
    public class ColTitleDTO : BaseDTO
    {
        public int ID { get; set; }
        public string GridName { get; set; }
        public string ColName { get; set; }
        public string ColHdg { get; set; }
        public string ColTitle1 { get; set; }
        public string ColTitle2 { get; set; }
    }
}
