/*
 * Reads Delta reference data (categories, information flags, category bandings), per-student
 * weekly scores, values and interventions, and grouped student or enrolment lists from SQL Server
 * into DTO lists, and adds or removes a staff member's watch-list entry. Each public method
 * follows the same path: check the inherited connection string, pick inline SQL or a stored
 * procedure name from the static fields, fill a DataSet, and map each row of the first table into
 * a DTO, replacing NULL columns with defaults. Errors are not rethrown. They are logged through
 * Trace.TraceErrorDAL and reported on the returned DTO's Success, ErrMsg and FriendlyMsg.
 * LoadDeltaStudentsForMode takes the flag and category lists built by the first two loaders, so
 * those lists are obtained before it is called.
 */
using System;
using System.Data.SqlClient;
using System.Data;
using System.Diagnostics;
using System.Collections.Generic;
using System.Web;
using System.Reflection;
using TC.DAL.DataMGT.DTO;
using TC.DAL.Utils;
using Newtonsoft.Json;

namespace TC.DAL.DataMGT
{
    /// <summary>
    /// An instance holds only connection settings (connection string, session id, timeout, user
    /// name). Every method opens and disposes its own connection, so calls share no database state
    /// and can run in any order.
    /// </summary>
    public class DeltaMGR : BaseMGR
    {
        #region Constructors

        /// <summary>
        /// full constructor
        /// </summary>
        /// <param name="sessionParams">session parameters</param>
        public DeltaMGR(TC.DALHelpers.MGRHelper.SessionParams sessionParams)
            : base(sessionParams)
        {
            // This check runs after base(sessionParams) has finished, so it tests whatever the
            // base constructor left in _ConnectionString. Unlike the load methods, which report a
            // missing connection string through the DTO, construction fails outright.
            if (string.IsNullOrEmpty(_ConnectionString))
            {
                throw new Exception("Missing Connection String");
            }
        }

        /// <summary>
        /// This overload and the next one do not pass session params to the base class and set the
        /// fields directly. _UserName and, here, _TimeoutSeconds keep whatever value the base class
        /// gives them, and both feed into every command and error trace.
        /// </summary>
        public DeltaMGR(string sessionId, string connectionString)
        {
            // The argument is validated before it is assigned, so this path never produces an
            // instance with an empty connection string.
            if (string.IsNullOrEmpty(connectionString))
            {
                throw new Exception("Missing Connection String");
            }
            //
            _ConnectionString = connectionString;
            _SessionId = sessionId;
        }

        /// <summary>
        /// Same as the two-argument overload, plus a command timeout in seconds. That timeout is
        /// copied into CommandTimeout on every SqlCommand this instance builds, where 0 means no
        /// limit.
        /// </summary>
        public DeltaMGR(string sessionId, string connectionString, int timeoutSeconds)
        {
            if (string.IsNullOrEmpty(connectionString))
            {
                throw new Exception("Missing Connection String");
            }
            //
            _ConnectionString = connectionString;
            _SessionId = sessionId;
            // A negative value is accepted here. It only fails later, when a method assigns it to
            // CommandTimeout inside its try block. There it is caught and reported as "A SQL error
            // has occured".
            _TimeoutSeconds = timeoutSeconds;
        }

        #endregion Constructors

        #region General Select Methods

        /// <summary>
        /// Return Categories
        /// </summary>
        /// <param name="onlyActive">when true filter to only IsActive = 1 ( false )</param>
        /// <returns>Delta Category DTO</returns>
        public DeltaCategoryListDTO LoadAllDeltaCategories(bool onlyActive)
        {
            // The reflected method name, for example LoadAllDeltaCategories, is joined to
            // _ClassName with a dot. That methodPath tags the missing-connection message, the
            // error text and both trace calls for this request.
            string methodName = TC.DAL.Utils.StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
            string methodPath = _ClassName + "." + methodName;
            // DateTime ticks are 100 ns, so 10,000,000 ticks make one second. A finish tick of
            // start + 2,500,000 passed to TraceTimeDifference below means the call took 0.25 s.
            long startTicks = DateTime.Now.Ticks;
            DeltaCategoryListDTO listDTO = new DeltaCategoryListDTO();
            //
            if (string.IsNullOrEmpty(_ConnectionString))
            {
                // This early return happens before the try block, so a missing connection string
                // produces no error trace and no timing trace. FriendlyMsg and ErrMsg carry the
                // same text.
                listDTO.FriendlyMsg = methodPath + ": ConnectionString is Missing";
                listDTO.ErrMsg = methodPath + ": ConnectionString is Missing";
                listDTO.Success = false;
                return listDTO;
            }
            //
            string SqlText = "";
            // onlyActive true adds the IsActive = 1 filter. Both queries sort by the table's
            // OrderBy column, so DTOlist comes back in that order.
            if ( onlyActive )
            {
                SqlText = _SelectActiveDeltaCategoriesSQL;
            }
            else
            {
                SqlText = _SelectAllDeltaCategoriesSQL;
            }
            //
            try
            {
                // SqlDataAdapter.Fill opens a closed connection itself and closes it again
                // afterwards, so no explicit Open is needed. The using blocks dispose the
                // connection and command even when an exception jumps to the catch.
                using (SqlConnection conn = new SqlConnection(_ConnectionString))
                {
                    //
                    using (SqlCommand cmd = new SqlCommand(SqlText, conn))
                    {
                        //
                        cmd.CommandTimeout = _TimeoutSeconds;
                        // Text, because SqlText holds a complete SELECT statement rather than a
                        // procedure name.
                        cmd.CommandType = CommandType.Text;
                        //
                        //
                        SqlDataAdapter da = new SqlDataAdapter(cmd);
                        //
                        //
                        DataSet ds = new DataSet();
                        //
                        //
                        da.Fill(ds);
                        //
                        //
                        listDTO.ResultCount = ds.Tables[0].Rows.Count;

                        //
                        foreach (DataRow dr in ds.Tables[0].Rows)
                        {
                            //
                            DeltaCategoryDTO dcDTO = new DeltaCategoryDTO();
                            // ID is converted without a DBNull check. A NULL or missing ID throws,
                            // and the catch turns the whole call into a failure instead of
                            // skipping that row. ResultCount was set from the full row count
                            // before mapping started.
                            dcDTO.ID = Convert.ToInt32(dr["ID"]);
                            //
                            dcDTO.SystemName = "";
                            // Each nullable column follows the same pattern: assign a default,
                            // then overwrite it only when the value is not DBNull. A NULL
                            // SystemName therefore becomes "" and callers never receive null
                            // strings from this mapper.
                            if (!Convert.IsDBNull(dr["SystemName"]))
                            {
                                dcDTO.SystemName = Convert.ToString(dr["SystemName"]);
                            }
                            //
                            dcDTO.DisplayName = "";
                            if (!Convert.IsDBNull(dr["DisplayName"]))
                            {
                                dcDTO.DisplayName = Convert.ToString(dr["DisplayName"]);
                            }
                            //
                            dcDTO.ShortDisplayName = "";
                            if (!Convert.IsDBNull(dr["ShortDisplayName"]))
                            {
                                dcDTO.ShortDisplayName = Convert.ToString(dr["ShortDisplayName"]);
                            }
                            //
                            dcDTO.Weighting = 0;
                            // A NULL weighting becomes 0. After mapping it cannot be told apart
                            // from a stored weighting of 0.
                            if (!Convert.IsDBNull(dr["Weighting"]))
                            {
                                dcDTO.Weighting = Convert.ToDecimal(dr["Weighting"]);
                            }
                            //
                            dcDTO.TaperDays = 0;
                            if (!Convert.IsDBNull(dr["TaperDays"]))
                            {
                                // If the column holds a non-integral number, Convert.ToInt32
                                // rounds half to even: 2.5 becomes 2 and 3.5 becomes 4.
                                dcDTO.TaperDays = Convert.ToInt32(dr["TaperDays"]);
                            }
                            //
                            dcDTO.IsActive = false;
                            if (!Convert.IsDBNull(dr["IsActive"]))
                            {
                                // A SQL bit arrives as bool. If the column were numeric instead,
                                // Convert.ToBoolean would give true for any non-zero value.
                                dcDTO.IsActive = Convert.ToBoolean(dr["IsActive"]);
                            }
                            //
                            dcDTO.IsFixed = false;
                            if (!Convert.IsDBNull(dr["IsFixed"]))
                            {
                                dcDTO.IsFixed = Convert.ToBoolean(dr["IsFixed"]);
                            }
                            //
                            dcDTO.IsExternalDataSource = false;
                            if (!Convert.IsDBNull(dr["IsExternalDataSource"]))
                            {
                                // Booleans default to false on NULL, the same as IsActive and
                                // IsFixed above.
                                dcDTO.IsExternalDataSource = Convert.ToBoolean(dr["IsExternalDataSource"]);
                            }
                            //
                            dcDTO.ContributeToStudentScore = false;
                            if (!Convert.IsDBNull(dr["ContributeToStudentScore"]))
                            {
                                // After this last field the DTO is complete and is appended in
                                // query order.
                                dcDTO.ContributeToStudentScore = Convert.ToBoolean(dr["ContributeToStudentScore"]);
                            }
                            //
                            //
                            //
                            listDTO.DTOlist.Add(dcDTO);
                        }
                        //
                        //
                        listDTO.Success = true;
                        //
                    }
                }
            }
            catch (Exception ex)
            {
                // The error text places the method path and the full SQL text in brackets before
                // the exception message. This gives the trace enough context to identify the
                // statement that failed.
                string err = "SQL Error from " + methodPath + " (" + SqlText + "): " + ex.Message;
                //
                if (err.ToUpper().Contains("TIMEOUT"))
                {
                    // Timeout detection upper-cases the whole err string. An ex.Message of
                    // "Execution Timeout Expired." becomes "...EXECUTION TIMEOUT EXPIRED." and
                    // matches "TIMEOUT", so the user sees the timeout text. A match in the SQL
                    // text part would select it too.
                    listDTO.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    listDTO.FriendlyMsg = "A SQL error has occured (" + methodPath + ")";
                }
                // The error is traced first, with session, path, detailed text, connection string,
                // exception and user name. Only then is the DTO marked as failed.
                TC.DAL.Utils.Trace.TraceErrorDAL(_SessionId, methodPath, err, _ConnectionString, ex, _UserName);
                listDTO.ErrMsg = err;
                // ResultCount is reset to 0 even if Fill succeeded. Rows mapped before a failing
                // row stay in DTOlist, so callers should test Success rather than DTOlist.Count.
                listDTO.ResultCount = 0;
                listDTO.Success = false;
            }
            //
            //
            string customDetail = "";
            // Timing is traced on both the success and the caught-failure path. customDetail is
            // empty here; only LoadDeltaStudentsForMode fills it.
            TC.DAL.Utils.Trace.TraceTimeDifference(_SessionId, methodPath, listDTO, startTicks, DateTime.Now.Ticks, customDetail);
            //
            return listDTO;
        }


        /// <summary>
        /// Return Flags
        /// </summary>
        /// <param name="onlyActive">when true filter to only IsVisible = 1 ( false )</param>
        /// <returns>Delta Flag DTO</returns>
        public DeltaFlagListDTO LoadAllDeltaFlags(bool onlyActive)
        {
            // Same preamble as the category loader, which gives this method its own path for
            // messages and traces.
            string methodName = TC.DAL.Utils.StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
            string methodPath = _ClassName + "." + methodName;
            long startTicks = DateTime.Now.Ticks;
            DeltaFlagListDTO listDTO = new DeltaFlagListDTO();
            //
            if (string.IsNullOrEmpty(_ConnectionString))
            {
                listDTO.FriendlyMsg = methodPath + ": ConnectionString is Missing";
                listDTO.ErrMsg = methodPath + ": ConnectionString is Missing";
                listDTO.Success = false;
                return listDTO;
            }
            //
            string SqlText = "";
            // For flags, onlyActive filters on the IsVisible column, not on an IsActive column.
            // Both queries sort by ID.
            if (onlyActive)
            {
                SqlText = _SelectActiveDeltaFlagsSQL;
            }
            else
            {
                SqlText = _SelectAllDeltaFlagsSQL;
            }
            //
            try
            {
                // Fill manages opening and closing the connection, as in the category loader.
                using (SqlConnection conn = new SqlConnection(_ConnectionString))
                {
                    //
                    using (SqlCommand cmd = new SqlCommand(SqlText, conn))
                    {
                        //
                        cmd.CommandTimeout = _TimeoutSeconds;
                        cmd.CommandType = CommandType.Text;
                        //
                        //
                        SqlDataAdapter da = new SqlDataAdapter(cmd);
                        //
                        //
                        DataSet ds = new DataSet();
                        //
                        //
                        da.Fill(ds);
                        //
                        //
                        listDTO.ResultCount = ds.Tables[0].Rows.Count;

                        //
                        foreach (DataRow dr in ds.Tables[0].Rows)
                        {
                            //
                            DeltaFlagDTO dfDTO = new DeltaFlagDTO();
                            // As with categories, a NULL ID fails the whole load.
                            dfDTO.ID = Convert.ToInt32(dr["ID"]);
                            //
                            dfDTO.SystemName = "";
                            if (!Convert.IsDBNull(dr["SystemName"]))
                            {
                                dfDTO.SystemName = Convert.ToString(dr["SystemName"]);
                            }
                            //
                            dfDTO.DisplayName = "";
                            if (!Convert.IsDBNull(dr["DisplayName"]))
                            {
                                dfDTO.DisplayName = Convert.ToString(dr["DisplayName"]);
                            }
                            //
                            dfDTO.ShortDisplayName = "";
                            if (!Convert.IsDBNull(dr["ShortDisplayName"]))
                            {
                                dfDTO.ShortDisplayName = Convert.ToString(dr["ShortDisplayName"]);
                            }
                            //
                            dfDTO.IsActive = false;
                            // The IsVisible column is stored in the DTO's IsActive property, so
                            // IsActive on a flag means visibility, and NULL means hidden.
                            if (!Convert.IsDBNull(dr["IsVisible"]))
                            {
                                dfDTO.IsActive = Convert.ToBoolean(dr["IsVisible"]);
                            }
                            //
                            //
                            listDTO.DTOlist.Add(dfDTO);
                        }
                        //
                        //
                        listDTO.Success = true;
                        //
                    }
                }
            }
            catch (Exception ex)
            {
                // Error handling matches the category loader, so FriendlyMsg and ErrMsg follow the
                // same format for every loader.
                string err = "SQL Error from " + methodPath + " (" + SqlText + "): " + ex.Message;
                //
                if (err.ToUpper().Contains("TIMEOUT"))
                {
                    listDTO.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    listDTO.FriendlyMsg = "A SQL error has occured (" + methodPath + ")";
                }
                TC.DAL.Utils.Trace.TraceErrorDAL(_SessionId, methodPath, err, _ConnectionString, ex, _UserName);
                listDTO.ErrMsg = err;
                listDTO.ResultCount = 0;
                listDTO.Success = false;
            }
            //
            //
            string customDetail = "";
            // Flag loading is timed separately from category loading, each under its own
            // methodPath.
            TC.DAL.Utils.Trace.TraceTimeDifference(_SessionId, methodPath, listDTO, startTicks, DateTime.Now.Ticks, customDetail);
            //
            return listDTO;
        }


        /// <summary>
        /// Load Banding information for the selected Delta Category
        /// </summary>
        /// <param name="categoryID">Delta Category ID</param>
        /// <returns>Delta Banding DTO</returns>
        public DeltaCategoryBandingListDTO LoadDeltaCategoryBandings(int categoryID)
        {
            // Loads the score bands of one category, highest Score first, as ordered by the SQL.
            string methodName = TC.DAL.Utils.StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
            string methodPath = _ClassName + "." + methodName;
            long startTicks = DateTime.Now.Ticks;
            DeltaCategoryBandingListDTO listDTO = new DeltaCategoryBandingListDTO();
            //
            if (string.IsNullOrEmpty(_ConnectionString))
            {
                listDTO.FriendlyMsg = methodPath + ": ConnectionString is Missing";
                listDTO.ErrMsg = methodPath + ": ConnectionString is Missing";
                listDTO.Success = false;
                return listDTO;
            }
            //
            string SqlText = _SelectDeltaCategoryBandingSQL;
            //
            try
            {
                // Only Fill touches the connection, so it opens and closes it.
                using (SqlConnection conn = new SqlConnection(_ConnectionString))
                {
                    //
                    SqlParameter oParam1 = new SqlParameter("@DeltaCategoryID", categoryID);
                    //
                    using (SqlCommand cmd = new SqlCommand(SqlText, conn))
                    {
                        //
                        cmd.CommandTimeout = _TimeoutSeconds;
                        cmd.CommandType = CommandType.Text;
                        // categoryID is not checked. A value with no matching bands, such as 0,
                        // simply returns Success with an empty list. An int value makes the
                        // parameter type Int.
                        cmd.Parameters.Add(oParam1);

                        //
                        //
                        SqlDataAdapter da = new SqlDataAdapter(cmd);
                        //
                        //
                        DataSet ds = new DataSet();
                        //
                        //
                        da.Fill(ds);
                        //
                        //
                        listDTO.ResultCount = ds.Tables[0].Rows.Count;

                        //
                        foreach (DataRow dr in ds.Tables[0].Rows)
                        {
                            //
                            DeltaCategoryBandingDTO dcbDTO = new DeltaCategoryBandingDTO();
                            // ID, DeltaScore, MinimumValue and MaximumValue are the aliases
                            // defined in _SelectDeltaCategoryBandingSQL. Renaming an alias there
                            // breaks the lookups here.
                            dcbDTO.ID = Convert.ToInt32(dr["ID"]);
                            //
                            dcbDTO.DeltaScoreName = "";
                            if (!Convert.IsDBNull(dr["DeltaScoreName"]))
                            {
                                dcbDTO.DeltaScoreName = Convert.ToString(dr["DeltaScoreName"]);
                            }
                            //
                            dcbDTO.DeltaScore = 0;
                            // A NULL Score becomes a DeltaScore of 0.
                            if (!Convert.IsDBNull(dr["DeltaScore"]))
                            {
                                dcbDTO.DeltaScore = Convert.ToInt32(dr["DeltaScore"]);
                            }
                            //
                            dcbDTO.MinValue = "";
                            if (!Convert.IsDBNull(dr["MinimumValue"]))
                            {
                                // Bounds are kept as strings, so a NULL bound gives "" and stays
                                // distinct from "0". decimal.ToString uses the current culture, so
                                // 12.5 becomes "12,5" under a comma-decimal culture.
                                dcbDTO.MinValue = Convert.ToDecimal(dr["MinimumValue"]).ToString();
                            }
                            //
                            dcbDTO.MaxValue = "";
                            if (!Convert.IsDBNull(dr["MaximumValue"]))
                            {
                                // The upper bound follows the same rule, so an open-ended band has
                                // an empty MaxValue.
                                dcbDTO.MaxValue = Convert.ToDecimal(dr["MaximumValue"]).ToString();
                            }
                            //
                            //
                            listDTO.DTOlist.Add(dcbDTO);
                        }
                        //
                        //
                        listDTO.Success = true;
                        //
                    }
                }
            }
            catch (Exception ex)
            {
                // The error text includes the banding SELECT but not the category ID value.
                string err = "SQL Error from " + methodPath + " (" + SqlText + "): " + ex.Message;
                //
                if (err.ToUpper().Contains("TIMEOUT"))
                {
                    listDTO.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    listDTO.FriendlyMsg = "A SQL error has occured (" + methodPath + ")";
                }
                TC.DAL.Utils.Trace.TraceErrorDAL(_SessionId, methodPath, err, _ConnectionString, ex, _UserName);
                listDTO.ErrMsg = err;
                listDTO.ResultCount = 0;
                listDTO.Success = false;
            }
            //
            //
            string customDetail = "";
            // Banding loads are traced with an empty customDetail, so the category ID does not
            // appear in the timing trace.
            TC.DAL.Utils.Trace.TraceTimeDifference(_SessionId, methodPath, listDTO, startTicks, DateTime.Now.Ticks, customDetail);
            //
            return listDTO;
        }


        /// <summary>
        /// Load Weekly values for selected student
        /// </summary>
        /// <param name="selectedYear">Acad Yr</param>
        /// <param name="studentID">OGP Student ID</param>
        /// <returns>List of weekly values</returns>
        public DeltaWeeklyScoreListDTO LoadDeltaStudentWeeklyScores(string selectedYear, int studentID)
        {
            // Returns one DTO per row of the weekly-scores procedure for a student and academic
            // year.
            string methodName = TC.DAL.Utils.StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
            string methodPath = _ClassName + "." + methodName;
            long startTicks = DateTime.Now.Ticks;
            DeltaWeeklyScoreListDTO listDTO = new DeltaWeeklyScoreListDTO();
            //
            if (string.IsNullOrEmpty(_ConnectionString))
            {
                listDTO.FriendlyMsg = methodPath + ": ConnectionString is Missing";
                listDTO.ErrMsg = methodPath + ": ConnectionString is Missing";
                listDTO.Success = false;
                return listDTO;
            }
            //
            string SqlText = _SelectDeltaStudentWeeklyScoresSP;
            //
            try
            {
                // The connection is opened and closed by Fill.
                using (SqlConnection conn = new SqlConnection(_ConnectionString))
                {
                    //
                    string param1 = "@AcademicYearID";
                    // Parameter names must match the procedure's declared parameters, because
                    // stored procedure parameters are bound by name.
                    string param2 = "@StudentID";
                    //
                    //
                    SqlParameter oParam1 = new SqlParameter(param1, selectedYear);
                    // selectedYear is passed as a string (NVarChar) and studentID as an int.
                    SqlParameter oParam2 = new SqlParameter(param2, studentID);
                    //
                    using (SqlCommand cmd = new SqlCommand(SqlText, conn))
                    {
                        //
                        cmd.CommandTimeout = _TimeoutSeconds;
                        // StoredProcedure, because SqlText holds only the procedure name.
                        // Switching to Text would make the server run the name without its
                        // parameters.
                        cmd.CommandType = CommandType.StoredProcedure;
                        cmd.Parameters.Add(oParam1);
                        cmd.Parameters.Add(oParam2);
                        //
                        //
                        SqlDataAdapter da = new SqlDataAdapter(cmd);
                        //
                        //
                        DataSet ds = new DataSet();
                        //
                        //
                        da.Fill(ds);
                        //
                        //
                        listDTO.ResultCount = ds.Tables[0].Rows.Count;

                        //
                        foreach (DataRow dr in ds.Tables[0].Rows)
                        {
                            //
                            DeltaWeeklyScoreDTO dwsDTO = new DeltaWeeklyScoreDTO();
                            // ID is required. A NULL ID fails the call.
                            dwsDTO.ID = Convert.ToInt32(dr["ID"]);
                            //
                            dwsDTO.WeekSeq = -1;
                            // WeekSeq starts at -1 and WeekName at "". -1 stays in place for rows
                            // whose ScoreName is NULL, because AssignWeekSeq is not called for
                            // them.
                            dwsDTO.WeekName = "";
                            if (!Convert.IsDBNull(dr["ScoreName"]))
                            {
                                dwsDTO.WeekName = Convert.ToString(dr["ScoreName"]);
                                // AssignWeekSeq runs after WeekName is set, and only for a
                                // non-null name. Any sequence it sets therefore comes from the
                                // stored name.
                                dwsDTO.AssignWeekSeq(dwsDTO.WeekName);
                            }
                            //
                            dwsDTO.WeekValue = 0;
                            if (!Convert.IsDBNull(dr["ScoreValue"]))
                            {
                                // A NULL ScoreValue becomes 0.
                                dwsDTO.WeekValue = Convert.ToInt32(dr["ScoreValue"]);
                            }
                            //
                            //
                            listDTO.DTOlist.Add(dwsDTO);
                        }
                        //
                        //
                        listDTO.Success = true;
                        //
                    }
                }
            }
            catch (Exception ex)
            {
                // The err text names the procedure, not the argument values.
                string err = "SQL Error from " + methodPath + " (" + SqlText + "): " + ex.Message;
                //
                if (err.ToUpper().Contains("TIMEOUT"))
                {
                    listDTO.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    listDTO.FriendlyMsg = "A SQL error has occured (" + methodPath + ")";
                }
                TC.DAL.Utils.Trace.TraceErrorDAL(_SessionId, methodPath, err, _ConnectionString, ex, _UserName);
                listDTO.ErrMsg = err;
                listDTO.ResultCount = 0;
                listDTO.Success = false;
            }
            //
            //
            string customDetail = "";
            // Timed like the other loaders, with no custom detail.
            TC.DAL.Utils.Trace.TraceTimeDifference(_SessionId, methodPath, listDTO, startTicks, DateTime.Now.Ticks, customDetail);
            //
            return listDTO;
        }


        /// <summary>
        /// Load Delta Category Weekly Scores
        /// </summary>
        /// <param name="selectedYear">Acad Yr</param>
        /// <param name="categoryID">Delta Category ID</param>
        /// <param name="studentID">OGP Student ID</param>
        /// <returns>List of weekly scores</returns>
        public DeltaWeeklyScoreListDTO LoadDeltaStudentCategoryWeeklyScores(string selectedYear, int categoryID, int studentID)
        {
            // Per-category weekly scores, using the same DTO shape as the overall weekly scores.
            string methodName = TC.DAL.Utils.StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
            string methodPath = _ClassName + "." + methodName;
            long startTicks = DateTime.Now.Ticks;
            DeltaWeeklyScoreListDTO listDTO = new DeltaWeeklyScoreListDTO();
            //
            if (string.IsNullOrEmpty(_ConnectionString))
            {
                listDTO.FriendlyMsg = methodPath + ": ConnectionString is Missing";
                listDTO.ErrMsg = methodPath + ": ConnectionString is Missing";
                listDTO.Success = false;
                return listDTO;
            }
            //
            // category ID is 0 for flag category
            if ( categoryID <= 0 )
            {
                // no weekly scores for flag category
                listDTO.Success = true;
                // A categoryID of 0 or below returns a successful, empty list without calling the
                // procedure. ResultCount is left untouched and no timing trace is written. Only
                // this method has the guard; the weekly-values method sends such IDs to its
                // procedure.
                return listDTO;
            }
            //
            string SqlText = _SelectDeltaStudentCategoryWeeklyScoresSP;
            //
            try
            {
                // Only reached for categoryID >= 1.
                using (SqlConnection conn = new SqlConnection(_ConnectionString))
                {
                    //
                    string param1 = "@AcademicYearID";
                    string param2 = "@StudentID";
                    // The third parameter carries the category on top of year and student.
                    string param3 = "@DeltaCategoryID";
                    //
                    //
                    SqlParameter oParam1 = new SqlParameter(param1, selectedYear);
                    SqlParameter oParam2 = new SqlParameter(param2, studentID);
                    // All three values are passed unchanged.
                    SqlParameter oParam3 = new SqlParameter(param3, categoryID);
                    //
                    using (SqlCommand cmd = new SqlCommand(SqlText, conn))
                    {
                        //
                        cmd.CommandTimeout = _TimeoutSeconds;
                        // The procedure binds parameters by name, so their order of addition does
                        // not matter.
                        cmd.CommandType = CommandType.StoredProcedure;
                        cmd.Parameters.Add(oParam1);
                        cmd.Parameters.Add(oParam2);
                        cmd.Parameters.Add(oParam3);
                        //
                        //
                        SqlDataAdapter da = new SqlDataAdapter(cmd);
                        //
                        //
                        DataSet ds = new DataSet();
                        //
                        //
                        da.Fill(ds);
                        //
                        //
                        listDTO.ResultCount = ds.Tables[0].Rows.Count;

                        //
                        foreach (DataRow dr in ds.Tables[0].Rows)
                        {
                            //
                            DeltaWeeklyScoreDTO dwsDTO = new DeltaWeeklyScoreDTO();
                            // Same ID rule as the other loaders.
                            dwsDTO.ID = Convert.ToInt32(dr["ID"]);
                            //
                            dwsDTO.WeekSeq = -1;
                            dwsDTO.WeekName = "";
                            if (!Convert.IsDBNull(dr["ScoreName"]))
                            {
                                dwsDTO.WeekName = Convert.ToString(dr["ScoreName"]);
                                // Week sequencing uses the same call as the overall weekly scores,
                                // so both lists can be ordered the same way.
                                dwsDTO.AssignWeekSeq(dwsDTO.WeekName);
                            }
                            //
                            dwsDTO.WeekValue = 0;
                            if (!Convert.IsDBNull(dr["ScoreValue"]))
                            {
                                // A NULL ScoreValue becomes 0.
                                dwsDTO.WeekValue = Convert.ToInt32(dr["ScoreValue"]);
                            }
                            //
                            //
                            listDTO.DTOlist.Add(dwsDTO);
                        }
                        //
                        //
                        listDTO.Success = true;
                        //
                    }
                }
            }
            catch (Exception ex)
            {
                // Same error handling; on failure the list may still hold rows already mapped.
                string err = "SQL Error from " + methodPath + " (" + SqlText + "): " + ex.Message;
                //
                if (err.ToUpper().Contains("TIMEOUT"))
                {
                    listDTO.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    listDTO.FriendlyMsg = "A SQL error has occured (" + methodPath + ")";
                }
                TC.DAL.Utils.Trace.TraceErrorDAL(_SessionId, methodPath, err, _ConnectionString, ex, _UserName);
                listDTO.ErrMsg = err;
                listDTO.ResultCount = 0;
                listDTO.Success = false;
            }
            //
            //
            string customDetail = "";
            // Reached only when the category guard passed.
            TC.DAL.Utils.Trace.TraceTimeDifference(_SessionId, methodPath, listDTO, startTicks, DateTime.Now.Ticks, customDetail);
            //
            return listDTO;
        }


        /// <summary>
        /// Load Delta Category Weekly Values
        /// </summary>
        /// <param name="selectedYear">Acad Yr</param>
        /// <param name="categoryID">Delta Category ID</param>
        /// <param name="studentID">OGP Student ID</param>
        /// <returns>List of weekly values</returns>
        public DeltaWeeklyScoreListDTO LoadDeltaStudentCategoryWeeklyValues(string selectedYear, int categoryID, int studentID)
        {
            // Loads the underlying weekly values of a category, as opposed to the scores loaded
            // above.
            string methodName = TC.DAL.Utils.StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
            string methodPath = _ClassName + "." + methodName;
            long startTicks = DateTime.Now.Ticks;
            DeltaWeeklyScoreListDTO listDTO = new DeltaWeeklyScoreListDTO();
            //
            if (string.IsNullOrEmpty(_ConnectionString))
            {
                listDTO.FriendlyMsg = methodPath + ": ConnectionString is Missing";
                listDTO.ErrMsg = methodPath + ": ConnectionString is Missing";
                listDTO.Success = false;
                return listDTO;
            }
            //
            string SqlText = _SelectDeltaStudentCategoryWeeklyValuesSP;
            //
            try
            {
                // There is no categoryID guard here. A categoryID of 0 reaches the procedure, and
                // the result depends on what that procedure returns.
                using (SqlConnection conn = new SqlConnection(_ConnectionString))
                {
                    //
                    string param1 = "@AcademicYearID";
                    string param2 = "@StudentID";
                    // Parameter names match those of the category scores procedure.
                    string param3 = "@DeltaCategoryID";
                    //
                    //
                    SqlParameter oParam1 = new SqlParameter(param1, selectedYear);
                    SqlParameter oParam2 = new SqlParameter(param2, studentID);
                    // categoryID is passed unchanged, including 0 or negative values.
                    SqlParameter oParam3 = new SqlParameter(param3, categoryID);
                    //
                    using (SqlCommand cmd = new SqlCommand(SqlText, conn))
                    {
                        //
                        cmd.CommandTimeout = _TimeoutSeconds;
                        // Called as a stored procedure by name.
                        cmd.CommandType = CommandType.StoredProcedure;
                        cmd.Parameters.Add(oParam1);
                        cmd.Parameters.Add(oParam2);
                        cmd.Parameters.Add(oParam3);
                        //
                        //
                        SqlDataAdapter da = new SqlDataAdapter(cmd);
                        //
                        //
                        DataSet ds = new DataSet();
                        //
                        //
                        da.Fill(ds);
                        //
                        //
                        listDTO.ResultCount = ds.Tables[0].Rows.Count;

                        //
                        foreach (DataRow dr in ds.Tables[0].Rows)
                        {
                            //
                            DeltaWeeklyScoreDTO dwsDTO = new DeltaWeeklyScoreDTO();
                            // Same ID rule as the other loaders.
                            dwsDTO.ID = Convert.ToInt32(dr["ID"]);
                            //
                            dwsDTO.WeekSeq = -1;
                            dwsDTO.WeekName = "";
                            // This procedure returns ValName and ValValue instead of ScoreName and
                            // ScoreValue. They are mapped into the same WeekName and WeekValue
                            // properties, so callers handle values and scores with one DTO type.
                            if (!Convert.IsDBNull(dr["ValName"]))
                            {
                                dwsDTO.WeekName = Convert.ToString(dr["ValName"]);
                                // As with scores, the sequence is assigned only for non-null
                                // names.
                                dwsDTO.AssignWeekSeq(dwsDTO.WeekName);
                            }
                            //
                            dwsDTO.WeekValue = 0;
                            if (!Convert.IsDBNull(dr["ValValue"]))
                            {
                                // A NULL ValValue becomes 0, and a fractional value is rounded to
                                // an int.
                                dwsDTO.WeekValue = Convert.ToInt32(dr["ValValue"]);
                            }
                            //
                            //
                            listDTO.DTOlist.Add(dwsDTO);
                        }
                        //
                        //
                        listDTO.Success = true;
                        //
                    }
                }
            }
            catch (Exception ex)
            {
                // The same timeout check and message format as the other loaders.
                string err = "SQL Error from " + methodPath + " (" + SqlText + "): " + ex.Message;
                //
                if (err.ToUpper().Contains("TIMEOUT"))
                {
                    listDTO.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    listDTO.FriendlyMsg = "A SQL error has occured (" + methodPath + ")";
                }
                TC.DAL.Utils.Trace.TraceErrorDAL(_SessionId, methodPath, err, _ConnectionString, ex, _UserName);
                listDTO.ErrMsg = err;
                listDTO.ResultCount = 0;
                listDTO.Success = false;
            }
            //
            //
            string customDetail = "";
            // Timing is traced with an empty detail.
            TC.DAL.Utils.Trace.TraceTimeDifference(_SessionId, methodPath, listDTO, startTicks, DateTime.Now.Ticks, customDetail);
            //
            return listDTO;
        }


        /// <summary>
        /// Load Interventions for selected student
        /// </summary>
        /// <param name="selectedYear">Acad Yr</param>
        /// <param name="studentRef">OGP StudentRef</param>
        /// <returns>List of interventions</returns>
        public DeltaInterventionListDTO LoadStudentInterventions(string selectedYear, string studentRef)
        {
            // Loads intervention records for one student and year.
            string methodName = TC.DAL.Utils.StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
            string methodPath = _ClassName + "." + methodName;
            long startTicks = DateTime.Now.Ticks;
            DeltaInterventionListDTO listDTO = new DeltaInterventionListDTO();
            //
            if (string.IsNullOrEmpty(_ConnectionString))
            {
                listDTO.FriendlyMsg = methodPath + ": ConnectionString is Missing";
                listDTO.ErrMsg = methodPath + ": ConnectionString is Missing";
                listDTO.Success = false;
                return listDTO;
            }
            //
            string SqlText = _SelectDeltaStudentInterventionsSP;
            //
            try
            {
                using (SqlConnection conn = new SqlConnection(_ConnectionString))
                {
                    //
                    string param1 = "@AcademicYearID";
                    // Interventions are looked up by the string StudentRef, not the int student ID
                    // used by the weekly methods.
                    string param2 = "@StudentRef";
                    //
                    //
                    SqlParameter oParam1 = new SqlParameter(param1, selectedYear);
                    // studentRef is passed as given. A null reference is not checked here.
                    SqlParameter oParam2 = new SqlParameter(param2, studentRef);
                    //
                    using (SqlCommand cmd = new SqlCommand(SqlText, conn))
                    {
                        //
                        cmd.CommandTimeout = _TimeoutSeconds;
                        cmd.CommandType = CommandType.StoredProcedure;
                        cmd.Parameters.Add(oParam1);
                        cmd.Parameters.Add(oParam2);
                        //
                        //
                        SqlDataAdapter da = new SqlDataAdapter(cmd);
                        //
                        //
                        DataSet ds = new DataSet();
                        //
                        //
                        da.Fill(ds);
                        //
                        //
                        listDTO.ResultCount = ds.Tables[0].Rows.Count;

                        //
                        foreach (DataRow dr in ds.Tables[0].Rows)
                        {
                            //
                            DeltaInterventionDTO diDTO = new DeltaInterventionDTO();
                            // A NULL ID fails the whole call.
                            diDTO.ID = Convert.ToInt32(dr["ID"]);
                            //
                            diDTO.Information = "";
                            if (!Convert.IsDBNull(dr["Information"]))
                            {
                                diDTO.Information = Convert.ToString(dr["Information"]);
                            }
                            //
                            diDTO.CourseCode = "";
                            if (!Convert.IsDBNull(dr["CourseCode"]))
                            {
                                diDTO.CourseCode = Convert.ToString(dr["CourseCode"]);
                            }
                            //
                            diDTO.CourseTitle = "";
                            if (!Convert.IsDBNull(dr["CourseTitle"]))
                            {
                                diDTO.CourseTitle = Convert.ToString(dr["CourseTitle"]);
                            }
                            //
                            if (!Convert.IsDBNull(dr["InterventionDate"]))
                            {
                                // Unlike the other fields, no default is assigned first. A NULL
                                // date leaves InterventionDate at the value a new DTO starts with.
                                diDTO.InterventionDate = Convert.ToDateTime(dr["InterventionDate"]);
                            }
                            //
                            diDTO.WeekNum = 0;
                            if (!Convert.IsDBNull(dr["WeekNum"]))
                            {
                                // A NULL WeekNum becomes 0.
                                diDTO.WeekNum = Convert.ToInt32(dr["WeekNum"]);
                            }
                            //
                            //
                            listDTO.DTOlist.Add(diDTO);
                        }
                        //
                        //
                        listDTO.Success = true;
                        //
                    }
                }
            }
            catch (Exception ex)
            {
                // Same error format as the other loaders.
                string err = "SQL Error from " + methodPath + " (" + SqlText + "): " + ex.Message;
                //
                if (err.ToUpper().Contains("TIMEOUT"))
                {
                    listDTO.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    listDTO.FriendlyMsg = "A SQL error has occured (" + methodPath + ")";
                }
                TC.DAL.Utils.Trace.TraceErrorDAL(_SessionId, methodPath, err, _ConnectionString, ex, _UserName);
                listDTO.ErrMsg = err;
                listDTO.ResultCount = 0;
                listDTO.Success = false;
            }
            //
            //
            string customDetail = "";
            // Intervention loading is traced with no custom detail.
            TC.DAL.Utils.Trace.TraceTimeDifference(_SessionId, methodPath, listDTO, startTicks, DateTime.Now.Ticks, customDetail);
            //
            return listDTO;
        }




        /// <summary>
        /// Load Delta Students for the selected grouping mode
        /// </summary>
        /// <param name="mode">grouping type</param>
        /// <param name="selectedYear">Acad Yr</param>
        /// <param name="loggedOnStaffId">logged on staff ID</param>
        /// <param name="deltaFlagsDTO">Delta Flags</param>
        /// <param name="deltaCategoriesDTO">Delta Categories</param>
        /// <param name="deltaMode">STUDENT or enrolment mode</param>
        /// <param name="changeAgainstValue">number of weeks for the trend</param>
        /// <param name="allCourses">show all courses</param>
        /// <param name="radioSelected">selected option</param>
        /// <param name="ID">grouping ID</param>
        /// <param name="maxRowsAllowed">maximum number of rows returned</param>
        /// <returns>List of students</returns>
        public StudentListDTO LoadDeltaStudentsForMode(string mode, string selectedYear, int loggedOnStaffId, DeltaFlagListDTO deltaFlagsDTO, DeltaCategoryListDTO deltaCategoriesDTO, string deltaMode, int changeAgainstValue, bool allCourses, int radioSelected, string ID, int maxRowsAllowed)
        {
            // Returns students or enrolments for a grouping, mapped with the supplied category and
            // flag lists and capped at maxRowsAllowed.
            string methodName = TC.DAL.Utils.StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
            string methodPath = _ClassName + "." + methodName;
            long startTicks = DateTime.Now.Ticks;
            //
            StudentListDTO listDTO = new StudentListDTO();
            //
            if (string.IsNullOrEmpty(_ConnectionString))
            {
                listDTO.FriendlyMsg = methodPath + ": ConnectionString is Missing";
                listDTO.ErrMsg = methodPath + ": ConnectionString is Missing";
                listDTO.Success = false;
                return listDTO;
            }
            //
            string SqlText = "";
            // This is an exact, case-sensitive match: only "STUDENT" selects the student
            // procedure, and "student", null or any other value selects the enrolment procedure.
            // The same test is repeated when parameters are built and when rows are mapped, which
            // keeps the procedure, its parameters and the row mapper consistent.
            if (deltaMode == "STUDENT")
            {
                SqlText = _SelectDeltaStudentsSP;
            }
            else
            {
                SqlText = _SelectDeltaEnrolmentsSP;
            }
            //
            try
            {
                using (SqlConnection conn = new SqlConnection(_ConnectionString))
                {
                    //
                    string param1 = "@ID";
                    // The names are first set to the values shared by both modes and then renamed
                    // per mode below.
                    string param2 = "@GroupingType";
                    // Empty until a mode branch assigns it.
                    string param3 = "";
                    // The staff parameter is common to both procedures.
                    string param4 = "@StaffID";
                    //
                    //
                    SqlParameter oParam1 = null;
                    SqlParameter oParam2 = null;
                    SqlParameter oParam3 = null;
                    SqlParameter oParam4 = null;
                    SqlParameter oParam5 = null;
                    //
                    //
                    oParam1 = new SqlParameter(param1, ID);
                    // @ID (the grouping ID, passed as a string) and @GroupingType (mode) go to
                    // both procedures.
                    oParam2 = new SqlParameter(param2, mode);
                    //
                    if ( deltaMode == "STUDENT" )
                    {
                        // Reassigning param1 does not rename oParam1. That parameter was already
                        // built with "@ID", and changing the local variable does not alter it.
                        param1 = "@AcademicYearID";
                        param3 = "@NumWeeksTrend";

                        //
                        oParam3 = new SqlParameter(param1, selectedYear);
                        // Student parameters are @ID, @GroupingType, @AcademicYearID,
                        // @NumWeeksTrend (changeAgainstValue) and @StaffID. allCourses is ignored
                        // in this mode.
                        oParam4 = new SqlParameter(param3, changeAgainstValue);
                    }
                    else
                    {
                        // Enrolment parameters are @ID, @GroupingType, @ShowAllCourses (a bool,
                        // sent as Bit), @AcademicYearID and @StaffID. changeAgainstValue is
                        // ignored here.
                        param1 = "@ShowAllCourses";
                        param3 = "@AcademicYearID";
                        //
                        oParam3 = new SqlParameter(param1, allCourses);
                        oParam4 = new SqlParameter(param3, selectedYear);
                    }
                    // Added in both modes as the fifth parameter.
                    oParam5 = new SqlParameter(param4, loggedOnStaffId);
                    //
                    using (SqlCommand cmd = new SqlCommand(SqlText, conn))
                    {
                        //
                        cmd.CommandTimeout = _TimeoutSeconds;
                        // The parameters are bound by name, so the different order of year and the
                        // fourth value between the two modes does not matter.
                        cmd.CommandType = CommandType.StoredProcedure;
                        cmd.Parameters.Add(oParam1);
                        cmd.Parameters.Add(oParam2);
                        cmd.Parameters.Add(oParam3);
                        cmd.Parameters.Add(oParam4);
                        // All five parameters are non-null SqlParameter objects at this point in
                        // either mode.
                        cmd.Parameters.Add(oParam5);
                        //
                        //
                        SqlDataAdapter da = new SqlDataAdapter(cmd);
                        //
                        //
                        DataSet ds = new DataSet();
                        //
                        //
                        da.Fill(ds);
                        //
                        //
                        listDTO.ResultCount = ds.Tables[0].Rows.Count;

                        //
                        foreach (DataRow dr in ds.Tables[0].Rows)
                        {
                            //
                            StudentDTO sDTO = new StudentDTO();
                            // The row mapper is chosen with the same deltaMode test. radioSelected
                            // reaches only the student mapper, and both mappers receive the
                            // category list, the flag list, the row and -1.
                            if (deltaMode == "STUDENT")
                            {
                                // The student mapper also receives radioSelected.
                                sDTO.CopyDeltaRowStudent(deltaCategoriesDTO, deltaFlagsDTO, radioSelected, dr, -1);
                            }
                            else
                            {
                                // The enrolment mapper has no radioSelected argument.
                                sDTO.CopyDeltaRowEnrolment(deltaCategoriesDTO, deltaFlagsDTO, dr, -1);
                            }
                            //
                            listDTO.DTOlist.Add(sDTO);
                            //
                            if (listDTO.DTOlist.Count >= maxRowsAllowed)
                            {
                                // The cap is checked after each add. With 500 rows and
                                // maxRowsAllowed 200, DTOlist holds 200 entries while ResultCount
                                // still reads 500. A cap of 0 or below still adds one row before
                                // breaking. The DataSet already holds every row; the cap only
                                // limits mapping.
                                break;
                            }

                        }
                        //
                        //
                        listDTO.Success = true;
                        //
                    }
                }
            }
            catch (Exception ex)
            {
                // The error text names whichever procedure was selected for deltaMode.
                string err = "SQL Error from " + methodPath + " (" + SqlText + "): " + ex.Message;
                //
                if (err.ToUpper().Contains("TIMEOUT"))
                {
                    listDTO.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    listDTO.FriendlyMsg = "A SQL error has occured (" + methodPath + ")";
                }
                // The error is traced with the same arguments as in the loaders.
                TC.DAL.Utils.Trace.TraceErrorDAL(_SessionId, methodPath, err, _ConnectionString, ex, _UserName);
                listDTO.ErrMsg = err;
                listDTO.ResultCount = 0;
                listDTO.Success = false;
            }
            //
            //
            string customDetail = "Year=" + selectedYear + " Mode=" + mode;
            // This is the only method that passes detail to the timing trace: "Year=" plus
            // selectedYear and " Mode=" plus mode, recorded on success and failure alike.
            TC.DAL.Utils.Trace.TraceTimeDifference(_SessionId, methodPath, listDTO, startTicks, DateTime.Now.Ticks, customDetail);
            //
            return listDTO;
        }



        /// <summary>
        /// Adds the staff member and student pair to the watch list when isWatchListed is true and
        /// removes it otherwise. Success is true only when exactly one row changed.
        /// </summary>
        public BaseDTO UpdateStudentWatchList(string selectedYear, int loggedOnStaffId, int studentID, bool isWatchListed)
        {
            string methodName = TC.DAL.Utils.StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
            string methodPath = _ClassName + "." + methodName;
            long startTicks = DateTime.Now.Ticks;
            BaseDTO updateDTO = new BaseDTO();
            //
            if (string.IsNullOrEmpty(_ConnectionString))
            {
                updateDTO.FriendlyMsg = methodPath + ": ConnectionString is Missing";
                updateDTO.ErrMsg = methodPath + ": ConnectionString is Missing";
                updateDTO.Success = false;
                return updateDTO;
            }
            //
            string SqlText = "";
            // Both statements key on the same StaffID and OGP_StudentID pair.
            if (isWatchListed)
            {
                SqlText = _InsertStudentWatchListSQL;
            }
            else
            {
                SqlText = _DeleteStudentWatchListSQL;
            }
            //
            try
            {
                using (SqlConnection conn = new SqlConnection(_ConnectionString))
                {
                    // Unlike Fill, ExecuteNonQuery needs an open connection, so the connection is
                    // opened explicitly. Disposing the using block closes it.
                    conn.Open();
                    //
                    string param1 = "@StaffId";
                    // Each parameter appears twice in the insert text but is added to the command
                    // once.
                    string param2 = "@StudentID";
                    //
                    SqlParameter oParam1 = new SqlParameter(param1, loggedOnStaffId);
                    // Both IDs are ints, so the parameters are typed Int.
                    SqlParameter oParam2 = new SqlParameter(param2, studentID);
                    //
                    //
                    using (SqlCommand cmd = new SqlCommand(SqlText, conn))
                    {
                        //
                        cmd.CommandTimeout = _TimeoutSeconds;
                        // Text, because the insert and delete are inline statements.
                        cmd.CommandType = CommandType.Text;
                        cmd.Parameters.Add(oParam1);
                        cmd.Parameters.Add(oParam2);
                        //
                        int rowsAffected = 0;
                        //
                        rowsAffected = cmd.ExecuteNonQuery();
                        //
                        if (rowsAffected == 1)
                        {
                            // One affected row means the pair was newly inserted or exactly one
                            // entry was deleted.
                            updateDTO.Success = true;
                        }
                        else if( rowsAffected == 0 )
                        {
                            // Zero rows occurs when the pair is already listed (the NOT EXISTS
                            // skips the insert) or when no entry matches the delete. Both cases
                            // report the same failure text.
                            updateDTO.ErrMsg = updateDTO.FriendlyMsg = "Watchlist could Not be Updated";
                            updateDTO.Success = false;
                        }
                        else
                        {
                            // More than one row can only come from the delete, when several
                            // identical pairs existed. All of them are removed, but the call still
                            // reports failure.
                            updateDTO.ErrMsg = updateDTO.FriendlyMsg = "Watchlist could Not be Updated";
                            updateDTO.Success = false;
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // Same error format as the loaders, naming the insert or delete text.
                string err = "SQL Error from " + methodPath + " (" + SqlText + "): " + ex.Message;
                //
                if (err.ToUpper().Contains("TIMEOUT"))
                {
                    updateDTO.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    // This short text is only the user-facing message. ErrMsg is overwritten just
                    // below with the detailed err.
                    updateDTO.FriendlyMsg = "An error occured Saving Group Students";
                }
                // The failure is traced with the same arguments as in the loaders.
                TC.DAL.Utils.Trace.TraceErrorDAL(_SessionId, methodPath, err, _ConnectionString, ex, _UserName);
                updateDTO.ErrMsg = err;
                updateDTO.ResultCount = 0;
                updateDTO.Success = false;
            }
            //
            //
            string customDetail = "";
            // Timing is traced for success, a row-count failure or an exception; only the
            // missing-connection return skips it.
            TC.DAL.Utils.Trace.TraceTimeDifference(_SessionId, methodPath, updateDTO, startTicks, DateTime.Now.Ticks, customDetail);
            //
            return updateDTO;
        }

        #endregion General Select Methods


        #region Class Level Constants

        /// <summary>
        /// This initializer runs in the type initializer. new StackFrame() captures that frame,
        /// whose DeclaringType is DeltaMGR, so the full name "TC.DAL.DataMGT.DeltaMGR" is passed to
        /// ShortenFullNamespace once, and the result is shared by every instance.
        /// </summary>
        private static string _ClassName = TC.DAL.Utils.StringUtils.ShortenFullNamespace((new StackFrame()).GetMethod().DeclaringType.FullName);

        /// <summary>
        /// SELECT * means the mapper finds columns by name at run time. Renaming or dropping a read
        /// column makes LoadAllDeltaCategories fail through its catch.
        /// </summary>
        private static string _SelectActiveDeltaCategoriesSQL = "SELECT * FROM Delta_Category WHERE IsActive = 1 ORDER BY OrderBy";
        private static string _SelectAllDeltaCategoriesSQL = "SELECT * FROM Delta_Category ORDER BY OrderBy";
        /// <summary>
        /// The flag definitions use IsVisible, which the flag loader maps to IsActive.
        /// </summary>
        private static string _SelectActiveDeltaFlagsSQL = "SELECT * FROM Delta_Student_InformationFlag_Definition WHERE IsVisible = 1 ORDER BY ID";
        private static string _SelectAllDeltaFlagsSQL = "SELECT * FROM Delta_Student_InformationFlag_Definition ORDER BY ID";
        /// <summary>
        /// [Min] and [Max] are bracketed so they are read as column names, then aliased to the
        /// names LoadDeltaCategoryBandings reads. Rows come back highest Score first.
        /// </summary>
        private static string _SelectDeltaCategoryBandingSQL = "SELECT ID, Score AS DeltaScore, DeltaScoreName, [Min] AS MinimumValue,    [Max] AS MaximumValue FROM    Delta_Category_Banding WHERE     DeltaCategoryID = @DeltaCategoryID ORDER BY     Score DESC";

        /// <summary>
        /// These hold only procedure names; the methods that use them set
        /// CommandType.StoredProcedure.
        /// </summary>
        private static string _SelectDeltaStudentInterventionsSP = "sp_WebPlus_Delta_StudentInterventions_Select";
        private static string _SelectDeltaStudentWeeklyScoresSP = "sp_WebPlus_Delta_StudentWeeklyScores_Select";
        private static string _SelectDeltaStudentCategoryWeeklyScoresSP = "sp_WebPlus_Delta_StudentWeeklyCategoryScores_Select";
        private static string _SelectDeltaStudentCategoryWeeklyValuesSP = "sp_WebPlus_Delta_StudentWeeklyCategoryValues_Select";
        /// <summary>
        /// This procedure is selected when deltaMode is exactly "STUDENT".
        /// </summary>
        private static string _SelectDeltaStudentsSP = "sp_WebPlus_Delta_StudentScores_Select";
        /// <summary>
        /// This procedure is selected for every other deltaMode.
        /// </summary>
        private static string _SelectDeltaEnrolmentsSP = "sp_WebPlus_Delta_EnrolmentInfo_Select";

        /// <summary>
        /// Because of the NOT EXISTS condition, repeating the insert for a pair already listed
        /// inserts 0 rows and never creates a duplicate.
        /// </summary>
        private static string _InsertStudentWatchListSQL = "INSERT INTO Delta_Watchlist (StaffID, OGP_StudentID) SELECT @StaffID, @StudentID WHERE NOT EXISTS (SELECT 1 FROM Delta_Watchlist WHERE StaffID = @StaffID AND OGP_StudentID = @StudentID)";
        /// <summary>
        /// The delete removes every row for the pair, so its row count can be 0, 1 or more.
        /// </summary>
        private static string _DeleteStudentWatchListSQL = "DELETE FROM Delta_Watchlist WHERE StaffID = @StaffID AND OGP_StudentID = @StudentID";

        #endregion Class Level Constants


    }
}
