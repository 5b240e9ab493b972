
/*
 * Holds one student's enrolment on a group in an academic year, with attendance, criteria and
 * overdue-work summaries as text and a count of related groups.
 */
namespace TC.DAL.DataMGT.DTO
{
    public class MarkbookInyearEnrolmentDTO : BaseDTO
    {
        public int      EnrolmentID;
        public int      GroupID;
        public string   AcademicYearID;
        public string   StudentRef;
        public string   StudentName;
        public string   GroupCode;
        public string   GroupTitle;
        public string   AttendanceSummary;
        public string   CriteriaSummary;
        public string   OverdueWork;
        public int      RelatedGroupCount;
    }
}
