using System.Data.SqlClient;

namespace TC.DAL.DataMGT.DTO
{
    public class StudentIndDTO : BaseDTO
    {
        /// <summary>
        /// The student's academic year and reference, carried with the indicator flags that apply
        /// to that student.
        /// </summary>
        public string AcademicYear;
        public string StudentRef;
        public bool StudentInd;

        public bool DeltaInd;
        //- --------------------------------------------
        //- Additional report indicators
        //- --------------------------------------------
        public bool EnglishInd;
        public bool MathsInd;
        public bool VAInd;

    } // end of public class StudentIndDTO : BaseDTO
} // end of namespace TC.DAL.DataMGT.DTO
