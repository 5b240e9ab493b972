
/*
 * Holds one student's row for a group element in markbook maintenance: the linking ids for
 * enrolment element, element, group and group element, the student's name and reference, a
 * completion description, and whether the student does the element.
 */
namespace TC.DAL.DataMGT.DTO
{
    public class MarkbookMaintGroupElementStudentDTO : BaseDTO
    {
        public int ID; 

        public int EnrolmentElementID;

        public int ElementID;

        public int GroupID;

        public int GroupElementID;

        public string CompletionDescription;

        public string StudentRef;

        public string Surname;

        public string Forenames;

        public bool StudentDoesElement;
    }
}
