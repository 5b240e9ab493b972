/*
 * Holds one markbook element for a student as a flat record. It carries enrolment, element, group
 * and course ids, the element's type and level, and its direct and top-level parent ids. It also
 * carries marking details: comments, feedback, dates, size, points out of a maximum, grade,
 * completion and resubmission count. Unlike most DTOs in this folder it does not derive from
 * BaseDTO. Dates, size, points and resubmissions are nullable, so an unmarked element can keep
 * these values empty rather than zero.
 */
using System;

namespace TC.DAL.DataMGT.DTO
{
    public class MarkbookStudentElementDTO
    {
        public int ID;
        public string AcademicYearID;
        public int EnrolmentElementID;
        public int EnrolmentID;
        public int ElementID;
        public int GroupID;
        public int ElementTypeID;
        public string ElementTypeName;
        public string ElementTypeDisplayName;
        public int ElementLevelID;
        public string ElementLevelName;
        public int DirectParentID;
        public int TopLevelParentID;
        public int CourseID;
        public string CourseCode;
        public string ElementCode;
        public string Description;
        public string ExternalCode;
        public string Comment;
        public string FeedbackStudent;
        public DateTime? DateSet { get; set; }
        public DateTime? DateExpected { get; set; }
        public DateTime? DateMarked { get; set; }
        public string RecordStatus;
        public decimal? Size;
        public decimal? Points;
        public decimal? OutOfPoints;
        public string Grade;
        public bool Complete;
        public int? NumResubmissions;
        /// <summary>
        /// A string property set by whoever fills the record; nothing here derives it from
        /// ElementLevelID or the parent ids.
        /// </summary>
        public string IndentLevel { get; set; }
    }
}
