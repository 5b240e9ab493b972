/*
 * Loads student-level data for the VA and EM views from SQL Server, mostly through stored
 * procedures and in two cases through inline parameterised queries, and returns it as DTO lists,
 * dictionaries, strings or integers. Most public methods follow the same flow: build a routine
 * name for logging, record start ticks, guard on the connection string, open a fresh
 * SqlConnection, run one command, copy rows from the first result table, and report the outcome
 * through Success, FriendlyMsg, ErrMsg and ResultCount or through sentinel return values.
 * Instances share only the connection string, session id, timeout and user name held in BaseMGR
 * fields, and no method keeps state between calls, so they can be called in any order. Database
 * exceptions are caught inside each method, logged through Trace.TraceErrorDAL and turned into a
 * failed result, never rethrown.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Linq;

using System.Reflection;
using TC.DAL.Utils;
using TC.DAL.DataMGT.DTO;
using static TC.DALHelpers.MGRHelper;
using TC.DAL.Extensions;

namespace TC.DAL.DataMGT
{
    public class StudentMGR: BaseMGR 
    {
        /// <summary>
        /// Computed once when the class is initialised; the StackFrame is created inside this
        /// class's static initialisation, so its method's DeclaringType is this class, and the full
        /// name is then passed through StringUtils.ShortenFullNamespace. Every method joins it with
        /// its own name to form the routine name used in messages and trace calls.
        /// </summary>
        private static string _ClassName = StringUtils.ShortenFullNamespace(new System.Diagnostics.StackFrame().GetMethod().DeclaringType.FullName);

        /// <summary>
        /// Procedure names are held as static strings, and each method copies the one it runs into
        /// selectSP so that the catch block can name it in the error text.
        /// </summary>
        private static string _SelectVASkillStudentsSP = "sp_WebPlus_VASkills_Select";
        private static string _SelectEMSkillStudentsSP = "sp_WebPlus_EMSkills_Select";

        private static string _SelectVAStudentsForStudentSP = "sp_WebPlus_VAStudents_Select";
        private static string _SelectEMStudentsForStudentSP = "sp_WebPlus_EMStudents_Select";

        private static string _SelectVAILPSP = "sp_WebPlus_VAILP_Select";
        private static string _SelectEMILPSP = "sp_WebPlus_EMILP_Select";

        private static string _SelectVAStudentQualsSP = "sp_WebPlus_VAStudentQuals_Select";
        private static string _SelectEMStudentQualsSP = "sp_WebPlus_EMStudentQuals_Select";

        private static string _SelectCompletionAttainmentSP = "sp_WebPlus_StudentCompAttain_Select";

        private static string _SelectRangeOfYearsSP = "sp_WebPlus_StudentRangeOfYears";

        /// <summary>
        /// Both QOE procedures are run with ExecuteScalar, so only the first column of the first
        /// row they return is read.
        /// </summary>
        private static string _SelectQOEPointsForOGPlusNationalDataGraphSP = "sp_WebPlus_Calculate_QOEPoints_For_NationalData_Graph";
        private static string _SelectCalcActualQOEPointsSP = "sp_WebPlus_QoEpoints_Calc";

        private static string _SelectNationalChartDataSP = "sp_WebPlus_StudentNationalChartData_Select";

        private static string _SelectEnrolmentUDFSP = "sp_WebPlus_EnrolmentUDF_Select";

        private static string _SelectStudentIndSP = "sp_WebPlus_StudentInd_Select";

        /// <summary>
        /// Column names cannot be sent as SqlParameters, so GetStudentUserDefinedValue substitutes
        /// a bracket-quoted column name for the {StudentUserDefinedString} placeholder before
        /// running this text. Each half returns at most one non-blank value for the student and
        /// year, one from EstActVA and one from EngMat_Enrolment_InYear. UNION drops the duplicate
        /// when both tables hold the same value, so the query yields zero, one or two rows, and
        /// with no ORDER BY their order is not fixed.
        /// </summary>
        private static string _SelectStudentUserDefinedStringSQL =   "SELECT TOP 1 IsNull({StudentUserDefinedString}, '') AS StudentUserDefinedString" +
                                                                     " FROM EstActVA WHERE AcademicYearID = @AcademicYearID AND StudentRef = @StudentRef AND IsNull({StudentUserDefinedString}, '') != '' " +
                                                                     " UNION " +
                                                                     " SELECT TOP 1 " +
                                                                     " IsNull({StudentUserDefinedString}, '') AS StudentUserDefinedString" +
                                                                     " FROM EngMat_Enrolment_InYear WHERE AcademicYearID = @AcademicYearID AND StudentRef = @StudentRef AND IsNull({StudentUserDefinedString}, '') != '' ";


        /// <summary>
        /// Used by GetOGPStudentID; ExecuteScalar reads OGP_StudentID from the first matching row.
        /// </summary>
        private static string _SelectOGPStudentIDSQL = "SELECT OGP_StudentID FROM OGP_Enrolment WHERE ID = @EnrolmentID";

        #region constructors

        /// <summary>
        /// Hands setup to the BaseMGR constructor and only then checks _ConnectionString, so the
        /// check sees whatever value the field holds once that constructor returns. If it is null
        /// or empty, the constructor throws and no instance is created.
        /// </summary>
        public StudentMGR(TC.DALHelpers.MGRHelper.SessionParams sessionParams)
           : base(sessionParams)
        {
            if (string.IsNullOrEmpty(_ConnectionString))
            {
                throw new Exception("Missing Connection String");
            }

        }

        /// <summary>
        /// Takes the session id and connection string directly instead of SessionParams. Validation
        /// comes first, so an empty connection string throws before any field is assigned.
        /// _TimeoutSeconds and _UserName are not set here and keep whatever values the base class
        /// gives them.
        /// </summary>
        public StudentMGR(string sessionId, string connectionString)
        {
            if (string.IsNullOrEmpty(connectionString))
            {
                throw new Exception("Missing Connection String");
            }

            _ConnectionString = connectionString;
            _SessionId = sessionId;
        }

        /// <summary>
        /// Same as the two-argument constructor, but also sets _TimeoutSeconds, which every command
        /// in this class uses as its CommandTimeout in seconds. SqlCommand treats 0 as no time
        /// limit.
        /// </summary>
        public StudentMGR(string sessionId, string connectionString, int timeoutSeconds)
        {
            if (string.IsNullOrEmpty(connectionString))
            {
                throw new Exception("Missing Connection String");
            }

            _ConnectionString = connectionString;
            _SessionId = sessionId;
            _TimeoutSeconds = timeoutSeconds;
        }
        #endregion

        #region Skills

        /// <summary>
        /// Runs the VA skills procedure in STUDENT search mode for one student and year, and copies
        /// at most maxRowsAllowed rows into StudentDTOs through CopySkillsRowVA. ResultCount still
        /// reports every row returned, so callers can tell the list was cut: with 250 rows and
        /// maxRowsAllowed of 100, ResultCount is 250 and DTOlist holds 100. A studentRef that
        /// matches nothing gives Success true with an empty list.
        /// </summary>
        public StudentListDTO LoadSkillsForStudentVA(string selectedYear, string studentRef, int maxRowsAllowed)
        {
            // The name comes from reflection at run time, so renaming the method changes the
            // routine name that appears in messages and logs.
            string thisMethodName = StringUtils.ShortenFullNamespace(System.Reflection.MethodBase.GetCurrentMethod().Name);
            string thisRoutineName = _ClassName + "." + thisMethodName;
            // DateTime ticks are 100-nanosecond units, and the start and end values both go to
            // Trace.TraceTimeDifference; an end value 25,000,000 ticks after the start means 2.5
            // seconds elapsed.
            long ticksStart = DateTime.Now.Ticks;

            StudentListDTO result = new StudentListDTO();

            // A missing connection string returns a failed DTO instead of throwing, and no timing
            // trace is written on this early-return path.
            if (string.IsNullOrEmpty(_ConnectionString))
            {
                result.FriendlyMsg = thisRoutineName + ": ConnectionString is Missing";
                result.ErrMsg = thisRoutineName + ": ConnectionString is Missing";
                result.Success = false;
                return result;
            }

            string selectSP = _SelectVASkillStudentsSP;
            try
            {
                // The connection is not opened here because SqlDataAdapter.Fill opens a closed
                // connection itself and closes it again afterwards. The using block disposes the
                // connection on every path, including exceptions.
                using (SqlConnection conn = new SqlConnection(_ConnectionString))
                {
                    SqlParameter selectedYearParam = new SqlParameter("@AcademicYearID", selectedYear);
                    // The literal STUDENT in @SearchType together with @SearchCode limits the
                    // search to one student reference; the year is sent as text in
                    // @AcademicYearID.
                    SqlParameter searchTypeParam = new SqlParameter("@SearchType", "STUDENT");
                    SqlParameter searchCodeParam = new SqlParameter("@SearchCode", studentRef);

                    using (SqlCommand cmd = new SqlCommand(selectSP, conn))
                    {
                        // The timeout is assigned inside the try, so a negative _TimeoutSeconds
                        // makes this assignment throw ArgumentException, which the catch reports
                        // as a SQL error.
                        cmd.CommandTimeout = _TimeoutSeconds;
                        cmd.CommandType = CommandType.StoredProcedure;

                        cmd.Parameters.Add(selectedYearParam);
                        cmd.Parameters.Add(searchTypeParam);
                        cmd.Parameters.Add(searchCodeParam);

                        using (SqlDataAdapter sda = new SqlDataAdapter(cmd))
                        {
                            using (DataSet ds = new DataSet())
                            {
                                sda.Fill(ds);  // populates dataset with results of search

                                // Indexing Tables[0] assumes the procedure returned at least one
                                // result set; if it returned none, the indexer throws and the
                                // catch reports it. ResultCount is taken here, before the row cap
                                // is applied.
                                result.ResultCount = ds.Tables[0].Rows.Count;

                                foreach (DataRow row in ds.Tables[0].Rows)
                                {
                                    StudentDTO o = new StudentDTO();

                                    o.CopySkillsRowVA(row, selectedYear);

                                    result.DTOlist.Add(o);

                                    // The cap is checked after each add, so the row that reaches
                                    // maxRowsAllowed is kept. With a maxRowsAllowed of 0 or less,
                                    // one DTO is still returned whenever any row exists.
                                    if (result.DTOlist.Count >= maxRowsAllowed)
                                    {
                                        break;
                                    }

                                }

                                // Success is set only after copying finishes. If CopySkillsRowVA
                                // throws on a row, this line is skipped and the catch sets
                                // ResultCount to 0, but DTOs added before that row remain in
                                // DTOlist.
                                result.Success = true;

                            }
                        }

                    }

                }
            }
            catch (Exception ex)
            {
                // Exception generated catch block

                string exceptionErrorMsg = "SQL Error from " + thisRoutineName + " (" + selectSP + "): " + ex.Message;

                // The test is a case-insensitive substring match on the whole composed message,
                // including the routine and procedure names, so any text containing "timeout"
                // produces the timed-out friendly message and everything else gets the generic
                // one.
                if (exceptionErrorMsg.ToUpper().Contains("TIMEOUT"))
                {
                    result.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    result.FriendlyMsg = "A SQL error has occured (" + thisRoutineName + ")";
                }

                // always log the error
                Trace.TraceErrorDAL(_SessionId, thisRoutineName, exceptionErrorMsg, _ConnectionString, ex, _UserName);

                // ErrMsg keeps the technical text with the exception message while FriendlyMsg
                // stays short; ResultCount is zeroed so this failed call reports no rows.
                result.ErrMsg = exceptionErrorMsg;
                result.ResultCount = 0;
                result.Success = false;

            }

            // The debug text records the inputs next to the timing and is built on both the
            // success and failure paths; TraceTimeDifference also receives the result DTO.
            string debug = "Year=" + selectedYear + " StudentRef=" + studentRef;
            Trace.TraceTimeDifference(_SessionId, thisRoutineName, result, ticksStart, DateTime.Now.Ticks, debug);

            return result;

        }

        public StudentListDTO LoadSkillsForStudentEM(string selectedYear, string engMatType, string studentRef, int maxRowsAllowed)
        {
            string thisMethodName = StringUtils.ShortenFullNamespace(System.Reflection.MethodBase.GetCurrentMethod().Name);
            string thisRoutineName = _ClassName + "." + thisMethodName;
            long ticksStart = DateTime.Now.Ticks;

            StudentListDTO result = new StudentListDTO();

            if (string.IsNullOrEmpty(_ConnectionString))
            {
                result.FriendlyMsg = thisRoutineName + ": ConnectionString is Missing";
                result.ErrMsg = thisRoutineName + ": ConnectionString is Missing";
                result.Success = false;
                return result;
            }

            string selectSP = _SelectEMSkillStudentsSP;
            try
            {
                using (SqlConnection conn = new SqlConnection(_ConnectionString))
                {

                    SqlParameter selectedYearParam = new SqlParameter("@AcademicYearID", selectedYear);
                    // engMatType is passed through exactly as the caller supplied it; no case
                    // change or validation happens here.
                    SqlParameter engMatTypeParam = new SqlParameter("@EngMatType", engMatType);
                    SqlParameter searchTypeParam = new SqlParameter("@SearchType", "STUDENT");
                    SqlParameter searchCodeParam = new SqlParameter("@SearchCode", studentRef);

                    using (SqlCommand cmd = new SqlCommand(selectSP, conn))
                    {
                        cmd.CommandTimeout = _TimeoutSeconds;
                        cmd.CommandType = CommandType.StoredProcedure;

                        cmd.Parameters.Add(selectedYearParam);
                        cmd.Parameters.Add(engMatTypeParam);
                        cmd.Parameters.Add(searchTypeParam);
                        cmd.Parameters.Add(searchCodeParam);

                        using (SqlDataAdapter sda = new SqlDataAdapter(cmd))
                        {
                            using (DataSet ds = new DataSet())
                            {
                                sda.Fill(ds);  // populates dataset with results of search

                                result.ResultCount = ds.Tables[0].Rows.Count;

                                foreach (DataRow row in ds.Tables[0].Rows)
                                {
                                    StudentDTO o = new StudentDTO();

                                    o.CopySkillsRowEM(row, selectedYear);

                                    result.DTOlist.Add(o);

                                    // Same post-add cap as the VA variant: the loop stops once
                                    // DTOlist holds maxRowsAllowed items.
                                    if (result.DTOlist.Count >= maxRowsAllowed)
                                    {
                                        break;
                                    }
                                }

                                result.Success = true;

                            }
                        }

                    }

                }
            }
            catch (Exception ex)
            {
                // Exception generated catch block

                string exceptionErrorMsg = "SQL Error from " + thisRoutineName + " (" + selectSP + "): " + ex.Message;

                // Same timeout classification as the other loaders; here the procedure named in
                // the message is the EM skills procedure.
                if (exceptionErrorMsg.ToUpper().Contains("TIMEOUT"))
                {
                    result.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    result.FriendlyMsg = "A SQL error has occured (" + thisRoutineName + ")";
                }

                // always log the error
                Trace.TraceErrorDAL(_SessionId, thisRoutineName, exceptionErrorMsg, _ConnectionString, ex, _UserName);

                result.ErrMsg = exceptionErrorMsg;
                result.ResultCount = 0;
                result.Success = false;

            }

            // Only the year and student reference go into the debug text; engMatType is not
            // recorded.
            string debug = "Year=" + selectedYear + " StudentRef=" + studentRef;
            Trace.TraceTimeDifference(_SessionId, thisRoutineName, result, ticksStart, DateTime.Now.Ticks, debug);

            return result;

        }

        #endregion



        #region General Student Info

        /// <summary>
        /// Loads the VA student records for one student reference and year through STUDENT search
        /// mode, copying every returned row with CopyDataRowVA and with no row cap. Unlike the EM
        /// variant, it rejects a null or empty studentRef before contacting the database and treats
        /// zero rows as failure, so Success true from this method always comes with at least one
        /// DTO.
        /// </summary>
        public StudentListDTO LoadStudentsForStudentVA(string selectedYear, string studentRef)
        {

            string thisMethodName = StringUtils.ShortenFullNamespace(System.Reflection.MethodBase.GetCurrentMethod().Name);
            string thisRoutineName = _ClassName + "." + thisMethodName;
            long ticksStart = DateTime.Now.Ticks;

            StudentListDTO result = new StudentListDTO();

            if (string.IsNullOrEmpty(_ConnectionString))
            {
                result.FriendlyMsg = thisRoutineName + ": ConnectionString is Missing";
                result.ErrMsg = thisRoutineName + ": ConnectionString is Missing";
                result.Success = false;
                return result;
            }

            // This check runs after the connection-string check, so when both values are missing
            // the connection-string message is the one returned.
            if (string.IsNullOrEmpty(studentRef))
            {
                result.FriendlyMsg = thisRoutineName + ": StudentRef is Missing";
                result.ErrMsg = thisRoutineName + ": StudentRef is Missing";
                result.Success = false;
                return result;
            }

            string selectSP = _SelectVAStudentsForStudentSP;
            try
            {

                using (SqlConnection conn = new SqlConnection(_ConnectionString))
                {

                    SqlParameter selectedYearParam = new SqlParameter("@AcademicYearID", selectedYear);
                    SqlParameter searchTypeParam = new SqlParameter("@SearchType", "STUDENT");
                    SqlParameter searchCodeParam = new SqlParameter("@SearchCode", studentRef);

                    using (SqlCommand cmd = new SqlCommand(selectSP, conn))
                    {
                        cmd.CommandTimeout = _TimeoutSeconds;
                        cmd.CommandType = CommandType.StoredProcedure;

                        cmd.Parameters.Add(selectedYearParam);
                        cmd.Parameters.Add(searchTypeParam);
                        cmd.Parameters.Add(searchCodeParam);

                        SqlDataAdapter sda = new SqlDataAdapter(cmd);
                        DataSet ds = new DataSet();

                        // As in the other loaders, Fill opens and closes the connection around the
                        // read because it was not opened explicitly.
                        sda.Fill(ds);  // populates dataset with results of search

                        result.ResultCount = ds.Tables[0].Rows.Count;
                        // Zero rows is treated as "not found": Success is false, both messages
                        // name the studentRef, and ResultCount stays 0.
                        if(result.ResultCount > 0)
                        {
                            foreach (DataRow row in ds.Tables[0].Rows)
                            {
                                StudentDTO o = new StudentDTO();

                                o.CopyDataRowVA(row, selectedYear);

                                result.DTOlist.Add(o);
                            }

                            result.Success = true;

                        }
                        else
                        {
                            result.Success = false;
                            // Chained assignment gives FriendlyMsg and ErrMsg the same text.
                            result.FriendlyMsg = result.ErrMsg = "StudentRef (" + studentRef + ") not found";

                        }

                    }

                }
            }
            catch (Exception ex)
            {
                // Exception generated catch block

                string exceptionErrorMsg = "SQL Error from " + thisRoutineName + " (" + selectSP + "): " + ex.Message;

                if (exceptionErrorMsg.ToUpper().Contains("TIMEOUT"))
                {
                    result.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    result.FriendlyMsg = "A SQL error has occured (" + thisRoutineName + ")";
                }

                // always log the error
                Trace.TraceErrorDAL(_SessionId, thisRoutineName, exceptionErrorMsg, _ConnectionString, ex, _UserName);

                result.ErrMsg = exceptionErrorMsg;
                result.ResultCount = 0;
                result.Success = false;

            }

            // Timing is traced with empty debug text, so the year and student reference are not
            // logged by this method.
            Trace.TraceTimeDifference(_SessionId, thisRoutineName, result, ticksStart, DateTime.Now.Ticks, "");

            return result;

        }

        /// <summary>
        /// EM counterpart of LoadStudentsForStudentVA that takes engMatType first and copies rows
        /// with CopyDataRowEM, with no row cap. Zero rows count as success with an empty list, so
        /// callers must check ResultCount or DTOlist to detect an unknown student.
        /// </summary>
        public StudentListDTO LoadStudentsForStudentEM(string engMatType, string selectedYear, string studentRef)
        {

            string thisMethodName = StringUtils.ShortenFullNamespace(System.Reflection.MethodBase.GetCurrentMethod().Name);
            string thisRoutineName = _ClassName + "." + thisMethodName;
            long ticksStart = DateTime.Now.Ticks;

            StudentListDTO result = new StudentListDTO();

            if (string.IsNullOrEmpty(_ConnectionString))
            {
                result.FriendlyMsg = thisRoutineName + ": ConnectionString is Missing";
                result.ErrMsg = thisRoutineName + ": ConnectionString is Missing";
                result.Success = false;
                return result;
            }

            string selectSP = _SelectEMStudentsForStudentSP;
            try
            {

                using (SqlConnection conn = new SqlConnection(_ConnectionString))
                {

                    SqlParameter selectedYearParam = new SqlParameter("@AcademicYearID", selectedYear);
                    SqlParameter engMatTypeParam = new SqlParameter("@EngMatType", engMatType);
                    SqlParameter searchTypeParam = new SqlParameter("@SearchType", "STUDENT");
                    SqlParameter searchCodeParam = new SqlParameter("@SearchCode", studentRef);

                    using (SqlCommand cmd = new SqlCommand(selectSP, conn))
                    {
                        cmd.CommandTimeout = _TimeoutSeconds;
                        cmd.CommandType = CommandType.StoredProcedure;

                        cmd.Parameters.Add(selectedYearParam);
                        cmd.Parameters.Add(engMatTypeParam);
                        cmd.Parameters.Add(searchTypeParam);
                        cmd.Parameters.Add(searchCodeParam);

                        SqlDataAdapter sda = new SqlDataAdapter(cmd);
                        DataSet ds = new DataSet();

                        sda.Fill(ds);  // populates dataset with results of search

                        // ResultCount equals the number of DTOs here because every row is copied.
                        result.ResultCount = ds.Tables[0].Rows.Count;

                        foreach (DataRow row in ds.Tables[0].Rows)
                        {
                            StudentDTO o = new StudentDTO();

                            o.CopyDataRowEM(row, selectedYear);

                            result.DTOlist.Add(o);
                        }

                        result.Success = true;
                    }

                }
            }
            catch (Exception ex)
            {
                // Exception generated catch block

                string exceptionErrorMsg = "SQL Error from " + thisRoutineName + " (" + selectSP + "): " + ex.Message;

                if (exceptionErrorMsg.ToUpper().Contains("TIMEOUT"))
                {
                    result.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    result.FriendlyMsg = "A SQL error has occured (" + thisRoutineName + ")";
                }

                // always log the error
                Trace.TraceErrorDAL(_SessionId, thisRoutineName, exceptionErrorMsg, _ConnectionString, ex, _UserName);

                result.ErrMsg = exceptionErrorMsg;
                result.ResultCount = 0;
                result.Success = false;

            }

            Trace.TraceTimeDifference(_SessionId, thisRoutineName, result, ticksStart, DateTime.Now.Ticks, "");

            return result;

        }

        /// <summary>
        /// Maps each row of the first result table with CopyDeltaRowVA, passing -1 as the second
        /// argument instead of the selected year, and returns every row without a cap. selectedYear
        /// and studentRef are sent as the usual STUDENT search parameters and also appear in the
        /// debug trace.
        /// </summary>
        public StudentListDTO OLD_LoadDeltaStudentsForStudentVA(string selectedYear, string studentRef)
        {

            string thisMethodName = StringUtils.ShortenFullNamespace(System.Reflection.MethodBase.GetCurrentMethod().Name);
            string thisRoutineName = _ClassName + "." + thisMethodName;
            long ticksStart = DateTime.Now.Ticks;

            StudentListDTO result = new StudentListDTO();

            if (string.IsNullOrEmpty(_ConnectionString))
            {
                result.FriendlyMsg = thisRoutineName + ": ConnectionString is Missing";
                result.ErrMsg = thisRoutineName + ": ConnectionString is Missing";
                result.Success = false;
                return result;
            }

            string selectSP = "";
            try
            {

                using (SqlConnection conn = new SqlConnection(_ConnectionString))
                {

                    SqlParameter selectedYearParam = new SqlParameter("@AcademicYearID", selectedYear);
                    SqlParameter searchTypeParam = new SqlParameter("@SearchType", "STUDENT");
                    SqlParameter searchCodeParam = new SqlParameter("@SearchCode", studentRef);

                    using (SqlCommand cmd = new SqlCommand(selectSP, conn))
                    {
                        cmd.CommandTimeout = _TimeoutSeconds;
                        cmd.CommandType = CommandType.StoredProcedure;

                        cmd.Parameters.Add(selectedYearParam);
                        cmd.Parameters.Add(searchTypeParam);
                        cmd.Parameters.Add(searchCodeParam);

                        SqlDataAdapter sda = new SqlDataAdapter(cmd);
                        DataSet ds = new DataSet();

                        sda.Fill(ds);  // populates dataset with results of search

                        result.ResultCount = ds.Tables[0].Rows.Count;

                        foreach (DataRow row in ds.Tables[0].Rows)
                        {
                            StudentDTO o = new StudentDTO();

                            o.CopyDeltaRowVA(row, -1);

                            result.DTOlist.Add(o);
                        }

                        result.Success = true;
                    }

                }
            }
            catch (Exception ex)
            {
                // Exception generated catch block

                string exceptionErrorMsg = "SQL Error from " + thisRoutineName + " (" + selectSP + "): " + ex.Message;

                if (exceptionErrorMsg.ToUpper().Contains("TIMEOUT"))
                {
                    result.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    result.FriendlyMsg = "A SQL error has occured (" + thisRoutineName + ")";
                }

                // always log the error
                Trace.TraceErrorDAL(_SessionId, thisRoutineName, exceptionErrorMsg, _ConnectionString, ex, _UserName);

                result.ErrMsg = exceptionErrorMsg;
                result.ResultCount = 0;
                result.Success = false;

            }

            string debug = "Year=" + selectedYear + " StudentRef=" + studentRef;
            Trace.TraceTimeDifference(_SessionId, thisRoutineName, result, ticksStart, DateTime.Now.Ticks, debug);

            return result;

        }

        #endregion

        #region Qualifications

        public StudentQualsListDTO LoadQualsForStudent(string productType, string selectedYear, string studentRef)
        {

            string thisMethodName = StringUtils.ShortenFullNamespace(System.Reflection.MethodBase.GetCurrentMethod().Name);
            string thisRoutineName = _ClassName + "." + thisMethodName;
            long ticksStart = DateTime.Now.Ticks;

            StudentQualsListDTO result = new StudentQualsListDTO();

            if (string.IsNullOrEmpty(_ConnectionString))
            {
                result.FriendlyMsg = thisRoutineName + ": ConnectionString is Missing";
                result.ErrMsg = thisRoutineName + ": ConnectionString is Missing";
                result.Success = false;
                return result;
            }

            bool isVA = false;
            string selectSP = "";
            // The comparison is case-insensitive, so "va" also selects the VA path and every other
            // value takes the EM path. A null productType throws NullReferenceException here,
            // before the try, so that exception reaches the caller.
            if(productType.ToUpper() == "VA")
            {
                isVA = true;
                selectSP = _SelectVAStudentQualsSP;
            }
            else
            {
                // For EM, the caller's year is replaced before the parameter is built, so the EM
                // procedure is always asked for ALL years.
                selectedYear = "ALL";
                selectSP = _SelectEMStudentQualsSP;
            }

            try
            {

                using (SqlConnection conn = new SqlConnection(_ConnectionString))
                {

                    SqlParameter selectedYearParam = new SqlParameter("@AcademicYearID", selectedYear);
                    // This parameter sends studentRef as @StudentRef.
                    SqlParameter estactVAIDParam = new SqlParameter("@StudentRef", studentRef);
                    SqlParameter engMatTypeParam = new SqlParameter("@EngMatType", productType );

                    using (SqlCommand cmd = new SqlCommand(selectSP, conn))
                    {
                        cmd.CommandTimeout = _TimeoutSeconds;
                        cmd.CommandType = CommandType.StoredProcedure;

                        cmd.Parameters.Add(selectedYearParam);
                        cmd.Parameters.Add(estactVAIDParam);
                        // @EngMatType is added only for EM. SQL Server rejects a call that
                        // supplies a parameter the procedure does not declare, so the VA procedure
                        // receives only the year and the student reference.
                        if (!isVA)
                        {
                            cmd.Parameters.Add(engMatTypeParam);
                        }

                        SqlDataAdapter sda = new SqlDataAdapter(cmd);
                        DataSet ds = new DataSet();

                        sda.Fill(ds);  // populates dataset with results of search

                        result.ResultCount = ds.Tables[0].Rows.Count;

                        foreach (DataRow row in ds.Tables[0].Rows)
                        {
                            StudentQualDTO o = new StudentQualDTO();

                            // ID must be non-NULL, because Convert.ToInt32 on DBNull throws
                            // InvalidCastException and that fails the whole call through the
                            // catch.
                            o.ID = Convert.ToInt32(row["ID"]);
                            o.StudentRef = studentRef;
                            // EngMatType is set to productType as the caller spelled it, on VA
                            // rows as well as EM rows.
                            o.EngMatType = productType;


                            // AcademicYearID is optional in the result: if the procedure returns
                            // that column, its value is used; otherwise the year sent to the
                            // procedure is used, which on the EM path is ALL.
                            if (row.Table.Columns.Contains("AcademicYearID"))
                            {
                                o.AcademicYearID = Convert.ToString(row["AcademicYearID"]);
                            }
                            else
                            {
                                o.AcademicYearID = selectedYear;
                            }

                            // Text fields start as empty strings and are overwritten only for
                            // non-DBNull values, so a NULL column reaches the DTO as an empty
                            // string rather than null.
                            o.EntrylearningAimRef = "";
                            if (!Convert.IsDBNull(row["EntrylearningAimRef"])) { o.EntrylearningAimRef = Convert.ToString(row["EntrylearningAimRef"]); }

                            o.Title = "";
                            if (!Convert.IsDBNull(row["Title"])) { o.Title = Convert.ToString(row["Title"]); }

                            o.Grade = "";
                            if (!Convert.IsDBNull(row["Grade"])) { o.Grade = Convert.ToString(row["Grade"]); }


                            // DateAwarded has no default assignment here, so a NULL date leaves
                            // whatever value a new StudentQualDTO starts with.
                            if (!Convert.IsDBNull(row["DateAwarded"])) { o.DateAwarded = Convert.ToDateTime(row["DateAwarded"]); }


                            if (isVA)
                            {
                                // StudentID is read without a NULL guard on the VA path, so the VA
                                // procedure must return a non-NULL StudentID on every row or the
                                // call fails.
                                o.StudentID = Convert.ToInt32(row["StudentID"]);

                                o.Points = "";
                                // Numeric columns go through Convert.ToDecimal and then ToString
                                // under the current culture, so 12.5 prints as "12,5" under a
                                // culture that uses a comma as the decimal separator.
                                if (!Convert.IsDBNull(row["Points"])) { o.Points =  Convert.ToDecimal(row["Points"]).ToString(); }

                                o.Pointsfrom1718 = "";
                                if (!Convert.IsDBNull(row["Pointsfrom1718"])) { o.Pointsfrom1718 = Convert.ToDecimal(row["Pointsfrom1718"]).ToString(); }

                                o.Size = "";
                                if (!Convert.IsDBNull(row["Size"])) { o.Size = Convert.ToDecimal(row["Size"]).ToString();   }

                                o.LearningAimType = "";
                                if (!Convert.IsDBNull(row["LearningAimType"])) { o.LearningAimType = Convert.ToString(row["LearningAimType"]); }

                                o.IsGCSE = false;
                                if (!Convert.IsDBNull(row["IsGCSE"])) { o.IsGCSE = Convert.ToBoolean(row["IsGCSE"]); }

                                o.IsQualTypeMapped = false;
                                // The mapping flags are read as text rather than bits: only "YES"
                                // in any letter case gives true, so "yes" is true while "Y", "1"
                                // or "TRUE" give false.
                                if (!Convert.IsDBNull(row["IsQualTypeMapped"])) { o.IsQualTypeMapped = (Convert.ToString(row["IsQualTypeMapped"]).ToUpper() == "YES"); }

                                o.IsGradeMapped = false;
                                if (!Convert.IsDBNull(row["IsGradeMapped"])) { o.IsGradeMapped = (Convert.ToString(row["IsGradeMapped"]).ToUpper() == "YES"); }
                            }
                            else
                            {
                                // EM rows read only MappedGrade and CappedPoints beyond the shared
                                // columns; the VA-only fields keep their DTO defaults.
                                o.MappedGrade = "";
                                if (!Convert.IsDBNull(row["MappedGrade"])) { o.MappedGrade = Convert.ToString(row["MappedGrade"]); }
                            
                                o.CappedPoints = "";
                                if (!Convert.IsDBNull(row["CappedPoints"])) { o.CappedPoints = Convert.ToDecimal(row["CappedPoints"]).ToString(); }

                            }

                            result.DTOlist.Add(o);
                        }

                        result.Success = true;
                    }

                }
            }
            catch (Exception ex)
            {
                // Exception generated catch block

                string exceptionErrorMsg = "SQL Error from " + thisRoutineName + " (" + selectSP + "): " + ex.Message;

                if (exceptionErrorMsg.ToUpper().Contains("TIMEOUT"))
                {
                    result.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    result.FriendlyMsg = "A SQL error has occured (" + thisRoutineName + ")";
                }

                // always log the error
                Trace.TraceErrorDAL(_SessionId, thisRoutineName, exceptionErrorMsg, _ConnectionString, ex, _UserName);

                result.ErrMsg = exceptionErrorMsg;
                result.ResultCount = 0;
                result.Success = false;

            }

            // Timing is traced with empty debug text, on both the success and failure paths.
            Trace.TraceTimeDifference(_SessionId, thisRoutineName, result, ticksStart, DateTime.Now.Ticks, "");

            return result;

        }

        #endregion

        #region VA Completion Attainment

        public CompAttainListDTO LoadCompletionAttainmentForID(string selectedYear, int estactVAID)
        {

            string thisMethodName = StringUtils.ShortenFullNamespace(System.Reflection.MethodBase.GetCurrentMethod().Name);
            string thisRoutineName = _ClassName + "." + thisMethodName;
            long ticksStart = DateTime.Now.Ticks;

            CompAttainListDTO result = new CompAttainListDTO();

            if (string.IsNullOrEmpty(_ConnectionString))
            {
                result.FriendlyMsg = thisRoutineName + ": ConnectionString is Missing";
                result.ErrMsg = thisRoutineName + ": ConnectionString is Missing";
                result.Success = false;
                return result;
            }


            string selectSP =  _SelectCompletionAttainmentSP;
            try
            {

                using (SqlConnection conn = new SqlConnection(_ConnectionString))
                {

                    SqlParameter estactVAIDParam = new SqlParameter("@ID", estactVAID);

                    using (SqlCommand cmd = new SqlCommand(selectSP, conn))
                    {
                        cmd.CommandTimeout = _TimeoutSeconds;
                        cmd.CommandType = CommandType.StoredProcedure;

                        cmd.Parameters.Add(estactVAIDParam);

                        SqlDataAdapter sda = new SqlDataAdapter(cmd);
                        DataSet ds = new DataSet();

                        sda.Fill(ds);  // populates dataset with results of search

                        result.ResultCount = ds.Tables[0].Rows.Count;

                        foreach (DataRow row in ds.Tables[0].Rows)
                        {
                            CompAttainDTO o = new CompAttainDTO();

                            // Each DTO takes the requested ID instead of a value from the row, so
                            // every entry in the list carries the same ID.
                            o.ID = estactVAID;

                            o.MostRecentNationalDataYear = "";
                            // The year, code, name, size-equivalence and grade columns are copied
                            // with Convert.ToString. Size and AvgPoints go through decimal first,
                            // so they print in the current culture's number format.
                            if (!Convert.IsDBNull(row["MostRecentNationalDataYear"])) { o.MostRecentNationalDataYear = Convert.ToString(row["MostRecentNationalDataYear"]); }

                            o.AcademicYearID = "";
                            if (!Convert.IsDBNull(row["AcademicYearID"])) { o.AcademicYearID = Convert.ToString(row["AcademicYearID"]); }

                            o.CA_QualificationCode = "";
                            if (!Convert.IsDBNull(row["CA_QualificationCode"])) { o.CA_QualificationCode = Convert.ToString(row["CA_QualificationCode"]); }

                            o.QualificationCodeName = "";
                            if (!Convert.IsDBNull(row["QualificationCodeName"])) { o.QualificationCodeName = Convert.ToString(row["QualificationCodeName"]); }

                            o.SizeEquivalence = "";
                            if (!Convert.IsDBNull(row["SizeEquivalence"])) { o.SizeEquivalence = Convert.ToString(row["SizeEquivalence"]); }

                            o.AvgGrade = "";
                            if (!Convert.IsDBNull(row["AvgGrade"])) { o.AvgGrade = Convert.ToString(row["AvgGrade"]); }

                            o.Size = "";
                            if (!Convert.IsDBNull(row["Size"])) { o.Size = Convert.ToDecimal(row["Size"]).ToString(); }

                            o.AvgPoints = "";
                            if (!Convert.IsDBNull(row["AvgPoints"])) { o.AvgPoints = Convert.ToDecimal(row["AvgPoints"]).ToString(); }

                            result.DTOlist.Add(o);
                        }

                        result.Success = true;
                    }

                }
            }
            catch (Exception ex)
            {
                // Exception generated catch block

                string exceptionErrorMsg = "SQL Error from " + thisRoutineName + " (" + selectSP + "): " + ex.Message;

                if (exceptionErrorMsg.ToUpper().Contains("TIMEOUT"))
                {
                    result.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    result.FriendlyMsg = "A SQL error has occured (" + thisRoutineName + ")";
                }

                // always log the error
                Trace.TraceErrorDAL(_SessionId, thisRoutineName, exceptionErrorMsg, _ConnectionString, ex, _UserName);

                result.ErrMsg = exceptionErrorMsg;
                result.ResultCount = 0;
                result.Success = false;

            }

            Trace.TraceTimeDifference(_SessionId, thisRoutineName, result, ticksStart, DateTime.Now.Ticks, "");

            return result;

        }

        #endregion

        #region VA Chart data

        /// <summary>
        /// Returns the years available for one record ID as YearDTOs, each carrying the row's own
        /// ID, academic year and most recent national data year.
        /// </summary>
        public YearListDTO LoadRangeOfYearsForID(string selectedYear, int estactVAID)
        {

            string thisMethodName = StringUtils.ShortenFullNamespace(System.Reflection.MethodBase.GetCurrentMethod().Name);
            string thisRoutineName = _ClassName + "." + thisMethodName;
            long ticksStart = DateTime.Now.Ticks;

            YearListDTO result = new YearListDTO();

            if (string.IsNullOrEmpty(_ConnectionString))
            {
                result.FriendlyMsg = thisRoutineName + ": ConnectionString is Missing";
                result.ErrMsg = thisRoutineName + ": ConnectionString is Missing";
                result.Success = false;
                return result;
            }

            string selectSP = _SelectRangeOfYearsSP;
            try
            {

                using (SqlConnection conn = new SqlConnection(_ConnectionString))
                {

                    SqlParameter estactVAIDParam = new SqlParameter("@ID", estactVAID);

                    using (SqlCommand cmd = new SqlCommand(selectSP, conn))
                    {
                        cmd.CommandTimeout = _TimeoutSeconds;
                        cmd.CommandType = CommandType.StoredProcedure;

                        cmd.Parameters.Add(estactVAIDParam);

                        SqlDataAdapter sda = new SqlDataAdapter(cmd);
                        DataSet ds = new DataSet();

                        sda.Fill(ds);  // populates dataset with results of search

                        result.ResultCount = ds.Tables[0].Rows.Count;

                        foreach (DataRow row in ds.Tables[0].Rows)
                        {
                            YearDTO o = new YearDTO();

                            // -1 marks a row whose ID column is NULL; the two text fields use
                            // empty strings for the same case.
                            o.ID = -1;
                            if (!Convert.IsDBNull(row["ID"])) { o.ID = Convert.ToInt32(row["ID"]); }

                            o.AcademicYearID = "";
                            if (!Convert.IsDBNull(row["AcademicYearID"])) { o.AcademicYearID = Convert.ToString(row["AcademicYearID"]); }

                            o.MostRecentNationalDataYear = "";
                            if (!Convert.IsDBNull(row["MostRecentNationalDataYear"])) { o.MostRecentNationalDataYear = Convert.ToString(row["MostRecentNationalDataYear"]); }

                            result.DTOlist.Add(o);
                        }

                        result.Success = true;
                    }

                }
            }
            catch (Exception ex)
            {
                // Exception generated catch block

                string exceptionErrorMsg = "SQL Error from " + thisRoutineName + " (" + selectSP + "): " + ex.Message;

                if (exceptionErrorMsg.ToUpper().Contains("TIMEOUT"))
                {
                    result.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    result.FriendlyMsg = "A SQL error has occured (" + thisRoutineName + ")";
                }

                // always log the error
                Trace.TraceErrorDAL(_SessionId, thisRoutineName, exceptionErrorMsg, _ConnectionString, ex, _UserName);

                result.ErrMsg = exceptionErrorMsg;
                result.ResultCount = 0;
                result.Success = false;

            }

            Trace.TraceTimeDifference(_SessionId, thisRoutineName, result, ticksStart, DateTime.Now.Ticks, "");

            return result;

        }

        #endregion

        #region Enrolment UDF Fields


        /// <summary>
        /// Builds a name-to-text map of 26 user-defined enrolment, student and course fields for
        /// one ID and product type, using the first row only. Problems are reported inside the map
        /// rather than through a flag: a missing connection string returns an empty map, and an
        /// exception adds an ERROR entry holding the composed message. Callers tell "no row" (empty
        /// map) from failure by checking for the ERROR key.
        /// </summary>
        public Dictionary<string, string> LoadAllUDFForEnrolment(string prodType, int estactVAID)
        {

            string thisMethodName = StringUtils.ShortenFullNamespace(System.Reflection.MethodBase.GetCurrentMethod().Name);
            string thisRoutineName = _ClassName + "." + thisMethodName;
            long ticksStart = DateTime.Now.Ticks;

            Dictionary<string, string> result = new Dictionary<string, string>();

            if (string.IsNullOrEmpty(_ConnectionString))
            {
                return result;
            }

            string selectSP = _SelectEnrolmentUDFSP;
            try
            {

                using (SqlConnection conn = new SqlConnection(_ConnectionString))
                {

                    SqlParameter typeParam = new SqlParameter("@Type", prodType);
                    SqlParameter estactVAIDParam = new SqlParameter("@ID", estactVAID);

                    using (SqlCommand cmd = new SqlCommand(selectSP, conn))
                    {
                        cmd.CommandTimeout = _TimeoutSeconds;
                        cmd.CommandType = CommandType.StoredProcedure;

                        cmd.Parameters.Add(typeParam);
                        cmd.Parameters.Add(estactVAIDParam);

                        SqlDataAdapter sda = new SqlDataAdapter(cmd);
                        DataSet ds = new DataSet();

                        sda.Fill(ds);  // populates dataset with results of search

                        foreach (DataRow row in ds.Tables[0].Rows)
                        {
                            result.Add("EnrolmentUserDefinedString1", ConvertUDF( row["EnrolmentUserDefinedString1"]));
                            result.Add("EnrolmentUserDefinedString2", ConvertUDF( row["EnrolmentUserDefinedString2"]));
                            result.Add("EnrolmentUserDefinedString3", ConvertUDF( row["EnrolmentUserDefinedString3"]));
                            result.Add("EnrolmentUserDefinedString4", ConvertUDF( row["EnrolmentUserDefinedString4"]));
                            result.Add("EnrolmentUserDefinedString5", ConvertUDF( row["EnrolmentUserDefinedString5"]));
                            result.Add("EnrolmentUserDefinedString6", ConvertUDF( row["EnrolmentUserDefinedString6"]));
                            result.Add("EnrolmentUserDefinedString7", ConvertUDF( row["EnrolmentUserDefinedString7"]));
                            result.Add("EnrolmentUserDefinedString8", ConvertUDF( row["EnrolmentUserDefinedString8"]));
                            // The key keeps the column's mixed-case spelling
                            // "EnrolmentUSerDefinedNumber", and Dictionary lookups are
                            // case-sensitive by default, so callers must use this exact spelling.
                            result.Add("EnrolmentUSerDefinedNumber", ConvertUDF( row["EnrolmentUSerDefinedNumber"]));
                            result.Add("EnrolmentUserDefinedNumber2", ConvertUDF( row["EnrolmentUserDefinedNumber2"]));
                            // Date fields are converted by ConvertUDF with "DATE", which drops the
                            // time part and applies the shared date format; every other field uses
                            // plain string conversion.
                            result.Add("EnrolmentUserDefinedDate", ConvertUDF( row["EnrolmentUserDefinedDate"], "DATE"));

                            result.Add("StudentUserDefinedString1", ConvertUDF( row["StudentUserDefinedString1"]));
                            result.Add("StudentUserDefinedString2", ConvertUDF( row["StudentUserDefinedString2"]));
                            result.Add("StudentUserDefinedString3", ConvertUDF( row["StudentUserDefinedString3"]));
                            result.Add("StudentUserDefinedString4", ConvertUDF( row["StudentUserDefinedString4"]));
                            result.Add("StudentUserDefinedString5", ConvertUDF( row["StudentUserDefinedString5"]));
                            result.Add("StudentUserDefinedString6", ConvertUDF( row["StudentUserDefinedString6"]));
                            result.Add("StudentUserDefinedString7", ConvertUDF( row["StudentUserDefinedString7"]));
                            result.Add("StudentUserDefinedString8", ConvertUDF( row["StudentUserDefinedString8"]));
                            result.Add("StudentUserDefinedNumber", ConvertUDF( row["StudentUserDefinedNumber"]));
                            result.Add("StudentUserDefinedNumber2", ConvertUDF( row["StudentUserDefinedNumber2"]));
                            result.Add("StudentUserDefinedDate", ConvertUDF( row["StudentUserDefinedDate"], "DATE"));

                            result.Add("CourseUserDefinedString1", ConvertUDF( row["CourseUserDefinedString1"]));
                            result.Add("CourseUserDefinedString2", ConvertUDF( row["CourseUserDefinedString2"]));
                            result.Add("CourseUserDefinedString3", ConvertUDF( row["CourseUserDefinedString3"]));
                            result.Add("CourseUserDefinedString4", ConvertUDF( row["CourseUserDefinedString4"]));

                            // Only the first row is read, and stopping here also keeps
                            // Dictionary.Add from throwing on the duplicate keys a second row
                            // would produce.
                            break;

                        }
                    }

                }
            }
            catch (Exception ex)
            {
                // Exception generated catch block

                string exceptionErrorMsg = "SQL Error from " + thisRoutineName + " (" + selectSP + "): " + ex.Message;

                // If a column is missing partway through the row, the entries added before the
                // failure stay in the map next to ERROR, because the dictionary is not cleared.
                result.Add("ERROR", exceptionErrorMsg);

                // always log the error
                Trace.TraceErrorDAL(_SessionId, thisRoutineName, exceptionErrorMsg, _ConnectionString, ex, _UserName);

            }

            // A null result object is passed because this method returns a dictionary rather than
            // a result DTO.
            Trace.TraceTimeDifference(_SessionId, thisRoutineName, null, ticksStart, DateTime.Now.Ticks, "");

            return result;

        }

        #endregion

        #region VA Student Page Details

        /// <summary>
        /// Runs one procedure for a record ID and returns its scalar as decimal text, or a message
        /// string when something fails, so callers can tell the two apart only by content. A NULL
        /// scalar leaves an empty string. When the procedure returns no rows, ExecuteScalar yields
        /// null, which is not DBNull, and Convert.ToDecimal(null) returns 0, so the result is "0".
        /// </summary>
        public string LoadQOEPointsForOGPlusNationalDataGraph( int estactVAID)
        {

            string thisMethodName = StringUtils.ShortenFullNamespace(System.Reflection.MethodBase.GetCurrentMethod().Name);
            string thisRoutineName = _ClassName + "." + thisMethodName;

            string result = "";

            if (string.IsNullOrEmpty(_ConnectionString))
            {
                result = thisRoutineName + ": ConnectionString is Missing";
                return result;
            }

            string selectSP = _SelectQOEPointsForOGPlusNationalDataGraphSP;
            try
            {

                using (SqlConnection conn = new SqlConnection(_ConnectionString))
                {
                    // ExecuteScalar, unlike SqlDataAdapter.Fill, needs an open connection, so the
                    // connection is opened explicitly here.
                    conn.Open();

                    SqlParameter estactVAIDParam = new SqlParameter("@ID", estactVAID);

                    using (SqlCommand cmd = new SqlCommand(selectSP, conn))
                    {
                        cmd.CommandTimeout = _TimeoutSeconds;
                        cmd.CommandType = CommandType.StoredProcedure;

                        cmd.Parameters.Add(estactVAIDParam);

                        var scalarResult = cmd.ExecuteScalar();

                        // DBNull here means the procedure returned a row whose first column is
                        // NULL; that case leaves result as an empty string.
                        if (!Convert.IsDBNull(scalarResult))
                        {
                            result = Convert.ToDecimal(scalarResult).ToString();
                        }

                    }

                }
            }
            catch (Exception ex)
            {
                // Exception generated catch block

                string exceptionErrorMsg = "SQL Error from " + thisRoutineName + " (" + selectSP + "): " + ex.Message;

                if (exceptionErrorMsg.ToUpper().Contains("TIMEOUT"))
                {
                    result = "The SQL Operation Timed out";
                }
                else
                {
                    result = "A SQL error has occured (" + thisRoutineName + ")";
                }

                // always log the error
                Trace.TraceErrorDAL(_SessionId, thisRoutineName, exceptionErrorMsg, _ConnectionString, ex, _UserName);


            }

            return result;

        }

        /// <summary>
        /// Sends a record ID, the selected year and a QOE points value to the calculation procedure
        /// and returns its scalar as decimal text. Errors come back as message text in the same
        /// string, and this method writes no timing trace.
        /// </summary>
        public string CalcActualQOEPoints(int estactVAID, string yearSelected, decimal QOEpoints)
        {

            string thisMethodName = StringUtils.ShortenFullNamespace(System.Reflection.MethodBase.GetCurrentMethod().Name);
            string thisRoutineName = _ClassName + "." + thisMethodName;

            string result = "";

            if (string.IsNullOrEmpty(_ConnectionString))
            {
                result = thisRoutineName + ": ConnectionString is Missing";
                return result;
            }

            string selectSP = _SelectCalcActualQOEPointsSP;
            try
            {

                using (SqlConnection conn = new SqlConnection(_ConnectionString))
                {
                    conn.Open();

                    // These names must match the procedure's declared parameters exactly; they
                    // differ from the @ID and @AcademicYearID names used by the other procedures
                    // in this class.
                    string estactVAIDParamName = "@EstactVAID";
                    string selectedYearParamName = "@SelectedDropDownAcYr";
                    string qoePointsParamName = "@QOEPoints";

                    SqlParameter estactVAIDParam = new SqlParameter(estactVAIDParamName, estactVAID);
                    SqlParameter selectedYearParam = new SqlParameter(selectedYearParamName,  yearSelected);
                    // QOEpoints is a C# decimal, so SqlParameter infers a decimal SQL type from
                    // the value.
                    SqlParameter qoePointsParam = new SqlParameter(qoePointsParamName, QOEpoints);

                    using (SqlCommand cmd = new SqlCommand(selectSP, conn))
                    {
                        cmd.CommandTimeout = _TimeoutSeconds;
                        cmd.CommandType = CommandType.StoredProcedure;

                        cmd.Parameters.Add(estactVAIDParam);
                        cmd.Parameters.Add(selectedYearParam);
                        cmd.Parameters.Add(qoePointsParam);

                        var scalarResult = cmd.ExecuteScalar();

                        // A null scalar, meaning no rows, leaves the empty string; any other value
                        // goes through Convert.ToDecimal, so the procedure is expected to return a
                        // numeric first column.
                        if (scalarResult != null)
                        {
                            result = Convert.ToDecimal(scalarResult).ToString();
                        }

                    }

                }
            }
            catch (Exception ex)
            {
                // Exception generated catch block

                string exceptionErrorMsg = "SQL Error from " + thisRoutineName + " (" + selectSP + "): " + ex.Message;

                if (exceptionErrorMsg.ToUpper().Contains("TIMEOUT"))
                {
                    result = "The SQL Operation Timed out";
                }
                else
                {
                    result = "A SQL error has occured (" + thisRoutineName + ")";
                }

                // always log the error
                Trace.TraceErrorDAL(_SessionId, thisRoutineName, exceptionErrorMsg, _ConnectionString, ex, _UserName);


            }

            return result;

        }

        #endregion

        #region VA Graph

        /// <summary>
        /// Loads X/Y points for the national chart of one record and year, turning each row into a
        /// ChartDataDTO in the order the procedure returns them. A NULL coordinate becomes 0, so
        /// that point is plotted on the axis rather than dropped.
        /// </summary>
        public ChartDataListDTO LoadNationalChartData(string selectedYear, int estactVAID)
        {

            string thisMethodName = StringUtils.ShortenFullNamespace(System.Reflection.MethodBase.GetCurrentMethod().Name);
            string thisRoutineName = _ClassName + "." + thisMethodName;
            long ticksStart = DateTime.Now.Ticks;

            ChartDataListDTO result = new ChartDataListDTO();

            if (string.IsNullOrEmpty(_ConnectionString))
            {
                result.FriendlyMsg = thisRoutineName + ": ConnectionString is Missing";
                result.ErrMsg = thisRoutineName + ": ConnectionString is Missing";
                result.Success = false;
                return result;
            }

            string selectSP = _SelectNationalChartDataSP;
            try
            {

                using (SqlConnection conn = new SqlConnection(_ConnectionString))
                {

                    // This procedure takes the year as @SelectedAcademicYearID, not
                    // @AcademicYearID.
                    SqlParameter selectedYearParam = new SqlParameter("@SelectedAcademicYearID", selectedYear);
                    SqlParameter estactVAIDParam = new SqlParameter("@ID", estactVAID);

                    using (SqlCommand cmd = new SqlCommand(selectSP, conn))
                    {
                        cmd.CommandTimeout = _TimeoutSeconds;
                        cmd.CommandType = CommandType.StoredProcedure;

                        cmd.Parameters.Add(selectedYearParam);
                        cmd.Parameters.Add(estactVAIDParam);

                        SqlDataAdapter sda = new SqlDataAdapter(cmd);
                        DataSet ds = new DataSet();

                        sda.Fill(ds);  // populates dataset with results of search

                        result.ResultCount = ds.Tables[0].Rows.Count;

                        foreach (DataRow row in ds.Tables[0].Rows)
                        {
                            ChartDataDTO o = new ChartDataDTO();

                            o.XValue = 0;
                            if (!Convert.IsDBNull(row["XValue"])) { o.XValue = Convert.ToDecimal (row["XValue"]); }

                            o.YValue = 0;
                            if (!Convert.IsDBNull(row["YValue"])) { o.YValue = Convert.ToDecimal(row["YValue"]); }

                            result.DTOlist.Add(o);

                        }

                        result.Success = true;
                    }

                }
            }
            catch (Exception ex)
            {
                // Exception generated catch block

                string exceptionErrorMsg = "SQL Error from " + thisRoutineName + " (" + selectSP + "): " + ex.Message;

                if (exceptionErrorMsg.ToUpper().Contains("TIMEOUT"))
                {
                    result.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    result.FriendlyMsg = "A SQL error has occured (" + thisRoutineName + ")";
                }

                // always log the error
                Trace.TraceErrorDAL(_SessionId, thisRoutineName, exceptionErrorMsg, _ConnectionString, ex, _UserName);

                result.ErrMsg = exceptionErrorMsg;
                result.ResultCount = 0;
                result.Success = false;

            }

            Trace.TraceTimeDifference(_SessionId, thisRoutineName, result, ticksStart, DateTime.Now.Ticks, "");

            return result;

        }


        #endregion


        #region Get Values for StudentUserDefined Fields

        /// <summary>
        /// Returns one student's value for a caller-named user-defined column and year, searching
        /// EstActVA in the first half of the UNION and EngMat_Enrolment_InYear in the second. The
        /// result is trimmed text, an empty string when neither table holds a non-blank value, or
        /// "Error: " followed by the exception message on failure. A missing connection string is
        /// not checked up front; it surfaces as an exception when the connection opens, and the
        /// catch handles it.
        /// </summary>
        public string GetStudentUserDefinedValue(string selectedYear, string studentRef, string fieldName)
        {

            string thisMethodName = StringUtils.ShortenFullNamespace(System.Reflection.MethodBase.GetCurrentMethod().Name);
            string thisRoutineName = _ClassName + "." + thisMethodName;
            long ticksStart = DateTime.Now.Ticks;

            string result = "";

            string selectQuery = _SelectStudentUserDefinedStringSQL;
            // The placeholder appears in both SELECT lists and both WHERE clauses, and
            // string.Replace substitutes every occurrence.
            if (selectQuery.Contains("{StudentUserDefinedString}"))
            {
                // The field name is quoted as a SQL Server identifier: it is wrapped in brackets
                // and each "]" is doubled, so "a]b" becomes "[a]]b]" and cannot end the identifier
                // early. A null fieldName becomes "[]", which the server rejects as an empty name,
                // and the catch reports that error.
                string safeFieldName = "[" + (fieldName ?? "").Replace("]", "]]") + "]";
                selectQuery = selectQuery.Replace("{StudentUserDefinedString}", safeFieldName);
            }

            try
            {

                using (SqlConnection conn = new SqlConnection(_ConnectionString))
                {
                    conn.Open();

                    string selectedYearParamName = "@AcademicYearID";
                    string studentRefParamName = "@StudentRef";
                    SqlParameter selectedYearParam = new SqlParameter(selectedYearParamName, selectedYear);
                    SqlParameter studentRefParam = new SqlParameter(studentRefParamName, studentRef);

                    using (SqlCommand cmd = new SqlCommand(selectQuery, conn))
                    {
                        cmd.CommandTimeout = _TimeoutSeconds;
                        cmd.CommandType = CommandType.Text;

                        cmd.Parameters.Add(selectedYearParam);
                        cmd.Parameters.Add(studentRefParam);

                        // When both halves of the UNION return a value, ExecuteScalar takes
                        // whichever row the server sends first, and without ORDER BY which table
                        // wins is not fixed.
                        var scalarResult = cmd.ExecuteScalar();

                        // A null scalar means no row at all and leaves the empty string; the
                        // query's IsNull and != '' filters already keep NULL and blank values out.
                        if (scalarResult != null)
                        {
                            result = Convert.ToString(scalarResult).Trim();
                        }

                    }

                }
            }
            catch (Exception ex)
            {
                // Exception generated catch block
                result = "Error: " + ex.Message;

                // The logged message includes the full query text with the substituted column
                // name, and an empty session id is passed to the trace.
                string exceptionErrorMsg = "SQL Error from " + thisRoutineName + " (" + selectQuery + "): " + ex.Message;

                // always log the error
                Trace.TraceErrorDAL("", thisRoutineName, exceptionErrorMsg, _ConnectionString, ex, _UserName);

            }

            return result;


        }

        #endregion

        #region indicators for student

        /// <summary>
        /// Reads five YES/NO indicator columns for one student and year from the first returned
        /// row, setting each flag only when its column is not NULL. Zero rows give Success false
        /// with a not-found message; on an exception, both messages carry "Error: " followed by the
        /// exception text.
        /// </summary>
        public StudentIndDTO GetStudentIndicators(string selectedYear, string studentRef)
        {
            string thisMethodName = StringUtils.ShortenFullNamespace(System.Reflection.MethodBase.GetCurrentMethod().Name);
            string thisRoutineName = _ClassName + "." + thisMethodName;
            long ticksStart = DateTime.Now.Ticks;

            StudentIndDTO result = new StudentIndDTO();

            // StudentRef is set before the query so the DTO identifies the student even when the
            // call fails.
            result.StudentRef = studentRef;

            string selectSP = _SelectStudentIndSP;
            try
            {

                using (SqlConnection conn = new SqlConnection(_ConnectionString))
                {

                    SqlParameter selectedYearParam = new SqlParameter("@AcademicYearID", selectedYear);
                    SqlParameter estactVAIDParam = new SqlParameter("@StudentRef", studentRef);

                    using (SqlCommand cmd = new SqlCommand(selectSP, conn))
                    {
                        cmd.CommandTimeout = _TimeoutSeconds;
                        cmd.CommandType = CommandType.StoredProcedure;

                        cmd.Parameters.Add(selectedYearParam);
                        cmd.Parameters.Add(estactVAIDParam);

                        SqlDataAdapter sda = new SqlDataAdapter(cmd);
                        DataSet ds = new DataSet();

                        sda.Fill(ds);  // populates dataset with results of search
                        
                        if(ds.Tables[0].Rows.Count>0)
                        {
                            foreach (DataRow row in ds.Tables[0].Rows)
                            {
                                // Each flag is true only for "YES" in any case; other text sets it
                                // false, and NULL leaves the flag at its DTO default.
                                if (!Convert.IsDBNull(row["StudentInd"])) { result.StudentInd = (row["StudentInd"].ToString().ToUpper() == "YES");  }
                                if (!Convert.IsDBNull(row["DeltaInd"])) { result.DeltaInd = (row["DeltaInd"].ToString().ToUpper() == "YES"); }
                                if (!Convert.IsDBNull(row["EnglishInd"])) { result.EnglishInd = (row["EnglishInd"].ToString().ToUpper() == "YES"); }
                                if (!Convert.IsDBNull(row["MathsInd"])) { result.MathsInd = (row["MathsInd"].ToString().ToUpper() == "YES"); }
                                if (!Convert.IsDBNull(row["VAInd"])) { result.VAInd = (row["VAInd"].ToString().ToUpper() == "YES"); }
                                // The loop only serves to reach the first row; break stops after
                                // it, so any extra rows are ignored.
                                break;
                            }
                            result.Success = true;
                        }
                        else
                        {
                            result.Success = false;
                            // Chained assignment puts the same not-found text in FriendlyMsg and
                            // ErrMsg.
                            result.FriendlyMsg = result.ErrMsg = "StudentRef (" + studentRef + ") not found";
                        }


                    }

                }
            }
            catch (Exception ex)
            {
                // Exception generated catch block
                result.FriendlyMsg = result.ErrMsg = "Error: " + ex.Message;

                string exceptionErrorMsg = "SQL Error from " + thisRoutineName + " (" + selectSP + "): " + ex.Message;

                // always log the error
                Trace.TraceErrorDAL("", thisRoutineName, exceptionErrorMsg, _ConnectionString, ex, _UserName);

            }

            return result;

        }

        #endregion

        #region EngMat 


        /// <summary>
        /// Looks up the OGP student ID for an enrolment ID with an inline parameterised query. It
        /// returns the ID; 0 when no enrolment row matches, because ExecuteScalar then returns
        /// null; or -1 when any exception is caught. Convert.ToInt32 on a NULL OGP_StudentID
        /// throws, so that case also returns -1.
        /// </summary>
        public int GetOGPStudentID(int enrolmentID)
        {

            string thisMethodName = StringUtils.ShortenFullNamespace(System.Reflection.MethodBase.GetCurrentMethod().Name);
            string thisRoutineName = _ClassName + "." + thisMethodName;

            int result = 0;

            string selectQuery = _SelectOGPStudentIDSQL;
            

            try
            {

                using (SqlConnection conn = new SqlConnection(_ConnectionString))
                {
                    conn.Open();

                    string selectedIDParamName = "@EnrolmentID";
                    SqlParameter typeParam = new SqlParameter(selectedIDParamName, enrolmentID);
                    
                    using (SqlCommand cmd = new SqlCommand(selectQuery, conn))
                    {
                        cmd.CommandTimeout = _TimeoutSeconds;
                        cmd.CommandType = CommandType.Text;

                        cmd.Parameters.Add(typeParam);

                        var scalarResult = cmd.ExecuteScalar();

                        if (scalarResult != null)
                        {
                            result = Convert.ToInt32(scalarResult);
                        }

                    }

                }
            }
            catch (Exception ex)
            {
                // -1 is the failure result, distinct from 0 for no matching row, so callers must
                // handle both before using the value as an ID.
                result = -1;

                // Exception generated catch block

                string exceptionErrorMsg = "SQL Error from " + thisRoutineName + " (" + selectQuery + "): " + ex.Message;

                // always log the error
                Trace.TraceErrorDAL(_SessionId, thisRoutineName, exceptionErrorMsg, _ConnectionString, ex, _UserName);

            }

            return result;

        }


        #endregion
        #region utilities

        /// <summary>
        /// Converts one UDF cell to display text. DBNull becomes an empty string; "DATE" values are
        /// cut to their date part and formatted with DateExtensions.GetOnegradeDateFormat();
        /// everything else uses Convert.ToString under the current culture. valueType is compared
        /// case-sensitively, so "date" falls through to the plain conversion.
        /// </summary>
        private string ConvertUDF(object rowValue, string valueType = "")
        {
            string result = "";

            if (!Convert.IsDBNull(rowValue)) {

                if (valueType == "DATE")
                {
                    string OnegradeDateFormat = DateExtensions.GetOnegradeDateFormat();
                    // Convert.ToDateTime accepts a DateTime cell as it is. A string cell is parsed
                    // under the current culture and throws FormatException if it is not a date,
                    // and the caller's catch turns that into an ERROR entry.
                    DateTime rowdate = Convert.ToDateTime(rowValue);
                    // Dropping the time first means a value of 14:30 on a given day formats the
                    // same as midnight on that day, even if the format string contains time
                    // fields.
                    rowdate = rowdate.Date;
                    result = rowdate.ToString(OnegradeDateFormat);
                }

                else { result = Convert.ToString(rowValue); }

            }

            return result;
        }

        #endregion


    }


}
