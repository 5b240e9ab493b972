/*
 * Holds one element level with its name description, order and a count of elements, gathered in a
 * list that starts empty.
 */
using System.Collections.Generic;

namespace TC.DAL.DataMGT.DTO
{
    public class MarkbookMaintElementLevelDTO
    {
        public int      ID;
        public string   ElementLevel;
        public string   ElementNameDescription;
        public int      OrderBy;
        public int      ElementCount;
    }

    public class MarkBookMaintElementLevelListDTO : BaseDTO
    {
        public List<MarkbookMaintElementLevelDTO> DTOlist = new List<MarkbookMaintElementLevelDTO>();
    }
}
