/*
 * Holds one student qualification record as public fields, with grades, points and size kept as
 * strings, and adds a read-only string form of the awarded date.
 */
using System;
using TC.DAL.Extensions;

namespace TC.DAL.DataMGT.DTO
{
    public class StudentQualDTO : BaseDTO
    {
        public int ID;
        public string StudentRef;
        public int StudentID;
        public string EntrylearningAimRef;
        public string Title;
        public string Grade;
        public string MappedGrade;
        public string CappedPoints;
        public string EngMatType;
        public string AcademicYearID;
        public DateTime DateAwarded;
        //Stamp the onegrade points
        public string Points;
        public string Pointsfrom1718;
        public string Size;
        public string LearningAimType;
        public bool IsGCSE;
        public bool IsQualTypeMapped;
        public bool IsGradeMapped;

        /// <summary>
        /// This returns a date string formatted as per the Onegrade import file specification
        /// </summary>
        public string DateAwardedString
        {
            get
            {
                // Formatting is handed to the ToOnegradeDateString extension, so each read
                // reflects the current DateAwarded rather than a stored value.
                return DateAwarded.ToOnegradeDateString();
            }
        }

    }
}
