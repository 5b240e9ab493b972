/*
 * Holds one course-and-student row whose averages are already formatted as display strings, plus a
 * list wrapper.
 */
using System.Collections.Generic;

namespace TC.DAL.DataMGT.DTO
{
    public class CourseDTO : BaseDTO
    {
        public int      ID;
        public string   CourseCode;
        public string   CourseTitle;
        public string   GroupType;
        public string   CompletionDescription;
        public string   StudentRef;
        public string   Forenames;
        public string   Surname;
        public string   StudentAverageDisplay;
        public string   CourseAverageDisplay;
        public string   OverallAverageDisplay;
        /// <summary>
        /// Joins code and title with one space, e.g. ENG01 and English give "ENG01 English"; a null
        /// part counts as empty, so a null code gives " English".
        /// </summary>
        public string   CourseCodeAndTitle      { get { return CourseCode + " " + CourseTitle; }}
    }

    public class CourseListDTO : BaseDTO
    {
        public List<CourseDTO> DTOlist = new List<CourseDTO>();
    }
}
