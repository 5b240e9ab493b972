namespace TC.DAL.DataMGT.DTO
{
    /// <summary>
    /// A student login, with the academic year and flags showing whether the student is an EM or VA
    /// student.
    /// </summary>
    public class StudentDetsDTO : BaseDTO
    {
        public int UserId;
        public string UserName;
        public string StudentRef;
        public string AcademicYearID;
        public bool IsEMStudent;
        public bool IsVAStudent;

    } // end of public class StudentDetsDTO : BaseDTO
} // end of namespace TC.DAL.DataMGT.DTO
