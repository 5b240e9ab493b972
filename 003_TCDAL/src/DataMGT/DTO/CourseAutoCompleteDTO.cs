/*
 * Holds the code, title and academic year of each course offered in a dropdown, gathered in a list
 * that starts empty.
 */
using System.Collections.Generic;

namespace TC.DAL.DataMGT.DTO
{
    public class CourseDropdownDTO
    {
        public int      ID;
        public string   CourseCode;
        public string   CourseTitle;
        public string   AcademicYear;
    }

    public class CourseDropdownListDTO : BaseDTO
    {
        public List<CourseDropdownDTO> Courses = new List<CourseDropdownDTO>();
    }
}
