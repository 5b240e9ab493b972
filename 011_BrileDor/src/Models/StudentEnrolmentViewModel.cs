/*
 * Shapes a student and enrolment for lists and drop-downs, and StudentEnrolmentList wraps a list
 * of them. Both classes derive from BaseViewModel and inherit its members.
 */
using System.Collections.Generic;

namespace BrileDor.Models
{
    public class StudentEnrolmentViewModel : BaseViewModel
    {
        public int ID { get; set; }
        public string FullName { get; set; }
        public string FullNameRefDOB { get; set; } // used in drop-down
        public string RefDOB { get; set; } // used in drop-down
        public string StudentRef { get; set; }
        public string Type { get; set; }

        public string CourseCodeTitle { get; set; } // used in drop-down
        public string CourseCode { get; set; }
        public string CompletionDescription { get; set; }
    }

    public class StudentEnrolmentList : BaseViewModel
    {
        /// <summary>
        /// The list has no initializer, so it is null until something assigns it.
        /// </summary>
        public List<StudentEnrolmentViewModel> VMlistStudents { get; set; }
    }
}
