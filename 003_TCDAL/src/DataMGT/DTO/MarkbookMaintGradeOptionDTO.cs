/*
 * Holds one named grade option with help text, a linked option detail ID and a sort order,
 * gathered in a list that starts empty.
 */
using System.Collections.Generic;

namespace TC.DAL.DataMGT.DTO
{
    public class MarkbookMaintGradeOptionDTO
    {
        public int  ID              { get; set; }
        public string   OptionName  { get; set; }
        public string   HelpText    { get; set; }
        public int  MarkbookOptionDetailID  { get; set; }
        public int  OrderBy         { get; set; }
    }

    public class MarkbookMaintGradeOptionListDTO : BaseDTO
    {
        public List<MarkbookMaintGradeOptionDTO> DTOlist = new List<MarkbookMaintGradeOptionDTO>();
    }
}
