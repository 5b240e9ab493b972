/*
 * Holds one markbook category with its description, heading colour, order, active flag and a
 * count, gathered in a list that starts empty.
 */
using System.Collections.Generic;

namespace TC.DAL.DataMGT.DTO
{
    public class MarkbookMaintCategoryDTO
    {
        public int      ID;
        public string   Category;
        public string   Description;
        public string   HeadingColour;
        public int      OrderBy;
        public bool     IsActive;
        public int      CategoryCount;
    }

    public class MarkbookMaintCategoryListDTO : BaseDTO
    {
        public List<MarkbookMaintCategoryDTO> DTOlist = new List<MarkbookMaintCategoryDTO>();
    }
}
