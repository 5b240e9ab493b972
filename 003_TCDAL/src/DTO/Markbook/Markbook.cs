/*
 * Two plain property bags for markbook values: MarkbookItem holds an enrolment's value for an
 * element with course, group and flags, and MarkbookDynamicGradeItem holds most of those keys plus
 * the previous value.
 */
namespace TC.DAL.DTO.Markbook
{
    public class MarkbookItem
    {
        public int ElementID { get; set; }
        public int EnrolmentID { get; set; }
        public int CourseID { get; set; }
        public string Value { get; set; }
        public string Type { get; set; }
        public int GroupID { get; set; }
        public bool IsSystemGenerated { get; set; }
        public bool DateMarkedServerActionRequired { get; set; }
    }

    public class MarkbookDynamicGradeItem
    {
        public int ElementID { get; set; }
        public int EnrolmentID { get; set; }
        public string Value { get; set; }
        public string Type { get; set; }
        public int GroupID { get; set; }
        public string OldValue { get; set; }
    }
}
