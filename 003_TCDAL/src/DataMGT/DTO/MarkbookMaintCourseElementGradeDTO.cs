/*
 * Holds one grade for an element type in a course, optionally tied to a level, with nullable
 * points and a sort order, plus a list wrapper.
 */
using System.Collections.Generic;

namespace TC.DAL.DataMGT.DTO
{
    public class MarkbookMaintCourseElementGradeDTO
    {
        public int      ID;
        public int      ElementTypeID;
        public int?     ElementLevelID;
        public int      CourseID;
        public string   Grade;
        public decimal? Points;
        public int      OrderBy;
    }

    public class MarkbookMaintCourseElementGradeListDTO : BaseDTO
    {
        public List<MarkbookMaintCourseElementGradeDTO> DTOlist = new List<MarkbookMaintCourseElementGradeDTO>();
    }
}
