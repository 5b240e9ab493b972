/*
 * Reads course and student records for one academic year from SQL Server and turns each result row
 * into DTOs. Most methods return a DTO whose Success flag, FriendlyMsg, ErrMsg and ResultCount
 * report the outcome instead of throwing. These methods share one path: guard on the connection
 * string held by BaseMGR, build parameters, run a stored procedure or inline query with the shared
 * _TimeoutSeconds, fill a DataSet, copy rows into DTOs, send any exception to Trace.TraceErrorDAL,
 * and finally log elapsed ticks through Trace.TraceTimeDifference. LoadCourseForCode does no SQL
 * of its own and searches the list from LoadAllCourses. LoadCourseForDropdown and
 * LoadCoursesCourseQuestionCountForProduct stream rows with a SqlDataReader, and the dropdown
 * method lets exceptions reach its caller.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using System.Linq;
using System.Web;
using TC.DAL.DataMGT.DTO;
using TC.DAL.Utils;

namespace TC.DAL.DataMGT
{
    /// <summary>
    /// Data access for courses and for the students and skills linked to a course; session data,
    /// connection string, timeout, session id and user name all come from BaseMGR.
    /// </summary>
    public class CourseMGR : BaseMGR
    {
        /// <summary>
        /// The session parameters go to BaseMGR, which is expected to set _ConnectionString from
        /// them; the check below runs after the base constructor has finished.
        /// </summary>
        public CourseMGR(TC.DALHelpers.MGRHelper.SessionParams sessionParams)
            : base(sessionParams)
        {
            // Failing here means an instance never exists without a connection string, so the
            // per-method guards further down act only as a second line of defence.
            if (String.IsNullOrEmpty(_ConnectionString))
            {
                // A plain Exception is thrown, so callers cannot tell this case apart by exception
                // type, only by its message.
                throw new Exception("Missing Connection String");
            }
        }

        /// <summary>
        /// Computed once per type: the StackFrame built inside the static initializer points at a
        /// method of CourseMGR, so DeclaringType gives this class's full name; the shortened result
        /// prefixes every method name written to messages and traces.
        /// </summary>
        private static string _ClassName = TC.DAL.Utils.StringUtils.ShortenFullNamespace(new System.Diagnostics.StackFrame().GetMethod().DeclaringType.FullName);
        /// <summary>
        /// Inline query used only by LoadAllCourses; it selects every column, but the mapping code
        /// reads just ID, CourseCode and Title, and rows come back sorted by CourseCode.
        /// </summary>
        private static string _SelectAllCoursesSQL = "SELECT * FROM Course WHERE AcademicYearID = @AcademicYearID ORDER BY CourseCode ";
        /// <summary>
        /// Stored procedure names run with CommandType.StoredProcedure; in this class each is used
        /// by exactly one method, and each method also puts the name into its error text.
        /// </summary>
        private static string _SelectCourseForIdSP = "sp_WebPlus_Course_Select";
        private static string _SelectCoursesForGroupTypeSP = "sp_WebPlus_CoursesForGroupType_Select";
        /// <summary>
        /// Run by LoadCoursesforStudent, whose result must have per-period average columns named
        /// StudentAvg_PeriodNN, CourseAvg_PeriodNN and OverallAvg_PeriodNN.
        /// </summary>
        private static string _SelectCoursesForStudentSP = "sp_WebPlus_CoursesForStudent_Select";
        private static string _SelectVASkillStudentsSP = "sp_WebPlus_VASkills_Select";
        private static string _SelectEMSkillStudentsSP = "sp_WebPlus_EMSkills_Select";
        /// <summary>
        /// The two student procedures are run by LoadStudentsForCourseVA and
        /// LoadStudentsForCourseEM.
        /// </summary>
        private static string _SelectVAStudentsForCourseSP = "sp_WebPlus_VAStudents_Select";
        private static string _SelectEMStudentsForCourseSP = "sp_WebPlus_EMStudents_Select";
        /// <summary>
        /// Run by LoadUniqueStudentsForCourseEM, the one student query whose rows are never capped.
        /// </summary>
        private static string _SelectEMUniqueStudentsSP = "sp_WebPlus_EMUniqueStudents_Select";

        /// <summary>
        /// Returns every course of the given academic year as a CourseListDTO. LoadCourseForCode
        /// also calls it, so any change to its mapping changes what that lookup can find.
        /// </summary>
        public CourseListDTO LoadAllCourses(string selectedYear)
        {
            // The method name is taken by reflection at run time, so renaming the method changes
            // the text that appears in messages and traces.
            String _thisMethodPath = StringUtils.ShortenFullNamespace(System.Reflection.MethodBase.GetCurrentMethod().Name);
            String _thisMethodName = _ClassName + "." + _thisMethodPath;
            // DateTime ticks are 100-nanosecond units; this start value and the end value read at
            // the last trace call give the elapsed time that is logged.
            long _method_start_time = DateTime.Now.Ticks;

            CourseListDTO retData = new CourseListDTO();

            // Returns early without a timing trace; the caller sees Success false and the same
            // text in both messages.
            if (String.IsNullOrEmpty(_ConnectionString))
            {
                retData.FriendlyMsg = _thisMethodName + ": ConnectionString is Missing";
                retData.ErrMsg = _thisMethodName + ": ConnectionString is Missing";
                retData.Success = false;
                return retData;
            }

            // Kept in a local so the catch block can quote the SQL that failed.
            String sqlString = _SelectAllCoursesSQL;

            try
            {
                // The connection is never opened here; SqlDataAdapter.Fill opens a closed
                // connection itself and closes it again when it is done.
                using (SqlConnection conn = new SqlConnection(_ConnectionString))
                {
                    // The year goes in as a string parameter, so the database compares
                    // AcademicYearID with the caller's text exactly as given.
                    SqlParameter prYear = new SqlParameter("@AcademicYearID", selectedYear);

                    using (SqlCommand cmd = new SqlCommand(sqlString, conn))
                    {
                        cmd.CommandTimeout = _TimeoutSeconds;
                        cmd.CommandType = CommandType.Text;
                        cmd.Parameters.Add(prYear);

                        // Fill puts the first result set into ds.Tables[0]; the code below reads
                        // that table only.
                        SqlDataAdapter adapter = new SqlDataAdapter(cmd);
                        DataSet ds = new DataSet();
                        adapter.Fill(ds);

                        // ResultCount is the number of rows returned; an empty year gives 0 with
                        // Success still set true further down.
                        retData.ResultCount = ds.Tables[0].Rows.Count;

                        foreach (DataRow dr in ds.Tables[0].Rows)
                        {
                            CourseDTO thisData = new CourseDTO();
                            // ID is converted without a null check, so a NULL ID makes Convert
                            // throw and the whole call ends in the catch with Success false.
                            thisData.ID = Convert.ToInt32(dr["ID"]);
                            // Text fields start as empty strings so a NULL column yields "" and
                            // never a null reference in the DTO.
                            thisData.CourseCode = "";
                            if (!Convert.IsDBNull(dr["CourseCode"]))
                            {
                                thisData.CourseCode = Convert.ToString(dr["CourseCode"]);
                            }
                            thisData.CourseTitle = "";
                            if (!Convert.IsDBNull(dr["Title"]))
                            {
                                thisData.CourseTitle = Convert.ToString(dr["Title"]);
                            }

                            // Rows are added in query order, i.e. sorted by CourseCode.
                            retData.DTOlist.Add(thisData);
                        }
                        // Set only after every row is mapped; a failure partway through skips this
                        // line.
                        retData.Success = true;
                    }
                }
            }
            catch (Exception ex)
            {
                // The error text joins method name, SQL text and the driver message; it goes to
                // ErrMsg and the trace, while FriendlyMsg gets a shorter form.
                String errorMessage = "SQL Error from " + _thisMethodName + " (" + sqlString + "): " + ex.Message;
                // The timeout test runs on the whole combined string, not only ex.Message, so any
                // part containing "timeout" in any letter case picks the timeout message; a
                // SqlException saying "Timeout expired" is the usual case.
                if (errorMessage.ToUpper().Contains("TIMEOUT"))
                {
                    retData.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    retData.FriendlyMsg = "A SQL error has occured (" + _thisMethodName + ")";
                }

                // The connection string, the session id and the user name travel with the error to
                // the tracing helper.
                TC.DAL.Utils.Trace.TraceErrorDAL(_SessionId, _thisMethodName, errorMessage, _ConnectionString, ex, _UserName);

                retData.ErrMsg = errorMessage;
                // ResultCount drops to 0 on failure, but DTOlist is not cleared, so rows mapped
                // before the exception stay in it.
                retData.ResultCount = 0;
                retData.Success = false;
            }

            // Runs after both success and failure, but not after the early return for a missing
            // connection string.
            TC.DAL.Utils.Trace.TraceTimeDifference(_SessionId, _thisMethodName, retData, _method_start_time, DateTime.Now.Ticks, "");

            return retData;
        }


        /// <summary>
        /// Used for Course or CourseGroup dropdown
        /// </summary>
        public CourseDropdownListDTO LoadCourseForDropdown(string academicYearID)
        {
            // Unlike the other loaders this method has no connection string guard, no try/catch
            // and no tracing; any SQL or conversion error reaches the caller as an exception.
            CourseDropdownListDTO retData = new CourseDropdownListDTO();
         
            using (SqlConnection conn = new SqlConnection(_ConnectionString))
            {
                // ExecuteReader needs an open connection, unlike DataAdapter.Fill, so the explicit
                // Open is required.
                conn.Open();

                using (SqlCommand cmd = new SqlCommand(@"  
                                SELECT [ID]
                                      ,[AcademicYearID]
                                      ,[CourseCode]
                                      ,[Title]
                                FROM [dbo].[Course]
                                WHERE [AcademicYearID] = @academicYear
                                ORDER BY [CourseCode]
                            ", conn))
                {
                    // AddWithValue sends the string as an NVarChar parameter inferred from the
                    // .NET type.
                    cmd.Parameters.AddWithValue("@academicYear", academicYearID);

                    using (SqlDataReader reader = cmd.ExecuteReader())
                    {
                        // Each Read moves to the next row; the loop ends when the reader has no
                        // more rows, so an empty year leaves Courses empty.
                        while (reader.Read())
                        {
                            // The typed Get calls do not accept NULL: a NULL in ID,
                            // AcademicYearID, CourseCode or Title throws and stops the whole load.
                            // GetInt32 and GetString also need the columns to be int and string
                            // types.
                            var course = new CourseDropdownDTO()
                            {
                                ID = reader.GetInt32(reader.GetOrdinal("ID")),
                                AcademicYear = reader.GetString(reader.GetOrdinal("AcademicYearID")),
                                CourseCode = reader.GetString(reader.GetOrdinal("CourseCode")),
                                CourseTitle = reader.GetString(reader.GetOrdinal("Title"))
                            };

                            retData.Courses.Add(course);
                        }
                    }           
                }
            }
     
            // Reached only when the whole read finished, so Success is true whenever the method
            // returns normally, even with no rows.
            retData.Success = true;
            return retData;
        }


        /// <summary>
        /// Loads a single course by database ID through a stored procedure; the year is sent as
        /// well so the procedure can restrict the search to it.
        /// </summary>
        public CourseDTO LoadCourseForID(string selectedYear, int courseID)
        {
            String _thisMethodPath = StringUtils.ShortenFullNamespace(System.Reflection.MethodBase.GetCurrentMethod().Name);
            String _thisMethodName = _ClassName + "." + _thisMethodPath;
            long _method_start_time = DateTime.Now.Ticks;

            CourseDTO retData = new CourseDTO();

            if (String.IsNullOrEmpty(_ConnectionString))
            {
                retData.FriendlyMsg = _thisMethodName + ": ConnectionString is Missing";
                retData.ErrMsg = _thisMethodName + ": ConnectionString is Missing";
                retData.Success = false;
                return retData;
            }

            // IDs of 0 or below are rejected before any database work, e.g. courseID 0 returns
            // "CourseID ID is Missing" with Success false.
            if (courseID <= 0)
            {
                retData.FriendlyMsg = _thisMethodName + ": CourseID ID is Missing";
                retData.ErrMsg = _thisMethodName + ": CourseID ID is Missing";
                retData.Success = false;
                return retData;
            }

            String sqlString = _SelectCourseForIdSP;

            try
            {
                using (SqlConnection conn = new SqlConnection(_ConnectionString))
                {
                    // Both values go to the procedure as @AcademicYearID and @CourseID; the
                    // parameter names must match the procedure's own.
                    SqlParameter prYear = new SqlParameter("@AcademicYearID", selectedYear);
                    SqlParameter prCourseID = new SqlParameter("@CourseID", courseID);

                    using (SqlCommand cmd = new SqlCommand(sqlString, conn))
                    {
                        cmd.CommandTimeout = _TimeoutSeconds;
                        cmd.CommandType = CommandType.StoredProcedure;
                        cmd.Parameters.Add(prYear);
                        cmd.Parameters.Add(prCourseID);

                        SqlDataAdapter adapter = new SqlDataAdapter(cmd);
                        DataSet ds = new DataSet();
                        adapter.Fill(ds);

                        // ResultCount reports every row the procedure returned, even though only
                        // the first is copied.
                        retData.ResultCount = ds.Tables[0].Rows.Count;

                        // The loop copies the first row and then breaks, so with several matches
                        // only the first is used; with none, Success is never set true here.
                        foreach (DataRow dr in ds.Tables[0].Rows)
                        {
                            retData.ID = Convert.ToInt32(dr["ID"]);
                            retData.CourseCode = "";
                            if (!Convert.IsDBNull(dr["CourseCode"]))
                            {
                                retData.CourseCode = Convert.ToString(dr["CourseCode"]);
                            }
                            retData.CourseTitle = "";
                            if (!Convert.IsDBNull(dr["Title"]))
                            {
                                retData.CourseTitle = Convert.ToString(dr["Title"]);
                            }
                            // The DTO's GroupType is read from the CourseTypeCode column, not from
                            // a GroupType column.
                            retData.GroupType = "";
                            if (!Convert.IsDBNull(dr["CourseTypeCode"]))
                            {
                                retData.GroupType = Convert.ToString(dr["CourseTypeCode"]);
                            }
                            // Success is set inside the loop, so it depends on at least one row
                            // coming back.
                            retData.Success = true;
                            break;
                        }
                    }

                }
            }
            catch (Exception ex)
            {
                // The catch block matches the one in LoadAllCourses, with the procedure name in
                // place of SQL text.
                String errorMessage = "SQL Error from " + _thisMethodName + " (" + sqlString + "): " + ex.Message;
                if (errorMessage.ToUpper().Contains("TIMEOUT"))
                {
                    retData.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    retData.FriendlyMsg = "A SQL error has occured (" + _thisMethodName + ")";
                }

                TC.DAL.Utils.Trace.TraceErrorDAL(_SessionId, _thisMethodName, errorMessage, _ConnectionString, ex, _UserName);

                retData.ErrMsg = errorMessage;
                retData.ResultCount = 0;
                retData.Success = false;
            }

            // Logged for every path after the two guard checks.
            TC.DAL.Utils.Trace.TraceTimeDifference(_SessionId, _thisMethodName, retData, _method_start_time, DateTime.Now.Ticks, "");

            return retData;
        }

        /// <summary>
        /// Finds a course by its code within a year by searching the full course list from
        /// LoadAllCourses; no query of its own is run.
        /// </summary>
        public CourseDTO LoadCourseForCode(string selectedYear, string courseCode)
        {
            String _thisMethodPath = StringUtils.ShortenFullNamespace(System.Reflection.MethodBase.GetCurrentMethod().Name);
            String _thisMethodName = _ClassName + "." + _thisMethodPath;
            long _method_start_time = DateTime.Now.Ticks;

            CourseDTO retData = new CourseDTO();

            if (String.IsNullOrEmpty(_ConnectionString))
            {
                retData.FriendlyMsg = _thisMethodName + ": ConnectionString is Missing";
                retData.ErrMsg = _thisMethodName + ": ConnectionString is Missing";
                retData.Success = false;
                return retData;
            }

            // A null or empty code returns at once, so LoadAllCourses is not called for it.
            if (string.IsNullOrEmpty(courseCode))
            {
                retData.FriendlyMsg = _thisMethodName + ": CourseCode is Missing";
                retData.ErrMsg = _thisMethodName + ": CourseCode is Missing";
                retData.Success = false;
                return retData;
            }

            // it's quicker to look it up in table of all course DTOs for the year

            retData = LoadAllCourses(selectedYear).DTOlist.Where(c=>c.CourseCode == courseCode).FirstOrDefault();

            // The lookup yields null when no code matches. It also yields null when LoadAllCourses
            // failed and left no matching row, so that failure is reported here as "Not Found" and
            // its own messages are lost.
            if (retData == null)
            {
                // A fresh DTO replaces the null so the caller always gets an object it can read
                // Success and messages from.
                retData = new CourseDTO();
                String msg = "Course Code " + courseCode + " Not Found";
                // Both message fields get the same text, e.g. "Course Code ABC1 Not Found" for
                // courseCode "ABC1".
                retData.FriendlyMsg = retData.ErrMsg = msg;
                retData.ResultCount = 0;
                retData.Success = false;

                // The not-found case is traced as an error with no exception object.
                TC.DAL.Utils.Trace.TraceErrorDAL(_SessionId, _thisMethodName, msg, _ConnectionString, null, _UserName);
            }
            else
            {
                // The DTO returned is the same instance stored in the list from LoadAllCourses;
                // only Success is set on it, and the rest keeps the values mapped there (ID, code,
                // title).
                retData.Success = true;
            }

            // The time logged includes the nested LoadAllCourses call, which writes its own timing
            // trace too.
            TC.DAL.Utils.Trace.TraceTimeDifference(_SessionId, _thisMethodName, retData, _method_start_time, DateTime.Now.Ticks, "");

            return retData;
        }


        public StudentListDTO LoadSkillsForCourseVA(string selectedYear, string courseCode, int courseID, int maxRowsAllowed)
        {
            String _thisMethodPath = StringUtils.ShortenFullNamespace(System.Reflection.MethodBase.GetCurrentMethod().Name);
            String _thisMethodName = _ClassName + "." + _thisMethodPath;
            long _method_start_time = DateTime.Now.Ticks;

            StudentListDTO retData = new StudentListDTO();

            if (String.IsNullOrEmpty(_ConnectionString))
            {
                retData.FriendlyMsg = _thisMethodName + ": ConnectionString is Missing";
                retData.ErrMsg = _thisMethodName + ": ConnectionString is Missing";
                retData.Success = false;
                return retData;
            }

            String sqlString = _SelectVASkillStudentsSP;

            try
            {
                using (SqlConnection conn = new SqlConnection(_ConnectionString))
                {
                    SqlParameter prYear = new SqlParameter("@AcademicYearID", selectedYear);
                    // The literal "COURSE" selects the kind of search in the procedure; the course
                    // code in @SearchCode is the value searched for.
                    SqlParameter prType = new SqlParameter("@SearchType", "COURSE");
                    SqlParameter prCode = new SqlParameter("@SearchCode", courseCode);

                    using (SqlCommand cmd = new SqlCommand(sqlString, conn))
                    {
                        cmd.CommandTimeout = _TimeoutSeconds;
                        cmd.CommandType = CommandType.StoredProcedure;
                        cmd.Parameters.Add(prYear);
                        cmd.Parameters.Add(prType);
                        cmd.Parameters.Add(prCode);

                        // Here the adapter and DataSet sit in using blocks, so both are disposed
                        // as soon as the rows are copied.
                        using (SqlDataAdapter adapter = new SqlDataAdapter(cmd))
                        {
                            using (DataSet ds = new DataSet())
                            {
                                adapter.Fill(ds);

                                // ResultCount counts every row returned, while DTOlist is capped
                                // below; e.g. 500 rows with maxRowsAllowed 200 gives ResultCount
                                // 500 and 200 DTOs, which lets a caller detect truncation.
                                retData.ResultCount = ds.Tables[0].Rows.Count;

                                foreach (DataRow dr in ds.Tables[0].Rows)
                                {
                                    StudentDTO thisData = new StudentDTO();
                                    // Column mapping for skills rows lives in
                                    // StudentDTO.CopySkillsRowVA; the selected year is passed
                                    // along with the row.
                                    thisData.CopySkillsRowVA(dr,selectedYear);

                                    retData.DTOlist.Add(thisData);

                                    // The cap is tested after adding, so at least one row is
                                    // always kept: maxRowsAllowed 0 or less still yields one DTO
                                    // when any row exists.
                                    if (retData.DTOlist.Count >= maxRowsAllowed)
                                    {
                                        break;
                                    }

                                 }
                                // Set whether or not the cap cut the list short.
                                retData.Success = true;
                            }
                        }
                    }

                }
            }
            catch (Exception ex)
            {
                String errorMessage = "SQL Error from " + _thisMethodName + " (" + sqlString + "): " + ex.Message;
                if (errorMessage.ToUpper().Contains("TIMEOUT"))
                {
                    // Same timeout classification as the other loaders, by substring on the
                    // combined text.
                    retData.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    retData.FriendlyMsg = "A SQL error has occured (" + _thisMethodName + ")";
                }

                TC.DAL.Utils.Trace.TraceErrorDAL(_SessionId, _thisMethodName, errorMessage, _ConnectionString, ex, _UserName);

                retData.ErrMsg = errorMessage;
                retData.ResultCount = 0;
                retData.Success = false;
            }

            // The timing trace receives the DTO, so it sees the final Success and ResultCount
            // values.
            TC.DAL.Utils.Trace.TraceTimeDifference(_SessionId, _thisMethodName, retData, _method_start_time, DateTime.Now.Ticks, "");

            return retData;
        }

        public StudentListDTO LoadSkillsForCourseEM(string selectedYear, string productType, string courseCode, int courseID, int maxRowsAllowed)
        {
            String _thisMethodPath = StringUtils.ShortenFullNamespace(System.Reflection.MethodBase.GetCurrentMethod().Name);
            String _thisMethodName = _ClassName + "." + _thisMethodPath;
            long _method_start_time = DateTime.Now.Ticks;

            StudentListDTO retData = new StudentListDTO();

            if (String.IsNullOrEmpty(_ConnectionString))
            {
                retData.FriendlyMsg = _thisMethodName + ": ConnectionString is Missing";
                retData.ErrMsg = _thisMethodName + ": ConnectionString is Missing";
                retData.Success = false;
                return retData;
            }

            String sqlString = _SelectEMSkillStudentsSP;

            try
            {
                using (SqlConnection conn = new SqlConnection(_ConnectionString))
                {
                    SqlParameter prYear = new SqlParameter("@AcademicYearID", selectedYear);
                    // productType is the only extra input compared with the VA version; it reaches
                    // the procedure unchanged.
                    SqlParameter prEMproductType = new SqlParameter("@EngMatType", productType);
                    SqlParameter prType = new SqlParameter("@SearchType", "COURSE");
                    SqlParameter prCode = new SqlParameter("@SearchCode", courseCode);

                    using (SqlCommand cmd = new SqlCommand(sqlString, conn))
                    {
                        cmd.CommandTimeout = _TimeoutSeconds;
                        cmd.CommandType = CommandType.StoredProcedure;
                        cmd.Parameters.Add(prYear);
                        cmd.Parameters.Add(prEMproductType);
                        cmd.Parameters.Add(prType);
                        cmd.Parameters.Add(prCode);

                        using (SqlDataAdapter adapter = new SqlDataAdapter(cmd))
                        {
                            using (DataSet ds = new DataSet())
                            {
                                // Fill opens and closes the connection, so nothing needs an
                                // explicit Open here.
                                adapter.Fill(ds);

                                retData.ResultCount = ds.Tables[0].Rows.Count;

                                foreach (DataRow dr in ds.Tables[0].Rows)
                                {
                                    StudentDTO thisData = new StudentDTO();
                                    // Rows are mapped by StudentDTO.CopySkillsRowEM, the EM
                                    // variant of the skills mapping.
                                    thisData.CopySkillsRowEM(dr,selectedYear);

                                    retData.DTOlist.Add(thisData);

                                    // Same cap rule as the VA version: checked after each add, so
                                    // a limit of 5 stops after the fifth DTO, and a limit of 0
                                    // still keeps one.
                                    if (retData.DTOlist.Count >= maxRowsAllowed)
                                    {
                                        break;
                                    }
                                }
                                // Success does not depend on how many rows came back; an empty
                                // result is a successful call with ResultCount 0.
                                retData.Success = true;
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                String errorMessage = "SQL Error from " + _thisMethodName + " (" + sqlString + "): " + ex.Message;
                if (errorMessage.ToUpper().Contains("TIMEOUT"))
                {
                    retData.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    retData.FriendlyMsg = "A SQL error has occured (" + _thisMethodName + ")";
                }

                TC.DAL.Utils.Trace.TraceErrorDAL(_SessionId, _thisMethodName, errorMessage, _ConnectionString, ex, _UserName);

                retData.ErrMsg = errorMessage;
                retData.ResultCount = 0;
                // On failure the DTO may still hold rows added before the exception, with
                // ResultCount forced to 0.
                retData.Success = false;
            }

            TC.DAL.Utils.Trace.TraceTimeDifference(_SessionId, _thisMethodName, retData, _method_start_time, DateTime.Now.Ticks, "");

            return retData;
        }

        /// <summary>
        /// Returns the VA student rows for one course through a procedure searched by course code,
        /// capped at maxRowsAllowed DTOs.
        /// </summary>
        public StudentListDTO LoadStudentsForCourseVA(string selectedYear, string courseCode, int courseID, int maxRowsAllowed)
        {
            String _thisMethodPath = StringUtils.ShortenFullNamespace(System.Reflection.MethodBase.GetCurrentMethod().Name);
            String _thisMethodName = _ClassName + "." + _thisMethodPath;
            long _method_start_time = DateTime.Now.Ticks;

            StudentListDTO retData = new StudentListDTO();

            if (String.IsNullOrEmpty(_ConnectionString))
            {
                retData.FriendlyMsg = _thisMethodName + ": ConnectionString is Missing";
                retData.ErrMsg = _thisMethodName + ": ConnectionString is Missing";
                retData.Success = false;
                return retData;
            }

            String sqlString = _SelectVAStudentsForCourseSP;

            try
            {
                using (SqlConnection conn = new SqlConnection(_ConnectionString))
                {
                    // Same three parameters as the VA skills search; only the procedure and the
                    // row mapping differ.
                    SqlParameter prYear = new SqlParameter("@AcademicYearID", selectedYear);
                    SqlParameter prType = new SqlParameter("@SearchType", "COURSE");
                    SqlParameter prCode = new SqlParameter("@SearchCode", courseCode);

                    using (SqlCommand cmd = new SqlCommand(sqlString, conn))
                    {
                        cmd.CommandTimeout = _TimeoutSeconds;
                        cmd.CommandType = CommandType.StoredProcedure;
                        cmd.Parameters.Add(prYear);
                        cmd.Parameters.Add(prType);
                        cmd.Parameters.Add(prCode);

                        // The adapter and DataSet here are not in using blocks; the connection
                        // still closes when its using block ends.
                        SqlDataAdapter adapter = new SqlDataAdapter(cmd);
                        DataSet ds = new DataSet();
                        adapter.Fill(ds);

                        // As in the other capped loaders, ResultCount is the full row count, not
                        // the number of DTOs kept.
                        retData.ResultCount = ds.Tables[0].Rows.Count;

                        foreach (DataRow dr in ds.Tables[0].Rows)
                        {
                            StudentDTO thisData = new StudentDTO();
                            // StudentDTO.CopyDataRowVA does the column mapping; it is a different
                            // routine from the skills mapping.
                            thisData.CopyDataRowVA(dr,selectedYear);

                            retData.DTOlist.Add(thisData);

                            // Cap checked after the add, so maxRowsAllowed 1 returns exactly one
                            // student when any row exists.
                            if (retData.DTOlist.Count >= maxRowsAllowed)
                            {
                                break;
                            }
                        }
                        // Reached only when the loop ends normally or through the cap break.
                        retData.Success = true;
                    }

                }
            }
            catch (Exception ex)
            {
                String errorMessage = "SQL Error from " + _thisMethodName + " (" + sqlString + "): " + ex.Message;
                if (errorMessage.ToUpper().Contains("TIMEOUT"))
                {
                    retData.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    retData.FriendlyMsg = "A SQL error has occured (" + _thisMethodName + ")";
                }

                TC.DAL.Utils.Trace.TraceErrorDAL(_SessionId, _thisMethodName, errorMessage, _ConnectionString, ex, _UserName);

                retData.ErrMsg = errorMessage;
                retData.ResultCount = 0;
                retData.Success = false;
            }

            TC.DAL.Utils.Trace.TraceTimeDifference(_SessionId, _thisMethodName, retData, _method_start_time, DateTime.Now.Ticks, "");

            return retData;
        }

        public StudentListDTO LoadStudentsForCourseEM(string selectedYear, string productType, string courseCode, int courseID, int maxRowsAllowed)
        {
            String _thisMethodPath = StringUtils.ShortenFullNamespace(System.Reflection.MethodBase.GetCurrentMethod().Name);
            String _thisMethodName = _ClassName + "." + _thisMethodPath;
            long _method_start_time = DateTime.Now.Ticks;

            StudentListDTO retData = new StudentListDTO();

            if (String.IsNullOrEmpty(_ConnectionString))
            {
                retData.FriendlyMsg = _thisMethodName + ": ConnectionString is Missing";
                retData.ErrMsg = _thisMethodName + ": ConnectionString is Missing";
                retData.Success = false;
                return retData;
            }

            String sqlString = _SelectEMStudentsForCourseSP;

            try
            {
                using (SqlConnection conn = new SqlConnection(_ConnectionString))
                {
                    SqlParameter prYear = new SqlParameter("@AcademicYearID", selectedYear);
                    // The EM product type narrows the student rows inside the procedure; the code
                    // here only passes it through.
                    SqlParameter prEMproductType = new SqlParameter("@EngMatType", productType);
                    SqlParameter prType = new SqlParameter("@SearchType", "COURSE");
                    SqlParameter prCode = new SqlParameter("@SearchCode", courseCode);

                    using (SqlCommand cmd = new SqlCommand(sqlString, conn))
                    {
                        cmd.CommandTimeout = _TimeoutSeconds;
                        cmd.CommandType = CommandType.StoredProcedure;
                        cmd.Parameters.Add(prYear);
                        cmd.Parameters.Add(prEMproductType);
                        cmd.Parameters.Add(prType);
                        cmd.Parameters.Add(prCode);

                        SqlDataAdapter adapter = new SqlDataAdapter(cmd);
                        DataSet ds = new DataSet();
                        adapter.Fill(ds);

                        // Full row count before capping, e.g. 30 rows with a cap of 10 gives
                        // ResultCount 30 and 10 DTOs.
                        retData.ResultCount = ds.Tables[0].Rows.Count;

                        foreach (DataRow dr in ds.Tables[0].Rows)
                        {
                            StudentDTO thisData = new StudentDTO();
                            // Uses the same row mapping as LoadUniqueStudentsForCourseEM, but
                            // without overriding the course fields afterwards.
                            thisData.CopyDataRowEM(dr,selectedYear);

                            retData.DTOlist.Add(thisData);

                            // Stops once the list reaches the limit; later rows in the DataSet are
                            // ignored.
                            if (retData.DTOlist.Count >= maxRowsAllowed)
                            {
                                break;
                            }
                        }
                        // Set after the loop, so a break from the cap still counts as success.
                        retData.Success = true;
                    }

                }
            }
            catch (Exception ex)
            {
                String errorMessage = "SQL Error from " + _thisMethodName + " (" + sqlString + "): " + ex.Message;
                if (errorMessage.ToUpper().Contains("TIMEOUT"))
                {
                    retData.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    retData.FriendlyMsg = "A SQL error has occured (" + _thisMethodName + ")";
                }

                TC.DAL.Utils.Trace.TraceErrorDAL(_SessionId, _thisMethodName, errorMessage, _ConnectionString, ex, _UserName);

                retData.ErrMsg = errorMessage;
                retData.ResultCount = 0;
                retData.Success = false;
            }

            TC.DAL.Utils.Trace.TraceTimeDifference(_SessionId, _thisMethodName, retData, _method_start_time, DateTime.Now.Ticks, "");

            return retData;
        }


        /// <summary>
        /// Returns all rows from the EM unique-students procedure for one course, with no row cap,
        /// and stamps each DTO with the caller's course ID and code.
        /// </summary>
        public StudentListDTO LoadUniqueStudentsForCourseEM(string selectedYear, string productType, string courseCode, int courseID)
        {
            String _thisMethodPath = StringUtils.ShortenFullNamespace(System.Reflection.MethodBase.GetCurrentMethod().Name);
            String _thisMethodName = _ClassName + "." + _thisMethodPath;
            long _method_start_time = DateTime.Now.Ticks;

            StudentListDTO retData = new StudentListDTO();

            if (String.IsNullOrEmpty(_ConnectionString))
            {
                retData.FriendlyMsg = _thisMethodName + ": ConnectionString is Missing";
                retData.ErrMsg = _thisMethodName + ": ConnectionString is Missing";
                retData.Success = false;
                return retData;
            }

            // Parameters match LoadStudentsForCourseEM; only the procedure name differs.
            String sqlString = _SelectEMUniqueStudentsSP;

            try
            {
                using (SqlConnection conn = new SqlConnection(_ConnectionString))
                {
                    SqlParameter prYear = new SqlParameter("@AcademicYearID", selectedYear);
                    SqlParameter prEMproductType = new SqlParameter("@EngMatType", productType);
                    SqlParameter prType = new SqlParameter("@SearchType", "COURSE");
                    SqlParameter prCode = new SqlParameter("@SearchCode", courseCode);

                    using (SqlCommand cmd = new SqlCommand(sqlString, conn))
                    {
                        cmd.CommandTimeout = _TimeoutSeconds;
                        cmd.CommandType = CommandType.StoredProcedure;
                        cmd.Parameters.Add(prYear);
                        cmd.Parameters.Add(prEMproductType);
                        cmd.Parameters.Add(prType);
                        cmd.Parameters.Add(prCode);

                        SqlDataAdapter adapter = new SqlDataAdapter(cmd);
                        DataSet ds = new DataSet();
                        adapter.Fill(ds);

                        // With no cap, ResultCount always equals the number of DTOs added on a
                        // successful call.
                        retData.ResultCount = ds.Tables[0].Rows.Count;

                        foreach (DataRow dr in ds.Tables[0].Rows)
                        {
                            StudentDTO thisData = new StudentDTO();
                            thisData.CopyDataRowEM(dr,selectedYear);
                            // CourseID and CourseCode are overwritten after CopyDataRowEM, so
                            // every DTO carries the caller's values whatever the row mapping set.
                            thisData.CourseID = courseID;
                            thisData.CourseCode = courseCode;

                            retData.DTOlist.Add(thisData);
                        }
                        // An empty result still returns Success true with an empty list.
                        retData.Success = true;
                    }
                }
            }
            catch (Exception ex)
            {
                String errorMessage = "SQL Error from " + _thisMethodName + " (" + sqlString + "): " + ex.Message;
                if (errorMessage.ToUpper().Contains("TIMEOUT"))
                {
                    retData.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    retData.FriendlyMsg = "A SQL error has occured (" + _thisMethodName + ")";
                }

                TC.DAL.Utils.Trace.TraceErrorDAL(_SessionId, _thisMethodName, errorMessage, _ConnectionString, ex, _UserName);

                retData.ErrMsg = errorMessage;
                retData.ResultCount = 0;
                retData.Success = false;
            }

            // Unlike the other methods, the timing trace here carries the year and course code,
            // e.g. "Year=2023 CourseCode=ABC1".
            var extra = "Year=" + selectedYear + " CourseCode=" + courseCode;
            TC.DAL.Utils.Trace.TraceTimeDifference(_SessionId, _thisMethodName, retData, _method_start_time, DateTime.Now.Ticks, extra);

            return retData;
        }

        /// <summary>
        /// Returns the courses of one student for a year, each with the student's name, a
        /// completion description and three averages for the period given by periodSeq; includeVA
        /// and includeEM are passed through as procedure flags.
        /// </summary>
        public CourseListDTO LoadCoursesforStudent(string selectedYear, string studentRef, int periodSeq, bool includeVA, bool includeEM)
        {
            String _thisMethodPath = StringUtils.ShortenFullNamespace(System.Reflection.MethodBase.GetCurrentMethod().Name);
            String _thisMethodName = _ClassName + "." + _thisMethodPath;
            long _method_start_time = DateTime.Now.Ticks;

            CourseListDTO retData = new CourseListDTO();

            if (String.IsNullOrEmpty(_ConnectionString))
            {
                retData.FriendlyMsg = _thisMethodName + ": ConnectionString is Missing";
                retData.ErrMsg = _thisMethodName + ": ConnectionString is Missing";
                retData.Success = false;
                return retData;
            }

            String sqlString = _SelectCoursesForStudentSP;

            try
            {
                using (SqlConnection conn = new SqlConnection(_ConnectionString))
                {
                    SqlParameter prYear = new SqlParameter("@AcademicYearID", selectedYear);
                    SqlParameter prStudentRef = new SqlParameter("@StudentRef", studentRef);
                    // The two bool flags go to the procedure as @IncludeVA and @IncludeEM; the
                    // filtering they select happens in the procedure.
                    SqlParameter prIncludeVA = new SqlParameter("@IncludeVA", includeVA);
                    SqlParameter prIncludeEM = new SqlParameter("@IncludeEM", includeEM);

                    using (SqlCommand cmd = new SqlCommand(sqlString, conn))
                    {
                        cmd.CommandTimeout = _TimeoutSeconds;
                        cmd.CommandType = CommandType.StoredProcedure;
                        cmd.Parameters.Add(prYear);
                        cmd.Parameters.Add(prStudentRef);
                        cmd.Parameters.Add(prIncludeVA);
                        cmd.Parameters.Add(prIncludeEM);

                        using (SqlDataAdapter adapter = new SqlDataAdapter(cmd))
                        {
                            using (DataSet ds = new DataSet())
                            {
                                adapter.Fill(ds);

                                // No cap here; every returned row becomes a CourseDTO.
                                retData.ResultCount = ds.Tables[0].Rows.Count;

                                foreach (DataRow dr in ds.Tables[0].Rows)
                                {
                                    CourseDTO thisData = new CourseDTO();
                                    // The ID comes from the CourseID column in this result set,
                                    // not from ID as in the other course queries.
                                    thisData.ID = Convert.ToInt32(dr["CourseID"]);
                                    thisData.CourseCode = "";
                                    if (!Convert.IsDBNull(dr["CourseCode"]))
                                    {
                                        thisData.CourseCode = Convert.ToString(dr["CourseCode"]);
                                    }
                                    thisData.CourseTitle = "";
                                    if (!Convert.IsDBNull(dr["CourseTitle"]))
                                    {
                                        thisData.CourseTitle = Convert.ToString(dr["CourseTitle"]);
                                    }
                                    thisData.GroupType = "";
                                    // GroupType is filled from the TypeCode column in this result
                                    // set.
                                    if (!Convert.IsDBNull(dr["TypeCode"]))
                                    {
                                        thisData.GroupType = Convert.ToString(dr["TypeCode"]);
                                    }
                                    thisData.CompletionDescription = "";
                                    if (!Convert.IsDBNull(dr["CompletionDescription"]))
                                    {
                                        thisData.CompletionDescription = Convert.ToString(dr["CompletionDescription"]);
                                    }
                                    thisData.StudentRef = "";
                                    // Student fields are repeated on every course row, so each DTO
                                    // carries the student's reference and name on its own.
                                    if (!Convert.IsDBNull(dr["StudentRef"]))
                                    {
                                        thisData.StudentRef = Convert.ToString(dr["StudentRef"]);
                                    }
                                    thisData.Surname = "";
                                    if (!Convert.IsDBNull(dr["Surname"]))
                                    {
                                        thisData.Surname = Convert.ToString(dr["Surname"]);
                                    }
                                    thisData.Forenames = "";
                                    if (!Convert.IsDBNull(dr["Forenames"]))
                                    {
                                        thisData.Forenames = Convert.ToString(dr["Forenames"]);
                                    }

                                    // we are attempting to get back only the data for the currently selected period  - return value formatted to 2 dec pl or blank string 

                                    string sSeq = periodSeq.ToString().PadLeft(2, '0');
                                    // Column names are built from periodSeq padded to two digits:
                                    // periodSeq 3 gives "03" and "StudentAvg_Period03", while 12
                                    // stays "12". PadLeft never truncates, so 123 gives
                                    // "Period123". A name missing from the result set makes the
                                    // row index throw, and the call fails through the catch.
                                    string studColHeading = "StudentAvg_Period" + sSeq;
                                    string crsColHeading = "CourseAvg_Period" + sSeq;
                                    string overallColHeading = "OverallAvg_Period" + sSeq;

                                    // A NULL average shows as an empty string rather than 0, so
                                    // the display can tell "no value" from a real zero.
                                    thisData.StudentAverageDisplay = "";
                                    if (!Convert.IsDBNull(dr[studColHeading]))
                                    {
                                        // The value is converted to decimal and formatted with two
                                        // decimals, e.g. 72.5 becomes "72.50" and 3.456 becomes
                                        // "3.46"; the decimal separator follows the current
                                        // culture.
                                        thisData.StudentAverageDisplay = Convert.ToDecimal(dr[studColHeading]).ToString("0.00");
                                    }

                                    thisData.CourseAverageDisplay = "";
                                    if (!Convert.IsDBNull(dr[crsColHeading]))
                                    {
                                        // Course average uses the same rule: blank for NULL,
                                        // otherwise two decimal places.
                                        thisData.CourseAverageDisplay = Convert.ToDecimal(dr[crsColHeading]).ToString("0.00");
                                    }

                                    thisData.OverallAverageDisplay = "";
                                    if (!Convert.IsDBNull(dr[overallColHeading]))
                                    {
                                        // Overall average uses the same rule as the student and
                                        // course averages.
                                        thisData.OverallAverageDisplay = Convert.ToDecimal(dr[overallColHeading]).ToString("0.00");
                                    }

                                    retData.DTOlist.Add(thisData);

                                }
                                // Set only if every row mapped, including the three period
                                // columns.
                                retData.Success = true;
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                String errorMessage = "SQL Error from " + _thisMethodName + " (" + sqlString + "): " + ex.Message;
                if (errorMessage.ToUpper().Contains("TIMEOUT"))
                {
                    retData.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    retData.FriendlyMsg = "A SQL error has occured (" + _thisMethodName + ")";
                }

                TC.DAL.Utils.Trace.TraceErrorDAL(_SessionId, _thisMethodName, errorMessage, _ConnectionString, ex, _UserName);

                retData.ErrMsg = errorMessage;
                retData.ResultCount = 0;
                retData.Success = false;
            }

            TC.DAL.Utils.Trace.TraceTimeDifference(_SessionId, _thisMethodName, retData, _method_start_time, DateTime.Now.Ticks, "");

            return retData;
        }


        public CourseListDTO LoadCoursesForProduct(string selectedYear, string product)
        {
            String _thisMethodPath = StringUtils.ShortenFullNamespace(System.Reflection.MethodBase.GetCurrentMethod().Name);
            String _thisMethodName = _ClassName + "." + _thisMethodPath;
            long _method_start_time = DateTime.Now.Ticks;

            CourseListDTO retData = new CourseListDTO();

            if (String.IsNullOrEmpty(_ConnectionString))
            {
                retData.FriendlyMsg = _thisMethodName + ": ConnectionString is Missing";
                retData.ErrMsg = _thisMethodName + ": ConnectionString is Missing";
                retData.Success = false;
                return retData;
            }

            String sqlString = _SelectCoursesForGroupTypeSP;

            try
            {
                using (SqlConnection conn = new SqlConnection(_ConnectionString))
                {
                    SqlParameter prYear = new SqlParameter("@AcademicYearID", selectedYear);
                    // The procedure is named for group types; the caller's product string is used
                    // as that group type.
                    SqlParameter prType = new SqlParameter("@GroupType", product);

                    using (SqlCommand cmd = new SqlCommand(sqlString, conn))
                    {
                        cmd.CommandTimeout = _TimeoutSeconds;
                        cmd.CommandType = CommandType.StoredProcedure;
                        cmd.Parameters.Add(prYear);
                        cmd.Parameters.Add(prType);

                        using (SqlDataAdapter adapter = new SqlDataAdapter(cmd))
                        {
                            using (DataSet ds = new DataSet())
                            {
                                adapter.Fill(ds);

                                // Full row count; no cap is applied to this list.
                                retData.ResultCount = ds.Tables[0].Rows.Count;

                                foreach (DataRow dr in ds.Tables[0].Rows)
                                {
                                    CourseDTO thisData = new CourseDTO();
                                    thisData.ID = Convert.ToInt32(dr["ID"]);
                                    thisData.CourseCode = "";
                                    if (!Convert.IsDBNull(dr["CourseCode"]))
                                    {
                                        thisData.CourseCode = Convert.ToString(dr["CourseCode"]);
                                    }
                                    thisData.CourseTitle = "";
                                    if (!Convert.IsDBNull(dr["Title"]))
                                    {
                                        thisData.CourseTitle = Convert.ToString(dr["Title"]);
                                    }
                                    thisData.GroupType = "";
                                    // GroupType is read from a GroupType column here, whereas
                                    // LoadCourseForID reads CourseTypeCode and
                                    // LoadCoursesforStudent reads TypeCode.
                                    if (!Convert.IsDBNull(dr["GroupType"]))
                                    {
                                        thisData.GroupType = Convert.ToString(dr["GroupType"]);
                                    }

                                    retData.DTOlist.Add(thisData);
                                }
                                // Empty results count as success, so callers must check
                                // ResultCount or DTOlist to tell "none found" from a filled list.
                                retData.Success = true;
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                String errorMessage = "SQL Error from " + _thisMethodName + " (" + sqlString + "): " + ex.Message;
                if (errorMessage.ToUpper().Contains("TIMEOUT"))
                {
                    retData.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    retData.FriendlyMsg = "A SQL error has occured (" + _thisMethodName + ")";
                }

                TC.DAL.Utils.Trace.TraceErrorDAL(_SessionId, _thisMethodName, errorMessage, _ConnectionString, ex, _UserName);

                retData.ErrMsg = errorMessage;
                retData.ResultCount = 0;
                retData.Success = false;
            }

            TC.DAL.Utils.Trace.TraceTimeDifference(_SessionId, _thisMethodName, retData, _method_start_time, DateTime.Now.Ticks, "");

            return retData;
        }


        /// <summary>
        /// Lists courses of a year whose group type matches, with how many non-obsolete skills
        /// course questions each has, leaving out excludeCourseID; only courses with at least one
        /// such question come back.
        /// </summary>
        public CourseCourseQueCountListDTO LoadCoursesCourseQuestionCountForProduct(string selectedYear, string courseGroupType, int excludeCourseID = 0)
        {
            var _thisMethodPath = StringUtils.ShortenFullNamespace(System.Reflection.MethodBase.GetCurrentMethod().Name);
            var _thisMethodName = _ClassName + "." + _thisMethodPath;
            long _method_start_time = DateTime.Now.Ticks;

            var retData = new CourseCourseQueCountListDTO();

            if (string.IsNullOrEmpty(_ConnectionString))
            {
                // This method throws instead of returning a failed DTO, so callers must handle an
                // exception when the connection string is missing.
                throw new Exception("No conn string");
            }

            // The INNER JOIN keeps only courses that have a group of the requested type. The WHERE
            // test on scq.IsObsolete drops rows where the LEFT JOIN found no question, and HAVING
            // keeps courses with at least one question. COUNT(distinct scq.ID) stops a course with
            // several groups from counting the same question twice. With the default
            // excludeCourseID 0, only a course whose ID is 0 would be left out.
            var sqlString = @"
                            SELECT 
                                c.ID, 
                                c.CourseCode, 
                                c.Title, 
                                COUNT(distinct scq.ID) AS SkillsCourseQuestionCount
                            FROM 
                                Course c
                                INNER JOIN OGP_Group ON OGP_Group.CourseID = c.ID 
                                LEFT JOIN [dbo].[SkillsCourseQuestion] scq ON scq.CourseID = c.ID
                            WHERE 
                                scq.IsObsolete = 0 AND
                                c.AcademicYearID = @AcademicYearID AND 
                                OGP_Group.OGP_TypeCode = @GroupType AND
                                c.ID <> @excludeCourseID
                            GROUP BY c.ID, c.CourseCode, c.Title
                            Having COUNT(scq.CourseID) > 0
                            ORDER BY c.CourseCode
                            ";

            try
            {
                using (SqlConnection connection = new SqlConnection(_ConnectionString))
                {
                    using (SqlCommand command = new SqlCommand(sqlString, connection))
                    {
                        // All three values use AddWithValue, so their SQL types are inferred from
                        // the string, string and int arguments.
                        command.Parameters.AddWithValue("@AcademicYearID", selectedYear);
                        command.Parameters.AddWithValue("@GroupType", courseGroupType);
                        command.Parameters.AddWithValue("@excludeCourseID", excludeCourseID);

                        command.CommandTimeout = _TimeoutSeconds;
                        command.CommandType = CommandType.Text;

                        // Opened after the parameters are set; ExecuteReader requires an open
                        // connection.
                        connection.Open();

                        using (var reader = command.ExecuteReader())
                        {
                            while (reader.Read())
                            {
                                var thisData = new CourseCourseQueCountDTO();
                                // A NULL ID maps to 0, and the next line skips any row whose ID is
                                // 0, so such rows never reach the list.
                                thisData.ID = reader["ID"] != DBNull.Value ? Convert.ToInt32(reader["ID"]) : 0;
                                if (thisData.ID != 0)
                                {
                                    thisData.CourseCode = reader["CourseCode"] != DBNull.Value ? Convert.ToString(reader["CourseCode"]) : string.Empty;
                                    thisData.CourseTitle = reader["Title"] != DBNull.Value ? Convert.ToString(reader["Title"]) : string.Empty;
                                    // Count is stored as text, e.g. "4"; a NULL count would become
                                    // "0", though COUNT itself never returns NULL.
                                    thisData.Count = reader["SkillsCourseQuestionCount"] != DBNull.Value ? Convert.ToString(reader["SkillsCourseQuestionCount"]) : "0";
                                    
                                    // Rows are added in CourseCode order as sorted by the query.
                                    retData.DTOlist.Add(thisData);
                                }
                            }
                        }
                        // Set once the reader is exhausted; the catch never touches Success, so it
                        // keeps the DTO's starting value after an error.
                        retData.Success = true;
                    }
                }
            }
            catch (Exception ex)
            {
                string errorMessage = "SQL Error from " + _thisMethodName + " (" + sqlString + "): " + ex.Message;
                if (errorMessage.ToUpper().Contains("TIMEOUT"))
                {
                    retData.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    retData.FriendlyMsg = "A SQL error has occured (" + _thisMethodName + ")";
                }

                TC.DAL.Utils.Trace.TraceErrorDAL(_SessionId, _thisMethodName, errorMessage, _ConnectionString, ex, _UserName);

                // Only the two message fields are set on failure; ResultCount is never set by this
                // method, on success or failure.
                retData.ErrMsg = errorMessage;
            }

            // Timing is logged after both success and failure; the missing connection string case
            // has already thrown before reaching it.
            TC.DAL.Utils.Trace.TraceTimeDifference(_SessionId, _thisMethodName, retData, _method_start_time, DateTime.Now.Ticks, "");

            return retData;
        }

    }
}
