/*
 * Reads grade lookup data from SQL Server and returns it as DTO lists that carry a success flag, a
 * row count and error texts instead of throwing. Each Load method follows the same path: build a
 * trace label, return a failure DTO at once when the connection string is empty, run one stored
 * procedure or text query through a SqlDataAdapter into a DataSet, and copy each row of the first
 * table into a DTO. On any exception it fills user and technical messages and logs through
 * Utils.Trace. The connection string, session id and command timeout are instance state set by the
 * constructors and shared by every method, and the methods need no particular call order.
 */
using System;
using System.Diagnostics;
using System.Data;
using System.Data.SqlClient;
using TC.DAL.DataMGT.DTO;
using TC.DAL.Utils;
using System.Reflection;
using TC.DAL;




namespace TC.DAL.DataMGT
{
    /// <summary>
    /// No connection is held between calls: each Load method creates its own SqlConnection and
    /// disposes it before returning, so one instance can serve repeated calls. The methods differ
    /// on empty results: LoadAvailableStudentGradesVA and LoadEffortGrades report success with zero
    /// rows, while the other three report failure.
    /// </summary>
    public class GradesMGR : BaseMGR
    {
        /// <summary>
        /// Constructor to initialise the session id and Language
        /// </summary>
        /// <param name="sessionParams">SessionParams class containing Session values</param>
        public GradesMGR(DALHelpers.MGRHelper.SessionParams sessionParams) : base(sessionParams)
        {
            // The base constructor fills _ConnectionString from the session values, so this check
            // can only run after it; an empty value stops construction here rather than letting
            // every later Load call return a failure DTO.
            if (String.IsNullOrEmpty(_ConnectionString))
            {
                throw new Exception("Missing Connection String");
            }
        }

        /// <summary>
        /// Sets the connection and session directly instead of through session values;
        /// _TimeoutSeconds keeps whatever the base class gave it, and _UserName, which the error
        /// trace receives, is not set by this constructor.
        /// </summary>
        public GradesMGR(String sessionId, String connectionString)
        {
            if (String.IsNullOrEmpty(connectionString))
            {
                throw new Exception("Missing Connection String");
            }
            _ConnectionString = connectionString;
            _SessionId = sessionId;
        }
        /// <summary>
        /// Same as the two-argument constructor but also sets the command timeout used by every
        /// query; SqlCommand rejects a negative CommandTimeout only when it is assigned inside each
        /// Load call's try, so such a value comes back as a failure DTO rather than an exception
        /// here.
        /// </summary>
        public GradesMGR(String sessionId, String connectionString, int timeoutSeconds)
        {
            if (String.IsNullOrEmpty(connectionString))
            {
                throw new Exception("Missing Connection String");
            }
            _ConnectionString = connectionString;
            _SessionId = sessionId;
            _TimeoutSeconds = timeoutSeconds;
        }

        /// <summary>
        /// This initializer runs in the type's static constructor, so the stack frame's method is
        /// declared by this class; the shortened name becomes the prefix of every trace label.
        /// </summary>
        private static string _ClassName = StringUtils.ShortenFullNamespace(new StackFrame().GetMethod().DeclaringType.FullName);

        // Select Statement
        private static string _SelectInYearGradeSettingSQL = @"SELECT * FROM InYearGradeSetting WHERE AcademicYearID = @AcademicYearID ORDER BY InYearGradeID";
        /// <summary>
        /// Text query for LoadEffortGrades; rows with Obsolete set are left out and the order
        /// follows the OrderBy column.
        /// </summary>
        private static string _SelectEffortGradesSQL = @"SELECT * FROM InYearGradeEffort WHERE Obsolete = 0 ORDER BY OrderBy";
        /// <summary>
        /// These are run with CommandType.StoredProcedure, so the strings must stay bare procedure
        /// names with no EXEC keyword or arguments.
        /// </summary>
        private static string _SelectVAQualificationCodeGradeSP = @"sp_WebPlus_VAStudentAvailableGrades_Select";
        private static string _SelectEMQualificationCodeGradeSP = @"sp_WebPlus_EMStudentAvailableGrades_Select";
        private static string _SelectEMStartGradesSP = @"sp_WebPlus_EMStartGrades_Select";

        /// <summary>
        /// Returns the grades the VA procedure lists for one id, each with ID, Grade, Points and
        /// L2Points. Zero rows count as success with ResultCount 0 and an empty list, so an unknown
        /// id looks the same as an id with no grades.
        /// </summary>
        public GradeListDTO LoadAvailableStudentGradesVA(int estactvaID)
        {
            // The trace label is the class prefix, a dot and the method name, for example ending
            // in ".LoadAvailableStudentGradesVA"; it appears in messages, the error trace and the
            // timing trace.
            String m = Utils.StringUtils.ShortenFullNamespace(System.Reflection.MethodBase.GetCurrentMethod().Name), cls = _ClassName + "." + m;
            // Ticks are 100-nanosecond units, so a call taking 1.5 seconds ends 15,000,000 ticks
            // after this value.
            Int64 startTicks = DateTime.Now.Ticks;
            GradeListDTO dtoList = new GradeListDTO();

            // This early return sits before the try, so a missing connection string produces
            // neither an error trace nor a timing trace.
            if (String.IsNullOrEmpty(_ConnectionString))
            {
                dtoList.FriendlyMsg = cls + ": ConnectionString is Missing";
                dtoList.ErrMsg = cls + ": ConnectionString is Missing";
                dtoList.Success = false;
                return dtoList;
            }

            String fullSQL = _SelectVAQualificationCodeGradeSP;
            try
            {
                // The connection is never opened here: SqlDataAdapter.Fill opens a closed
                // connection and closes it again afterwards, and the using block disposes it even
                // when Fill throws.
                using (SqlConnection sqlConnection = new SqlConnection(_ConnectionString))
                {
                    SqlParameter pVaId = new SqlParameter("@EstactVAID", estactvaID);

                    using (SqlCommand sqlComm = new SqlCommand(fullSQL, sqlConnection))
                    {
                        // The timeout is in seconds; with 30 the client waits 30 seconds before
                        // raising a timeout, which the catch turns into the timed-out message.
                        sqlComm.CommandTimeout = _TimeoutSeconds;
                        // StoredProcedure sends parameters by name, so @EstactVAID must match the
                        // procedure's own parameter name.
                        sqlComm.CommandType = CommandType.StoredProcedure;
                        sqlComm.Parameters.Add(pVaId);

                        SqlDataAdapter sda = new SqlDataAdapter(sqlComm);

                        // Create a Dataset to be filled by SqlDataAdapter
                        DataSet ds = new DataSet();

                        // Execute SQL and Fill the Dataset
                        sda.Fill(ds);

                        // Fill adds one table per result set, so only the first result set is
                        // read; if the procedure returns none, Tables[0] throws and the catch
                        // reports an SQL error.
                        if (ds.Tables[0].Rows.Count >= 1)
                        {
                            dtoList.ResultCount = ds.Tables[0].Rows.Count;
                            foreach (DataRow dr in ds.Tables[0].Rows)
                            {
                                // Convert.ToInt32 and Convert.ToDecimal throw on DBNull, so a null
                                // ID or Points in any row ends the load in the catch, leaving rows
                                // already added in DTOlist but with Success false and ResultCount
                                // 0.
                                GradeDTO dto = new GradeDTO();
                                // Read Information and populate
                                dto.ID = Convert.ToInt32(dr["ID"]);
                                dto.Grade = "";
                                // Convert.ToString turns a DBNull column into an empty string, so
                                // a null Grade or L2Points ends up as "" in the DTO.
                                if (dr["Grade"] != null)
                                {
                                    dto.Grade = Convert.ToString(dr["Grade"]);
                                }
                                dto.Points = Convert.ToDecimal(dr["Points"]);
                                dto.L2Points = "";
                                if (dr["L2Points"] != null)
                                {
                                    dto.L2Points = Convert.ToString(dr["L2Points"]);
                                }

                                dtoList.DTOlist.Add(dto);
                            }
                            dtoList.Success = true;

                        }
                        else
                        {
                            dtoList.Success = true;
                            dtoList.ResultCount = 0;
                        }
                    }
                }
            }
            catch (Exception eex)
            {
                // The technical message names both the trace label and the procedure or query
                // text, so the log shows which call and which SQL failed.
                String error = "SQL Error from " + cls + " (" + fullSQL + "): " + eex.Message;
                // Timeouts are detected by text: a message such as "Execution Timeout Expired"
                // upper-cases to contain TIMEOUT and gets the timed-out wording, and any other
                // error gets the generic wording with the trace label.
                if (error.ToUpper().Contains("TIMEOUT"))
                {
                    dtoList.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    dtoList.FriendlyMsg = "A SQL error has occured (" + cls + ")";
                }
                // ErrMsg keeps the full technical text for logs while FriendlyMsg holds the
                // shorter text meant for display.
                Utils.Trace.TraceErrorDAL(_SessionId, cls, error, _ConnectionString, eex, _UserName);
                dtoList.ErrMsg = error;
                dtoList.ResultCount = 0;
                dtoList.Success = false;
            }
            finally
            {
                // Runs after both the success path and the catch path, passing the finished DTO
                // together with the start and end ticks.
                Utils.Trace.TraceTimeDifference(_SessionId, cls, dtoList, startTicks, DateTime.Now.Ticks, "");
            }
            return dtoList;
        }
        /// <summary>
        /// Same flow as the VA load but for the EM procedure, keyed on an enrolment id and without
        /// L2Points. Here zero rows is a failure: Success is false and both messages say the grades
        /// could not be loaded.
        /// </summary>
        public GradeListDTO LoadAvailableStudentGradesEM(int ID)
        {
            String m = Utils.StringUtils.ShortenFullNamespace(System.Reflection.MethodBase.GetCurrentMethod().Name), cls=_ClassName + "." + m;
            Int64 startTicks = DateTime.Now.Ticks;
            GradeListDTO dtoList = new GradeListDTO();

            if (String.IsNullOrEmpty(_ConnectionString))
            {
                dtoList.FriendlyMsg = cls + ": ConnectionString is Missing";
                dtoList.ErrMsg = cls + ": ConnectionString is Missing";
                dtoList.Success = false;
                return dtoList;
            }

            String fullSQL = _SelectEMQualificationCodeGradeSP;
            try
            {
                using (SqlConnection sqlConnection = new SqlConnection(_ConnectionString))
                {
                    SqlParameter pId = new SqlParameter("@EM_EnrolmentID", ID);

                    using (SqlCommand sqlComm = new SqlCommand(fullSQL, sqlConnection))
                    {
                        sqlComm.CommandTimeout = _TimeoutSeconds;
                        sqlComm.CommandType = CommandType.StoredProcedure;
                        sqlComm.Parameters.Add(pId);

                        SqlDataAdapter sda = new SqlDataAdapter(sqlComm);

                        // Create a Dataset to be filled by SqlDataAdapter
                        DataSet ds = new DataSet();

                        // Execute SQL and Fill the Dataset
                        sda.Fill(ds);

                        if (ds.Tables[0].Rows.Count >= 1)
                        {
                            dtoList.ResultCount = ds.Tables[0].Rows.Count;
                            foreach (DataRow dr in ds.Tables[0].Rows)
                            {
                                GradeDTO dto = new GradeDTO();
                                // Read Information and populate
                                dto.ID = Convert.ToInt32(dr["ID"]);
                                dto.Grade = "";
                                if (dr["Grade"] != null)
                                {
                                    dto.Grade = Convert.ToString(dr["Grade"]);
                                }
                                dto.Points = Convert.ToDecimal(dr["Points"]);

                                dtoList.DTOlist.Add(dto);
                            }
                            dtoList.Success = true;

                        }
                        else
                        {
                            // Unlike the VA load, an empty result is reported as a failure, so
                            // callers get a message instead of a successful empty list.
                            dtoList.ResultCount = 0;
                            dtoList.Success = false;
                            dtoList.ErrMsg = "Unable to load Grades (rowcount=0)";
                            dtoList.FriendlyMsg = "Unable to load Grades ";
                        }
                    }
                }
            }
            catch (Exception eex)
            {
                String error = "SQL Error from " + cls + " (" + fullSQL + "): " + eex.Message;
                if (error.ToUpper().Contains("TIMEOUT"))
                {
                    dtoList.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    dtoList.FriendlyMsg = "A SQL error has occured (" + cls + ")";
                }
                Utils.Trace.TraceErrorDAL(_SessionId, cls, error, _ConnectionString, eex, _UserName);
                dtoList.ErrMsg = error;
                dtoList.ResultCount = 0;
                dtoList.Success = false;
            }
            finally
            {
                Utils.Trace.TraceTimeDifference(_SessionId, cls, dtoList, startTicks, DateTime.Now.Ticks, "");
            }
            return dtoList;
        }
        /// <summary>
        /// Loads the EM start grades, which take no parameter, and fills Description as well as
        /// Grade and Points; zero rows is reported as failure like the EM enrolment load.
        /// </summary>
        public GradeListDTO LoadStartGradesEM()
        {
            String m = Utils.StringUtils.ShortenFullNamespace(System.Reflection.MethodBase.GetCurrentMethod().Name), cls = _ClassName + "." + m;
            Int64 startTicks = DateTime.Now.Ticks;
            GradeListDTO dtoList = new GradeListDTO();

            if (String.IsNullOrEmpty(_ConnectionString))
            {
                dtoList.FriendlyMsg = cls + ": ConnectionString is Missing";
                dtoList.ErrMsg = cls + ": ConnectionString is Missing";
                dtoList.Success = false;
                return dtoList;
            }

            String fullSQL = _SelectEMStartGradesSP;
            try
            {
                using (SqlConnection sqlConnection = new SqlConnection(_ConnectionString))
                {
                    // No parameters are added, so the procedure must accept a call without
                    // arguments; a required parameter would make Fill throw and the call return
                    // the generic SQL error.
                    using (SqlCommand sqlComm = new SqlCommand(fullSQL, sqlConnection))
                    {
                        sqlComm.CommandTimeout = _TimeoutSeconds;
                        sqlComm.CommandType = CommandType.StoredProcedure;

                        SqlDataAdapter sda = new SqlDataAdapter(sqlComm);

                        // Create a Dataset to be filled by SqlDataAdapter
                        DataSet ds = new DataSet();

                        // Execute SQL and Fill the Dataset
                        sda.Fill(ds);

                        if (ds.Tables[0].Rows.Count >= 1)
                        {
                            dtoList.ResultCount = ds.Tables[0].Rows.Count;
                            foreach (DataRow dr in ds.Tables[0].Rows)
                            {
                                GradeDTO dto = new GradeDTO();
                                // Read Information and populate
                                dto.ID = Convert.ToInt32(dr["ID"]);
                                dto.Grade = "";
                                if (dr["Grade"] != null)
                                {
                                    dto.Grade = Convert.ToString(dr["Grade"]);
                                }
                                dto.Points = Convert.ToDecimal(dr["Points"]);
                                dto.Description = "";
                                if (dr["Description"] != null)
                                {
                                    dto.Description = Convert.ToString(dr["Description"]);
                                }

                                dtoList.DTOlist.Add(dto);
                            }
                            dtoList.Success = true;

                        }
                        else
                        {
                            dtoList.ResultCount = 0;
                            dtoList.Success = false;
                            dtoList.ErrMsg = "Unable to load Grades (rowcount=0)";
                            dtoList.FriendlyMsg = "Unable to load Grades ";
                        }
                    }
                }
            }
            catch (Exception eex)
            {
                String error = "SQL Error from " + cls + " (" + fullSQL + "): " + eex.Message;
                if (error.ToUpper().Contains("TIMEOUT"))
                {
                    dtoList.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    dtoList.FriendlyMsg = "A SQL error has occured (" + cls + ")";
                }
                Utils.Trace.TraceErrorDAL(_SessionId, cls, error, _ConnectionString, eex, _UserName);
                dtoList.ErrMsg = error;
                dtoList.ResultCount = 0;
                dtoList.Success = false;
            }
            finally
            {
                Utils.Trace.TraceTimeDifference(_SessionId, cls, dtoList, startTicks, DateTime.Now.Ticks, "");
            }
            return dtoList;
        }

        /// <summary>
        /// Loads the non-obsolete effort grades with a fixed text query; zero rows is success with
        /// ResultCount 0 and an empty list.
        /// </summary>
        public GradeListDTO LoadEffortGrades()
        {
            String m = Utils.StringUtils.ShortenFullNamespace(System.Reflection.MethodBase.GetCurrentMethod().Name), cls = _ClassName + "." + m;
            Int64 startTicks = DateTime.Now.Ticks;
            GradeListDTO dtoList = new GradeListDTO();

            if (String.IsNullOrEmpty(_ConnectionString))
            {
                dtoList.FriendlyMsg = cls + ": ConnectionString is Missing";
                dtoList.ErrMsg = cls + ": ConnectionString is Missing";
                dtoList.Success = false;
                return dtoList;
            }

            String fullSQL = _SelectEffortGradesSQL;
            try
            {
                using (SqlConnection sqlConnection = new SqlConnection(_ConnectionString))
                {
                    using (SqlCommand sqlComm = new SqlCommand(fullSQL, sqlConnection))
                    {
                        sqlComm.CommandTimeout = _TimeoutSeconds;
                        sqlComm.CommandType = CommandType.Text;

                        SqlDataAdapter sda = new SqlDataAdapter(sqlComm);

                        // Create a Dataset to be filled by SqlDataAdapter
                        DataSet ds = new DataSet();

                        // Execute SQL and Fill the Dataset
                        sda.Fill(ds);

                        if (ds.Tables[0].Rows.Count >= 1)
                        {
                            dtoList.ResultCount = ds.Tables[0].Rows.Count;
                            foreach (DataRow dr in ds.Tables[0].Rows)
                            {
                        GradeDTO dto = new GradeDTO();
                                // Read Information and populate
                                dto.ID = Convert.ToInt32(dr["ID"]);
                                dto.Grade = "";
                                // The effort table's Description column is stored in the DTO's
                                // Grade field, so callers read effort labels from Grade; Points is
                                // not set by this method.
                                if (dr["Description"] != null)
                                {
                                    dto.Grade = Convert.ToString(dr["Description"]);
                                }

                                dtoList.DTOlist.Add(dto);
                            }
                            dtoList.Success = true;

                        }
                        else
                        {
                            dtoList.Success = true;
                            dtoList.ResultCount = 0;
                        }
                    }
                }
            }
            catch (Exception eex)
            {
                String error = "SQL Error from " + cls + " (" + fullSQL + "): " + eex.Message;
                if (error.ToUpper().Contains("TIMEOUT"))
                {
                    dtoList.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    dtoList.FriendlyMsg = "A SQL error has occured (" + cls + ")";
                }
                Utils.Trace.TraceErrorDAL(_SessionId, cls, error, _ConnectionString, eex, _UserName);
                dtoList.ErrMsg = error;
                dtoList.ResultCount = 0;
                dtoList.Success = false;
            }
            finally
            {
                Utils.Trace.TraceTimeDifference(_SessionId, cls, dtoList, startTicks, DateTime.Now.Ticks, "");
            }
            return dtoList;
        }

        /// <summary>
        /// Loads the in-year grade heading settings for one academic year, ordered by
        /// InYearGradeID. selectedYear is sent as a string parameter; a value the server cannot
        /// compare with AcademicYearID makes the query fail and the catch return the generic SQL
        /// error.
        /// </summary>
        public GradesHeadingListDTO LoadGradeHeadings(string selectedYear)
        {
            //----------------------------------------------------------------------------
            // Load a Grade Headings list
            //----------------------------------------------------------------------------
            String m = Utils.StringUtils.ShortenFullNamespace(System.Reflection.MethodBase.GetCurrentMethod().Name), cls=_ClassName + "." + m;
            Int64 startTicks = DateTime.Now.Ticks;
            GradesHeadingListDTO dtoList = new GradesHeadingListDTO();

            if (String.IsNullOrEmpty(_ConnectionString))
            {
                dtoList.FriendlyMsg = cls + ": ConnectionString is Missing";
                dtoList.ErrMsg = cls + ": ConnectionString is Missing";
                dtoList.Success = false;
                return dtoList;
            }

            String fullSQL = _SelectInYearGradeSettingSQL;
            try
            {
                using (SqlConnection sqlConnection = new SqlConnection(_ConnectionString))
                {
                    SqlParameter yearParam = new SqlParameter("@AcademicYearID", selectedYear);

                    using (SqlCommand sqlComm = new SqlCommand(fullSQL, sqlConnection))
                    {
                        sqlComm.CommandTimeout = _TimeoutSeconds;
                        sqlComm.CommandType = CommandType.Text;
                        // The query text refers to @AcademicYearID, so this parameter name must
                        // match it exactly or the server reports an undeclared variable.
                        sqlComm.Parameters.Add(yearParam);

                        SqlDataAdapter sda = new SqlDataAdapter(sqlComm);

                        // Create a Dataset to be filled by SqlDataAdapter
                        DataSet ds = new DataSet();

                        // Execute SQL and Fill the Dataset
                        sda.Fill(ds);

                        if (ds.Tables[0].Rows.Count >= 1)
                        {
                            dtoList.ResultCount = ds.Tables[0].Rows.Count;
                            foreach (DataRow dr in ds.Tables[0].Rows)
                            {
                                GradesHeadingDTO dto = new GradesHeadingDTO();
                                // Read Information and populate
                                dto.ID = Convert.ToInt32(dr["ID"]);
                                dto.InYearGradeID = Convert.ToInt32(dr["InYearGradeID"]);
                                // ShowByDefault is converted without a DBNull check, so a null
                                // there fails the whole load, while the three columns below are
                                // checked with IsDBNull and fall back to defaults.
                                dto.ShowByDefault = Convert.ToBoolean(dr["ShowByDefault"]);
                                dto.DefaultDescription = "";
                                if (!Convert.IsDBNull(dr["DefaultDescription"]))
                                {
                                    dto.DefaultDescription = Convert.ToString(dr["DefaultDescription"]);
                                }
                                dto.GradeDescription = "";
                                if (!Convert.IsDBNull(dr["InYearGradeDescription"]))
                                {
                                    dto.GradeDescription = Convert.ToString(dr["InYearGradeDescription"]);
                                }
                                // A null IsEditable leaves the heading editable; only a stored
                                // false turns editing off.
                                dto.IsGradeEditable = true; //Default
                                if (!Convert.IsDBNull(dr["IsEditable"]))
                                {
                                    dto.IsGradeEditable = Convert.ToBoolean(dr["IsEditable"]);
                                }

                                dtoList.DTOlist.Add(dto);
                            }
                            dtoList.Success = true;

                        }
                        else
                        {
                            // An academic year with no settings rows is reported as a failure with
                            // its own heading-specific messages.
                            dtoList.ResultCount = 0;
                            dtoList.Success = false;
                            dtoList.ErrMsg = "Unable to load Grade Headings (rowcount=0)";
                            dtoList.FriendlyMsg = "Unable to load Grade Headings";
                        }
                    }
                }
            }
            catch (Exception eex)
            {
                String error = "SQL Error from " + cls + " (" + fullSQL + "): " + eex.Message;
                if (error.ToUpper().Contains("TIMEOUT"))
                {
                    dtoList.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    dtoList.FriendlyMsg = "A SQL error has occured (" + cls + ")";
                }
                Utils.Trace.TraceErrorDAL(_SessionId, cls, error, _ConnectionString, eex, _UserName);
                dtoList.ErrMsg = error;
                dtoList.ResultCount = 0;
                dtoList.Success = false;
            }
            finally
            {
                Utils.Trace.TraceTimeDifference(_SessionId, cls, dtoList, startTicks, DateTime.Now.Ticks, "");
            }
            return dtoList;
        }
    }
    
}
