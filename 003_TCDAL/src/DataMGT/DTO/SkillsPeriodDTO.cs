/*
 * Holds one skills period: a sequence number, default and custom descriptions, a full display
 * description, optional start and end dates, two editability flags and the courses attached to it.
 * The two display properties turn the nullable dates into text through the ToOnegradeDateString
 * extension. Each gives an empty string when its date is absent. GetIsPeriodEditable returns the
 * value of IsEditable and does not read the separate IsPeriodEditable field.
 */
using System;
using System.Collections.Generic;
using TC.DAL.Extensions;

namespace TC.DAL.DataMGT.DTO
{
    public class SkillsPeriodDTO : BaseDTO
    {
        public int ID;
        public int Seq;
        public string DefaultDescription;
        public string SkillsPeriodDescription;
        public string FullDisplayDescription;
        public DateTime? StartDate;
        public DateTime? EndDate;
        public bool IsEditable;
        public bool IsPeriodEditable;

        /// <summary>
        /// Starts as an empty list with each period; nothing here fills it from the dates or flags.
        /// </summary>
        public System.Collections.Generic.List<CourseDTO> Courses = new System.Collections.Generic.List<CourseDTO>();

        /// <summary>
        /// Recomputed on each read, so it follows later changes to StartDate; a null date yields ""
        /// rather than null.
        /// </summary>
        public string StartDateDisplay
        {
            get
            {
                string StartDateDisplay = "";
                if (StartDate.HasValue)
                {
                    StartDateDisplay = StartDate.Value.ToOnegradeDateString();
                }
                return StartDateDisplay;
            }
        }

        /// <summary>
        /// Same rule as StartDateDisplay: a null EndDate yields an empty string, and any other
        /// value is formatted on each read.
        /// </summary>
        public string EndDateDisplay
        {
            get
            {
                string EndDateDisplay = "";
                if (EndDate.HasValue)
                {
                    EndDateDisplay = EndDate.Value.ToOnegradeDateString();
                }
                return EndDateDisplay;
            }
        }

        public bool GetIsPeriodEditable()
        {
            bool editable = false;

            if (IsEditable)
            {
                editable = true;
            }

            return editable;
        }
    }
}
