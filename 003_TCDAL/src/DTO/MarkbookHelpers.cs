/*
 * Plain data-transfer shapes for markbook work, with no logic of their own. MarkbookAuditDto
 * describes one changed field: who changed it, when, the old and new values, and the student,
 * course and group it touched. MarkBookTree is a tree node that links to its parent by ID and
 * carries its child criteria as code, ID and JSON strings. The remaining types hold ten nullable
 * period figures per question, a student paired with their markbook entries, and a four-part
 * version number.
 */
using System;
using System.Collections.Generic;
using static TC.DAL.DataMGT.ReportingMGR;

namespace TC.DAL.DTO
{
    public class MarkbookAuditDto
    {
        public string UserForename { get; set; }
        public string UserSurname { get; set; }
        public DateTime DateChanged { get; set; }
        public string AcademicYear { get; set; }
        public string FieldChanged { get; set; }
        public string OldValue { get; set; }
        public string NewValue { get; set; }
        public string ElementDesc { get; set; }
        public string ElementTypeDescAlias { get; set; }
        public string StudentForename { get; set; }
        public string StudentSurname { get; set; }
        public string StudentRef { get; set; }
        public string CourseCode { get; set; }
        public int GroupIDFK { get; set; }
        public bool Created { get; set; }
        public bool SystemGenerated { get; set; }
        public bool Resubmission { get; set; }
        public string FieldChangedAlias { get; set; }
        public string FieldChangedAbbr { get; set; }
        public string GroupCode { get; set; }
        public string GroupTitle { get; set; }
        public string TopLevelElementCode { get; set; } // For sending markbook code under targetgradegrid
        public string ElementCode { get; set; }
    }

    public class MarkBookTree
    {
        public int ElementID { get; set; }
        public string ElementCode { get; set; }
        public int ElementTypeID { get; set; }
        public string ElementDescription { get; set; }
        /// <summary>
        /// Nullable, so a node can exist without a parent reference.
        /// </summary>
        public int? ParentElementID { get; set; }
        public string ChildCriteriaCodes { get; set; }
        public string ChildCriteriaIDs { get; set; }
        public string ChildCriteriaJSON { get; set; }
        public bool IsRelatedGroup { get; set; }
        public int OrderBy { get; set; }
        /// <summary>
        /// Points and ElementSize are nullable, so an absent figure stays null instead of reading
        /// as zero.
        /// </summary>
        public decimal? Points { get; set; }
        public int GroupIDFK { get; set; }
        public decimal? ElementSize { get; set; }
        public string GroupCode { get; set; }
        public string GroupTitle { get; set; }
        public string ElementLevelName { get; set; }
        public string RelatedGroupAcadYr { get; set; }
        public string AutoCompleteStatus { get; set; }
    }

    public class SkillsCourseQueReportingDTO
    {
        public string Question { get; set; }
        /// <summary>
        /// Each period column is nullable, so a period with no figure is null rather than 0, and
        /// callers summing or averaging must skip nulls.
        /// </summary>
        public decimal? Period01 { get; set; }
        public decimal? Period02 { get; set; }
        public decimal? Period03 { get; set; }
        public decimal? Period04 { get; set; }
        public decimal? Period05 { get; set; }
        public decimal? Period06 { get; set; }
        public decimal? Period07 { get; set; }
        public decimal? Period08 { get; set; }
        public decimal? Period09 { get; set; }
        public decimal? Period10 { get; set; }
    }

    public class StudentMarkBook
    {
        /// <summary>
        /// Has no initializer, so it is null until assigned.
        /// </summary>
        public TC.DAL.DataMGT.MarkBookMGR.StudentDetails StudentDetails { get; set; }
        /// <summary>
        /// Initialised to an empty list, so a new instance can be iterated or added to without a
        /// null check.
        /// </summary>
        public List<TC.DAL.DataMGT.MarkBookMGR.MarkbookMain> MarkBookEntries { get; set; } = new List<DataMGT.MarkBookMGR.MarkbookMain>();
    }

    public class VersionDTO
    {
        public int MajorVersion { get; set; }
        public int MinorVersion { get; set; }
        public int BuildVersion { get; set; }
        public int RevisionVersion { get; set; }
    }
}
