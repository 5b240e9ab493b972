/*
 * Gives a grade within an element type its description, background and font colour and sort order,
 * gathered in a list that starts empty.
 */
using System.Collections.Generic;

namespace TC.DAL.DataMGT.DTO
{
    public class MarkbookMaintGradeColourDTO
    {
        public int      ID;
        public int      ElementTypeID;
        public string   ElementTypeName;
        public string   Grade;
        public string   Description;
        public string   BackgroundColour;
        public string   FontColour;
        public int      OrderBy;
    }

    public class MarkbookMaintGradeColourListDTO : BaseDTO
    {
        public List<MarkbookMaintGradeColourDTO> DTOlist = new List<MarkbookMaintGradeColourDTO>();
    }
}
