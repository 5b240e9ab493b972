/*
 * Holds one in-year grade heading with its default and current description and flags for showing
 * by default and editing, plus a list wrapper.
 */
using System.Collections.Generic;

namespace TC.DAL.DataMGT.DTO
{
    public class GradesHeadingDTO : BaseDTO
    {
        public int      ID;
        public int      InYearGradeID;
        public string   DefaultDescription;
        public string   GradeDescription;
        public bool     ShowByDefault;
        public bool     IsGradeEditable;
    }

    public class GradesHeadingListDTO : BaseDTO
    {
        public List<GradesHeadingDTO> DTOlist = new List<GradesHeadingDTO>();
    }
}
