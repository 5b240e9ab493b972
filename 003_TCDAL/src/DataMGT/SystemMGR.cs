/*
 * Reads system-level data from a SQL Server database and writes setting changes and error-log
 * entries. The data covered is the version, query store, compatibility level, time zone,
 * administrator staff, setting values and flags, grid column titles, user-defined fields, academic
 * years, job poll and schedule rows, the error log and the authentication type. Each method opens
 * its own SqlConnection, runs one SQL text or stored procedure, and maps the rows into DTOs, a
 * DataSet or a string; nothing is kept between calls. The static methods take an explicit
 * connection string, while instance methods use the connection string, session id, user name and
 * timeout held by BaseMGR. Apart from the constructor, failures are caught rather than thrown.
 * They are reported through Success, ErrMsg and FriendlyMsg on the returned DTO, or as an error
 * text in the returned string, and most are also logged through Trace.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Data;
using System.Data.SqlClient;
using System.Reflection;
using TC.DAL.Utils;
using TC.DAL.Exceptions;
using TC.DAL.Extensions;
using TC.DAL.DTO;
using TC.DAL.DataMGT.DTO;
using TC.DALHelpers;
using TC.DAL.Helpers;
using TC.DAL;
using Trace = TC.DAL.Utils.Trace;

namespace TC.DAL.DataMGT
{
    /// <summary>
    /// Instance methods depend on the inherited _ConnectionString, _SessionId, _UserName and
    /// _TimeoutSeconds, so an instance is tied to the session it was built for; the static methods
    /// need no instance.
    /// </summary>
    public class SystemMGR : BaseMGR
    {
        //----------------------------Private Variables---------------------------------

        private static string _ClassName =
             StringUtils.ShortenFullNamespace(new StackFrame().GetMethod().DeclaringType.FullName);

        private static string _SelectJobScheduleSP = "sp_JobSchedule_Select";
        /// <summary>
        /// Plain SQL returning every JobPoll row sorted by Name, with no filter and no parameters.
        /// </summary>
        private static string _SelectJobPollSQL = "SELECT * FROM JobPoll ORDER BY Name";

        /// <summary>
        /// Used by LoadAcademicYears for non-students; it is called without parameters.
        /// </summary>
        private static string _SelectAcademicYearsSP = "sp_WebPlus_AcademicYear_Select";
        private static string _SelectStudentAcademicYearsSP = "sp_WebPlus_AcademicYearsForStudent_Select";
        private static string _SelectImpersonateAcademicYearsSQL =
            "SELECT AcademicYear.*, CASE WHEN OGP_Student.AcademicYearID = dbo.GetAcademicYearFromDate(GetDate()) " +
                   "THEN 1 ELSE 0 END AS IsCurrentAcademicYear " +
            "FROM OGP_Student " +
            "INNER JOIN AcademicYear ON AcademicYear.AcademicYearID = OGP_Student.AcademicYearID " +
            "WHERE StudentRef = @StudentRef " +
            "ORDER BY AcademicYear.[Order] ";

        /// <summary>
        /// The WHERE clause filters on PermissionGroupName, so staff with no group, whose NULL name
        /// IsNull turns into '', are dropped despite the LEFT JOINs. Only enabled staff in the
        /// 'Administrator' group remain, one row per matching group membership, ordered by surname.
        /// </summary>
        private string _AllStaffAdminsSQL =
            "SELECT PermissionGroup.PermissionGroupName, " +
            "       PermissionGroupUser.PermissionGroupID, " +
            "       Staff.* " +
            "FROM [Staff] " +
            "LEFT JOIN PermissionGroupUser ON PermissionGroupUser.UserID = Staff.UserID " +
            "LEFT JOIN PermissionGroup ON PermissionGroupUser.PermissionGroupID = PermissionGroup.PermissionGroupID " +
            "WHERE IsNull(PermissionGroup.PermissionGroupName, '') = 'Administrator' " +
            "AND   Enabled = 1 " +
            "ORDER BY Surname ";

        /// <summary>
        /// Rows whose UserDefinedName is NULL or empty are excluded in SQL, so
        /// LoadUserDefinedFields only sees fields that have been given a user-defined name.
        /// </summary>
        private static string _SelectUserDefinedFieldsSQL =
            "SELECT * FROM UserDefinedFields WHERE ISNULL(UserDefinedName, '') != '' ORDER BY UserDefinedName ";

        /// <summary>
        /// Only four columns are read, and LoadSystemFlags reads exactly these names, so renaming a
        /// column here means changing the mapping too.
        /// </summary>
        private static string _SelectSystemSettingFlagSQL =
               "SELECT ID, SettingName, Value, Category FROM [SystemSettingFlag] " +
               "ORDER BY ID";

        /// <summary>
        /// ORDER BY 1 sorts on the first column of SystemSettingValue, whatever that column is,
        /// because SELECT * fixes the column order.
        /// </summary>
        private static string _SelectSystemSettingValuesSQL =
              "SELECT * FROM [SystemSettingValue] " +
              "ORDER BY 1";

        /// <summary>
        /// TOP 1 with ORDER BY ID DESC picks the row with the highest ID, so at most one version
        /// row ever comes back.
        /// </summary>
        private static string _SystemVersionSQL =
            "SELECT TOP 1 Major, Minor, Build, Revision FROM [SystemVersionPlus] ORDER BY ID DESC";

        /// <summary>
        /// All grid columns are fetched in one query; LoadTableColumns filters by grid name in
        /// memory afterwards.
        /// </summary>
        private static string _SystemTableColumnSQL =
           "SELECT * FROM WebPlusTableColumn ORDER BY GridName";

        /// <summary>
        /// Called through ExecuteScalar; SaveSystemSettingValue interprets the single returned
        /// number as a status code.
        /// </summary>
        private static string _SystemSettingValueSP = "sp_WebPlus_SystemSettingValue_Update";
        /// <summary>
        /// Same status-code contract as the setting value procedure, but it receives a bool value.
        /// </summary>
        private static string _SystemSettingFlagSP = "sp_WebPlus_SystemSettingFlag_Update";

        private static string _SelectData = "sp_WebPlus_Data_Select";

        /// <summary>
        /// Queries the server catalog sys.databases by name, so the login needs to see that
        /// database's row there for a result to return.
        /// </summary>
        private static string _CompatibilityLevelSQL = "SELECT compatibility_level FROM sys.databases WHERE name = @DatabaseName";   

        /// <summary>
        /// Called through ExecuteScalar by SaveToDBErrorlog; a positive scalar counts as success.
        /// </summary>
        private static string _ErrorLogCreateSP = "sp_WebPlus_Errorlog_Create";
             
        //-----------------------------Public Methods-----------------------------------

        /// <summary>
        /// Ctor.
        /// </summary>
        public SystemMGR(MGRHelper.SessionParams sessionParams)
            : base(sessionParams)
        {
            // The base constructor has already run at this point; an empty connection string makes
            // construction fail immediately instead of failing on every later call.
            if (string.IsNullOrEmpty(_ConnectionString))
            {
                // This is the only place in the class that lets an exception escape to the caller.
                throw new Exception("Missing Connection String");
            }
        }
        
        /// <summary>
        /// Get the OneGrade Version the database supports for display on the webpage
        /// </summary>
        /// <param name="connectionString"></param>
        /// <returns></returns>
        public static string GetDatabaseVersionWebDisplay(string connectionString)
        {
            // Builds the trace name as _ClassName plus "." plus the method name; the same pattern
            // appears at the start of every method and feeds the error text and trace calls.
            string callingRoutine =
                StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
            string trace_s =
                _ClassName + @"." + callingRoutine;
            long trace_StartTicks = DateTime.Now.Ticks;

            // Stays empty only if the query returns rows but the loop never assigns, which cannot
            // happen; every other path sets a value or an error text.
            string oneGradeVersion = string.Empty;

            string selectCmd = _SystemVersionSQL;

            try
            {
                // This static method uses the caller's connection string, not a session's, so it
                // can run without a SystemMGR instance.
                using (SqlConnection conn = new SqlConnection(connectionString))
                {
                    using (SqlCommand cmd = new SqlCommand(selectCmd, conn))
                    {
                        // Fill opens the closed connection itself and closes it again afterwards,
                        // so no explicit Open is needed here.
                        SqlDataAdapter da = new SqlDataAdapter(cmd);
                        DataSet ds = new DataSet();
                        da.Fill(ds);

                        // The query returns at most one row, so the loop body runs once at most.
                        // For Major 5, Minor 2, Build 10 and Revision 3, the result is "5 2 10 3".
                        if (ds.Tables[0].Rows.Count >= 1)
                        {
                            foreach (DataRow row in ds.Tables[0].Rows)
                            {
                                // The four parts are separated by single spaces, not dots, so
                                // callers that parse this string must split on spaces.
                                oneGradeVersion = string.Format("{0} {1} {2} {3}",
                                    Convert.ToString(row["Major"]),
                                    Convert.ToString(row["Minor"]),
                                    Convert.ToString(row["Build"]),
                                    Convert.ToInt32(row["Revision"]));
                            }
                        }
                        else
                        {
                            // Returned when SystemVersionPlus is empty; it is a plain message, not
                            // prefixed with "Error:".
                            oneGradeVersion = "Unable to load SystemVersionWeb";
                        }
                    }
                }

            }
            catch (Exception sqlExc)
            {
                // Only the exception message is inspected; the branches below pick a display text
                // from substrings of it.
                string sqlErrorText = sqlExc.Message;

                //uphold our own Error handling pattern here to avoid problems on the SessionPage
                string trace_ErrMsg = "SQL Error from " + trace_s + " (" + selectCmd + "): " + sqlErrorText;

                // The checks run in order and the first match wins; for example, a message
                // containing both "timeout" and "while establishing a connection to SQL" is
                // reported as a timeout.
                if (sqlErrorText.ToUpper().Contains("TIMEOUT"))
                {
                    oneGradeVersion = "Error: The SQL Operation Timed out";
                }
                else if (sqlErrorText.ToUpper().Contains("LOGIN FAILED"))
                {
                    // The login-failed text includes the server's own message, so the caller sees
                    // the raw SQL Server wording after "Error: ".
                    oneGradeVersion = "Error: " + sqlErrorText;
                }
                else if (sqlErrorText.ToUpper().Contains("WHILE ESTABLISHING A CONNECTION TO SQL"))
                {
                    oneGradeVersion = "Error: The SQL Connection could not be Established";
                }
                else
                {
                    // This is the fallback for any other exception, including non-SQL ones; the
                    // trace name identifies the method but not the cause.
                    oneGradeVersion = "Error: A SQL error has occured (" + trace_s + ")";
                }

                // An empty session id and user name are passed because a static call has no
                // session.
                Trace.TraceErrorDAL("", trace_s, trace_ErrMsg, connectionString, sqlExc, "");
            }
            // Callers cannot tell success from failure by type; an error is recognisable only by
            // the "Error: " or "Unable to load" prefix.
            return oneGradeVersion;
        }


        /// <summary>
        /// Get the TotalCollege Version the database supports
        /// </summary>
        /// <param name="connectionString"></param>
        /// <returns></returns>
        public static VersionDTO GetDatabaseVersionWeb(string connectionString)
        {

            string callingRoutine =
                StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
            string trace_s =
                _ClassName + @"." + callingRoutine;
            long trace_StartTicks = DateTime.Now.Ticks;

            // Values that are not filled in remain at whatever VersionDTO starts with; only
            // MajorVersion is changed on the failure paths.
            VersionDTO versionDetails = new VersionDTO();
            string selectCmd = _SystemVersionSQL;

            try
            {
                using (SqlConnection conn = new SqlConnection(connectionString))
                {
                    using (SqlCommand cmd = new SqlCommand(selectCmd, conn))
                    {
                        SqlDataAdapter da = new SqlDataAdapter(cmd);
                        DataSet ds = new DataSet();
                        da.Fill(ds);

                        // At most one row can come back, so each field is set from that single
                        // newest row.
                        if (ds.Tables[0].Rows.Count >= 1)
                        {
                            foreach (DataRow row in ds.Tables[0].Rows)
                            {
                                // Convert.ToInt32 throws on a NULL or non-numeric column; that
                                // sends control to the catch and yields the -3 code.
                                versionDetails.MajorVersion
                                        = Convert.ToInt32(row["Major"]);
                                versionDetails.MinorVersion
                                    = Convert.ToInt32(row["Minor"]);
                                versionDetails.BuildVersion
                                    = Convert.ToInt32(row["Build"]);
                                versionDetails.RevisionVersion
                                    = Convert.ToInt32(row["Revision"]);
                            }
                        }
                        else
                        {
                            // MajorVersion -1 marks an empty version table, which callers can
                            // distinguish from the -2 and -3 error codes below.
                            versionDetails.MajorVersion = -1;
                        }

                    }
                }
            }
            catch (Exception sqlExc)
            {
                string sqlErrorText = sqlExc.Message;

                //uphold our own Error handling pattern here to avoid problems on the SessionPage
                string trace_ErrMsg = "SQL Error from " + trace_s + " (" + selectCmd + "): " + sqlErrorText;

                // This checks the composed trace message, which also contains the SQL text, rather
                // than only the exception message.
                if (trace_ErrMsg.ToUpper().Contains("TIMEOUT"))
                {
                    // MajorVersion -2 signals a timeout. No Trace call is made in this method, so
                    // the code is the only record of the failure.
                    versionDetails.MajorVersion = -2;
                }
                else
                {
                    // MajorVersion -3 covers every other exception, for example a login failure or
                    // a bad cast of a column.
                    versionDetails.MajorVersion = -3;
                }
            }
            // Callers should test MajorVersion for a negative value before trusting the other
            // three parts.
            return versionDetails;
        }

                /// <summary>
        /// Get details of the database query store
        /// </summary>
        /// <param name="connectionString"></param>
        /// <returns></returns>
        public static string GetDatabaseQueryStoreInfo(string connectionString, string databaseName)
        {
            string callingRoutine = StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
            string trace_s = _ClassName + @"." + callingRoutine;
            long trace_StartTicks = DateTime.Now.Ticks;

            // Despite its name, this holds the query store summary string returned to the caller.
            string yearEndInfo = "";

            // The stored procedure name, not a SQL text, so the command type below must be
            // StoredProcedure.
            string selectCmd = _SelectData;

            try
            {
                using (SqlConnection conn = new SqlConnection(connectionString))
                {
                    // QUERYSTORE tells the shared selector procedure which data set to return.
                    SqlParameter parm00 = new SqlParameter("@DataType", "QUERYSTORE");
                    // This parameter is created with only a type (BigInt); no value is assigned to
                    // it here.
                    SqlParameter parm01 = new SqlParameter("@SelectID", SqlDbType.BigInt);
                    // The database name travels in @SelectRef, so the connection string can point
                    // at a different database than the one described.
                    SqlParameter parm02 = new SqlParameter("@SelectRef", databaseName);

                    using (SqlCommand cmd = new SqlCommand(selectCmd, conn))
                    {
                        // This is a fixed 30 seconds, independent of the session timeout used by
                        // the instance methods.
                        cmd.CommandTimeout = 30;
                        cmd.CommandType = CommandType.StoredProcedure;
                        cmd.Parameters.Add(parm00);
                        cmd.Parameters.Add(parm01);
                        cmd.Parameters.Add(parm02);

                        SqlDataAdapter da = new SqlDataAdapter(cmd);
                        DataSet ds = new DataSet();
                        da.Fill(ds);

                        // If several rows come back, the last one processed determines the
                        // returned text.
                        if (ds.Tables[0].Rows.Count >= 1)
                        {
                            foreach (DataRow row in ds.Tables[0].Rows)
                            {
                                // A bit column converts to "True" or "False", while an integer
                                // converts to "1" or "0". Both true forms are accepted below: "1"
                                // and "True" upper-cased to "TRUE".
                                string isQueryStoreOn = Convert.ToString(row["is_database_query_store_on"]);
                                // Any other text, including an empty string from a NULL, counts as
                                // off.
                                if ((isQueryStoreOn == "1") || (isQueryStoreOn.ToUpper() == "TRUE"))
                                {
                                    string usedMb = Convert.ToString(row["current_storage_size_mb"]);
                                    string maxMb = Convert.ToString(row["max_storage_size_mb"]);

                                    // Sizes are copied as text, so a row with 120 used and 1000
                                    // max gives "On (used=120mb max=1000mb)".
                                    yearEndInfo = "On (used=" + usedMb + "mb max=" + maxMb + "mb)";
                                }
                                else
                                {
                                    yearEndInfo = "Off";
                                }

                            }
                        }
                        else
                        {
                            // Returned when the procedure yields no rows, which the caller sees as
                            // a non-error message.
                            yearEndInfo = "Unable to load QueryStore Info";
                        }

                    }
                }
            }
            catch (Exception sqlExc)
            {
                string sqlErrorText = sqlExc.Message;

                //uphold our own Error handling pattern here to avoid problems on the SessionPage
                string trace_ErrMsg = "SQL Error from " + trace_s + " (" + selectCmd + "): " + sqlErrorText;

                // Same ordered substring matching as in GetDatabaseVersionWebDisplay, producing
                // the same "Error: " texts.
                if (sqlErrorText.ToUpper().Contains("TIMEOUT"))
                {
                    yearEndInfo = "Error: The SQL Operation Timed out";
                }
                else if (sqlErrorText.ToUpper().Contains("LOGIN FAILED"))
                {
                    yearEndInfo = "Error: " + sqlErrorText;
                }
                else if (sqlErrorText.ToUpper().Contains("WHILE ESTABLISHING A CONNECTION TO SQL"))
                {
                    yearEndInfo = "Error: The SQL Connection could not be Established";
                }
                else
                {
                    yearEndInfo = "Error: A SQL error has occured (" + trace_s + ")";
                }

                // Logged with an empty session id and user name because this method is static.
                Trace.TraceErrorDAL("", trace_s, trace_ErrMsg, connectionString, sqlExc, "");
            }
            return yearEndInfo;
        }

/// <summary>
        /// Get the database compatibility level
        /// The ConnctionString may point to an individual database for easy retrieval
        /// </summary>
        /// <param name="connectionString"></param>
        /// <returns></returns>
        public static string GetDatabaseCompatibilityLevelInfo(string connectionString, string databaseName)
        {
            // Compatibility level lookup from sys.databases; on success the result is the level as
            // text, otherwise it is an empty string.
            string callingRoutine = StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
            string trace_s = _ClassName + @"." + callingRoutine;
            long trace_StartTicks = DateTime.Now.Ticks;

            string compatabilityLevel = "";

            // This is parameterised SQL text, so CommandType.Text is required below.
            string selectCmd = _CompatibilityLevelSQL;


            try
            {
                using (SqlConnection conn = new SqlConnection(connectionString))
                {
                    // The name is passed as a parameter, so it is matched exactly against
                    // sys.databases.name and is not spliced into the SQL.
                    SqlParameter parm00 = new SqlParameter("@DatabaseName", (databaseName));

                    using (SqlCommand cmd = new SqlCommand(selectCmd, conn))
                    {
                        cmd.CommandTimeout = 30;
                        cmd.CommandType = CommandType.Text;
                        cmd.Parameters.Add(parm00);

                        SqlDataAdapter da = new SqlDataAdapter(cmd);
                        DataSet ds = new DataSet();
                        da.Fill(ds);

                        // A name is unique in sys.databases, so one row at most is expected; the
                        // last row processed wins.
                        if (ds.Tables[0].Rows.Count >= 1)
                        {
                            foreach (DataRow row in ds.Tables[0].Rows)
                            {
                                // Convert.ToString turns the numeric level into text, for example
                                // 150 becomes "150".
                                compatabilityLevel = Convert.ToString(row["compatibility_level"]);
                            }
                        }
                        else
                        {
                            // An unknown database name gives an empty result rather than an error
                            // text.
                            compatabilityLevel = "";
                        }

                    }
                }
            }
            catch (Exception sqlExc)
            {
                string sqlErrorText = sqlExc.Message;

                //uphold our own Error handling pattern here to avoid problems on the SessionPage
                string trace_ErrMsg = "SQL Error from " + trace_s + " (" + selectCmd + "): " + sqlErrorText;

                if (sqlErrorText.ToUpper().Contains("TIMEOUT"))
                {
                    compatabilityLevel = "Error: The SQL Operation Timed out";
                }
                else if (sqlErrorText.ToUpper().Contains("LOGIN FAILED"))
                {
                    compatabilityLevel = "Error: " + sqlErrorText;
                }
                else if (sqlErrorText.ToUpper().Contains("WHILE ESTABLISHING A CONNECTION TO SQL"))
                {
                    compatabilityLevel = "Error: The SQL Connection could not be Established";
                }
                else
                {
                    compatabilityLevel = "Error: A SQL error has occured (" + trace_s + ")";
                }

                Trace.TraceErrorDAL("", trace_s, trace_ErrMsg, connectionString, sqlExc, "");
                // After tracing, the result is reset to "", so on any exception the caller
                // receives the same empty string as for an unknown database and must not look for
                // an "Error: " prefix.
                compatabilityLevel = "";
            }

            // An empty string therefore means "not found or failed"; only a non-empty value is a
            // real level.
            return compatabilityLevel;
        }

        /// <summary>
        /// Get the database timezone
        /// </summary>
        /// <returns></returns>
        public string GetDatabaseTimezone()
        {
            string callingRoutine =
               StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
            string trace_s =
                _ClassName + @"." + callingRoutine;
            long trace_StartTicks = DateTime.Now.Ticks;

            // This stays "" when the query returns no row or a NULL, and becomes "Unknown" only on
            // an exception.
            string timezone = "";

            // CURRENT_TIMEZONE() is a SQL Server function; servers that lack it raise an error,
            // which the catch turns into "Unknown".
            string selectCmd = "select CURRENT_TIMEZONE() AS TimeZone";

            try
            {
                using (SqlConnection conn = new SqlConnection(_ConnectionString))
                {
                    // The connection is opened explicitly, so Fill leaves it open; the using block
                    // then disposes it.
                    conn.Open();

                    using (SqlCommand cmd = new SqlCommand(selectCmd, conn))
                    {
                        // A short 10-second limit, separate from the session timeout used
                        // elsewhere.
                        cmd.CommandTimeout = 10;
                        cmd.CommandType = CommandType.Text;

                        SqlDataAdapter da = new SqlDataAdapter(cmd);
                        DataSet ds = new DataSet();
                        da.Fill(ds);

                        // If several rows come back, the last non-NULL value wins.
                        foreach (DataRow row in ds.Tables[0].Rows)
                        {
                            if (!Convert.IsDBNull(row["TimeZone"]))
                            {
                                timezone = Convert.ToString(row["TimeZone"]);
                            }
                        }
                    }
                }
            }
            catch (Exception)
            {
                // Exceptions are not traced here; the caller only sees the text "Unknown".
                timezone = "Unknown";
            }
            return timezone;
        }
        
        /// <summary>
        /// Gets all staff that are administrators (i.e. belong to the Administrator PermissionGroup)
        /// </summary>
        /// <returns></returns>
        public UserListDTO LoadAllStaffAdmins()
        {
             string callingRoutine =
                StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
            string trace_s =
                _ClassName + @"." + callingRoutine;
            long trace_StartTicks = DateTime.Now.Ticks;

            // The DTO is created first so that even the early-return path can report its error
            // through it.
            UserListDTO workingList = new UserListDTO();

            // Returning here skips the try/finally, so no timing trace is written for this path.
            if (string.IsNullOrEmpty(_ConnectionString))
            {
                workingList.FriendlyMsg = trace_s + ": ConnectionString is Missing";
                workingList.ErrMsg = trace_s + ": ConnectionString is Missing";
                workingList.Success = false;
                return workingList;
            }

            // The SQL is an instance field, but it holds fixed text like the other queries.
            string selectCmd = _AllStaffAdminsSQL;

            try
            {
                using (SqlConnection conn = new SqlConnection(_ConnectionString))
                {
                    using (SqlCommand cmd = new SqlCommand(selectCmd, conn))
                    {
                        SqlDataAdapter da = new SqlDataAdapter(cmd);
                        DataSet ds = new DataSet();
                        da.Fill(ds);

                        // An empty result is treated as a failure, so a database with no enabled
                        // administrators returns Success false.
                        if (ds.Tables[0].Rows.Count >= 1)
                        {
                            // This counts every returned row, including rows skipped below, so
                            // ResultCount can be larger than DTOlist.Count.
                            workingList.ResultCount = ds.Tables[0].Rows.Count;

                            foreach (DataRow row in ds.Tables[0].Rows)
                            {
                                // Rows lacking StaffID or UserID are skipped because both are
                                // converted to integers and a DBNull would throw.
                                if (!Convert.IsDBNull(row["StaffID"]) && !Convert.IsDBNull(row["UserID"]))
                                {
                                    UserDetsDTO detsDTO = new UserDetsDTO();
                                    detsDTO.IsStaff = true;
                                    detsDTO.StaffID = Convert.ToString(row["StaffID"]);
                                    detsDTO.StaffIDInt = Convert.ToInt32(row["StaffID"]);
                                    detsDTO.UserId = Convert.ToInt32(row["UserID"]);
                                    // Defaults to false and is overwritten only when Enabled is
                                    // non-NULL; the SQL already requires Enabled = 1, so returned
                                    // rows are normally true.
                                    detsDTO.StaffEnabled = false;
                                    if (!Convert.IsDBNull(row["Enabled"]))
                                    {
                                        detsDTO.StaffEnabled = Convert.ToBoolean(row["Enabled"]);
                                    }
                                    // IsEnabled mirrors StaffEnabled; both describe the staff
                                    // record, not a separate user account flag.
                                    detsDTO.IsEnabled = detsDTO.StaffEnabled;
                                    detsDTO.StaffCode = "";
                                    if (!Convert.IsDBNull(row["StaffCode"]))
                                    {
                                        detsDTO.StaffCode = Convert.ToString(row["StaffCode"]);
                                    }
                                    detsDTO.UserForename = "";
                                    if (!Convert.IsDBNull(row["Forenames"]))
                                    {
                                        detsDTO.UserForename = Convert.ToString(row["Forenames"]);
                                    }
                                    detsDTO.UserSurname = "";
                                    if (!Convert.IsDBNull(row["Surname"]))
                                    {
                                        detsDTO.UserSurname = Convert.ToString(row["Surname"]);
                                    }
                                    detsDTO.StaffEmail = "";
                                    if (!Convert.IsDBNull(row["EmailAddress"]))
                                    {
                                        detsDTO.StaffEmail = Convert.ToString(row["EmailAddress"]);
                                    }
                                    detsDTO.StaffMobile = "";
                                    if (!Convert.IsDBNull(row["Mobiletelephone"]))
                                    {
                                        detsDTO.StaffMobile = Convert.ToString(row["Mobiletelephone"]);
                                    }

                                    // Each remaining column defaults to "" when NULL, so consumers
                                    // never see null strings for these fields.
                                    workingList.DTOlist.Add(detsDTO);
                                }
                            }

                            // Success is true even if every row was skipped by the StaffID/UserID
                            // check, leaving DTOlist empty.
                            workingList.Success = true;
                        }
                        else
                        {
                            // Both ErrMsg and FriendlyMsg are set so that the caller can show or
                            // log the empty result without checking ResultCount.
                            workingList.ResultCount = 0;
                            workingList.Success = false;
                            workingList.ErrMsg = "Unable to load Staff (rowcount=0)";
                            workingList.FriendlyMsg = "Unable to load Staff";
                        }
                    }
                }
            }
            catch (Exception sqlExc)
            {
                string sqlErrorText = sqlExc.Message;

                //uphold our own Error handling pattern here to avoid problems on the SessionPage
                string trace_ErrMsg = "SQL Error from " + trace_s + " (" + selectCmd + "): " + sqlErrorText;

                // Only timeouts get a specific friendly text; every other exception gets a generic
                // message naming the method.
                if (sqlErrorText.ToUpper().Contains("TIMEOUT"))
                {
                    workingList.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    workingList.FriendlyMsg = "A SQL error has occured (" + trace_s + ")";
                }

                // Unlike the static methods, this passes the session id and user name so the error
                // log can be tied to the session.
                Trace.TraceErrorDAL(_SessionId, trace_s, trace_ErrMsg, _ConnectionString, sqlExc, _UserName);

                workingList.ErrMsg = trace_ErrMsg;
                workingList.ResultCount = 0;
                workingList.Success = false;
            }
            finally
            {
                // Runs for both success and failure because it is in finally; it receives the DTO
                // so the trace can include its outcome.
                Trace.TraceTimeDifference(_SessionId, trace_s, workingList,
                    trace_StartTicks, DateTime.Now.Ticks, "");
            }

            return workingList;
        }

        /// <summary>
        /// Load all the system setting values
        /// </summary>
        /// <returns></returns>
        public SystemFlagListDTO LoadSystemValues()
        {

            string callingRoutine =
                StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
            string trace_s =
                _ClassName + @"." + callingRoutine;
            long trace_StartTicks = DateTime.Now.Ticks;

            SystemFlagListDTO workingList = new SystemFlagListDTO();
            // Reads SystemSettingValue rows into the same SystemFlagListDTO shape used for flags,
            // keeping the value in SettingValue instead of FlagValue.
            string selectCmd = _SelectSystemSettingValuesSQL;

            try
            {
                using (SqlConnection conn = new SqlConnection(_ConnectionString))
                {
                    using (SqlCommand cmd = new SqlCommand(selectCmd, conn))
                    {
                        SqlDataAdapter da = new SqlDataAdapter(cmd);
                        DataSet ds = new DataSet();
                        da.Fill(ds);

                        // As with the staff load, no rows means failure with Success false and
                        // both messages set.
                        if (ds.Tables[0].Rows.Count >= 1)
                        {
                            workingList.ResultCount = ds.Tables[0].Rows.Count;

                            foreach (DataRow row in ds.Tables[0].Rows)
                            {
                                SystemFlagDTO listEntryDTO = new SystemFlagDTO();

                                // ID is converted without a NULL check; a NULL or non-numeric ID
                                // throws and sends the whole load to the catch.
                                listEntryDTO.ID = Convert.ToInt32(row["SystemSettingID"]);

                                if (!Convert.IsDBNull(row["SystemSettingName"]))
                                {
                                    listEntryDTO.Name = Convert.ToString(row["SystemSettingName"]);
                                }

                                if (!Convert.IsDBNull(row["SystemSettingDescription"]))
                                {
                                    listEntryDTO.Description = Convert.ToString(row["SystemSettingDescription"]);
                                }

                                // DefaultValue is forced to "" first, so the fallback below never
                                // copies a null.
                                listEntryDTO.DefaultValue = "";
                                if (!Convert.IsDBNull(row["DefaultValue"]))
                                {
                                    listEntryDTO.DefaultValue = Convert.ToString(row["DefaultValue"]);
                                }

                                if (!Convert.IsDBNull(row["SystemSettingValue"]))
                                {
                                    listEntryDTO.SettingValue = Convert.ToString(row["SystemSettingValue"]);
                                }

                                // An empty or NULL stored value falls back to the default; for
                                // example, SystemSettingValue NULL with DefaultValue "30" gives
                                // SettingValue "30".
                                if (string.IsNullOrEmpty(listEntryDTO.SettingValue))
                                {
                                    listEntryDTO.SettingValue = listEntryDTO.DefaultValue;
                                }

                                // The DataType column is reported as Category, so consumers group
                                // values by their data type.
                                if (!Convert.IsDBNull(row["DataType"]))
                                {
                                    listEntryDTO.Category = Convert.ToString(row["DataType"]);
                                }

                                workingList.DTOlist.Add(listEntryDTO);
                            }

                            // All rows are kept; unlike LoadAllStaffAdmins, nothing is skipped.
                            workingList.Success = true;
                        }
                        else
                        {
                            // The FriendlyMsg text mentions SystemFlags even though this method
                            // loads values.
                            workingList.ResultCount = 0;
                            workingList.Success = false;
                            workingList.ErrMsg = "Unable to load SystemSettingValues (rowcount=0)";
                            workingList.FriendlyMsg = "Unable to load SystemFlags";
                        }
                    }
                }
            }
            catch (Exception sqlExc)
            {
                string sqlErrorText = sqlExc.Message;

                //uphold our own Error handling pattern here to avoid problems on the SessionPage
                string trace_ErrMsg = "SQL Error from " + trace_s + " (" + selectCmd + "): " + sqlErrorText;

                // Entries already added before the exception stay in DTOlist; callers should rely
                // on Success, not on the list being empty.
                workingList.ResultCount = 0;
                workingList.Success = false;
                workingList.ErrMsg = trace_ErrMsg;

                if (sqlErrorText.ToUpper().Contains("TIMEOUT"))
                {
                    workingList.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    workingList.FriendlyMsg = "A SQL error has occured (" + trace_s + ")";
                }

                Trace.TraceErrorDAL(_SessionId, trace_s, trace_ErrMsg, _ConnectionString, sqlExc, _UserName);
            }
            finally
            {
                // Timing is traced for every outcome through finally.
                Trace.TraceTimeDifference(_SessionId, trace_s, workingList,
                    trace_StartTicks, DateTime.Now.Ticks, "");
            }

            return workingList;
        }

        /// <summary>
        /// Load all the status Flags
        /// </summary>
        /// <returns></returns>
        public SystemFlagListDTO LoadSystemFlags()
        {

            string callingRoutine =
                StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
            string trace_s =
                _ClassName + @"." + callingRoutine;
            long trace_StartTicks = DateTime.Now.Ticks;

            // Loads boolean system flags; each row maps to one SystemFlagDTO with FlagValue set.
            SystemFlagListDTO workingList = new SystemFlagListDTO();
            string selectCmd = _SelectSystemSettingFlagSQL;

            try
            {
                using (SqlConnection conn = new SqlConnection(_ConnectionString))
                {
                    using (SqlCommand cmd = new SqlCommand(selectCmd, conn))
                    {
                        SqlDataAdapter da = new SqlDataAdapter(cmd);
                        DataSet ds = new DataSet();
                        da.Fill(ds);

                        if (ds.Tables[0].Rows.Count >= 1)
                        {
                            workingList.ResultCount = ds.Tables[0].Rows.Count;

                            foreach (DataRow row in ds.Tables[0].Rows)
                            {
                                SystemFlagDTO listEntryDTO = new SystemFlagDTO();

                                // ID, SettingName and Value are converted without NULL checks;
                                // Convert.ToInt32 or Convert.ToBoolean on a DBNull throws and
                                // moves the whole load into the catch.
                                listEntryDTO.ID = Convert.ToInt32(row["ID"]);
                                listEntryDTO.Name = Convert.ToString(row["SettingName"]);
                                // Convert.ToBoolean accepts a bit value directly, so 1 becomes
                                // true and 0 becomes false.
                                listEntryDTO.FlagValue = Convert.ToBoolean(row["Value"]);

                                // A DataRow returns DBNull rather than null for a NULL column, and
                                // Convert.ToString turns DBNull into "", so a NULL Category ends
                                // up as "" either way.
                                if (row["Category"] == null)
                                {
                                    listEntryDTO.Category = "";
                                }
                                else
                                {
                                    listEntryDTO.Category = Convert.ToString(row["Category"]);
                                }

                                workingList.DTOlist.Add(listEntryDTO);
                            }

                            // Success is set only after every row has been mapped; an exception
                            // part-way leaves earlier entries in the list but Success false.
                            workingList.Success = true;
                        }
                        else
                        {
                            workingList.ResultCount = 0;
                            workingList.Success = false;
                            workingList.ErrMsg = "Unable to load SystemFlags (rowcount=0)";
                            workingList.FriendlyMsg = "Unable to load SystemFlags";
                        }
                    }
                }
            }
            catch (Exception sqlExc)
            {
                string sqlErrorText = sqlExc.Message;

                //uphold our own Error handling pattern here to avoid problems on the SessionPage
                string trace_ErrMsg = "SQL Error from " + trace_s + " (" + selectCmd + "): " + sqlErrorText;

                // Failure state is set before the friendly message is chosen, so all failures
                // report ResultCount 0 and the full trace text in ErrMsg.
                workingList.ResultCount = 0;
                workingList.Success = false;
                workingList.ErrMsg = trace_ErrMsg;

                if (sqlErrorText.ToUpper().Contains("TIMEOUT"))
                {
                    workingList.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    workingList.FriendlyMsg = "A SQL error has occured (" + trace_s + ")";
                }

                Trace.TraceErrorDAL(_SessionId, trace_s, trace_ErrMsg, _ConnectionString, sqlExc, _UserName);
            }
            finally
            {
                // The timing trace runs in finally, after both the success and the failure paths.
                Trace.TraceTimeDifference(_SessionId, trace_s, workingList,
                    trace_StartTicks, DateTime.Now.Ticks, "");
            }

            return workingList;
        }

        /// <summary>
        /// Get System Grid Column Titles
        /// </summary>
        /// <param name="gridTypeName"></param>
        /// <returns></returns>
        public ColTitleDTO[] LoadTableColumns(string gridTypeName)
        {
            string callingRoutine =
                StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
            string trace_s =
                _ClassName + @"." + callingRoutine;
            long trace_StartTicks = DateTime.Now.Ticks;

            // The returned array is built from this list; it is the only output, so failures show
            // up only as a shorter or empty array.
            List<ColTitleDTO> workingList = new List<ColTitleDTO>();

            // The rows are filled into a TCDataSet; on failure only this object's FriendlyMsg is
            // set, and the object itself is not returned.
            TCDataSet resultSet = new TCDataSet();

            string selectCmd = _SystemTableColumnSQL;

            try
            {
                using (SqlConnection conn = new SqlConnection(_ConnectionString))
                {
                    using (SqlCommand cmd = new SqlCommand(selectCmd, conn))
                    {
                        SqlDataAdapter da = new SqlDataAdapter(cmd);
                        // The whole WebPlusTableColumn table is read on each call, whatever
                        // gridTypeName is.
                        da.Fill(resultSet);

                        if (resultSet.Tables[0].Rows.Count >= 1)
                        {
                            foreach (DataRow row in resultSet.Tables[0].Rows)
                            {
                                string thisGridName = Convert.ToString(row["GridName"]);

                                // A null or empty gridTypeName matches every grid. Otherwise the
                                // comparison ignores case and outer spaces, so " students "
                                // matches "Students".
                                if (string.IsNullOrEmpty(gridTypeName)
                                        || thisGridName.ToUpper().Trim() == gridTypeName.ToUpper().Trim())
                                {
                                    string thisColName = Convert.ToString(row["ColumnName"]);

                                    // Rows with an empty or NULL ColumnName are skipped, since
                                    // Convert.ToString turns DBNull into "".
                                    if (!string.IsNullOrEmpty(thisColName))
                                    {
                                        ColTitleDTO listEntryDTO = new ColTitleDTO();

                                        // ID is converted without a NULL check; a bad ID throws,
                                        // and the caller gets only the columns collected before
                                        // that row.
                                        listEntryDTO.ID = Convert.ToInt32(row["ID"]);
                                        listEntryDTO.ColName = thisColName;
                                        listEntryDTO.GridName = Convert.ToString(row["GridName"]);
                                        listEntryDTO.ColHdg = Convert.ToString(row["ColumnHeading"]);
                                        listEntryDTO.ColTitle1 = Convert.ToString(row["ColumnTitle"]); 
                                        listEntryDTO.ColTitle2 = Convert.ToString(row["ColumnInfo"]);

                                        workingList.Add(listEntryDTO);
                                    }
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception sqlExc)
            {
                //uphold our own Error handling pattern here to avoid problems on the SessionPage
                string sqlErrorText = sqlExc.Message;
                string trace_ErrMsg = "SQL Error from " + trace_s + " (" + selectCmd + "): " + sqlErrorText;

                // As in GetDatabaseVersionWeb, the timeout test looks at the composed trace
                // message, which includes the SQL text.
                if (trace_ErrMsg.ToUpper().Contains("TIMEOUT"))
                {
                    resultSet.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    resultSet.FriendlyMsg = "A SQL error has occured (" + trace_s + ")";
                }

                Trace.TraceErrorDAL(_SessionId, trace_s, trace_ErrMsg, _ConnectionString, sqlExc, _UserName);
            }


            // Entries follow the SQL order by GridName; within one grid the order is whatever the
            // database returns.
            return workingList.ToArray();
        }

        /// <summary>
        /// Load all the User Defined Fields for the UserDefinedFields grid
        /// </summary>
        /// <returns></returns>
        public List<UserDefinedFieldDTO> LoadUserDefinedFields()
        {

            string callingRoutine =
                StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
            string trace_s =
                _ClassName + @"." + callingRoutine;
            long trace_StartTicks = DateTime.Now.Ticks;

            // Callers get a plain list with no success flag, so an empty list can mean either no
            // fields or a failed query; failures are only traced.
            List<UserDefinedFieldDTO> workingList = new List<UserDefinedFieldDTO>();
            DataSet resultSet = new DataSet();
            string selectCmd = _SelectUserDefinedFieldsSQL;

            try
            {
                using (SqlConnection conn = new SqlConnection(_ConnectionString))
                {
                    using (SqlCommand cmd = new SqlCommand(selectCmd, conn))
                    {
                        SqlDataAdapter da = new SqlDataAdapter(cmd);
                        // The DataSet is filled directly; the rows are not inspected until after
                        // the connection is released.
                        da.Fill(resultSet);


                        if (resultSet.Tables[0].Rows.Count >= 1)
                        {
                            int counter = 0;
                            foreach (DataRow row in resultSet.Tables[0].Rows)
                            {
                                // Rows with a NULL TableName are skipped entirely, and the
                                // sequence counter below does not advance for them.
                                if (!Convert.IsDBNull(row["TableName"]))
                                {
                                    string thisTableName =
                                        Convert.ToString(row["TableName"]).ToUpper();

                                    UserDefinedFieldDTO listEntryDTO = new UserDefinedFieldDTO();

                                    listEntryDTO.ID = Convert.ToInt32(row["ID"]);

                                    if (!Convert.IsDBNull(row["SystemName"]))
                                    {
                                        listEntryDTO.SystemName = Convert.ToString(row["SystemName"]);
                                    }
                                    if (!Convert.IsDBNull(row["TableName"]))
                                    {
                                        listEntryDTO.TableName = Convert.ToString(row["TableName"]);
                                    }
                                    if (!Convert.IsDBNull(row["UserDefinedName"]))
                                    {
                                        listEntryDTO.UserDefinedName = Convert.ToString(row["UserDefinedName"]);
                                    }

                                    // SeqNo is 1-based and counts only kept rows; with three rows
                                    // where the second has a NULL TableName, the kept rows get 1
                                    // and 2.
                                    counter++;
                                    listEntryDTO.SeqNo = counter;

                                    workingList.Add(listEntryDTO);
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception sqlExc)
            {
                string sqlErrorText = sqlExc.Message;

                //uphold our own Error handling pattern here to avoid problems on the SessionPage
                string trace_ErrMsg = "SQL Error from " + trace_s + " (" + selectCmd + "): " + sqlErrorText;

                // Errors are logged but not returned; the caller receives the rows mapped before
                // the exception.
                Trace.TraceErrorDAL(_SessionId, trace_s, trace_ErrMsg, _ConnectionString, sqlExc, _UserName);
            }

            // The list keeps the SQL order by UserDefinedName, so SeqNo follows alphabetical order
            // of the names.
            return workingList;
        }

        /// <summary>
        /// Load the academic years (for a student, or all of them)
        /// </summary>
        /// <returns></returns>
        public TCDataSet LoadAcademicYears(bool IsStudent, int	userID, string username)
        {
            string callingRoutine =
                StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
            string trace_s =
                _ClassName + @"." + callingRoutine;
            long trace_StartTicks = DateTime.Now.Ticks;

            List<UserDefinedFieldDTO> workingList = new List<UserDefinedFieldDTO>();
            TCDataSet resultSet = new TCDataSet();
            // True only for the non-student path; it controls whether the user parameters are
            // attached.
            bool isGetAllAcademicYears = false;        
            string selectCmd = "";

            // Students get only their own years through the student procedure, and everyone else
            // gets the full list.
            if (IsStudent)
            {
                selectCmd = _SelectStudentAcademicYearsSP;
            }
            else
            {
                selectCmd = _SelectAcademicYearsSP;
                isGetAllAcademicYears = true;
            }

            try
            {
                using (SqlConnection conn = new SqlConnection(_ConnectionString))
                {
                    SqlParameter parm01 = new SqlParameter("@UserID", userID);
                    SqlParameter parm02 = new SqlParameter("@Username", username); 

                    using (SqlCommand cmd = new SqlCommand(selectCmd, conn))
                    {
                        // Uses the session-wide timeout from BaseMGR rather than a fixed value.
                        cmd.CommandTimeout = _TimeoutSeconds;
                        cmd.CommandType = CommandType.StoredProcedure;

                        // The user parameters are created on both paths but added only for the
                        // student procedure, which is the one that takes @UserID and @Username.
                        if (!isGetAllAcademicYears)
                        {
                            cmd.Parameters.Add(parm01);
                            cmd.Parameters.Add(parm02);
                        }

                        SqlDataAdapter da = new SqlDataAdapter(cmd);
                        da.Fill(resultSet);
                    }
                }

                // Success is set only after Fill completes; on an exception it is never set here,
                // and no message is stored on the data set.
                resultSet.Success = true;
            }
            catch (Exception sqlExc)
            {
                //uphold our own Error handling pattern here to avoid problems on the SessionPage
                string sqlErrorText = sqlExc.Message;
                string trace_ErrMsg = "SQL Error from " + trace_s + " (" + selectCmd + "): " + sqlErrorText;

                Trace.TraceErrorDAL(_SessionId, trace_s, trace_ErrMsg, _ConnectionString, sqlExc, _UserName);
            }

            // Callers read the rows from the returned TCDataSet's tables.
            return resultSet;
        }

        /// <summary>
        /// Load all the academic years for a student
        /// </summary>
        /// <param name="studentRef"></param>
        /// <returns></returns>
        public TCDataSet LoadAcademicYearsImpersonate(string studentRef)
        {
            string callingRoutine =
                StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
            string trace_s =
                _ClassName + @"." + callingRoutine;
            long trace_StartTicks = DateTime.Now.Ticks;

            List<UserDefinedFieldDTO> workingList = new List<UserDefinedFieldDTO>();
            TCDataSet resultSet = new TCDataSet();
            // The SQL text (not a procedure) is sent with CommandType.Text below.
            string selectCmd = _SelectImpersonateAcademicYearsSQL;

            try
            {
                using (SqlConnection conn = new SqlConnection(_ConnectionString))
                {
                    // The reference is passed as a parameter and matched against
                    // OGP_Student.StudentRef.
                    SqlParameter parm01 = new SqlParameter("@StudentRef", studentRef);

                    using (SqlCommand cmd = new SqlCommand(selectCmd, conn))
                    {
                        cmd.CommandTimeout = _TimeoutSeconds;
                        cmd.CommandType = CommandType.Text;
                        cmd.Parameters.Add(parm01);

                        SqlDataAdapter da = new SqlDataAdapter(cmd);
                        da.Fill(resultSet);
                    }
                }

                // As with LoadAcademicYears, failure leaves Success unset and is only traced.
                resultSet.Success = true;
            }
            catch (Exception sqlExc)
            {
                string sqlErrorText = sqlExc.Message;

                //uphold our own Error handling pattern here to avoid problems on the SessionPage
                string trace_ErrMsg = "SQL Error from " + trace_s + " (" + selectCmd + "): " + sqlErrorText;
                Trace.TraceErrorDAL(_SessionId, trace_s, trace_ErrMsg, _ConnectionString, sqlExc, _UserName);
            }

            // Each row includes the IsCurrentAcademicYear column computed by the SQL, ordered by
            // AcademicYear.[Order].
            return resultSet;
        }

        /// <summary>
        /// Get the JobPoll list
        /// </summary>
        /// <returns></returns>
        public BaseDTO LoadJobPoll()
        {
            string callingRoutine =
                StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
            string trace_s =
                _ClassName + @"." + callingRoutine;
            long trace_StartTicks = DateTime.Now.Ticks;

            BaseDTO jobPollDets = new BaseDTO();
            // The DataSet is created before the query so that it exists on the returned DTO even
            // if Fill fails.
            jobPollDets.ds = new DataSet();

            string selectCmd = _SelectJobPollSQL;

            try
            {
                using (SqlConnection conn = new SqlConnection(_ConnectionString))
                {
                    using (SqlCommand cmd = new SqlCommand(selectCmd, conn))
                    {
                        SqlDataAdapter da = new SqlDataAdapter(cmd);
                        da.Fill(jobPollDets.ds);

                        jobPollDets.Success = true;
                        // Zero rows still counts as success here, unlike the list loaders that
                        // treat an empty result as failure.
                        jobPollDets.ResultCount = jobPollDets.ds.Tables[0].Rows.Count;
                    }
                }
            }
            catch (Exception sqlExc)
            {
                //uphold our own Error handling pattern here to avoid problems on the SessionPage
                string sqlErrorText = sqlExc.Message;
                string trace_ErrMsg = "SQL Error from " + trace_s + " (" + selectCmd + "): " + sqlErrorText;

                Trace.TraceErrorDAL(_SessionId, trace_s, trace_ErrMsg, _ConnectionString, sqlExc, _UserName);

                jobPollDets.Success = false;
                // Both messages receive the full trace text, which includes the SQL, so the
                // friendly message is not user-oriented here.
                jobPollDets.FriendlyMsg = jobPollDets.ErrMsg = trace_ErrMsg;
            }
            finally
            {
                // Runs in finally, so the timing trace is written on both success and failure.
                Trace.TraceTimeDifference(_SessionId, trace_s, jobPollDets,
                                          trace_StartTicks, DateTime.Now.Ticks, "");
            }

            return jobPollDets;
        }

        /// <summary>
        /// Get the Job Schedule
        /// </summary>
        /// <returns></returns>
        public BaseDTO LoadJobSchedule(string importName)
        {
            string callingRoutine =
                StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
            string trace_s =
                _ClassName + @"." + callingRoutine;
            long trace_StartTicks = DateTime.Now.Ticks;

            BaseDTO jobScheduleDets = new BaseDTO();
            jobScheduleDets.ds = new DataSet();

            string selectCmd = _SelectJobScheduleSP;

            try
            {
                using (SqlConnection conn = new SqlConnection(_ConnectionString))
                {
                    // The import name is the only filter; the stored procedure decides what it
                    // matches.
                    SqlParameter parm01 = new SqlParameter("@ImportName", importName);

                    using (SqlCommand cmd = new SqlCommand(selectCmd, conn))
                    {
                        cmd.CommandTimeout = _TimeoutSeconds;
                        cmd.CommandType = CommandType.StoredProcedure;
                        cmd.Parameters.Add(parm01);

                        SqlDataAdapter da = new SqlDataAdapter(cmd);
                        da.Fill(jobScheduleDets.ds);

                        jobScheduleDets.Success = true;
                        // The row count of the first table becomes ResultCount, and an empty
                        // schedule is still Success true.
                        jobScheduleDets.ResultCount = jobScheduleDets.ds.Tables[0].Rows.Count;
                    }
                }
            }
            catch (Exception sqlExc)
            {
                //uphold our own Error handling pattern here to avoid problems on the SessionPage
                string sqlErrorText = sqlExc.Message;
                string trace_ErrMsg = "SQL Error from " + trace_s + " (" + selectCmd + "): " + sqlErrorText;

                Trace.TraceErrorDAL(_SessionId, trace_s, trace_ErrMsg, _ConnectionString, sqlExc, _UserName);

                jobScheduleDets.Success = false;
                // Same convention as LoadJobPoll: both messages carry the full trace text.
                jobScheduleDets.FriendlyMsg = jobScheduleDets.ErrMsg = trace_ErrMsg;
            }
            finally
            {
                Trace.TraceTimeDifference(_SessionId, trace_s, jobScheduleDets,
                                          trace_StartTicks, DateTime.Now.Ticks, "");
            }

            return jobScheduleDets;
        }

        /// <summary>
        /// Gets the last 1000 rows in the Database ErrorLog Table
        /// </summary>
        /// <returns></returns>
        public ErrorListDTO LoadDatabaseErrors()
        {
            string callingRoutine =
                StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
            string trace_s =
               _ClassName + @"." + callingRoutine;
            long trace_StartTicks = DateTime.Now.Ticks;

            ErrorListDTO workingList = new ErrorListDTO();

            // Returning here skips the timing trace at the end of the method.
            if (string.IsNullOrEmpty(_ConnectionString))
            {
                workingList.FriendlyMsg = trace_s + ": ConnectionString is Missing";
                workingList.ErrMsg = trace_s + ": ConnectionString is Missing";
                workingList.Success = false;
                return workingList;
            }

            // Only the 1000 newest entries by ErrorWhen are returned, newest first.
            string selectCmd = "SELECT TOP 1000 * FROM OGP_ErrorLog " +
                               " ORDER BY ErrorWhen DESC";

            try
            {
                using (SqlConnection conn = new SqlConnection(_ConnectionString))
                {
                    using (SqlCommand cmd = new SqlCommand(selectCmd, conn))
                    {
                        cmd.CommandTimeout = _TimeoutSeconds;
                        cmd.CommandType = CommandType.Text;

                        SqlDataAdapter da = new SqlDataAdapter(cmd);
                        DataSet ds = new DataSet();
                        da.Fill(ds);

                        // Zero rows is a success with an empty list, unlike the staff and settings
                        // loaders.
                        workingList.ResultCount = ds.Tables[0].Rows.Count;

                        foreach (DataRow row in ds.Tables[0].Rows)
                        {
                            ErrorDTO details = new ErrorDTO();
                            details.ID = Convert.ToInt32(row["ID"]);
                            // Convert.ToDateTime throws on a NULL ErrorWhen, which sends the whole
                            // load to the catch with Success false.
                            details.ErrorWhen = Convert.ToDateTime(row["ErrorWhen"]);
                            // The display string is derived from the parsed date, so both fields
                            // always describe the same moment.
                            details.ErrorWhenString = DateExtensions.ToOnegradeDateTimeString(details.ErrorWhen);
                            details.Username = Convert.ToString(row["Username"]);
                            details.CallingRoutine = Convert.ToString(row["CallingRoutine"]);
                            details.ErrorDetails = Convert.ToString(row["ErrorDetails"]);
                            details.Callstack = Convert.ToString(row["Callstack"]);

                            workingList.DTOlist.Add(details);
                        }

                        // Success is set only after every row has been mapped without error.
                        workingList.Success = true;
                    }
                }
            }
            catch (Exception sqlExc)
            {
                string sqlErrorText = sqlExc.Message;

                //uphold our own Error handling pattern here to avoid problems on the SessionPage
                string trace_ErrMsg = "SQL Error from " + trace_s + " (" + selectCmd + "): " + sqlErrorText;

                if (sqlErrorText.ToUpper().Contains("TIMEOUT"))
                {
                    workingList.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    workingList.FriendlyMsg = "A SQL error has occured (" + trace_s + ")";
                }

                Trace.TraceErrorDAL(_SessionId, trace_s, trace_ErrMsg, _ConnectionString, sqlExc, _UserName);

                workingList.ErrMsg = trace_ErrMsg;
                workingList.ResultCount = 0;
                workingList.Success = false;
            }

            // This sits after the try/catch rather than in finally; because the catch never
            // rethrows, it still runs for both outcomes.
            Trace.TraceTimeDifference(_SessionId, trace_s, workingList,
                trace_StartTicks, DateTime.Now.Ticks, "");

            return workingList;
        }

        /// <summary>
        /// Retrieve Authentication Type
        /// </summary>
        /// <param name="authType"></param>
        /// <returns></returns>
        public string CheckAuthenticationType(string authType)
        {
            string callingRoutine =
                StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
            string trace_s =
               _ClassName + @"." + callingRoutine;
            long trace_StartTicks = DateTime.Now.Ticks;

            string configValueToReturn = "";

            // Procedure name used inline; it is not one of the class's named fields.
            string selectCmd = "sp_WebPlus_Authentication_Validate";

            try
            {
                using (SqlConnection conn = new SqlConnection(_ConnectionString))
                {
                    SqlParameter parm01 = new SqlParameter("@AuthType", authType);

                    using (SqlCommand cmd = new SqlCommand(selectCmd, conn))
                    {
                        cmd.CommandTimeout = _TimeoutSeconds;
                        cmd.CommandType = CommandType.StoredProcedure;
                        cmd.Parameters.Add(parm01);

                        SqlDataAdapter da = new SqlDataAdapter(cmd);
                        DataSet ds = new DataSet();
                        da.Fill(ds);

                        // If the procedure returns several rows, the last non-NULL ReturnValue
                        // wins; no rows leaves the result "".
                        foreach (DataRow row in ds.Tables[0].Rows)
                        {
                            if (!Convert.IsDBNull(row["ReturnValue"]))
                            {
                                configValueToReturn =
                                    Convert.ToString(row["ReturnValue"]);
                            }
                        }
                    }
                }
            }
            catch (Exception sqlExc)
            {
                // Exceptions are not traced; the caller receives a text starting with "ERROR
                // retrieving AuthenticationType" and must check for it before using the value.
                configValueToReturn = "ERROR retrieving AuthenticationType (" + sqlExc.Message + ")";
            }

            // The result is either the ReturnValue text, "", or the error text above.
            return configValueToReturn;
        }

        /// <summary>
        /// Update a System Setting Value
        /// </summary>
        /// <param name="userId"></param>
        /// <param name="settingName"></param>
        /// <param name="settingValue"></param>
        /// <returns></returns>
        public BaseDTO SaveSystemSettingValue(int userId, string settingName, string settingValue)
        {
            string callingRoutine =
                StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
            string trace_s =
               _ClassName + @"." + callingRoutine;
            long trace_StartTicks = DateTime.Now.Ticks;

            BaseDTO workingDTO =  new BaseDTO();
            // The failure message is preset so that a null scalar result, which skips all branches
            // below, still returns a failed DTO with this text.
            workingDTO.ErrMsg = workingDTO.FriendlyMsg = "SystemSetting (" +
                settingName + ") could Not be Updated";
            workingDTO.Success = false;

            // Returning here skips the timing trace at the end.
            if (string.IsNullOrEmpty(_ConnectionString))
            {
                workingDTO.FriendlyMsg = trace_s + ": ConnectionString is Missing";
                workingDTO.ErrMsg = trace_s + ": ConnectionString is Missing";
                workingDTO.Success = false;
                return workingDTO;
            }

            string insertCmd = _SystemSettingValueSP;

            try
            {
                using (SqlConnection conn = new SqlConnection(_ConnectionString))
                {
                    // ExecuteScalar needs an open connection, unlike the Fill calls elsewhere,
                    // which open it themselves.
                    conn.Open();

                    SqlParameter parm01 = new SqlParameter("@UserId", userId);
                    SqlParameter parm02 = new SqlParameter("@SystemSettingName", settingName);
                    SqlParameter parm03 = new SqlParameter("@SystemSettingValue", settingValue);

                    using (SqlCommand cmd = new SqlCommand(insertCmd, conn))
                    {
                        cmd.CommandTimeout = _TimeoutSeconds;
                        cmd.CommandType = CommandType.StoredProcedure;
                        cmd.Parameters.Add(parm01);
                        cmd.Parameters.Add(parm02);
                        cmd.Parameters.Add(parm03);

                        // ExecuteScalar returns the first column of the first row, or null when
                        // there is no result set. A DBNull.Value is not null and would make
                        // Convert.ToInt32 throw.
                        object sqlResult = cmd.ExecuteScalar();

                        // A null result leaves the preset failure message and Success false.
                        if (sqlResult != null)
                        {
                            int result = Convert.ToInt32(sqlResult);
                            workingDTO.ResultCount = result;

                            // The status codes are checked in this order. For example, 1 means
                            // saved, so the messages are cleared; -2 means an unknown user; 0
                            // means nothing changed; any other negative value is a generic
                            // failure.
                            if (result > 0)
                            {
                                workingDTO.Success = true;
                                workingDTO.ErrMsg = workingDTO.FriendlyMsg = "";
                            }
                            else if (result == -2)
                            {
                                // The message names the user id that was passed in, not one read
                                // from the database.
                                workingDTO.ErrMsg = workingDTO.FriendlyMsg =
                                    string.Format("User ID ({0}) not found", userId);
                                workingDTO.Success = false;
                            }
                            else if (result == 0)
                            {
                                // Zero is reported as a failure, so a caller that saves an
                                // unchanged value sees Success false with "No changes to Save".
                                workingDTO.ErrMsg = workingDTO.FriendlyMsg =
                                    "No changes to Save";
                                workingDTO.Success = false;
                            }
                            else
                            {
                                // This catches every remaining negative code other than -2, for
                                // example -1.
                                workingDTO.ErrMsg = workingDTO.FriendlyMsg =
                                    "SystemSettingValue could Not be Updated";
                                workingDTO.Success = false;
                            }
                        }
                    }
                }
            }
            catch (Exception sqlExc)
            {
                string sqlErrorText = sqlExc.Message;
                string trace_ErrMsg = "SQL Error from " + trace_s + " (" + insertCmd + "): " + sqlErrorText;

                // Only a timeout gets a specific friendly text; any other exception gets the
                // generic method-named text.
                if (sqlErrorText.ToUpper().Contains("TIMEOUT"))
                {
                    workingDTO.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    workingDTO.FriendlyMsg = "A SQL error has occured (" + trace_s + ")";
                }

                Trace.TraceErrorDAL(_SessionId, trace_s, trace_ErrMsg, _ConnectionString, sqlExc, _UserName);

                // ErrMsg carries the full trace text including the procedure name, while
                // FriendlyMsg keeps the shorter text chosen above.
                workingDTO.ErrMsg = trace_ErrMsg;
                workingDTO.ResultCount = 0;
                workingDTO.Success = false;
            }

            // Runs on both the success and the caught-failure paths, but not after the early
            // return.
            Trace.TraceTimeDifference(_SessionId, trace_s, workingDTO,
                trace_StartTicks, DateTime.Now.Ticks, "");

            return workingDTO;
        }

        /// <summary>
        /// Update a System Setting Flag
        /// </summary>
        /// <param name="userId"></param>
        /// <param name="settingName"></param>
        /// <param name="settingValue"></param>
        /// <returns></returns>
        public BaseDTO SaveSystemSettingFlag(int userId, string settingName, bool settingValue)
        {
            string callingRoutine =
                StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
            string trace_s =
               _ClassName + @"." + callingRoutine;
            long trace_StartTicks = DateTime.Now.Ticks;

            BaseDTO workingDTO = new BaseDTO();
            // Preset failure message, as in SaveSystemSettingValue, so a null scalar leaves the
            // DTO marked failed.
            workingDTO.ErrMsg = workingDTO.FriendlyMsg = "SystemSetting (" +
                settingName + ") could Not be Updated";
            workingDTO.Success = false;

            if (string.IsNullOrEmpty(_ConnectionString))
            {
                workingDTO.FriendlyMsg = trace_s + ": ConnectionString is Missing";
                workingDTO.ErrMsg = trace_s + ": ConnectionString is Missing";
                workingDTO.Success = false;
                return workingDTO;
            }

            string insertCmd = _SystemSettingFlagSP;

            try
            {
                using (SqlConnection conn = new SqlConnection(_ConnectionString))
                {
                    // Opened explicitly because ExecuteScalar does not open the connection itself.
                    conn.Open();

                    SqlParameter parm01 = new SqlParameter("@UserId", userId);
                    SqlParameter parm02 = new SqlParameter("@SystemSettingName", settingName);
                    // The bool is sent as the parameter value, so the procedure receives a bit
                    // rather than text.
                    SqlParameter parm03 = new SqlParameter("@SystemSettingValue", settingValue);

                    using (SqlCommand cmd = new SqlCommand(insertCmd, conn))
                    {
                        cmd.CommandTimeout = _TimeoutSeconds;
                        cmd.CommandType = CommandType.StoredProcedure;
                        cmd.Parameters.Add(parm01);
                        cmd.Parameters.Add(parm02);
                        cmd.Parameters.Add(parm03);

                        // The same scalar status-code contract as the setting value procedure is
                        // expected here.
                        object sqlResult = cmd.ExecuteScalar();

                        if (sqlResult != null)
                        {
                            int result = Convert.ToInt32(sqlResult);
                            workingDTO.ResultCount = result;

                            // The codes mean the same as in SaveSystemSettingValue: positive is
                            // success, -2 is an unknown user, 0 is no change, and anything else is
                            // a failure.
                            if (result > 0)
                            {
                                workingDTO.Success = true;
                                workingDTO.ErrMsg = workingDTO.FriendlyMsg = "";
                            }
                            else if (result == -2)
                            {
                                // Uses the userId argument for the message.
                                workingDTO.ErrMsg = workingDTO.FriendlyMsg = string.Format("User ID ({0}) not found", userId);
                                workingDTO.Success = false;
                            }
                            else if (result == 0)
                            {
                                workingDTO.ErrMsg = workingDTO.FriendlyMsg = "No changes to Save";
                                workingDTO.Success = false;
                            }
                            else
                            {
                                // Covers negative codes other than -2, such as -1.
                                workingDTO.ErrMsg = workingDTO.FriendlyMsg = "SystemSettingFlag could Not be Updated";
                                workingDTO.Success = false;
                            }
                        }
                    }
                }
            }
            catch (Exception sqlExc)
            {
                string sqlErrorText = sqlExc.Message;
                string trace_ErrMsg = "SQL Error from " + trace_s + " (" + insertCmd + "): " + sqlErrorText;

                if (sqlErrorText.ToUpper().Contains("TIMEOUT"))
                {
                    workingDTO.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    workingDTO.FriendlyMsg = "A SQL error has occured (" + trace_s + ")";
                }

                Trace.TraceErrorDAL(_SessionId, trace_s, trace_ErrMsg, _ConnectionString, sqlExc, _UserName);

                workingDTO.ErrMsg = trace_ErrMsg;
                workingDTO.ResultCount = 0;
                workingDTO.Success = false;
            }

            Trace.TraceTimeDifference(_SessionId, trace_s, workingDTO,
                trace_StartTicks, DateTime.Now.Ticks, "");

            return workingDTO;
        }


        /// <summary>
        /// Direct To Database Errorlog Create
        /// </summary>
        public BaseDTO SaveToDBErrorlog(string username, string callingURL, string callingRoutine, string errorDetails, string callstack)
        {
            string callingRoutineName =
                StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
            string trace_s =
               _ClassName + @"." + callingRoutineName;
            long trace_StartTicks = DateTime.Now.Ticks;

            BaseDTO workingDTO = new BaseDTO();
            // Preset failure so that a null scalar result returns Success false with this message.
            workingDTO.ErrMsg = workingDTO.FriendlyMsg = "Errorlog could Not be Created";
            workingDTO.Success = false;

            if (string.IsNullOrEmpty(_ConnectionString))
            {
                workingDTO.FriendlyMsg = trace_s + ": ConnectionString is Missing";
                workingDTO.ErrMsg = trace_s + ": ConnectionString is Missing";
                workingDTO.Success = false;
                return workingDTO;
            }

            string insertCmd = _ErrorLogCreateSP;

            try
            {
                using (SqlConnection conn = new SqlConnection(_ConnectionString))
                {
                    conn.Open();

                    SqlParameter parm01 = new SqlParameter("@Username", username);
                    // The timestamp is the application server's local DateTime.Now at the moment
                    // of the call, not the database server's clock.
                    SqlParameter parm02 = new SqlParameter("@ErrorWhen", System.DateTime.Now);
                    SqlParameter parm03 = new SqlParameter("@CallingRoutine", callingRoutine);
                    SqlParameter parm04 = new SqlParameter("@ErrorDetails", errorDetails);
                    SqlParameter parm05 = new SqlParameter("@Callstack", callstack);
     
                    using (SqlCommand cmd = new SqlCommand(insertCmd, conn))
                    {
                        cmd.CommandTimeout = _TimeoutSeconds;
                        cmd.CommandType = CommandType.StoredProcedure;
                        cmd.Parameters.Add(parm01);
                        cmd.Parameters.Add(parm02);
                        cmd.Parameters.Add(parm03);
                        cmd.Parameters.Add(parm04);
                        cmd.Parameters.Add(parm05);

                        // The procedure is expected to return a single number; a positive value
                        // marks success.
                        object sqlResult = cmd.ExecuteScalar();

                        if (sqlResult != null)
                        {
                            int result = Convert.ToInt32(sqlResult);
                            workingDTO.ResultCount = result;

                            // Any zero or negative code is treated the same way, with no
                            // distinction between reasons.
                            if (result > 0)
                            {
                                workingDTO.Success = true;
                                workingDTO.ErrMsg = workingDTO.FriendlyMsg = "";
                            }
                            else
                            {
                                workingDTO.ErrMsg = workingDTO.FriendlyMsg = "Errorlog could Not be Created";
                                workingDTO.Success = false;
                            }
                        }
                    }
                }
            }
            catch (Exception sqlExc)
            {
                string sqlErrorText = sqlExc.Message;
                string trace_ErrMsg = "SQL Error from " + trace_s + " (" + insertCmd + "): " + sqlErrorText;

                if (sqlErrorText.ToUpper().Contains("TIMEOUT"))
                {
                    workingDTO.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    workingDTO.FriendlyMsg = "A SQL error has occured (" + trace_s + ")";
                }

                // The failure is written through TraceLogFromDAL with only the session id, trace
                // name and message, rather than through TraceErrorDAL as in the other methods.
                Trace.TraceLogFromDAL(_SessionId, trace_s, trace_ErrMsg);

                workingDTO.ErrMsg = trace_ErrMsg;
                workingDTO.ResultCount = 0;
                workingDTO.Success = false;
            }

            // Timing is traced after both the success and the caught-failure paths; the early
            // return above skips it.
            Trace.TraceTimeDifference(_SessionId, trace_s, workingDTO,
                trace_StartTicks, DateTime.Now.Ticks, "");

            return workingDTO;
        }


    }
}
