/*
 * Runs search stored procedures against SQL Server and maps their rows into result DTOs for
 * callers. PerformSearch picks one of two procedures from the sort value. It reads a mixed result
 * set whose rows carry a type marker and folds them into category-tagged entries, dropping
 * duplicates. PerformEnrolmentStudentSearch maps each row of a single procedure straight into a
 * student record. Both methods use the connection string, session id and timeout set by the
 * constructors. They report query failures through Success, ErrMsg and FriendlyMsg rather than
 * rethrowing, and trace elapsed time once the connection string check has passed.
 */
using System;
using System.Reflection;
using System.Data;
using TC.DAL.Utils;
using TC.DAL.Extensions;
using TC.DAL.DataMGT.DTO;
using System.Data.SqlClient;
using System.Linq;

namespace TC.DAL.DataMGT
{
    /// <summary>
    /// The connection string, session id, timeout and user name are fields this class assigns or
    /// reads without declaring them, so they come from BaseMGR.
    /// </summary>
    public class SearchMGR : BaseMGR
    {
        /// <summary>
        /// PerformSearch uses this procedure unless the sort value contains NAME.
        /// </summary>
        private string _SearchSP = "sp_WebPlus_Search_Select";
        /// <summary>
        /// PerformSearch uses this procedure when the sort value contains NAME in any case, for
        /// example "Surname" or "name".
        /// </summary>
        private string _Search2SP = "sp_WebPlus_Search2_Select";

        /// <summary>
        /// This is the only procedure behind PerformEnrolmentStudentSearch.
        /// </summary>
        private string _SearchEnrolmentStudentsSP = "sp_WebPlus_EnrolmentStudents_Select";

        /// <summary>
        /// This is built once when the type's statics initialise. The stack frame there belongs to
        /// SearchMGR's type initialiser, so DeclaringType is this class, and the shortened name
        /// prefixes every ErrMethod string.
        /// </summary>
        private static string _ClassName = StringUtils.ShortenFullNamespace(new System.Diagnostics.StackFrame().GetMethod().DeclaringType.FullName);

        #region Constructors
        /// <summary>
        /// A null or empty connection string throws here, so construction fails instead of a later
        /// query. This overload leaves _TimeoutSeconds at whatever BaseMGR starts it with.
        /// </summary>
        public SearchMGR(string sessionId, string connectionString)
        {
            if (string.IsNullOrEmpty(connectionString))
            {
                throw new Exception("Missing Connection String");
            }
            _ConnectionString = connectionString;
            _SessionId = sessionId;
        }
        /// <summary>
        /// Makes the same check as the other constructor and also sets the CommandTimeout that both
        /// search methods apply to their commands.
        /// </summary>
        public SearchMGR(string sessionId, string connectionString, int timeoutSeconds)
        {
            if (string.IsNullOrEmpty(connectionString))
            {
                throw new Exception("Missing Connection String");
            }
            _ConnectionString = connectionString;
            _SessionId = sessionId;
            _TimeoutSeconds = timeoutSeconds;
        }

        #endregion Constructors

        #region Public Methods

        /// <summary>
        /// DTOlist gets one entry per distinct student, department, learning aim, group or course.
        /// ResultCount is the raw row count, so it can exceed DTOlist.Count when rows are folded
        /// together or have an unknown row type. sortValue must not be null: its ToUpper call runs
        /// before the try block and would throw to the caller.
        /// </summary>
        public SearchResultListDTO PerformSearch(string sortValue, bool searchVA, bool searchEnglish, bool searchMaths, string selectedYear, string valueToSearch, string resultsPerType)
        {
            // GetCurrentMethod().Name gives just "PerformSearch", so ErrMethod reads as the
            // shortened class name, a dot and this name in every message and trace.
            string MethodName = StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
            string ErrMethod = _ClassName + "." + MethodName;
            // The ticks are taken before any work, so the trace at the end covers the whole call,
            // including failures.
            long StartTicks = DateTime.Now.Ticks;
            SearchResultListDTO DTO = new SearchResultListDTO();
            // This returns early without the timing trace, so an empty connection string leaves no
            // time entry.
            if (string.IsNullOrEmpty(_ConnectionString))
            {
                DTO.FriendlyMsg = ErrMethod + ": ConnectionString is Missing";
                DTO.ErrMsg = ErrMethod + ": ConnectionString is Missing";
                DTO.Success = false;
                return DTO;
            }
            // The search text is echoed back so the caller can show what was searched even when
            // the query fails.
            DTO.SearchValue = valueToSearch;
            string SPtouse = "";
            // This is a case-insensitive substring test. "SURNAME" or "FirstName" switch to
            // _Search2SP, while "Date" or an empty string stay on _SearchSP.
            if (sortValue.ToUpper().Contains("NAME"))
            {
                SPtouse = _Search2SP;
            }
            else
            {
                SPtouse = _SearchSP;
            }

            // These hold the current row's keys and are reused across iterations. The duplicate
            // checks read them through lambdas, which works because Count() evaluates each query
            // at once, while the variables still hold this row's values.
            string teachingGroupCode = "";
            string studentSurname = "";
            string studentRef = "";
            string learningAimRef = "";
            string deptartmentName = "";
            string courseCode = "";
            string rowTypeCode = "";

            int ID = 0;
            string RowType = "";

            try
            {
                // No Open call is needed: SqlDataAdapter.Fill opens a closed connection itself and
                // closes it afterwards. The using block disposes the connection even when Fill
                // throws.
                using (SqlConnection Conn = new SqlConnection(_ConnectionString))
                {
                    // The parameter names must match the procedure's declared parameters, and both
                    // candidate procedures receive the same six.
                    string oP1 = "@YearID";
                    string oP2 = "@SearchValue";
                    string oP3 = "@SearchVA";
                    string oP4 = "@SearchEnglish";
                    string oP5 = "@SearchMaths";
                    string oP6 = "@ResultsPerType";
                    SqlParameter objPar1 = new SqlParameter(oP1, selectedYear);
                    SqlParameter objPar2 = new SqlParameter(oP2, valueToSearch);
                    // The bool flags become bit parameters through SqlParameter's type inference
                    // from the value.
                    SqlParameter objPar3 = new SqlParameter(oP3, searchVA);
                    SqlParameter objPar4 = new SqlParameter(oP4, searchEnglish);
                    SqlParameter objPar5 = new SqlParameter(oP5, searchMaths);
                    SqlParameter objPar6 = new SqlParameter(oP6, resultsPerType);
                    using (SqlCommand Cmd = new SqlCommand(SPtouse, Conn))
                    {
                        Cmd.CommandTimeout = _TimeoutSeconds;
                        Cmd.CommandType = CommandType.StoredProcedure;
                        Cmd.Parameters.Add(objPar1);
                        Cmd.Parameters.Add(objPar2);
                        Cmd.Parameters.Add(objPar3);
                        Cmd.Parameters.Add(objPar4);
                        Cmd.Parameters.Add(objPar5);
                        Cmd.Parameters.Add(objPar6);
                        SqlDataAdapter adapter = new SqlDataAdapter(Cmd);
                        DataSet Ds = new DataSet();
                        // Only the first table of the filled DataSet is read. If the procedure
                        // returns no table, Tables[0] throws and the catch marks the search
                        // failed.
                        adapter.Fill(Ds);
                        // Every returned row is counted before filtering, so duplicates and
                        // unrecognised row types are included.
                        DTO.ResultCount = Ds.Tables[0].Rows.Count;
                        foreach (System.Data.DataRow dr in Ds.Tables[0].Rows)
                        {
                            // A DBNull ID makes Convert.ToInt32 throw, which aborts the whole
                            // search through the catch block.
                            ID = Convert.ToInt32(dr["ID"]);
                            RowType = Convert.ToString(dr["rowTypeInd"]);
                            rowTypeCode = Convert.ToString(dr["RowTypeCode"]);
                            // Row types are compared upper-cased, so "Student" and "student" both
                            // match. A row whose type matches none of the five branches is
                            // skipped.
                            if (RowType.ToUpper() == "STUDENT")
                            {
                                studentSurname = Convert.ToString(dr["Surname"]);
                                studentRef = Convert.ToString(dr["StudentRef"]);
                                // A student is a duplicate when surname, StudentRef and
                                // RowTypeCode all match an existing STUDENT entry. For example,
                                // two rows for Smith with ref 1001 and the same type code give one
                                // entry, which keeps the first row's ID and forenames.
                                if (DTO.DTOlist.Where(x => x.SearchValue == studentSurname && x.AddInfo2 == studentRef &&
                                        x.SearchTypeCode == rowTypeCode && x.SearchCategory == "STUDENT").Count() <= 0)
                                {
                                    SearchResultDTO SearchDTO = new SearchResultDTO();
                                    SearchDTO.ID = ID;
                                    SearchDTO.SearchCategory = "STUDENT";
                                    SearchDTO.SearchTypeCode = rowTypeCode;
                                    SearchDTO.SearchValue = Convert.ToString(dr["Surname"]);
                                    SearchDTO.AddInfo1 = Convert.ToString(dr["Forenames"]);
                                    SearchDTO.AddInfo2 = Convert.ToString(dr["StudentRef"]);
                                    SearchDTO.AddInfo3 = "";
                                    // A null DOB leaves AddInfo3 empty; otherwise the
                                    // ToQuavaroDateString extension formats the date.
                                    if (Convert.IsDBNull(dr["DOB"]))
                                    {
                                        SearchDTO.AddInfo3 = "";
                                    }
                                    else
                                    {
                                        DateTime dt = Convert.ToDateTime(dr["DOB"]);
                                        SearchDTO.AddInfo3 = dt.ToQuavaroDateString();
                                    }
                                    DTO.DTOlist.Add(SearchDTO);
                                }
                            }
                            else if (RowType.ToUpper() == "DEPARTMENT")
                            {
                                deptartmentName = Convert.ToString(dr["DepartmentName"]);
                                // Departments are distinct by name and type code only, so the same
                                // department under two type codes yields two entries.
                                if (DTO.DTOlist.Where(x => x.SearchValue == deptartmentName && x.SearchTypeCode == rowTypeCode &&
                                        x.SearchCategory == "DEPARTMENT").Count() <= 0)
                                {
                                    SearchResultDTO SearchDTO = new SearchResultDTO();
                                    SearchDTO.ID = ID;
                                    SearchDTO.SearchCategory = "DEPARTMENT";
                                    SearchDTO.SearchTypeCode = rowTypeCode;
                                    SearchDTO.SearchValue = deptartmentName;
                                    SearchDTO.AddInfo1 = "";
                                    SearchDTO.AddInfo2 = "";
                                    SearchDTO.AddInfo3 = "";
                                    DTO.DTOlist.Add(SearchDTO);
                                }
                            }
                            else if (RowType.ToUpper() == "LEARNINGAIM")
                            {
                                learningAimRef = Convert.ToString(dr["LearningAimRef"]);
                                // Learning aims are keyed on reference and type code, and the
                                // title in AddInfo1 comes from the first matching row.
                                if (DTO.DTOlist.Where(x => x.SearchValue == learningAimRef && x.SearchTypeCode == rowTypeCode &&
                                        x.SearchCategory == "LEARNINGAIM").Count() <= 0)
                                {
                                    SearchResultDTO SearchDTO = new SearchResultDTO();
                                    SearchDTO.ID = ID;
                                    SearchDTO.SearchCategory = "LEARNINGAIM";
                                    SearchDTO.SearchTypeCode = rowTypeCode;
                                    SearchDTO.SearchValue = Convert.ToString(dr["LearningAimRef"]);
                                    SearchDTO.AddInfo1 = Convert.ToString(dr["LearningAimTitle"]);
                                    SearchDTO.AddInfo2 = "";
                                    SearchDTO.AddInfo3 = "";
                                    DTO.DTOlist.Add(SearchDTO);
                                }
                            }
                            else if (RowType.ToUpper() == "GROUP")
                            {
                                teachingGroupCode = Convert.ToString(dr["TeachingGroupCode"]);
                                courseCode = Convert.ToString(dr["CourseCode"]);
                                // Groups are keyed on group code, course code and type code. One
                                // group code taught on two courses therefore yields two entries,
                                // each with its course in AddInfo2.
                                if (DTO.DTOlist.Where(x => x.SearchValue == teachingGroupCode && x.SearchTypeCode == rowTypeCode 
                                        && x.AddInfo2 == courseCode &&
                                        x.SearchCategory == "GROUP").Count() <= 0)
                                {
                                    SearchResultDTO SearchDTO = new SearchResultDTO();
                                    SearchDTO.ID = ID;
                                    SearchDTO.SearchCategory = "GROUP";
                                    SearchDTO.SearchTypeCode = rowTypeCode;
                                    SearchDTO.SearchValue = teachingGroupCode;

                                    SearchDTO.AddInfo1 = Convert.ToString(dr["TeachingGroupTitle"]);
                                    SearchDTO.AddInfo2 = courseCode;
                                    SearchDTO.AddInfo3 = "";
                                    // RecordStatus is optional; when it is null, AddInfo3 stays
                                    // empty.
                                    if (!Convert.IsDBNull(dr["RecordStatus"]))
                                    {
                                        SearchDTO.AddInfo3 = Convert.ToString(dr["RecordStatus"]);
                                    }

                                    DTO.DTOlist.Add(SearchDTO);
                                }
                            }
                            else if (RowType.ToUpper() == "COURSE")
                            {
                                courseCode = Convert.ToString(dr["CourseCode"]);
                                // Courses are keyed on code and type code, and the title comes
                                // from the first row seen.
                                if (DTO.DTOlist.Where(x => x.SearchValue == courseCode && x.SearchTypeCode == rowTypeCode &&
                                        x.SearchCategory == "COURSE").Count() <= 0)
                                {
                                    SearchResultDTO SearchDTO = new SearchResultDTO();
                                    SearchDTO.ID = ID;
                                    SearchDTO.SearchCategory = "COURSE";
                                    SearchDTO.SearchTypeCode = rowTypeCode;
                                    SearchDTO.SearchValue = Convert.ToString(dr["CourseCode"]);
                                    SearchDTO.AddInfo1 = Convert.ToString(dr["CourseTitle"]);
                                    SearchDTO.AddInfo2 = "";
                                    SearchDTO.AddInfo3 = "";
                                    DTO.DTOlist.Add(SearchDTO);
                                }
                            }
                        }

                        // Success is set only after every row has been mapped; any exception in
                        // the loop skips this line.
                        DTO.Success = true;
                    }
                }
            }
            catch (Exception Ex)
            {
                // Failure is reported through the DTO rather than rethrown, so callers must check
                // Success.
                DTO.ResultCount = 0;
                DTO.Success = false;
                // ErrMsg carries the method, the chosen procedure and the raw message for
                // diagnostics, while FriendlyMsg below holds text for display.
                DTO.ErrMsg = "Error from " + ErrMethod + " (SP=" + SPtouse + "): "  + Ex.Message;
                string sTemp = Ex.Message;
                // Timeouts are detected by text: a message such as "Timeout expired" upper-cases
                // to contain TIMEOUT and gets the timed-out message.
                if (sTemp.ToUpper().Contains("TIMEOUT"))
                {
                    DTO.FriendlyMsg = "The Search Timed out";
                }
                else
                {
                    DTO.FriendlyMsg = "An error occured Performing Search";
                }

                // Passes the session, method, message, connection string, exception and the
                // inherited _UserName to the shared trace helper.
                Utils.Trace.TraceErrorDAL(_SessionId, ErrMethod, sTemp, _ConnectionString, Ex, _UserName);
            }
            // Runs after both success and failure, recording start and end ticks against the DTO.
            Utils.Trace.TraceTimeDifference(_SessionId, ErrMethod, DTO, StartTicks, DateTime.Now.Ticks, "");
            return DTO;
        }

        /// <summary>
        /// Each returned row becomes one StudentListDTO entry with no duplicate folding, so on
        /// success ResultCount equals DTOlist.Count. The four arguments are passed straight to the
        /// procedure.
        /// </summary>
        public StudentListDTO PerformEnrolmentStudentSearch(string selectedYear, string groupType, string searchType, string valueToSearch)
        {
            string MethodName = StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
            string ErrMethod = _ClassName + "." + MethodName;
            long StartTicks = DateTime.Now.Ticks;
            StudentListDTO DTO = new StudentListDTO();
            // Makes the same early return as PerformSearch, again skipping the timing trace.
            if (string.IsNullOrEmpty(_ConnectionString))
            {
                DTO.FriendlyMsg = ErrMethod + ": ConnectionString is Missing";
                DTO.ErrMsg = ErrMethod + ": ConnectionString is Missing";
                DTO.Success = false;
                return DTO;
            }

            string SPtouse = _SearchEnrolmentStudentsSP;
            try
            {
                using (SqlConnection Conn = new SqlConnection(_ConnectionString))
                {
                    // The parameter names must match those declared by the enrolment procedure.
                    string oP1 = "@AcademicYearID";
                    string oP2 = "@GroupType";
                    string oP3 = "@SearchType";
                    string oP4 = "@SearchValue";
                    SqlParameter objPar1 = new SqlParameter(oP1, selectedYear);
                    SqlParameter objPar2 = new SqlParameter(oP2, groupType);
                    SqlParameter objPar3 = new SqlParameter(oP3, searchType);
                    SqlParameter objPar4 = new SqlParameter(oP4, valueToSearch);


                    using (SqlCommand Cmd = new SqlCommand(SPtouse, Conn))
                    {
                        Cmd.CommandTimeout = _TimeoutSeconds;
                        Cmd.CommandType = CommandType.StoredProcedure;
                        Cmd.Parameters.Add(objPar1);
                        Cmd.Parameters.Add(objPar2);
                        Cmd.Parameters.Add(objPar3);
                        Cmd.Parameters.Add(objPar4);
                        SqlDataAdapter adapter = new SqlDataAdapter(Cmd);
                        DataSet Ds = new DataSet();
                        // Fill opens and closes the connection itself, as in PerformSearch.
                        adapter.Fill(Ds);
                        DTO.ResultCount = Ds.Tables[0].Rows.Count;
                        foreach (DataRow dr in Ds.Tables[0].Rows)
                        {
                            StudentDTO studentDTO = new StudentDTO();
                            // These records have no ID of their own, so every one gets -1, and
                            // EnrolmentID is the only key taken from the row.
                            studentDTO.ID = -1;
                            // EnrolmentID and StudentRef are read without a DBNull check. A null
                            // EnrolmentID throws and fails the whole search, while
                            // Convert.ToString turns a null StudentRef into an empty string.
                            studentDTO.EnrolmentID = Convert.ToInt32(dr["EnrolmentID"]);
                            studentDTO.StudentRef = Convert.ToString(dr["StudentRef"]);
                            // Each optional text column defaults to an empty string and is
                            // overwritten only when the row value is not DBNull, so these fields
                            // are never null after mapping.
                            studentDTO.Forenames = "";
                            if (!Convert.IsDBNull(dr["Forenames"]))
                            {
                                studentDTO.Forenames = Convert.ToString(dr["Forenames"]);
                            }
                            studentDTO.Surname = "";
                            if (!Convert.IsDBNull(dr["Surname"]))
                            {
                                studentDTO.Surname = Convert.ToString(dr["Surname"]);
                            }
                            studentDTO.CourseCode = "";
                            if (!Convert.IsDBNull(dr["CourseCode"]))
                            {
                                studentDTO.CourseCode = Convert.ToString(dr["CourseCode"]);
                            }
                            studentDTO.CourseTitle = "";
                            if (!Convert.IsDBNull(dr["CourseTitle"]))
                            {
                                studentDTO.CourseTitle = Convert.ToString(dr["CourseTitle"]);
                            }
                            // Group code and title are not read from the row and stay empty; only
                            // the group type is filled.
                            studentDTO.GroupCode = "";
                            studentDTO.GroupTitle = "";
                            studentDTO.GroupType = "";
                            if (!Convert.IsDBNull(dr["GroupTypeCode"]))
                            {
                                studentDTO.GroupType = Convert.ToString(dr["GroupTypeCode"]);
                            }

                            // When DOB is null the property is left unset, keeping whatever
                            // default StudentDTO gives it.
                            if (!Convert.IsDBNull(dr["DOB"]))
                            {
                                studentDTO.DOB = Convert.ToDateTime(dr["DOB"]);
                            }

                            studentDTO.CompletionDescription = "";
                            if (!Convert.IsDBNull(dr["CompletionDescription"]))
                            {
                                studentDTO.CompletionDescription = Convert.ToString(dr["CompletionDescription"]);
                            }
                            DTO.DTOlist.Add(studentDTO);

                        }

                        DTO.Success = true;
                    }
                }
            }
            catch (Exception Ex)
            {
                // Error handling mirrors PerformSearch, with a friendly message naming the
                // enrolment student search.
                DTO.ResultCount = 0;
                DTO.Success = false;
                DTO.ErrMsg = "Error from " + ErrMethod + " (SP=" + SPtouse + "): " + Ex.Message;
                string sTemp = Ex.Message;
                if (sTemp.ToUpper().Contains("TIMEOUT"))
                {
                    DTO.FriendlyMsg = "The Search Timed out";
                }
                else
                {
                    DTO.FriendlyMsg = "An error occured performing Enrolment Student Search";
                }

                Utils.Trace.TraceErrorDAL(_SessionId, ErrMethod, sTemp, _ConnectionString, Ex, _UserName);
            }
            // Timing is traced for both outcomes, as in PerformSearch.
            Utils.Trace.TraceTimeDifference(_SessionId, ErrMethod, DTO, StartTicks, DateTime.Now.Ticks, "");
            return DTO;
        }
        #endregion Public Methods
    }
}
