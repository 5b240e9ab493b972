/*
 * Pairs each course code and title with a count, kept as a string, and gathers these rows in a
 * list that starts empty.
 */
using System.Collections.Generic;

namespace TC.DAL.DataMGT.DTO
{
    public class CourseCourseQueCountDTO
    {
        public int      ID;
        public string   CourseCode;
        public string   CourseTitle;
        public string   Count;
    }

    public class CourseCourseQueCountListDTO : BaseDTO
    {
        public List<CourseCourseQueCountDTO> DTOlist = new List<CourseCourseQueCountDTO>();
    }
}
