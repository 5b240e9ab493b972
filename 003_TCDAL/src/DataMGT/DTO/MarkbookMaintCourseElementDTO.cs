/*
 * Describes one markbook element of a course, placed in a tree by its direct and top-level parent
 * IDs, with its level, staff member, dates and status flags. A list wrapper gathers elements.
 */
using System;
using System.Collections.Generic;
using System.Web.UI.WebControls;

namespace TC.DAL.DataMGT.DTO
{
    public class MarkbookMaintCourseElementDTO : BaseDTO
    {
        public int      ID;
        public int      ElementTypeID;
        /// <summary>
        /// Element IDs at type, group and enrolment level sit side by side on one row.
        /// </summary>
        public int      GroupElementID;
        public int      EnrolmentElementID;
        public string   ElementTypeName;
        public string   ElementAlternativeName;
        public string   ParentElementTypeName;
        public int      ElementLevelID;
        public string   ElementLevelName;
        public int      DirectParentID;
        public int      TopLevelParentID;
        public int      CourseID;
        public string   CourseCode;
        public string   ElementCode;
        public string   Description;
        public string   ExternalCode;
        /// <summary>
        /// Size and OutOfPoints are nullable, so null means not set rather than zero.
        /// </summary>
        public decimal? Size;
        public decimal? OutOfPoints;
        public string   RecordStatus;
        public int      OrderBy;
        public string   AutoCompleteStatus;
        public bool     ReportToParents;
        public bool     IsActive;
        public bool     InUse;
        public bool     IsAllocated;
        public bool     HasChildren;
        public bool     HasActiveChildren;
        public int      StaffID;
        public string   StaffFullName;
        /// <summary>
        /// Each date is kept twice, as a DateTime and as a string; they are separate fields, so
        /// changing one does not update the other.
        /// </summary>
        public DateTime DateSet;
        public DateTime DateExpected;
        public string   DateSetString;
        public string   DateExpectedString;
        public DateTime ResubmissionLaunch;
        public string   ResubmissionLaunchString;
        public DateTime ResubmissionHandIn;
        public string   ResubmissionHandInString;
        public DateTime RetakeLaunch;
        public string   RetakeLaunchString;
        public DateTime RetakeHandIn;
        public string   RetakeHandInString;
        public bool DisplayInStudentView;
    }

    public class MarkbookMaintCourseElementListDTO : BaseDTO
    {
        public List<MarkbookMaintCourseElementDTO> DTOlist = new List<MarkbookMaintCourseElementDTO>();
    }
}
