using System;
using System.Data;
using System.Data.SqlClient;
using System.Linq;
using System.Reflection;
using TC.DAL.DataMGT.DTO;
using TC.DAL.Extensions;
using TC.DAL.Utils;

namespace TC.DAL.DataMGT
{
    /// <summary>
    /// Data manager for the skills tables. Each instance is tied to one session through the BaseMGR
    /// constructor and can serve any number of calls, since each method opens and disposes its own
    /// connection.
    /// </summary>
    public class SkillsQuestionsMGR : BaseMGR
    {
        /// <summary>
        /// Computed once when the type is initialised. A StackFrame created inside the static
        /// initializer reports the type's static constructor, whose DeclaringType is this class, so
        /// the full type name goes to StringUtils.ShortenFullNamespace and becomes the prefix of
        /// every traceKey.
        /// </summary>
        private static string _ClassName = StringUtils.ShortenFullNamespace((new System.Diagnostics.StackFrame()).GetMethod().DeclaringType.FullName);

        // Stored Procedures
        private static string _SelectSkillsAnswersSP = "sp_WebPlus_SkillsAnswers_Select";
        /// <summary>
        /// These names are used with CommandType.StoredProcedure, so each is sent as the name of a
        /// procedure to execute rather than as SQL text.
        /// </summary>
        private static string _SelectSkillsCourseAnswersSP = "sp_WebPlus_SkillsCourseAnswers_Select";
        private static string _SelectSkillsPeriodsSP = "sp_WebPlus_SkillsPeriods_Select";
        private static string _SelectSkillsStudentQuestionsSP = "sp_Webplus_SkillsStudentQuestions_Select";
        private static string _SelectSkillsStudentCourseQuestionsSP = "sp_WebPlus_SkillsStudentCourseQuestions_Select";
        /// <summary>
        /// UpdateQuestionAnswer chooses between this procedure and the next one by its
        /// isCourseAnswer flag, and sends the same eight parameters to either.
        /// </summary>
        private static string _UpdateSkillsAnswerSP = "sp_WebPlus_SkillsStudentAnswer_Update";
        private static string _UpdateSkillsCourseAnswerSP = "sp_WebPlus_SkillsCourseStudentAnswer_Update";
        private static string _UpdateSkillsDeltaSP = "sp_WebPlus_Delta_Update_Skills";
        private static string _SKillsCourseQuestionsCopySP = "sp_WebPlus_DataRollover_SKillsCourseQuestions_Copy";

        // SQL
        private static string _SkillsQuestionsNonObsoleteSQL = "SELECT * FROM SkillsQuestion WHERE IsObsolete = 0 ORDER BY OrderBy"; 
        /// <summary>
        /// Sorting on IsObsolete first puts active questions (0) ahead of obsolete ones, each group
        /// in OrderBy order; the query above filters on the flag instead of sorting by it.
        /// </summary>
        private static string _SkillsQuestionsAllSQL = "SELECT * FROM SkillsQuestion ORDER BY IsObsolete, OrderBy";


        /// <summary>
        /// Construction fails fast with a plain Exception when the connection string set up by
        /// BaseMGR is null or empty.
        /// </summary>
        public SkillsQuestionsMGR(TC.DALHelpers.MGRHelper.SessionParams sessionParams) : base(sessionParams)
        {
            if (string.IsNullOrEmpty(this._ConnectionString))
            {
                throw new Exception("Missing Connection String");
            }
        }

        /// <summary>
        /// Returns the answer options for one question from the non-course answers procedure. Each
        /// row becomes a SkillsAnswerDTO with a required ID; Description and IsObsolete default to
        /// "" and false when their columns are NULL.
        /// </summary>
        public SkillsAnswersListDTO LoadSkillsAnswers(int questionID)
        {
            // GetCurrentMethod().Name is already the bare method name; joined to the class prefix
            // it forms the traceKey used in trace entries and in every error message this method
            // builds.
            string methodName = StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
            string traceKey = _ClassName + "." + methodName;
            // DateTime ticks are 100-nanosecond units, so a call lasting a quarter of a second
            // gives the trace an end-minus-start difference of 2,500,000.
            long traceStart = DateTime.Now.Ticks;

            SkillsAnswersListDTO dtos = new SkillsAnswersListDTO();

            // The connection string is checked on every call as well as in the constructor;
            // returning here also skips the timing trace at the end of the method.
            if (string.IsNullOrEmpty(this._ConnectionString))
            {
                dtos.FriendlyMsg = traceKey + ": ConnectionString is Missing";
                dtos.ErrMsg = traceKey + ": ConnectionString is Missing";
                dtos.Success = false;
                return dtos;
            }

            // query is declared outside the try so that the catch block can name the procedure in
            // its error text.
            string query = _SelectSkillsAnswersSP;

            try
            {
                // The connection is never opened here: SqlDataAdapter.Fill opens a closed
                // connection itself and closes it again afterwards, and the using block disposes
                // it on every exit path.
                using (SqlConnection oSqlConnection = new SqlConnection(this._ConnectionString))
                {
                    // The question ID is sent as @QuestionID, and its SQL type is inferred from
                    // the int value.
                    SqlParameter parm = new SqlParameter("@QuestionID", questionID);

                    using (SqlCommand oSqlCommand = new SqlCommand(query, oSqlConnection))
                    {
                        // _TimeoutSeconds comes from BaseMGR. A command that runs longer throws,
                        // and the catch block recognises that case by the word TIMEOUT in the
                        // message.
                        oSqlCommand.CommandTimeout = _TimeoutSeconds;
                        oSqlCommand.CommandType = CommandType.StoredProcedure; 
                        oSqlCommand.Parameters.Add(parm);

                        SqlDataAdapter oSqlAdapter = new SqlDataAdapter(oSqlCommand);
                        DataSet ds = new DataSet();
                        // Fill loads every result set the procedure returns, but only Tables[0] is
                        // read. If the procedure returns no result set, indexing Tables[0] throws
                        // and the call is reported through the catch block as a SQL error.
                        oSqlAdapter.Fill(ds);

                        // ResultCount is taken from the raw table before any row is mapped.
                        dtos.ResultCount = ds.Tables[0].Rows.Count;
                        foreach (DataRow dr in ds.Tables[0].Rows)
                        {
                            SkillsAnswerDTO dto = new SkillsAnswerDTO();

                            // ID has no DBNull check. A NULL ID makes Convert.ToInt32 throw
                            // InvalidCastException, which ends the whole load in the catch block
                            // instead of skipping that row.
                            dto.ID = Convert.ToInt32(dr["ID"]);
                            dto.Description = "";
                            // Optional columns are given a default first and are overwritten only
                            // when the cell is not DBNull, so consumers see "" and false rather
                            // than database nulls.
                            if (!Convert.IsDBNull(dr["Description"]))
                            {
                                dto.Description = Convert.ToString(dr["Description"]);
                            }
                            dto.IsObsolete = false;
                            if (!Convert.IsDBNull(dr["IsObsolete"]))
                            {
                                dto.IsObsolete = Convert.ToBoolean(dr["IsObsolete"]);
                            }

                            dtos.DTOlist.Add(dto);
                        }
                        // Success is set only after every row has been mapped; a throw during
                        // mapping sends control to the catch block, which sets it false.
                        dtos.Success = true;
                    }
                }
            }
            catch (Exception ex)
            {
                // The error text combines the trace key, the procedure or SQL name and the
                // exception message. It goes to ErrMsg and the trace log, while FriendlyMsg
                // carries no exception detail.
                string error = "SQL Error from " + traceKey + " (" + query + "): " + ex.Message;

                // Timeouts are detected by a case-insensitive substring test on the combined text;
                // for example, a message containing "Timeout expired" selects the timed-out
                // message, and every other exception gets the generic one.
                if (error.ToUpper().Contains("TIMEOUT"))
                {
                    dtos.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    dtos.FriendlyMsg = "A SQL error has occured (" + traceKey + ")";
                }

                // TraceErrorDAL receives the session ID, trace key, error text, connection string,
                // the exception itself and the user name held by BaseMGR.
                Trace.TraceErrorDAL(this._SessionId, traceKey, error, this._ConnectionString, ex, this._UserName);

                dtos.ErrMsg = error;
                // On failure ResultCount is forced back to 0, so Success, not the count, is the
                // field that tells a failed load apart from an empty one.
                dtos.ResultCount = 0;
                dtos.Success = false;

            }

            string traceData = "";
            // The timing trace runs on both the success and the failure path and receives the DTO
            // as it will be returned; traceData is always empty here.
            Trace.TraceTimeDifference(this._SessionId, traceKey, dtos, traceStart, DateTime.Now.Ticks, traceData);

            return dtos;

        }

        public SkillsAnswersListDTO LoadSkillsCourseAnswers(int questionID)
        {
            string methodName = StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
            string traceKey = _ClassName + "." + methodName;
            long traceStart = DateTime.Now.Ticks;

            SkillsAnswersListDTO dtos = new SkillsAnswersListDTO();

            if (string.IsNullOrEmpty(this._ConnectionString))
            {
                dtos.FriendlyMsg = traceKey + ": ConnectionString is Missing";
                dtos.ErrMsg = traceKey + ": ConnectionString is Missing";
                dtos.Success = false;
                return dtos;
            }

            // Only the procedure name differs from LoadSkillsAnswers; the connection, timeout, row
            // mapping and error handling are the same.
            string query = _SelectSkillsCourseAnswersSP;

            try
            {
                using (SqlConnection oSqlConnection = new SqlConnection(this._ConnectionString))
                {
                    SqlParameter parm = new SqlParameter("@QuestionID", questionID);

                    using (SqlCommand oSqlCommand = new SqlCommand(query, oSqlConnection))
                    {
                        oSqlCommand.CommandTimeout = _TimeoutSeconds;
                        oSqlCommand.CommandType = CommandType.StoredProcedure;
                        oSqlCommand.Parameters.Add(parm);

                        SqlDataAdapter oSqlAdapter = new SqlDataAdapter(oSqlCommand);
                        DataSet ds = new DataSet();
                        oSqlAdapter.Fill(ds);

                        dtos.ResultCount = ds.Tables[0].Rows.Count;
                        foreach (DataRow dr in ds.Tables[0].Rows)
                        {
                            SkillsAnswerDTO dto = new SkillsAnswerDTO();

                            dto.ID = Convert.ToInt32(dr["ID"]);
                            dto.Description = "";
                            if (!Convert.IsDBNull(dr["Description"]))
                            {
                                dto.Description = Convert.ToString(dr["Description"]);
                            }
                            dto.IsObsolete = false;
                            if (!Convert.IsDBNull(dr["IsObsolete"]))
                            {
                                dto.IsObsolete = Convert.ToBoolean(dr["IsObsolete"]);
                            }

                            dtos.DTOlist.Add(dto);
                        }
                        dtos.Success = true;
                    }
                }
            }
            catch (Exception ex)
            {
                string error = "SQL Error from " + traceKey + " (" + query + "): " + ex.Message;

                if (error.ToUpper().Contains("TIMEOUT"))
                {
                    dtos.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    dtos.FriendlyMsg = "A SQL error has occured (" + traceKey + ")";
                }

                Trace.TraceErrorDAL(this._SessionId, traceKey, error, this._ConnectionString, ex, this._UserName);

                dtos.ErrMsg = error;
                dtos.ResultCount = 0;
                dtos.Success = false;

            }

            string traceData = "";
            Trace.TraceTimeDifference(this._SessionId, traceKey, dtos, traceStart, DateTime.Now.Ticks, traceData);

            return dtos;

        }

        public SkillsPeriodsListDTO LoadSkillsPeriods(string selectedYear)
        {
            string methodName = StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
            string traceKey = _ClassName + "." + methodName;
            long traceStart = DateTime.Now.Ticks;

            SkillsPeriodsListDTO dtos = new SkillsPeriodsListDTO();

            if (string.IsNullOrEmpty(this._ConnectionString))
            {
                dtos.FriendlyMsg = traceKey + ": ConnectionString is Missing";
                dtos.ErrMsg = traceKey + ": ConnectionString is Missing";
                dtos.Success = false;
                return dtos;
            }

            string query = _SelectSkillsPeriodsSP;

            try
            {
                using (SqlConnection oSqlConnection = new SqlConnection(this._ConnectionString))
                {
                    SqlParameter param = new SqlParameter("@AcademicYearID", selectedYear);

                    using (SqlCommand oSqlCommand = new SqlCommand(query, oSqlConnection))
                    {
                        oSqlCommand.CommandTimeout = _TimeoutSeconds;
                        oSqlCommand.CommandType = CommandType.StoredProcedure;
                        oSqlCommand.Parameters.Add(param);

                        SqlDataAdapter oSqlAdapter = new SqlDataAdapter(oSqlCommand);
                        DataSet ds = new DataSet();
                        oSqlAdapter.Fill(ds);
                        // id counts rows in result order starting from 1 and serves as the
                        // fallback sequence number for periods whose description yields none.
                        int id = 0;
                        dtos.ResultCount = ds.Tables[0].Rows.Count;
                        foreach (DataRow dr in ds.Tables[0].Rows)
                        {
                            id += 1;
                            SkillsPeriodDTO dto = new SkillsPeriodDTO();

                            dto.ID = Convert.ToInt32(dr["ID"]);
                            dto.DefaultDescription = "";
                            if (!Convert.IsDBNull(dr["DefaultDescription"]))
                            {
                                dto.DefaultDescription = Convert.ToString(dr["DefaultDescription"]);
                            }
                            dto.SkillsPeriodDescription = "";
                            if (!Convert.IsDBNull(dr["SkillsPeriodDescription"]))
                            {
                                dto.SkillsPeriodDescription = Convert.ToString(dr["SkillsPeriodDescription"]);
                            }

                            dto.Seq = 0;
                            // When a description starts with "PERIOD" in any letter case, the
                            // characters after the first six are taken as the sequence. For
                            // example, "Period3" leaves "3", which becomes Seq 3 if the
                            // IsStringNumeric extension accepts it.
                            if (!string.IsNullOrEmpty(dto.DefaultDescription) && dto.DefaultDescription.ToUpper().StartsWith("PERIOD"))
                            {
                                string s = dto.DefaultDescription.Substring(6);
                                if (s.IsStringNumeric())
                                {
                                    dto.Seq = Convert.ToInt32(s);
                                }
                            }

                            // Seq is still 0 either when the description gave no number or when it
                            // parsed as zero. In both cases the row's position is used, so a third
                            // row described as "Summer" gets Seq 3.
                            if (dto.Seq == 0)
                            {
                                dto.Seq = id;
                            }


                            // The label is built even when either part is empty, so "Period1" with
                            // a NULL period description displays as "Period1: ".
                            dto.FullDisplayDescription = dto.DefaultDescription + ": " + dto.SkillsPeriodDescription;

                            // StartDate and EndDate are assigned only from non-NULL cells;
                            // otherwise they keep whatever SkillsPeriodDTO initialises them to.
                            if (!Convert.IsDBNull(dr["ShowByDefaultOpenDate"]))
                            {
                                dto.StartDate = Convert.ToDateTime(dr["ShowByDefaultOpenDate"]);
                            }

                            if (!Convert.IsDBNull(dr["ShowByDefaultCloseDate"]))
                            {
                                dto.EndDate = Convert.ToDateTime(dr["ShowByDefaultCloseDate"]);
                            }


                            // IsEditable defaults to true, so a NULL IsEditable column leaves the
                            // period editable.
                            dto.IsEditable = true;
                            if (!Convert.IsDBNull(dr["IsEditable"]))
                            {
                                dto.IsEditable = Convert.ToBoolean(dr["IsEditable"]);
                            }

                            // This runs after the dates and IsEditable have been filled from the
                            // current row, so any of those fields that GetIsPeriodEditable reads
                            // already hold this row's values.
                            dto.IsPeriodEditable = dto.GetIsPeriodEditable();

                            dtos.DTOlist.Add(dto);
                        }
                        dtos.Success = true;
                    }
                }
            }
            catch (Exception ex)
            {
                string error = "SQL Error from " + traceKey + " (" + query + "): " + ex.Message;

                if (error.ToUpper().Contains("TIMEOUT"))
                {
                    dtos.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    dtos.FriendlyMsg = "A SQL error has occured (" + traceKey + ")";
                }

                Trace.TraceErrorDAL(this._SessionId, traceKey, error, this._ConnectionString, ex, this._UserName);

                dtos.ErrMsg = error;
                dtos.ResultCount = 0;
                dtos.Success = false;

            }

            string traceData = "";
            Trace.TraceTimeDifference(this._SessionId, traceKey, dtos, traceStart, DateTime.Now.Ticks, traceData);

            return dtos;

        }

        /// <summary>
        /// Reads the question list with inline SQL rather than a procedure. includeObsolete chooses
        /// between the filtered query and the full query sorted with active questions first;
        /// neither query takes parameters, so none are added.
        /// </summary>
        public SkillsQuestionsListDTO LoadSkillsQuestions(bool includeObsolete)
        {
            string methodName = StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
            string traceKey = _ClassName + "." + methodName;
            long traceStart = DateTime.Now.Ticks;

            SkillsQuestionsListDTO dtos = new SkillsQuestionsListDTO();

            if (string.IsNullOrEmpty(this._ConnectionString))
            {
                dtos.FriendlyMsg = traceKey + ": ConnectionString is Missing";
                dtos.ErrMsg = traceKey + ": ConnectionString is Missing";
                dtos.Success = false;
                return dtos;
            }

            string query = "";
            if (includeObsolete)
            {
                query = _SkillsQuestionsAllSQL;
            }
            else
            {
                query = _SkillsQuestionsNonObsoleteSQL;
            }

            try
            {
                using (SqlConnection oSqlConnection = new SqlConnection(this._ConnectionString))
                {
                    // Unlike the procedure-based loads, this method also wraps the adapter and the
                    // DataSet in using blocks, so they are disposed on exit.
                    using (SqlCommand oSqlCommand = new SqlCommand(query, oSqlConnection))
                    {
                        oSqlCommand.CommandTimeout = _TimeoutSeconds;
                        oSqlCommand.CommandType = CommandType.Text;

                        using (SqlDataAdapter oSqlAdapter = new SqlDataAdapter(oSqlCommand))
                        {
                            using (DataSet ds = new DataSet())
                            {
                                oSqlAdapter.Fill(ds);

                                dtos.ResultCount = ds.Tables[0].Rows.Count;
                                foreach (DataRow dr in ds.Tables[0].Rows)
                                {
                                    SkillsQuestionDTO dto = new SkillsQuestionDTO();

                                    // This query reads the SkillsQuestion table directly, so it
                                    // uses the table's own column names, ID and
                                    // SkillsAnswerTypeID, where the student loads read QuestionID
                                    // and AnswerTypeID from their procedures.
                                    dto.QuestionID = Convert.ToInt32(dr["ID"]);
                                    dto.AnswerTypeID = Convert.ToInt32(dr["SkillsAnswerTypeID"]);
                                    dto.QuestionDescription = "";
                                    if (!Convert.IsDBNull(dr["Description"]))
                                    {
                                        dto.QuestionDescription = Convert.ToString(dr["Description"]);
                                        // The marker is appended only inside the non-NULL
                                        // description branch: "Teamwork" with IsObsolete set
                                        // becomes "Teamwork [Obsolete]", while a NULL description
                                        // stays "" with no marker. Under the filtered query no row
                                        // arrives here with IsObsolete true.
                                        if (Convert.ToBoolean(dr["IsObsolete"]))
                                        {
                                            dto.QuestionDescription += " [Obsolete]";
                                        }
                                    }

                                    dtos.DTOlist.Add(dto);
                                }
                                dtos.Success = true;
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                string error = "SQL Error from " + traceKey + " (" + query + "): " + ex.Message;

                if (error.ToUpper().Contains("TIMEOUT"))
                {
                    dtos.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    dtos.FriendlyMsg = "A SQL error has occured (" + traceKey + ")";
                }

                Trace.TraceErrorDAL(this._SessionId, traceKey, error, this._ConnectionString, ex, this._UserName);

                dtos.ErrMsg = error;
                dtos.ResultCount = 0;
                dtos.Success = false;

            }

            string traceData = "";
            Trace.TraceTimeDifference(this._SessionId, traceKey, dtos, traceStart, DateTime.Now.Ticks, traceData);

            return dtos;

        }

        public SkillsQuestionsListDTO LoadStudentSkillsQuestions(int studentOGPID, int periodID)
        {
            string methodName = StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
            string traceKey = _ClassName + "." + methodName;
            long traceStart = DateTime.Now.Ticks;

            SkillsQuestionsListDTO dtos = new SkillsQuestionsListDTO();

            if (string.IsNullOrEmpty(this._ConnectionString))
            {
                dtos.FriendlyMsg = traceKey + ": ConnectionString is Missing";
                dtos.ErrMsg = traceKey + ": ConnectionString is Missing";
                dtos.Success = false;
                return dtos;
            }

            string query = _SelectSkillsStudentQuestionsSP;

            try
            {
                using (SqlConnection oSqlConnection = new SqlConnection(this._ConnectionString))
                {
                    string parmStudentID = "@StudentID";
                    string parmPeriodID = "@SkillsPeriodID";

                    SqlParameter sParm = new SqlParameter(parmStudentID, studentOGPID);
                    SqlParameter pParm = new SqlParameter(parmPeriodID, periodID);

                    using (SqlCommand oSqlCommand = new SqlCommand(query, oSqlConnection))
                    {
                        oSqlCommand.CommandTimeout = _TimeoutSeconds;
                        oSqlCommand.CommandType = CommandType.StoredProcedure;
                        oSqlCommand.Parameters.Add(sParm);
                        oSqlCommand.Parameters.Add(pParm);

                        SqlDataAdapter oSqlAdapter = new SqlDataAdapter(oSqlCommand);
                        DataSet ds = new DataSet();
                        oSqlAdapter.Fill(ds);


                        dtos.ResultCount = ds.Tables[0].Rows.Count;
                        foreach (DataRow dr in ds.Tables[0].Rows)
                        {
                            SkillsQuestionDTO dto = new SkillsQuestionDTO();

                            dto.QuestionID = Convert.ToInt32(dr["QuestionID"]);
                            dto.AnswerTypeID = Convert.ToInt32(dr["AnswerTypeID"]);


                            // StudentAnswerID and AnswerID are assigned only when present; when
                            // the row has no answer, both keep whatever SkillsQuestionDTO
                            // initialises them to.
                            if (!Convert.IsDBNull(dr["StudentAnswerID"]))
                            {
                                dto.StudentAnswerID = Convert.ToInt32(dr["StudentAnswerID"]);
                            }

                            if (!Convert.IsDBNull(dr["AnswerID"]))
                            {
                                dto.AnswerID = Convert.ToInt32(dr["AnswerID"]);
                            }

                            dto.QuestionIsObsolete = Convert.ToBoolean(dr["QuestionIsObsolete"]);
                            dto.AnswerTypeIsObsolete = Convert.ToBoolean(dr["AnswerTypeIsObsolete"]);

                            // AnswerIsObsolete may be NULL here, unlike the question and
                            // answer-type flags, and a NULL is read as false.
                            dto.AnswerIsObsolete = false;
                            if (!Convert.IsDBNull(dr["AnswerIsObsolete"]))
                            {
                                dto.AnswerIsObsolete = Convert.ToBoolean(dr["AnswerIsObsolete"]);
                            }


                            // Each description and text column defaults to "", so display code
                            // receives empty strings instead of DBNull.
                            dto.AnswerTypeDescription = "";
                            if (!Convert.IsDBNull(dr["AnswerTypeDescription"]))
                            {
                                dto.AnswerTypeDescription = Convert.ToString(dr["AnswerTypeDescription"]);
                            }
 

                            dto.QuestionDescription = "";
                            if (!Convert.IsDBNull(dr["QuestionDescription"]))
                            {
                                dto.QuestionDescription = Convert.ToString(dr["QuestionDescription"]);
                            }

                            dto.AnswerDescription = "";
                            if (!Convert.IsDBNull(dr["AnswerDescription"]))
                            {
                                dto.AnswerDescription = Convert.ToString(dr["AnswerDescription"]);
                            }

                            dto.AnswerText = "";
                            if (!Convert.IsDBNull(dr["AnswerText"]))
                            {
                                dto.AnswerText = Convert.ToString(dr["AnswerText"]);
                            }


                            dto.UpdatedBy = "";
                            if (!Convert.IsDBNull(dr["UpdatedBy"]))
                            {
                                dto.UpdatedBy = Convert.ToString(dr["UpdatedBy"]);
                            }

                            // UpdatedWhen has no fallback value and keeps the DTO's initial value
                            // when the column is NULL.
                            if (!Convert.IsDBNull(dr["UpdatedWhen"]))
                            {
                                dto.UpdatedWhen = Convert.ToDateTime(dr["UpdatedWhen"]);
                            }

                            dto.UpdatedName = "";
                            // The display name is the forename and surname joined by one space,
                            // and it is built only when both are present; if either is NULL the
                            // name stays "" rather than showing only half of it.
                            if (!Convert.IsDBNull(dr["UpdatedForenames"]) && !Convert.IsDBNull(dr["UpdatedSurname"]))
                            {
                                dto.UpdatedName = Convert.ToString(dr["UpdatedForenames"]) + " " + Convert.ToString(dr["UpdatedSurname"]);
                            }


                            dtos.DTOlist.Add(dto);
                        }
                        dtos.Success = true;
                    }
                }
            }
            catch (Exception ex)
            {
                string error = "SQL Error from " + traceKey + " (" + query + "): " + ex.Message;

                if (error.ToUpper().Contains("TIMEOUT"))
                {
                    dtos.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    dtos.FriendlyMsg = "A SQL error has occured (" + traceKey + ")";
                }

                Trace.TraceErrorDAL(this._SessionId, traceKey, error, this._ConnectionString, ex, this._UserName);

                dtos.ErrMsg = error;
                dtos.ResultCount = 0;
                dtos.Success = false;

            }

            string traceData = "";
            Trace.TraceTimeDifference(this._SessionId, traceKey, dtos, traceStart, DateTime.Now.Ticks, traceData);

            return dtos;

        }

        public SkillsQuestionsListDTO LoadStudentSkillsCourseQuestions(int courseID, int studentOGPID, int periodID)
        {
            string methodName = StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
            string traceKey = _ClassName + "." + methodName;
            long traceStart = DateTime.Now.Ticks;

            SkillsQuestionsListDTO dtos = new SkillsQuestionsListDTO();

            if (string.IsNullOrEmpty(this._ConnectionString))
            {
                dtos.FriendlyMsg = traceKey + ": ConnectionString is Missing";
                dtos.ErrMsg = traceKey + ": ConnectionString is Missing";
                dtos.Success = false;
                return dtos;
            }

            string query = _SelectSkillsStudentCourseQuestionsSP;

            try
            {
                using (SqlConnection oSqlConnection = new SqlConnection(this._ConnectionString))
                {
                    string parmCourseID = "@CourseID";
                    string parmStudentID = "@StudentID";
                    string parmPeriodID = "@SkillsPeriodID";

                    // With CommandType.StoredProcedure, SqlClient binds parameters by name, so the
                    // order in which they are added does not matter to the procedure.
                    SqlParameter cParm = new SqlParameter(parmCourseID, courseID);
                    SqlParameter sParm = new SqlParameter(parmStudentID, studentOGPID);
                    SqlParameter pParm = new SqlParameter(parmPeriodID, periodID);

                    using (SqlCommand oSqlCommand = new SqlCommand(query, oSqlConnection))
                    {
                        oSqlCommand.CommandTimeout = _TimeoutSeconds;
                        oSqlCommand.CommandType = CommandType.StoredProcedure;
                        oSqlCommand.Parameters.Add(cParm);
                        oSqlCommand.Parameters.Add(sParm);
                        oSqlCommand.Parameters.Add(pParm);

                        SqlDataAdapter oSqlAdapter = new SqlDataAdapter(oSqlCommand);
                        DataSet ds = new DataSet();
                        oSqlAdapter.Fill(ds);


                        dtos.ResultCount = ds.Tables[0].Rows.Count;
                        foreach (DataRow dr in ds.Tables[0].Rows)
                        {
                            SkillsQuestionDTO dto = new SkillsQuestionDTO();

                            // The course procedure returns the same column names as the non-course
                            // one, which lets the identical mapping below fill the same
                            // SkillsQuestionDTO.
                            dto.QuestionID = Convert.ToInt32(dr["QuestionID"]);
                            dto.AnswerTypeID = Convert.ToInt32(dr["AnswerTypeID"]);


                            if (!Convert.IsDBNull(dr["StudentAnswerID"]))
                            {
                                dto.StudentAnswerID = Convert.ToInt32(dr["StudentAnswerID"]);
                            }

                            if (!Convert.IsDBNull(dr["AnswerID"]))
                            {
                                dto.AnswerID = Convert.ToInt32(dr["AnswerID"]);
                            }

                            dto.QuestionIsObsolete = Convert.ToBoolean(dr["QuestionIsObsolete"]);
                            dto.AnswerTypeIsObsolete = Convert.ToBoolean(dr["AnswerTypeIsObsolete"]);

                            dto.AnswerIsObsolete = false;
                            if (!Convert.IsDBNull(dr["AnswerIsObsolete"]))
                            {
                                dto.AnswerIsObsolete = Convert.ToBoolean(dr["AnswerIsObsolete"]);
                            }


                            dto.AnswerTypeDescription = "";
                            if (!Convert.IsDBNull(dr["AnswerTypeDescription"]))
                            {
                                dto.AnswerTypeDescription = Convert.ToString(dr["AnswerTypeDescription"]);
                            }


                            dto.QuestionDescription = "";
                            if (!Convert.IsDBNull(dr["QuestionDescription"]))
                            {
                                dto.QuestionDescription = Convert.ToString(dr["QuestionDescription"]);
                            }

                            dto.AnswerDescription = "";
                            if (!Convert.IsDBNull(dr["AnswerDescription"]))
                            {
                                dto.AnswerDescription = Convert.ToString(dr["AnswerDescription"]);
                            }

                            dto.AnswerText = "";
                            if (!Convert.IsDBNull(dr["AnswerText"]))
                            {
                                dto.AnswerText = Convert.ToString(dr["AnswerText"]);
                            }


                            dto.UpdatedBy = "";
                            if (!Convert.IsDBNull(dr["UpdatedBy"]))
                            {
                                dto.UpdatedBy = Convert.ToString(dr["UpdatedBy"]);
                            }

                            if (!Convert.IsDBNull(dr["UpdatedWhen"]))
                            {
                                dto.UpdatedWhen = Convert.ToDateTime(dr["UpdatedWhen"]);
                            }

                            dto.UpdatedName = "";
                            if (!Convert.IsDBNull(dr["UpdatedForenames"]) && !Convert.IsDBNull(dr["UpdatedSurname"]))
                            {
                                dto.UpdatedName = Convert.ToString(dr["UpdatedForenames"]) + " " + Convert.ToString(dr["UpdatedSurname"]);
                            }

                            dtos.DTOlist.Add(dto);
                        }
                        dtos.Success = true;
                    }
                }
            }
            catch (Exception ex)
            {
                string error = "SQL Error from " + traceKey + " (" + query + "): " + ex.Message;

                if (error.ToUpper().Contains("TIMEOUT"))
                {
                    dtos.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    dtos.FriendlyMsg = "A SQL error has occured (" + traceKey + ")";
                }

                Trace.TraceErrorDAL(this._SessionId, traceKey, error, this._ConnectionString, ex, this._UserName);

                dtos.ErrMsg = error;
                dtos.ResultCount = 0;
                dtos.Success = false;

            }

            string traceData = "";
            Trace.TraceTimeDifference(this._SessionId, traceKey, dtos, traceStart, DateTime.Now.Ticks, traceData);

            return dtos;

        }

        public BaseDTO UpdateQuestionAnswer(bool isCourseAnswer, int userID, int id, int studentID, int periodID, int questionID, int answerID, string answerComment, int courseID)
        {
            string methodName = StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
            string traceKey = _ClassName + "." + methodName;
            long traceStart = DateTime.Now.Ticks;

            BaseDTO dto = new BaseDTO();

            if (string.IsNullOrEmpty(this._ConnectionString))
            {
                dto.FriendlyMsg = traceKey + ": ConnectionString is Missing";
                dto.ErrMsg = traceKey + ": ConnectionString is Missing";
                dto.Success = false;
                return dto;
            }

            string query = "";
            if (isCourseAnswer)
            {
                query = _UpdateSkillsCourseAnswerSP;
            }
            else
            {
                query = _UpdateSkillsAnswerSP;
            }

            try
            {
                using (SqlConnection oSqlConnection = new SqlConnection(this._ConnectionString))
                {
                    // ExecuteScalar, unlike Fill, needs an already open connection, so this method
                    // opens it explicitly; the using block closes it.
                    oSqlConnection.Open();

                    string parmID = "@ID";
                    string parmCourseID = "@CourseID";
                    string parmStudentID = "@StudentID";
                    string parmPeriodID = "@PeriodID";
                    string parmQuestionID = "@QuestionID";
                    string parmAnswerID = "@AnswerID";
                    string parmAnswerText = "@AnswerText";
                    string parmUserId = "@UserId";


                    // userID is sent as @UserId; an unknown user comes back as the return code -99
                    // rather than as an exception.
                    SqlParameter idParm = new SqlParameter(parmID, id);
                    SqlParameter cParm = new SqlParameter(parmCourseID, courseID);
                    SqlParameter sParm = new SqlParameter(parmStudentID, studentID);
                    SqlParameter pParm = new SqlParameter(parmPeriodID, periodID);
                    SqlParameter qParm = new SqlParameter(parmQuestionID, questionID);
                    SqlParameter aParm = new SqlParameter(parmAnswerID, answerID);
                    SqlParameter txtParm = new SqlParameter(parmAnswerText, answerComment);
                    SqlParameter uParm = new SqlParameter(parmUserId, userID);

                    using (SqlCommand oSqlCommand = new SqlCommand(query, oSqlConnection))
                    {
                        oSqlCommand.CommandTimeout = _TimeoutSeconds;
                        oSqlCommand.CommandType = CommandType.StoredProcedure;
                        oSqlCommand.Parameters.Add(idParm);
                        oSqlCommand.Parameters.Add(cParm);
                        oSqlCommand.Parameters.Add(sParm);
                        oSqlCommand.Parameters.Add(pParm);
                        oSqlCommand.Parameters.Add(qParm);
                        oSqlCommand.Parameters.Add(aParm);
                        oSqlCommand.Parameters.Add(txtParm);
                        oSqlCommand.Parameters.Add(uParm);

                        // ExecuteScalar returns the first column of the first row the procedure
                        // selects, or null when it selects no rows. In the null case none of the
                        // branches below runs, and the DTO goes back without Success or a message
                        // being set here.
                        object dbReply = oSqlCommand.ExecuteScalar();
                        if (dbReply != null)
                        {
                            // A DBNull reply makes Convert.ToInt32 throw InvalidCastException,
                            // which the catch block reports with the generic update-failure
                            // message.
                            int iReturnValue = Convert.ToInt32(dbReply);
                            // Any positive reply counts as a successful save; zero and negative
                            // values are status codes decoded below.
                            if (iReturnValue > 0)
                            {
                                dto.Success = true;
                            }
                            else
                            {
                                // -2 (answer removed) and -999 (nothing changed) are non-error
                                // outcomes that keep Success true with an explanatory FriendlyMsg.
                                // -99 and -1 are failures and set the same text in both ErrMsg and
                                // FriendlyMsg.
                                if (iReturnValue == -2)
                                {
                                    dto.Success = true;
                                    if (isCourseAnswer)
                                    {
                                        dto.FriendlyMsg = "Course Question Deleted";
                                    }
                                    else
                                    {
                                        dto.FriendlyMsg = "Cross-College Question Deleted";
                                    }
                                }
                                else if (iReturnValue == -99)
                                {
                                    dto.Success = false;
                                    dto.ErrMsg = dto.FriendlyMsg = $"User ID ({userID}) Not Found"; ;
                                }
                                else if (iReturnValue == -999)
                                {
                                    dto.Success = true;
                                    dto.FriendlyMsg = "No Updates to Save"; ;
                                }
                                else if (iReturnValue == -1)
                                {
                                    dto.Success = false;
                                    dto.ErrMsg = dto.FriendlyMsg = "'ID' does not exist"; ;
                                }
                                else
                                {
                                    // Zero and any unlisted negative code, such as -5, fall
                                    // through to this generic failure, whose wording depends on
                                    // which procedure was called.
                                    if (isCourseAnswer)
                                    {
                                        dto.ErrMsg = dto.FriendlyMsg = "Course Question could Not be Updated";
                                    }
                                    else
                                    {
                                        dto.ErrMsg = dto.FriendlyMsg = "Cross-College Question could Not be Updated";
                                    }

                                    dto.Success = false;
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                string error = "SQL Error from " + traceKey + " (" + query + "): " + ex.Message;

                if (error.ToUpper().Contains("TIMEOUT"))
                {
                    dto.FriendlyMsg = "The SQL Operation Timed out";
                }
                else if (error.ToUpper().Contains("VIOLATION OF UNIQUE KEY CONSTRAINT"))
                {
                    dto.FriendlyMsg = "Duplicate Skills Answers are Not Allowed";
                }
                else
                {
                    dto.FriendlyMsg = "An error occured Updating the Skills Answer";
                }

                Trace.TraceErrorDAL(this._SessionId, traceKey, error, this._ConnectionString, ex, this._UserName);

                // ErrMsg receives the full error text whichever FriendlyMsg was chosen.
                dto.ErrMsg = error;
                dto.ResultCount = 0;
                dto.Success = false;

            }


            string traceData = "";
            Trace.TraceTimeDifference(this._SessionId, traceKey, dto, traceStart, DateTime.Now.Ticks, traceData);

            return dto;

        }

        public BaseDTO UpdateDeltaSkills(int studentID)
        {
            string methodName = StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
            string traceKey = _ClassName + "." + methodName;
            long traceStart = DateTime.Now.Ticks;

            BaseDTO dto = new BaseDTO();

            if (string.IsNullOrEmpty(this._ConnectionString))
            {
                dto.FriendlyMsg = traceKey + ": ConnectionString is Missing";
                dto.ErrMsg = traceKey + ": ConnectionString is Missing";
                dto.Success = false;
                return dto;
            }

            string query = _UpdateSkillsDeltaSP;

            try
            {
                using (SqlConnection oSqlConnection = new SqlConnection(this._ConnectionString))
                {
                    oSqlConnection.Open();

                    string parmStudentID = "@OGP_StudentID";

                    SqlParameter sParm = new SqlParameter(parmStudentID, studentID);

                    using (SqlCommand oSqlCommand = new SqlCommand(query, oSqlConnection))
                    {
                        oSqlCommand.CommandTimeout = _TimeoutSeconds;
                        oSqlCommand.CommandType = CommandType.StoredProcedure;
                        oSqlCommand.Parameters.Add(sParm);

                        oSqlCommand.ExecuteScalar();

                    }
                }
            }
            catch (Exception ex)
            {
                string error = "SQL Error from " + traceKey + " (" + query + "): " + ex.Message;

                if (error.ToUpper().Contains("TIMEOUT"))
                {
                    dto.FriendlyMsg = "The SQL Operation Timed out";
                }
                else if (error.ToUpper().Contains("VIOLATION OF UNIQUE KEY CONSTRAINT"))
                {
                    dto.FriendlyMsg = "Duplicate Skills Answers are Not Allowed";
                }
                else
                {
                    dto.FriendlyMsg = "An error occured Updating the Skills Delta";
                }

                Trace.TraceErrorDAL(this._SessionId, traceKey, error, this._ConnectionString, ex, this._UserName);

                dto.ErrMsg = error;
                dto.ResultCount = 0;
                dto.Success = false;

            }


            string traceData = "";
            Trace.TraceTimeDifference(this._SessionId, traceKey, dto, traceStart, DateTime.Now.Ticks, traceData);

            return dto;

        }

        /// <summary>
        /// Asks the rollover procedure, with the action COUNT_WITH_AND_WITHOUT, how many courses in
        /// the selected year have skills questions and how many have none. CopySkillCourseQuestion
        /// also calls it after a successful copy to refresh the totals.
        /// </summary>
        public SkillsCourseQuestionsCountDTO GetSkillCourseQuestionCounts(string selectedYear)
        {
            string methodName = StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
            string traceKey = _ClassName + "." + methodName;
            long traceStart = DateTime.Now.Ticks;

            SkillsCourseQuestionsCountDTO dto = new SkillsCourseQuestionsCountDTO();

            if (string.IsNullOrEmpty(this._ConnectionString))
            {
                dto.FriendlyMsg = traceKey + ": ConnectionString is Missing";
                dto.ErrMsg = traceKey + ": ConnectionString is Missing";
                dto.Success = false;
                return dto;
            }

            string query = _SKillsCourseQuestionsCopySP;

            try
            {
                using (SqlConnection oSqlConnection = new SqlConnection(this._ConnectionString))
                {
                    string parmYear = "@AcademicYearID";
                    string parmAction = "@Action";
                    string parmSourceYear = "@SourceAcademicYearID";

                    SqlParameter yParm = new SqlParameter(parmYear, selectedYear);
                    SqlParameter aParm = new SqlParameter(parmAction, "COUNT_WITH_AND_WITHOUT");
                    SqlParameter sourceParm = new SqlParameter(parmSourceYear, null);


                    using (SqlCommand oSqlCommand = new SqlCommand(query, oSqlConnection))
                    {
                        oSqlCommand.CommandTimeout = _TimeoutSeconds;
                        oSqlCommand.CommandType = CommandType.StoredProcedure;
                        oSqlCommand.Parameters.Add(yParm);
                        oSqlCommand.Parameters.Add(aParm);
                        oSqlCommand.Parameters.Add(sourceParm);

                        using (SqlDataAdapter oSqlAdapter = new SqlDataAdapter(oSqlCommand))
                        {
                            using (DataSet ds = new DataSet())
                            {
                                oSqlAdapter.Fill(ds);

                                // Only the first row is read, since the loop breaks after it.
                                // SelectedYear is set inside the loop, so an empty result leaves
                                // SelectedYear and both counts unset while Success still becomes
                                // true.
                                foreach (DataRow dr in ds.Tables[0].Rows)
                                {
                                    dto.SelectedYear = selectedYear;
                                    // Each count is assigned only when its cell is not NULL;
                                    // otherwise it keeps the DTO's initial value.
                                    if (!Convert.IsDBNull(dr["NumberOfCoursesWithQuestions"]))
                                    {
                                        dto.NumberWithQuestions = Convert.ToInt32(dr["NumberOfCoursesWithQuestions"]);
                                    }
                                    if (!Convert.IsDBNull(dr["NumberOfCoursesWithoutQuestions"]))
                                    {
                                        dto.NumberWithoutQuestions = Convert.ToInt32(dr["NumberOfCoursesWithoutQuestions"]);
                                    }
                                    break;
                                }
                                dto.Success = true;
                            };

                        }
                    }
                }
            }
            catch (Exception ex)
            {
                string error = "SQL Error from " + traceKey + " (" + query + "): " + ex.Message;

                if (error.ToUpper().Contains("TIMEOUT"))
                {
                    dto.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    dto.FriendlyMsg = "An error occured Checking the Skills Question Counts";
                }

                Trace.TraceErrorDAL(this._SessionId, traceKey, error, this._ConnectionString, ex, this._UserName);

                dto.ErrMsg = error;
                dto.ResultCount = 0;
                dto.Success = false;

            }


            string traceData = "";
            Trace.TraceTimeDifference(this._SessionId, traceKey, dto, traceStart, DateTime.Now.Ticks, traceData);

            return dto;

        }


        /// <summary>
        /// Copies course skills questions from sourceYear into selectedYear through the rollover
        /// procedure with the action PERFORM_COPY, and decodes the integer reply. On success it
        /// fills the with-questions and without-questions totals by calling
        /// GetSkillCourseQuestionCounts.
        /// </summary>
        public SkillsCourseQuestionsCountDTO CopySkillCourseQuestion(string selectedYear, string sourceYear)
        {
            string methodName = StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
            string traceKey = _ClassName + "." + methodName;
            long traceStart = DateTime.Now.Ticks;

            SkillsCourseQuestionsCountDTO dto = new SkillsCourseQuestionsCountDTO();

            if (string.IsNullOrEmpty(this._ConnectionString))
            {
                dto.FriendlyMsg = traceKey + ": ConnectionString is Missing";
                dto.ErrMsg = traceKey + ": ConnectionString is Missing";
                dto.Success = false;
                return dto;
            }

            string query = _SKillsCourseQuestionsCopySP;

            try
            {
                using (SqlConnection oSqlConnection = new SqlConnection(this._ConnectionString))
                {
                    // The connection is opened explicitly because ExecuteScalar, unlike the
                    // adapter fills, does not open it.
                    oSqlConnection.Open();

                    string parmYear = "@AcademicYearID";
                    string parmAction = "@Action";
                    string parmSourceYear = "@SourceAcademicYearID";

                    SqlParameter yParm = new SqlParameter(parmYear, selectedYear);
                    SqlParameter aParm = new SqlParameter(parmAction, "PERFORM_COPY");
                    SqlParameter sourceParm = new SqlParameter(parmSourceYear, sourceYear);

                    using (SqlCommand oSqlCommand = new SqlCommand(query, oSqlConnection))
                    {
                        oSqlCommand.CommandTimeout = _TimeoutSeconds;
                        oSqlCommand.CommandType = CommandType.StoredProcedure;
                        oSqlCommand.Parameters.Add(yParm);
                        oSqlCommand.Parameters.Add(aParm);
                        oSqlCommand.Parameters.Add(sourceParm);

                        object dbReply = oSqlCommand.ExecuteScalar();
                        if (dbReply != null)
                        {
                            int iReturnValue = Convert.ToInt32(dbReply);
                            // The reply is the number of courses copied: 0 gives "No Courses to
                            // Copy" and 12 gives "12 Courses Copied", and both count as success.
                            // Because 0 is handled first, only positive values reach the >= 0
                            // test.
                            if (iReturnValue == 0)
                            {
                                dto.Success = true;
                                dto.FriendlyMsg = "No Courses to Copy";
                            }
                            else if (iReturnValue >= 0)
                            {
                                dto.Success = true;
                                dto.FriendlyMsg = $"{iReturnValue} Courses Copied";
                            }
                            else
                            {
                                // Negative replies are validation codes: -1 means no source year,
                                // -2 means the source equals the target year and -3 means an
                                // unrecognised action. Any other negative value gets the generic
                                // failure.
                                if (iReturnValue == -1)
                                {
                                    dto.Success = false;
                                    dto.ErrMsg = dto.FriendlyMsg = "Missing SourceAcademicYearID";
                                }
                                else if (iReturnValue == -2)
                                {
                                    dto.Success = false;
                                    dto.ErrMsg = dto.FriendlyMsg = "AcademicYearID cannot be the same as SourceAcademicYearID";
                                }
                                else if (iReturnValue == -3)
                                {
                                    dto.ErrMsg = dto.FriendlyMsg = "Invalid Action";
                                    dto.Success = false;
                                }
                                else
                                {
                                    dto.ErrMsg = dto.FriendlyMsg = "Course Questions could Not be Copied";
                                    dto.Success = false;
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                string error = "SQL Error from " + traceKey + " (" + query + "): " + ex.Message;

                if (error.ToUpper().Contains("TIMEOUT"))
                {
                    dto.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    dto.FriendlyMsg = "An error occured Copying the Skills Course Questions";
                }

                Trace.TraceErrorDAL(this._SessionId, traceKey, error, this._ConnectionString, ex, this._UserName);

                dto.ErrMsg = error;
                dto.ResultCount = 0;
                dto.Success = false;

            }


            // The count query runs only after a successful copy, on its own connection, since the
            // copy's connection has already been disposed. If the count fails, the copy result
            // keeps Success true with its counts unset, and GetSkillCourseQuestionCounts traces
            // that failure itself.
            if (dto.Success)
            {
                SkillsCourseQuestionsCountDTO dtoCount = GetSkillCourseQuestionCounts(selectedYear);
                if (dtoCount.Success)
                {
                    dto.NumberWithQuestions = dtoCount.NumberWithQuestions;
                    dto.NumberWithoutQuestions = dtoCount.NumberWithoutQuestions;
                }
            }

            string traceData = "";
            // The copy's timing is recorded after the follow-up count, so its elapsed time covers
            // both procedure calls.
            Trace.TraceTimeDifference(this._SessionId, traceKey, dto, traceStart, DateTime.Now.Ticks, traceData);

            return dto;

        }
    }

}
