/*
 * Reads and writes system-maintenance reference data in a SQL Server database through stored
 * procedures, and reports each outcome in a DTO instead of throwing. Every Load method calls the
 * one select procedure in _SelectMaintDataSP, chooses the data set with a @DataType text, fills a
 * DataSet and maps each row of its first table into a typed DTO list. Every Save method calls its
 * own update procedure with ExecuteScalar and turns the returned integer code into Success,
 * ResultCount and message text. TestDataSourceData connects with the connection string it is
 * given; every other method uses the inherited connection string, timeout, session id and user
 * name, with a new connection for each call. Exceptions are caught, traced and copied into ErrMsg
 * and FriendlyMsg, and each call that gets past its connection-string check has its elapsed time
 * traced before it returns.
 */
namespace TC.DAL.DataMGT
{
    using System;
    using System.Text;
    using System.Data;
    using System.Data.SqlClient;
    using System.Diagnostics;
    using System.Reflection;
    using static TC.DALHelpers.MGRHelper;
    using TC.DAL.DataMGT.DTO;
    using TC.DAL.Utils;
    using Trace = TC.DAL.Utils.Trace;

    /// <summary>
    /// Groups the load and save operations for grades, settings, user-defined fields, images, data
    /// sources and email templates. No public method depends on another having run first, and none
    /// keeps state between calls, so they can be called in any order on one instance. Each method
    /// follows the same shape: build the label, check the connection string, run one command inside
    /// a try, map the result, trace the time.
    /// </summary>
    public class SystemMaintMGR : BaseMGR
    {
        /// <summary>
        /// Computed once, when the class is initialised. Inside a static field initializer the new
        /// StackFrame's method is the type's static constructor, and its DeclaringType is this
        /// class, so the full type name is found without being typed out. That name is then passed
        /// through StringUtils.ShortenFullNamespace. Every method puts this value in front of its
        /// own name to build the label used in messages and traces.
        /// </summary>
        private static string _ClassName = StringUtils.ShortenFullNamespace((new StackFrame()).GetMethod().DeclaringType.FullName);

        private static string _SelectMaintDataSP = "sp_WebPlus_SystemMaint_Select";

        private static string _UpdateInYearGradeSP = "sp_WebPlus_SystemMaintInYearGrade_Update";
        private static string _UpdateEffortGradeSP = "sp_WebPlus_SystemMaintEffortGrade_Update";
        private static string _UpdatePassFailGradeSP = "sp_WebPlus_SystemMaintPassFailGrade_Update";
        private static string _UpdateNoGradeGradeSP = "sp_WebPlus_SystemMaintNoGradeGrade_Update";
		private static string _UpdateUserDefinedFieldSP = "sp_WebPlus_SystemMaintUserDefinedField_Update";
        private static string _UpdateImageSP = "sp_WebPlus_SystemMaintImage_Update";
        private static string _UpdateDataSourceSP = "sp_WebPlus_SystemMaintDataSource_Update";
        private static string _UpdateEmailTemplateSP = "sp_WebPlus_SystemMaintEmailTemplate_Update";

        /// <summary>
        /// The base constructor runs first and sets the session-derived fields. This constructor
        /// then refuses to build a manager whose connection string is null or empty, so that
        /// failure shows up at construction, not as an error DTO from each later call. Because of
        /// this, each method's own empty-string check can only trigger if _ConnectionString becomes
        /// empty after construction.
        /// </summary>
        public SystemMaintMGR(SessionParams sessionParams) : base(sessionParams)
        {
            if (string.IsNullOrEmpty(this._ConnectionString))
            {
                // A plain Exception with a fixed text. This is the only explicit throw in the
                // class; every other failure is reported through the returned DTO.
                throw (new Exception("Missing Connection String"));
            }
        }

        #region Load Methods

        /// <summary>
        /// Returns the in-year grade rows chosen by academicYearID. On success, ResultCount is the
        /// number of rows and DTOlist holds one DTO per row, in the order the procedure returned
        /// them. On any exception, Success is false, ResultCount is 0 and the technical text is in
        /// ErrMsg.
        /// </summary>
        public SystemMaintInYearGradeListDTO LoadInYearGradesData(string academicYearID)
        {
            // GetCurrentMethod gives the running method's own name, for example
            // "LoadInYearGradesData". The label therefore becomes _ClassName plus
            // ".LoadInYearGradesData" and stays correct if the method is renamed.
            string methodName = StringUtils.ShortenFullNamespace(MethodInfo.GetCurrentMethod().Name);
            string fullMethodName = _ClassName + "." + methodName;
            // Start time in ticks, which are 100-nanosecond units, for the elapsed-time trace at
            // the end. The early return just below leaves before that trace, so a missing
            // connection string is not timed.
            long startTicks = DateTime.Now.Ticks;

            SystemMaintInYearGradeListDTO returnValue = new SystemMaintInYearGradeListDTO();

            // Returns a failed DTO without touching the database. Both message fields get the same
            // text naming the method, while ResultCount and DTOlist keep the values the new DTO
            // started with.
            if (string.IsNullOrEmpty(this._ConnectionString))
            {
                returnValue.FriendlyMsg =  fullMethodName + ": ConnectionString is Missing";
                returnValue.ErrMsg =  fullMethodName + ": ConnectionString is Missing";
                returnValue.Success = false;
                return (returnValue);
            }

            // Kept in a local variable so the catch block can name the procedure in its error
            // message.
            String sqlSP =  _SelectMaintDataSP;

            try
            {
                // The connection is never opened here. SqlDataAdapter.Fill opens a closed
                // connection itself and closes it again when it finishes, and the using block
                // disposes the connection even if Fill throws.
                using (SqlConnection sqlconnection = new SqlConnection(this._ConnectionString))
                {
                    SqlParameter paramType = new SqlParameter("@DataType", "INYEARGRADES");
                    // academicYearID is passed through unchanged as @SelectRef, alongside the
                    // @DataType selector.
                    SqlParameter paramDataRef = new SqlParameter("@SelectRef", academicYearID);

                    using (SqlCommand sqlcommand = new SqlCommand(sqlSP, sqlconnection))
                    {
                        // _TimeoutSeconds limits how long the command may run. A timeout arrives
                        // as an exception and gets the timeout message in the catch below.
                        sqlcommand.CommandTimeout = _TimeoutSeconds;
                        sqlcommand.CommandType = CommandType.StoredProcedure;
                        sqlcommand.Parameters.Add(paramType);
                        sqlcommand.Parameters.Add(paramDataRef);

                        // No table mappings are set on the adapter, so the first result set lands
                        // in Tables[0] under the procedure's own column names. The row mapping
                        // below uses those names as they are.
                        SqlDataAdapter dataAdapter = new SqlDataAdapter(sqlcommand);
                        DataSet ds = new DataSet();
                        // Fill loads every result set the procedure returns, but only the first
                        // table is read. If the procedure returns no result set at all, Tables[0]
                        // throws and the catch turns that into a failed result.
                        dataAdapter.Fill(ds);
                        // ResultCount is set from the row count before any mapping, so it counts
                        // rows returned, not DTOs added. The two can differ only when a row fails
                        // to map, and in that case the catch resets the count to 0.
                        returnValue.ResultCount = ds.Tables[0].Rows.Count;

                        foreach (DataRow row in ds.Tables[0].Rows)
                        {
                            SystemMaintInYearGradeDTO dto = new SystemMaintInYearGradeDTO();
                            // ID and InYearGradeID have no DBNull check. A null in either makes
                            // Convert.ToInt32 throw InvalidCastException, which fails the whole
                            // load instead of skipping the row. Every other column falls back to
                            // "" or false when it is null.
                            dto.ID = Convert.ToInt32(row["ID"]);
                            dto.InYearGradeID = Convert.ToInt32(row["InYearGradeID"]);
                            dto.DefaultDescription = "";
                            if (!Convert.IsDBNull(row["DefaultDescription"])) dto.DefaultDescription = Convert.ToString(row["DefaultDescription"]);
                            dto.Description = "";
                            // The DTO's Description comes from the InYearGradeDescription column,
                            // while DefaultDescription comes from the column of that name. The
                            // caller therefore gets both texts side by side.
                            if (!Convert.IsDBNull(row["InYearGradeDescription"])) dto.Description = Convert.ToString(row["InYearGradeDescription"]);
							dto.ShowByDefault = false;
							if (!Convert.IsDBNull(row["ShowByDefault"])) dto.ShowByDefault = Convert.ToBoolean(row["ShowByDefault"]);
							dto.IsEditable = false;
							if (!Convert.IsDBNull(row["IsEditable"])) dto.IsEditable = Convert.ToBoolean(row["IsEditable"]);

                            returnValue.DTOlist.Add(dto);
                        }

                        // Success is set only after every row has mapped. A failure part-way
                        // through leaves the rows already added in DTOlist, so it is Success, not
                        // an empty list, that marks a failed load.
                        returnValue.Success = true;
                    }
                }
            }
            catch (Exception ex)
            {
                // Builds the technical message from the method label, the procedure name and the
                // exception text, for example "…LoadInYearGradesData
                // (sp_WebPlus_SystemMaint_Select): " followed by the message. This text goes to
                // ErrMsg and to the trace, while FriendlyMsg gets one of two fixed texts.
                string methodError = "SQL Error from " + fullMethodName + " (" + sqlSP + "): " + ex.Message;

                // Timeouts are recognised only from the text. The whole message is upper-cased and
                // searched for "TIMEOUT", so an exception message containing "Timeout expired"
                // gets the timeout wording and any other error gets the generic wording.
                if (methodError.ToUpper().Contains("TIMEOUT"))
                {
                    returnValue.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    returnValue.FriendlyMsg = "A SQL error has occured (" + fullMethodName + ")";
                }

                // Records the failure with the session id, method label, message, inherited
                // connection string, exception and user name before the DTO fields are filled in.
                Trace.TraceErrorDAL(_SessionId, fullMethodName, methodError, this._ConnectionString, ex, this._UserName);
                returnValue.ErrMsg = methodError;
                // Reset to 0 because ResultCount may already hold the row count set before the
                // failure.
                returnValue.ResultCount = 0;
                returnValue.Success = false;
            }

            // Runs after the catch, so it covers both the success path and the failure path. The
            // returned DTO is passed along with the start and end ticks.
            Trace.TraceTimeDifference(_SessionId, fullMethodName, returnValue, startTicks, DateTime.Now.Ticks, "");
            return (returnValue);
        }

        public SystemMaintInYearGradeListDTO LoadEffortGradesData(string academicYearID)
        {
            string methodName = StringUtils.ShortenFullNamespace(MethodInfo.GetCurrentMethod().Name);
            string fullMethodName = _ClassName + "." + methodName;
            long startTicks = DateTime.Now.Ticks;

            SystemMaintInYearGradeListDTO returnValue = new SystemMaintInYearGradeListDTO();

            if (string.IsNullOrEmpty(this._ConnectionString))
            {
                returnValue.FriendlyMsg =  fullMethodName + ": ConnectionString is Missing";
                returnValue.ErrMsg =  fullMethodName + ": ConnectionString is Missing";
                returnValue.Success = false;
                return (returnValue);
            }

            // Same select procedure as every other load; only the @DataType text below
            // distinguishes this call.
            String sqlSP =  _SelectMaintDataSP;

            try
            {
                using (SqlConnection sqlconnection = new SqlConnection(this._ConnectionString))
                {
                    SqlParameter paramType = new SqlParameter("@DataType", "INYEAREFFORTGRADES");

                    using (SqlCommand sqlcommand = new SqlCommand(sqlSP, sqlconnection))
                    {
                        sqlcommand.CommandTimeout = _TimeoutSeconds;
                        sqlcommand.CommandType = CommandType.StoredProcedure;
                        sqlcommand.Parameters.Add(paramType);

                        SqlDataAdapter dataAdapter = new SqlDataAdapter(sqlcommand);
                        DataSet ds = new DataSet();
                        dataAdapter.Fill(ds);
                        // Set from the raw row count, as in the in-year load; the catch resets it
                        // to 0 if a row fails to map.
                        returnValue.ResultCount = ds.Tables[0].Rows.Count;

                        foreach (DataRow row in ds.Tables[0].Rows)
                        {
                            SystemMaintInYearGradeDTO dto = new SystemMaintInYearGradeDTO();
                            // Only ID is required here; a null ID throws and fails the load, while
                            // the other three columns have fallbacks.
                            dto.ID = Convert.ToInt32(row["ID"]);
                            dto.Description = "";
                            // Description here comes from a column named plainly "Description",
                            // not InYearGradeDescription. This method never sets InYearGradeID,
                            // DefaultDescription, ShowByDefault or IsEditable, so they keep the
                            // DTO's initial values.
                            if (!Convert.IsDBNull(row["Description"])) dto.Description = Convert.ToString(row["Description"]);
                            dto.Obsolete = false;
                            if (!Convert.IsDBNull(row["Obsolete"])) dto.Obsolete = Convert.ToBoolean(row["Obsolete"]);
                            dto.OrderBy = 0;
                            // OrderBy becomes 0 when the column is null, so after loading, a null
                            // order and a stored 0 look the same. SaveEffortGradeData sends the
                            // value back as a plain int.
                            if (!Convert.IsDBNull(row["OrderBy"])) dto.OrderBy = Convert.ToInt32(row["OrderBy"]);

                            returnValue.DTOlist.Add(dto);
                        }

                        // Reached only when every row has mapped; a part-filled list after a
                        // failure is marked by Success staying false.
                        returnValue.Success = true;
                    }
                }
            }
            catch (Exception ex)
            {
                string methodError = "SQL Error from " + fullMethodName + " (" + sqlSP + "): " + ex.Message;

                // Same text-based timeout test as in the in-year load; the procedure name in the
                // message is the shared select procedure.
                if (methodError.ToUpper().Contains("TIMEOUT"))
                {
                    returnValue.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    returnValue.FriendlyMsg = "A SQL error has occured (" + fullMethodName + ")";
                }

                Trace.TraceErrorDAL(_SessionId, fullMethodName, methodError, this._ConnectionString, ex, this._UserName);
                returnValue.ErrMsg = methodError;
                returnValue.ResultCount = 0;
                returnValue.Success = false;
            }

            Trace.TraceTimeDifference(_SessionId, fullMethodName, returnValue, startTicks, DateTime.Now.Ticks, "");
            return (returnValue);
        }

        public SystemMaintGradeListDTO LoadPassFailGradesData(string academicYearID)
        {
            string methodName = StringUtils.ShortenFullNamespace(MethodInfo.GetCurrentMethod().Name);
            string fullMethodName = _ClassName + "." + methodName;
            long startTicks = DateTime.Now.Ticks;

            SystemMaintGradeListDTO returnValue = new SystemMaintGradeListDTO();

            if (string.IsNullOrEmpty(this._ConnectionString))
            {
                returnValue.FriendlyMsg =  fullMethodName + ": ConnectionString is Missing";
                returnValue.ErrMsg =  fullMethodName + ": ConnectionString is Missing";
                returnValue.Success = false;
                return (returnValue);
            }

            String sqlSP =  _SelectMaintDataSP;

            try
            {
                using (SqlConnection sqlconnection = new SqlConnection(this._ConnectionString))
                {
                    SqlParameter paramType = new SqlParameter("@DataType", "PASSFAILGRADES");

                    using (SqlCommand sqlcommand = new SqlCommand(sqlSP, sqlconnection))
                    {
                        sqlcommand.CommandTimeout = _TimeoutSeconds;
                        sqlcommand.CommandType = CommandType.StoredProcedure;
                        sqlcommand.Parameters.Add(paramType);

                        SqlDataAdapter dataAdapter = new SqlDataAdapter(sqlcommand);
                        DataSet ds = new DataSet();
                        dataAdapter.Fill(ds);
                        // Counts rows returned by the procedure before mapping; the catch resets
                        // it to 0 if a later row fails to convert.
                        returnValue.ResultCount = ds.Tables[0].Rows.Count;

                        foreach (DataRow row in ds.Tables[0].Rows)
                        {
                            SystemMaintGradeDTO dto = new SystemMaintGradeDTO();
                            // A null ID aborts the whole load through the catch, since
                            // Convert.ToInt32 cannot convert DBNull.
                            dto.ID = Convert.ToInt32(row["ID"]);
                            dto.Grade = "";
                            if (!Convert.IsDBNull(row["Grade"])) dto.Grade = Convert.ToString(row["Grade"]);
                            dto.Points = 0;
                            // Points is read as a decimal and becomes 0 when null. A stored 2.5
                            // stays 2.5 and is not rounded the way an integer conversion would
                            // round it.
                            if (!Convert.IsDBNull(row["Points"])) dto.Points = Convert.ToDecimal(row["Points"]);
                            dto.DefaultGrade = false;
                            if (!Convert.IsDBNull(row["DefaultGrade"])) dto.DefaultGrade = Convert.ToBoolean(row["DefaultGrade"]);
                            dto.InflatedGrade = false;
                            if (!Convert.IsDBNull(row["InflatedGrade"])) dto.InflatedGrade = Convert.ToBoolean(row["InflatedGrade"]);
                            // GradeNo is the one nullable field. It starts as null and is replaced
                            // only when the column has a value, so a database null stays distinct
                            // from 0. The int? parameter of SavePassFailGradeData can carry that
                            // null back.
                            dto.GradeNo = null;
                            if (!Convert.IsDBNull(row["GradeNo"])) dto.GradeNo = Convert.ToInt32(row["GradeNo"]);
							dto.ViewOnWebsite = false;
							// ViewOnWebsite, like the other flags here, becomes false when the
							// column is null, so a null and a stored false look the same
							// afterwards.
							if (!Convert.IsDBNull(row["ViewOnWebsite"])) dto.ViewOnWebsite = Convert.ToBoolean(row["ViewOnWebsite"]);
                            dto.Obsolete = false;
                            if (!Convert.IsDBNull(row["Obsolete"])) dto.Obsolete = Convert.ToBoolean(row["Obsolete"]);

                            returnValue.DTOlist.Add(dto);
                        }

                        returnValue.Success = true;
                    }
                }
            }
            catch (Exception ex)
            {
                string methodError = "SQL Error from " + fullMethodName + " (" + sqlSP + "): " + ex.Message;

                if (methodError.ToUpper().Contains("TIMEOUT"))
                {
                    returnValue.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    returnValue.FriendlyMsg = "A SQL error has occured (" + fullMethodName + ")";
                }

                Trace.TraceErrorDAL(_SessionId, fullMethodName, methodError, this._ConnectionString, ex, this._UserName);
                returnValue.ErrMsg = methodError;
                returnValue.ResultCount = 0;
                returnValue.Success = false;
            }

            Trace.TraceTimeDifference(_SessionId, fullMethodName, returnValue, startTicks, DateTime.Now.Ticks, "");
            return (returnValue);
        }

        public SystemMaintGradeListDTO LoadNoGradeGradesData(string academicYearID)
        {
            string methodName = StringUtils.ShortenFullNamespace(MethodInfo.GetCurrentMethod().Name);
            string fullMethodName = _ClassName + "." + methodName;
            long startTicks = DateTime.Now.Ticks;

            SystemMaintGradeListDTO returnValue = new SystemMaintGradeListDTO();

            if (string.IsNullOrEmpty(this._ConnectionString))
            {
                returnValue.FriendlyMsg =  fullMethodName + ": ConnectionString is Missing";
                returnValue.ErrMsg =  fullMethodName + ": ConnectionString is Missing";
                returnValue.Success = false;
                return (returnValue);
            }

            String sqlSP =  _SelectMaintDataSP;

            try
            {
                using (SqlConnection sqlconnection = new SqlConnection(this._ConnectionString))
                {
                    SqlParameter paramType = new SqlParameter("@DataType", "NOGRADEGRADES");

                    using (SqlCommand sqlcommand = new SqlCommand(sqlSP, sqlconnection))
                    {
                        sqlcommand.CommandTimeout = _TimeoutSeconds;
                        sqlcommand.CommandType = CommandType.StoredProcedure;
                        sqlcommand.Parameters.Add(paramType);

                        SqlDataAdapter dataAdapter = new SqlDataAdapter(sqlcommand);
                        DataSet ds = new DataSet();
                        dataAdapter.Fill(ds);
                        // Row count before mapping, reset to 0 in the catch on any failure.
                        returnValue.ResultCount = ds.Tables[0].Rows.Count;

                        foreach (DataRow row in ds.Tables[0].Rows)
                        {
                            SystemMaintGradeDTO dto = new SystemMaintGradeDTO();
                            dto.ID = Convert.ToInt32(row["ID"]);
                            dto.Grade = "";
                            if (!Convert.IsDBNull(row["Grade"])) dto.Grade = Convert.ToString(row["Grade"]);
                            dto.Description = "";
                            // Description is set only by this grade load and the effort load; the
                            // pass/fail load leaves it at its initial value.
                            if (!Convert.IsDBNull(row["Description"])) dto.Description = Convert.ToString(row["Description"]);
                            dto.Points = 0;
                            if (!Convert.IsDBNull(row["Points"])) dto.Points = Convert.ToDecimal(row["Points"]);
                            dto.DefaultGrade = false;
                            // The DTO's DefaultGrade flag is read from a column named
                            // DefaultTarget, not DefaultGrade. SaveNoGradeGradeData sends the flag
                            // back as @DefaultGrade.
                            if (!Convert.IsDBNull(row["DefaultTarget"])) dto.DefaultGrade = Convert.ToBoolean(row["DefaultTarget"]);
                            dto.GradeNo = null;
                            // GradeNo is nullable on the DTO, but SaveNoGradeGradeData takes a
                            // plain int. A null read here therefore has to become a number on the
                            // caller's side before it can be saved through that method.
                            if (!Convert.IsDBNull(row["GradeNo"])) dto.GradeNo = Convert.ToInt32(row["GradeNo"]);
                            dto.Obsolete = false;
                            if (!Convert.IsDBNull(row["Obsolete"])) dto.Obsolete = Convert.ToBoolean(row["Obsolete"]);

                            returnValue.DTOlist.Add(dto);
                        }

                        returnValue.Success = true;
                    }
                }
            }
            catch (Exception ex)
            {
                string methodError = "SQL Error from " + fullMethodName + " (" + sqlSP + "): " + ex.Message;

                if (methodError.ToUpper().Contains("TIMEOUT"))
                {
                    returnValue.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    returnValue.FriendlyMsg = "A SQL error has occured (" + fullMethodName + ")";
                }

                Trace.TraceErrorDAL(_SessionId, fullMethodName, methodError, this._ConnectionString, ex, this._UserName);
                returnValue.ErrMsg = methodError;
                returnValue.ResultCount = 0;
                returnValue.Success = false;
            }

            Trace.TraceTimeDifference(_SessionId, fullMethodName, returnValue, startTicks, DateTime.Now.Ticks, "");
            return (returnValue);
        }

        public SystemSettingValueListDTO LoadSettingValuesData()
        {
            string methodName = StringUtils.ShortenFullNamespace(MethodInfo.GetCurrentMethod().Name);
            string fullMethodName = _ClassName + "." + methodName;
            long startTicks = DateTime.Now.Ticks;

            SystemSettingValueListDTO returnValue = new SystemSettingValueListDTO();

            if (string.IsNullOrEmpty(this._ConnectionString))
            {
                returnValue.FriendlyMsg =  fullMethodName + ": ConnectionString is Missing";
                returnValue.ErrMsg =  fullMethodName + ": ConnectionString is Missing";
                returnValue.Success = false;
                return (returnValue);
            }

            String sqlSP =  _SelectMaintDataSP;

            try
            {
                using (SqlConnection sqlconnection = new SqlConnection(this._ConnectionString))
                {
                    SqlParameter paramType = new SqlParameter("@DataType", "SETTINGVALUES");

                    using (SqlCommand sqlcommand = new SqlCommand(sqlSP, sqlconnection))
                    {
                        sqlcommand.CommandTimeout = _TimeoutSeconds;
                        sqlcommand.CommandType = CommandType.StoredProcedure;
                        sqlcommand.Parameters.Add(paramType);

                        SqlDataAdapter dataAdapter = new SqlDataAdapter(sqlcommand);
                        DataSet ds = new DataSet();
                        dataAdapter.Fill(ds);
                        // Counts the setting rows returned; the catch resets it to 0 if any row
                        // fails to map.
                        returnValue.ResultCount = ds.Tables[0].Rows.Count;

                        foreach (DataRow row in ds.Tables[0].Rows)
                        {
                            SystemSettingValueFlagDTO dto = new SystemSettingValueFlagDTO();
                            // The id column is SystemSettingID here, not ID as in the other loads.
                            // A null in it fails the whole load.
                            dto.ID = Convert.ToInt32(row["SystemSettingID"]);
                            dto.SettingName = "";
                            if (!Convert.IsDBNull(row["SystemSettingName"])) dto.SettingName = Convert.ToString(row["SystemSettingName"]);
                            dto.Description = "";
                            if (!Convert.IsDBNull(row["SystemSettingDescription"])) dto.Description = Convert.ToString(row["SystemSettingDescription"]);
                            dto.DefaultValue = "";
                            if (!Convert.IsDBNull(row["DefaultValue"])) dto.DefaultValue = Convert.ToString(row["DefaultValue"]);
                            dto.SettingValue = "";
                            // Both the current value and the default are kept as text, with "" for
                            // null, so turning either into a number or a flag is left to the
                            // caller.
                            if (!Convert.IsDBNull(row["SystemSettingValue"])) dto.SettingValue = Convert.ToString(row["SystemSettingValue"]);

                            returnValue.DTOlist.Add(dto);
                        }

                        returnValue.Success = true;
                    }
                }
            }
            catch (Exception ex)
            {
                string methodError = "SQL Error from " + fullMethodName + " (" + sqlSP + "): " + ex.Message;

                if (methodError.ToUpper().Contains("TIMEOUT"))
                {
                    returnValue.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    returnValue.FriendlyMsg = "A SQL error has occured (" + fullMethodName + ")";
                }

                Trace.TraceErrorDAL(_SessionId, fullMethodName, methodError, this._ConnectionString, ex, this._UserName);
                returnValue.ErrMsg = methodError;
                returnValue.ResultCount = 0;
                returnValue.Success = false;
            }

            Trace.TraceTimeDifference(_SessionId, fullMethodName, returnValue, startTicks, DateTime.Now.Ticks, "");
            return (returnValue);
        }

        public SystemSettingValueListDTO LoadSettingFlagsData()
        {
            string methodName = StringUtils.ShortenFullNamespace(MethodInfo.GetCurrentMethod().Name);
            string fullMethodName = _ClassName + "." + methodName;
            long startTicks = DateTime.Now.Ticks;

            SystemSettingValueListDTO returnValue = new SystemSettingValueListDTO();

            if (string.IsNullOrEmpty(this._ConnectionString))
            {
                returnValue.FriendlyMsg =  fullMethodName + ": ConnectionString is Missing";
                returnValue.ErrMsg =  fullMethodName + ": ConnectionString is Missing";
                returnValue.Success = false;
                return (returnValue);
            }

            String sqlSP =  _SelectMaintDataSP;

            try
            {
                using (SqlConnection sqlconnection = new SqlConnection(this._ConnectionString))
                {
                    SqlParameter paramType = new SqlParameter("@DataType", "SETTINGFLAGS");

                    using (SqlCommand sqlcommand = new SqlCommand(sqlSP, sqlconnection))
                    {
                        sqlcommand.CommandTimeout = _TimeoutSeconds;
                        sqlcommand.CommandType = CommandType.StoredProcedure;
                        sqlcommand.Parameters.Add(paramType);

                        SqlDataAdapter dataAdapter = new SqlDataAdapter(sqlcommand);
                        DataSet ds = new DataSet();
                        dataAdapter.Fill(ds);
                        // Row count before mapping; reset to 0 by the catch on failure.
                        returnValue.ResultCount = ds.Tables[0].Rows.Count;

                        foreach (DataRow row in ds.Tables[0].Rows)
                        {
                            SystemSettingValueFlagDTO dto = new SystemSettingValueFlagDTO();
                            // This data set uses a column named ID, unlike the SystemSettingID
                            // column of the setting-values set.
                            dto.ID = Convert.ToInt32(row["ID"]);
                            dto.SettingName = "";
                            if (!Convert.IsDBNull(row["SettingName"])) dto.SettingName = Convert.ToString(row["SettingName"]);
                            dto.SettingFlag = false;
                            // The Value column is read as a boolean, and a null leaves the flag
                            // false. A SQL bit arrives as a bool and converts directly, so a
                            // stored 1 gives true.
                            if (!Convert.IsDBNull(row["Value"])) dto.SettingFlag = Convert.ToBoolean(row["Value"]);
                            dto.SettingCategory = "";
                            // Category text falls back to "" when null, so an uncategorised flag
                            // and one with an empty category look the same.
                            if (!Convert.IsDBNull(row["Category"])) dto.SettingCategory = Convert.ToString(row["Category"]);

                            returnValue.DTOlist.Add(dto);
                        }

                        returnValue.Success = true;
                    }
                }
            }
            catch (Exception ex)
            {
                string methodError = "SQL Error from " + fullMethodName + " (" + sqlSP + "): " + ex.Message;

                if (methodError.ToUpper().Contains("TIMEOUT"))
                {
                    returnValue.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    returnValue.FriendlyMsg = "A SQL error has occured (" + fullMethodName + ")";
                }

                Trace.TraceErrorDAL(_SessionId, fullMethodName, methodError, this._ConnectionString, ex, this._UserName);
                returnValue.ErrMsg = methodError;
                returnValue.ResultCount = 0;
                returnValue.Success = false;
            }

            Trace.TraceTimeDifference(_SessionId, fullMethodName, returnValue, startTicks, DateTime.Now.Ticks, "");
            return (returnValue);
        }

		public UserDefinedFieldsListDTO LoadUserDefinedFieldsData()
        {
			string methodName = StringUtils.ShortenFullNamespace(MethodInfo.GetCurrentMethod().Name);
			string fullMethodName = _ClassName + "." + methodName;
			long startTicks = DateTime.Now.Ticks;

			UserDefinedFieldsListDTO returnValue = new UserDefinedFieldsListDTO();

			if (string.IsNullOrEmpty(this._ConnectionString))
			{
				returnValue.FriendlyMsg =  fullMethodName + ": ConnectionString is Missing";
				returnValue.ErrMsg =  fullMethodName + ": ConnectionString is Missing";
				returnValue.Success = false;
				return (returnValue);
			}

			String sqlSP =  _SelectMaintDataSP;

			try
			{
                using (SqlConnection sqlconnection = new SqlConnection(this._ConnectionString))
                {
                    SqlParameter paramType = new SqlParameter("@DataType", "USERDEFINEDFIELDS");

                    using (SqlCommand sqlcommand = new SqlCommand(sqlSP, sqlconnection))
                    {
                        sqlcommand.CommandTimeout = _TimeoutSeconds;
                        sqlcommand.CommandType = CommandType.StoredProcedure;
                        sqlcommand.Parameters.Add(paramType);

                        SqlDataAdapter dataAdapter = new SqlDataAdapter(sqlcommand);
                        DataSet ds = new DataSet();
                        dataAdapter.Fill(ds);
                        // Row count before mapping; reset to 0 by the catch on failure.
                        returnValue.ResultCount = ds.Tables[0].Rows.Count;

						foreach (DataRow row in ds.Tables[0].Rows)
						{
							UserDefinedFieldsDTO dto = new UserDefinedFieldsDTO();
							// ID is the only required column; it is the key SaveUserDefinedField
							// later sends as @ID.
							dto.ID = Convert.ToInt32(row["ID"]);
							dto.SystemName = "";
							if (!Convert.IsDBNull(row["SystemName"])) dto.SystemName = Convert.ToString(row["SystemName"]);
							dto.TableName = "";
							if (!Convert.IsDBNull(row["TableName"])) dto.TableName = Convert.ToString(row["TableName"]);
							dto.UserDefinedName = "";
							if (!Convert.IsDBNull(row["UserDefinedName"])) dto.UserDefinedName = Convert.ToString(row["UserDefinedName"]);

							returnValue.DTOlist.Add(dto);
						}

                        returnValue.Success = true;
                    }
                }
			}
			catch (Exception ex)
			{
				string methodError = "SQL Error from " + fullMethodName + " (" + sqlSP + "): " + ex.Message;

				if (methodError.ToUpper().Contains("TIMEOUT"))
				{
					returnValue.FriendlyMsg = "The SQL Operation Timed out";
				}
				else
				{
					returnValue.FriendlyMsg = "A SQL error has occured (" + fullMethodName + ")";
				}

				Trace.TraceErrorDAL(_SessionId, fullMethodName, methodError, this._ConnectionString, ex, this._UserName);
				returnValue.ErrMsg = methodError;
				returnValue.ResultCount = 0;
				returnValue.Success = false;
			}

			Trace.TraceTimeDifference(_SessionId, fullMethodName, returnValue, startTicks, DateTime.Now.Ticks, "");
			return (returnValue);
        }

        public SystemMaintImageListDTO LoadImagesData()
        {
			string methodName = StringUtils.ShortenFullNamespace(MethodInfo.GetCurrentMethod().Name);
			string fullMethodName = _ClassName + "." + methodName;
			long startTicks = DateTime.Now.Ticks;

            SystemMaintImageListDTO returnValue = new SystemMaintImageListDTO();

			if (string.IsNullOrEmpty(this._ConnectionString))
			{
				returnValue.FriendlyMsg =  fullMethodName + ": ConnectionString is Missing";
				returnValue.ErrMsg =  fullMethodName + ": ConnectionString is Missing";
				returnValue.Success = false;
				return (returnValue);
			}

			String sqlSP =  _SelectMaintDataSP;

			try
			{
                using (SqlConnection sqlconnection = new SqlConnection(this._ConnectionString))
                {
                    SqlParameter paramType = new SqlParameter("@DataType", "IMAGES");

                    using (SqlCommand sqlcommand = new SqlCommand(sqlSP, sqlconnection))
                    {
                        sqlcommand.CommandTimeout = _TimeoutSeconds;
                        sqlcommand.CommandType = CommandType.StoredProcedure;
                        sqlcommand.Parameters.Add(paramType);

                        SqlDataAdapter dataAdapter = new SqlDataAdapter(sqlcommand);
                        DataSet ds = new DataSet();
                        dataAdapter.Fill(ds);
                        // Row count before mapping; reset to 0 by the catch on failure.
                        returnValue.ResultCount = ds.Tables[0].Rows.Count;

                        foreach (DataRow row in ds.Tables[0].Rows)
                        {
                            SystemMaintImageDTO dto = new SystemMaintImageDTO();
                            dto.ID = Convert.ToInt32(row["ID"]);
                            dto.Name = "";
                            if (!Convert.IsDBNull(row["Name"])) dto.Name = Convert.ToString(row["Name"]);
                            dto.Image = new byte[0];
                            // The cast unboxes the value the adapter produced, so it only works
                            // for a binary column. A value of any other type throws
                            // InvalidCastException and fails the load. These are the same bytes
                            // SaveImageData writes as @ByteArray.
                            if (!Convert.IsDBNull(row["Image"])) dto.Image = (byte[])row["Image"];
                            dto.IsActive = false;
							// IsActive becomes false when null, so an image with no flag stored is
							// treated as inactive by anything that reads this DTO.
							if (!Convert.IsDBNull(row["IsActive"])) dto.IsActive = Convert.ToBoolean(row["IsActive"]);

                            returnValue.DTOlist.Add(dto);
                        }

                        returnValue.Success = true;
                    }
                }
			}
			catch (Exception ex)
			{
				string methodError = "SQL Error from " + fullMethodName + " (" + sqlSP + "): " + ex.Message;

				if (methodError.ToUpper().Contains("TIMEOUT"))
				{
					returnValue.FriendlyMsg = "The SQL Operation Timed out";
				}
				else
				{
					returnValue.FriendlyMsg = "A SQL error has occured (" + fullMethodName + ")";
				}

				Trace.TraceErrorDAL(_SessionId, fullMethodName, methodError, this._ConnectionString, ex, this._UserName);
				returnValue.ErrMsg = methodError;
				returnValue.ResultCount = 0;
				returnValue.Success = false;
			}

			Trace.TraceTimeDifference(_SessionId, fullMethodName, returnValue, startTicks, DateTime.Now.Ticks, "");
			return (returnValue);
        }

        public DataSourceListDTO LoadDataSourcesData()
        {
			string methodName = StringUtils.ShortenFullNamespace(MethodInfo.GetCurrentMethod().Name);
			string fullMethodName = _ClassName + "." + methodName;
			long startTicks = DateTime.Now.Ticks;

            DataSourceListDTO returnValue = new DataSourceListDTO();

			if (string.IsNullOrEmpty(this._ConnectionString))
			{
				returnValue.FriendlyMsg =  fullMethodName + ": ConnectionString is Missing";
				returnValue.ErrMsg =  fullMethodName + ": ConnectionString is Missing";
				returnValue.Success = false;
				return (returnValue);
			}

			String sqlSP =  _SelectMaintDataSP;

			try
			{
                using (SqlConnection sqlconnection = new SqlConnection(this._ConnectionString))
                {
                    SqlParameter paramType = new SqlParameter("@DataType", "DATASOURCES");

                    using (SqlCommand sqlcommand = new SqlCommand(sqlSP, sqlconnection))
                    {
                        sqlcommand.CommandTimeout = _TimeoutSeconds;
                        sqlcommand.CommandType = CommandType.StoredProcedure;
                        sqlcommand.Parameters.Add(paramType);

                        SqlDataAdapter dataAdapter = new SqlDataAdapter(sqlcommand);
                        DataSet ds = new DataSet();
                        dataAdapter.Fill(ds);
                        // Row count before mapping; reset to 0 by the catch on failure.
                        returnValue.ResultCount = ds.Tables[0].Rows.Count;

                        foreach (DataRow row in ds.Tables[0].Rows)
                        {
                            DataSourceDTO dto = new DataSourceDTO();
                            // ID, Name, ConnectionString, IsActive
                            dto.ID = Convert.ToInt32(row["ID"]);
                            dto.Name = "";
                            if (!Convert.IsDBNull(row["Name"])) dto.Name = Convert.ToString(row["Name"]);
                            dto.ConnectionString = "";
                            // The ConnectionStringCipher column's text is copied into
                            // ConnectionString as it is; this method does no conversion on it.
                            if (!Convert.IsDBNull(row["ConnectionStringCipher"])) dto.ConnectionString = Convert.ToString(row["ConnectionStringCipher"]);
                            dto.IsActive = false;
							if (!Convert.IsDBNull(row["IsActive"])) dto.IsActive = Convert.ToBoolean(row["IsActive"]);
                            

                            returnValue.DTOlist.Add(dto);
                        }

                        returnValue.Success = true;
                    }
                }
			}
			catch (Exception ex)
			{
				string methodError = "SQL Error from " + fullMethodName + " (" + sqlSP + "): " + ex.Message;

				if (methodError.ToUpper().Contains("TIMEOUT"))
				{
					returnValue.FriendlyMsg = "The SQL Operation Timed out";
				}
				else
				{
					returnValue.FriendlyMsg = "A SQL error has occured (" + fullMethodName + ")";
				}

				Trace.TraceErrorDAL(_SessionId, fullMethodName, methodError, this._ConnectionString, ex, this._UserName);
				returnValue.ErrMsg = methodError;
				returnValue.ResultCount = 0;
				returnValue.Success = false;
			}

			Trace.TraceTimeDifference(_SessionId, fullMethodName, returnValue, startTicks, DateTime.Now.Ticks, "");
			return (returnValue);
        }

        public EmailTemplateListDTO LoadEmailTemplatesData()
        {
            string methodName = StringUtils.ShortenFullNamespace(MethodInfo.GetCurrentMethod().Name);
            string fullMethodName = _ClassName + "." + methodName;
            long startTicks = DateTime.Now.Ticks;

            EmailTemplateListDTO returnValue = new EmailTemplateListDTO();

            if (string.IsNullOrEmpty(this._ConnectionString))
            {
                returnValue.FriendlyMsg = fullMethodName + ": ConnectionString is Missing";
                returnValue.ErrMsg = fullMethodName + ": ConnectionString is Missing";
                returnValue.Success = false;
                return (returnValue);
            }

            String sqlSP = _SelectMaintDataSP;

            try
            {
                using (SqlConnection sqlconnection = new SqlConnection(this._ConnectionString))
                {
                    SqlParameter paramType = new SqlParameter("@DataType", "EMAILTEMPLATES");

                    using (SqlCommand sqlcommand = new SqlCommand(sqlSP, sqlconnection))
                    {
                        sqlcommand.CommandTimeout = _TimeoutSeconds;
                        sqlcommand.CommandType = CommandType.StoredProcedure;
                        sqlcommand.Parameters.Add(paramType);

                        SqlDataAdapter dataAdapter = new SqlDataAdapter(sqlcommand);
                        DataSet ds = new DataSet();
                        dataAdapter.Fill(ds);
                        // Row count before mapping; reset to 0 by the catch on failure.
                        returnValue.ResultCount = ds.Tables[0].Rows.Count;

                        foreach (DataRow row in ds.Tables[0].Rows)
                        {
                            EmailTemplateDTO dto = new EmailTemplateDTO();
                            // The id and type columns have no DBNull checks. Convert.ToString
                            // turns a null name or description into "", but a null in Id,
                            // OGP_EmailTemplateTypeId or EmailTemplateTypeReadonly throws and
                            // fails the whole load.
                            dto.ID = Convert.ToInt32(row["Id"]);
                            dto.EmailTemplateTypeID = Convert.ToInt32(row["OGP_EmailTemplateTypeId"]);
                            dto.EmailTemplateTypeName = Convert.ToString(row["EmailTemplateTypeName"]);
                            dto.EmailTemplateTypeDescription = Convert.ToString(row["EmailTemplateTypeDescription"]);
                            dto.EmailTemplateTypeReadonly = Convert.ToBoolean(row["EmailTemplateTypeReadonly"]);

                            // The template's own columns do have null fallbacks: false for
                            // IsActive and "" for the four text fields.
                            dto.IsActive = false;
                            if (!Convert.IsDBNull(row["IsActive"])) dto.IsActive = Convert.ToBoolean(row["IsActive"]);
                            dto.Name = "";
                            if (!Convert.IsDBNull(row["Name"])) dto.Name = Convert.ToString(row["Name"]);
                            dto.Description = "";
                            if (!Convert.IsDBNull(row["Description"])) dto.Description = Convert.ToString(row["Description"]);
                            dto.EmailContent = "";
                            if (!Convert.IsDBNull(row["EmailContent"])) dto.EmailContent = Convert.ToString(row["EmailContent"]);
                            dto.EmailSubject = "";
                            // The subject and content come back as text, with "" for null.
                            // SaveEmailTemplateData sends them as @Subject and @Content.
                            if (!Convert.IsDBNull(row["EmailSubject"])) dto.EmailSubject = Convert.ToString(row["EmailSubject"]);


                            returnValue.DTOlist.Add(dto);
                        }

                        returnValue.Success = true;
                    }
                }
            }
            catch (Exception ex)
            {
                string methodError = "SQL Error from " + fullMethodName + " (" + sqlSP + "): " + ex.Message;

                if (methodError.ToUpper().Contains("TIMEOUT"))
                {
                    returnValue.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    returnValue.FriendlyMsg = "A SQL error has occured (" + fullMethodName + ")";
                }

                Trace.TraceErrorDAL(_SessionId, fullMethodName, methodError, this._ConnectionString, ex, this._UserName);
                returnValue.ErrMsg = methodError;
                returnValue.ResultCount = 0;
                returnValue.Success = false;
            }

            Trace.TraceTimeDifference(_SessionId, fullMethodName, returnValue, startTicks, DateTime.Now.Ticks, "");
            return (returnValue);
        }

        public ListItemListDTO LoadEmailTemplateTypeData(bool addPleaseSelect, string pleaseSelectText = "")
        {
            string methodName = StringUtils.ShortenFullNamespace(MethodInfo.GetCurrentMethod().Name);
            string fullMethodName = _ClassName + "." + methodName;
            long startTicks = DateTime.Now.Ticks;

            ListItemListDTO returnValue = new ListItemListDTO();

            // The placeholder is added before the query so that it heads the list. Its IdValue of
            // -1 marks it, and its text and display value are both pleaseSelectText, which is ""
            // by default.
            if (addPleaseSelect)
            {
                ListItemDTO dto = new ListItemDTO();
                dto.IdValue = -1;
                dto.TextValue = pleaseSelectText;
                dto.DisplayValue = pleaseSelectText;
                // Cargo1 holds the read-only flag as text. "False" has the same form that
                // bool.ToString() produces for the database rows below, so every item's Cargo1 can
                // be parsed the same way.
                dto.Cargo1 = "False";
                returnValue.DTOlist.Add(dto);
            }

            // A lower-case string local here, but it holds the same shared select procedure used
            // by the other loads.
            string sqlSP = _SelectMaintDataSP;

            try
            {
                using (SqlConnection sqlconnection = new SqlConnection(this._ConnectionString))
                {
                    SqlParameter paramType = new SqlParameter("@DataType", "EMAILTEMPLATETYPES");

                    using (SqlCommand sqlcommand = new SqlCommand(sqlSP, sqlconnection))
                    {
                        sqlcommand.CommandTimeout = _TimeoutSeconds;
                        sqlcommand.CommandType = CommandType.StoredProcedure;
                        sqlcommand.Parameters.Add(paramType);

                        SqlDataAdapter dataAdapter = new SqlDataAdapter(sqlcommand);
                        DataSet ds = new DataSet();
                        dataAdapter.Fill(ds);
                        // ResultCount counts only the database rows. With addPleaseSelect true and
                        // 3 rows returned, DTOlist holds 4 items but ResultCount is 3. On failure
                        // the placeholder stays in DTOlist while ResultCount becomes 0.
                        returnValue.ResultCount = ds.Tables[0].Rows.Count;

                        foreach (DataRow row in ds.Tables[0].Rows)
                        {
                            ListItemDTO dto = new ListItemDTO();
                            dto.IdValue = Convert.ToInt32(row["ID"]);
                            dto.TextValue = "";
                            // Name becomes TextValue and Description becomes DisplayValue, each ""
                            // when null. IsActive and IsReadonly have no null check, so a null in
                            // either fails the load.
                            if (!Convert.IsDBNull(row["Name"])) dto.TextValue = Convert.ToString(row["Name"]);
                            dto.DisplayValue = "";
                            if (!Convert.IsDBNull(row["Description"])) dto.DisplayValue = Convert.ToString(row["Description"]);
                            dto.IsActive = Convert.ToBoolean(row["IsActive"]);
                            // Convert.ToBoolean(...).ToString() gives "True" or "False"; a bit
                            // value of 1 becomes "True".
                            dto.Cargo1 = Convert.ToBoolean(row["IsReadonly"]).ToString();

                            returnValue.DTOlist.Add(dto);
                        }

                        returnValue.Success = true;
                    }
                }
            }
            catch (Exception ex)
            {
                string methodError = "SQL Error from " + fullMethodName + " (" + sqlSP + "): " + ex.Message;

                if (methodError.ToUpper().Contains("TIMEOUT"))
                {
                    returnValue.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    returnValue.FriendlyMsg = "A SQL error has occured (" + fullMethodName + ")";
                }

                Trace.TraceErrorDAL(_SessionId, fullMethodName, methodError, this._ConnectionString, ex, this._UserName);
                returnValue.ErrMsg = methodError;
                returnValue.ResultCount = 0;
                returnValue.Success = false;
            }

            Trace.TraceTimeDifference(_SessionId, fullMethodName, returnValue, startTicks, DateTime.Now.Ticks, "");
            return (returnValue);
        }

        #endregion

        #region Save Methods

        /// <summary>
        /// Updates one in-year grade through _UpdateInYearGradeSP and reads the procedure's scalar
        /// result as a status code. A positive code is success. 0 is success with "No Changes to
        /// Save". -1 and -2 name the grade or user that was not found. Any other code is a generic
        /// failure.
        /// </summary>
        public BaseDTO SaveInYearGradeData(int userId, int ID, int inYearGradeID, string description, bool showByDefault, bool isEditable)
        {
            string methodName = StringUtils.ShortenFullNamespace(MethodInfo.GetCurrentMethod().Name);
            string fullMethodName = _ClassName + "." + methodName;
            long startTicks = DateTime.Now.Ticks;

            BaseDTO returnValue = new BaseDTO();

            if (string.IsNullOrEmpty(this._ConnectionString))
            {
                returnValue.FriendlyMsg =  fullMethodName + ": ConnectionString is Missing";
                returnValue.ErrMsg =  fullMethodName + ": ConnectionString is Missing";
                returnValue.Success = false;
                return (returnValue);
            }
				
			// The update procedure name, kept in a local so the catch can report it.
			String sqlSP =  _UpdateInYearGradeSP;

			try
			{
                using (SqlConnection sqlconnection = new SqlConnection(this._ConnectionString))
                {
                    // Opened explicitly because ExecuteScalar, unlike Fill, needs an already open
                    // connection. The using block closes the connection on every path.
                    sqlconnection.Open();
                    // SqlClient infers these parameter types from the values: int becomes Int,
                    // bool becomes Bit and string becomes NVarChar, so no sizes are fixed here.
                    SqlParameter paramUser = new SqlParameter("@UserId", userId);
                    SqlParameter paramID = new SqlParameter("@ID", ID);
                    SqlParameter paramInYearGradeID = new SqlParameter("@InYearGradeID", inYearGradeID);
                    SqlParameter paramDescription = new SqlParameter("@Description", description);
					SqlParameter paramShowByDefault = new SqlParameter("@ShowByDefault", showByDefault);
					SqlParameter paramIsEditable = new SqlParameter("@IsEditable", isEditable);

                    using (SqlCommand sqlcommand = new SqlCommand(sqlSP, sqlconnection))
                    {
                        sqlcommand.CommandTimeout = _TimeoutSeconds;
                        sqlcommand.CommandType = CommandType.StoredProcedure;
                        sqlcommand.Parameters.Add(paramUser);
                        sqlcommand.Parameters.Add(paramID);
                        sqlcommand.Parameters.Add(paramInYearGradeID);
                        sqlcommand.Parameters.Add(paramDescription);
						sqlcommand.Parameters.Add(paramShowByDefault);
						sqlcommand.Parameters.Add(paramIsEditable);

                        // ExecuteScalar returns the first column of the first row. If the
                        // procedure returns no row, result is null, none of the branches below
                        // run, and the DTO keeps the values a new BaseDTO starts with. A DBNull
                        // result makes Convert.ToInt32 throw, which the catch reports.
                        Object result = sqlcommand.ExecuteScalar();

                        if (result != null)
                        {
                            int intresult = Convert.ToInt32(result);
                            // ResultCount stores the raw code, so a caller sees -1 or -2 there as
                            // well as in the messages. A return of 1 gives ResultCount 1 and
                            // Success true with no message.
                            returnValue.ResultCount = intresult;

                            if (intresult > 0)
                            {
                                returnValue.Success = true;
                            }
                            else if (intresult == 0)
                            {
                                // Zero counts as success because nothing went wrong; nothing
                                // changed. The chained assignment puts the same text in both
                                // ErrMsg and FriendlyMsg.
                                returnValue.ErrMsg = returnValue.FriendlyMsg = "No Changes to Save";
                                returnValue.Success = true;
                            }
                            else if (intresult == -1)
                            {
                                returnValue.ErrMsg = returnValue.FriendlyMsg = "InYear Grade ID (" + ID.ToString() + ") not found";
                                returnValue.Success = false;
                            }
                            else if (intresult == -2)
                            {
                                returnValue.ErrMsg = returnValue.FriendlyMsg = "User ID (" + userId.ToString() + ") not found";
                                returnValue.Success = false;
                            }
                            else
                            {
                                // Any code below -2 ends here with a generic text, and ResultCount
                                // still holds the exact code.
                                returnValue.ErrMsg = returnValue.FriendlyMsg = "InYear Grade could Not be Updated";
                                returnValue.Success = false;
                            }
                        }
                    }
                }
			}
			catch (Exception ex)
			{
				string methodError = "SQL Error from " + fullMethodName + " (" + sqlSP + "): " + ex.Message;

				if (methodError.ToUpper().Contains("TIMEOUT"))
				{
					returnValue.FriendlyMsg = "The SQL Operation Timed out";
				}
				else
				{
					returnValue.FriendlyMsg = "A SQL error has occured (" + fullMethodName + ")";
				}

				Trace.TraceErrorDAL(_SessionId, fullMethodName, methodError, this._ConnectionString, ex, this._UserName);
				returnValue.ErrMsg = methodError;
				returnValue.ResultCount = 0;
				returnValue.Success = false;
			}

			Trace.TraceTimeDifference(_SessionId, fullMethodName, returnValue, startTicks, DateTime.Now.Ticks, "");
			return (returnValue);
        }

        /// <summary>
        /// Saves one effort grade through _UpdateEffortGradeSP with its description, obsolete flag
        /// and sort order. The procedure's result codes are mapped exactly as in
        /// SaveInYearGradeData, including 0 being a success.
        /// </summary>
        public BaseDTO SaveEffortGradeData(int userId, int ID, string description, bool obsolete, int orderBy)
        {
            string methodName = StringUtils.ShortenFullNamespace(MethodInfo.GetCurrentMethod().Name);
            string fullMethodName = _ClassName + "." + methodName;
            long startTicks = DateTime.Now.Ticks;

            BaseDTO returnValue = new BaseDTO();

            if (string.IsNullOrEmpty(this._ConnectionString))
            {
                returnValue.FriendlyMsg =  fullMethodName + ": ConnectionString is Missing";
                returnValue.ErrMsg =  fullMethodName + ": ConnectionString is Missing";
                returnValue.Success = false;
                return (returnValue);
            }
				
			String sqlSP =  _UpdateEffortGradeSP;

			try
			{
                using (SqlConnection sqlconnection = new SqlConnection(this._ConnectionString))
                {
                    // Explicit open, needed for ExecuteScalar, as in the other saves.
                    sqlconnection.Open();
                    SqlParameter paramUser = new SqlParameter("@UserId", userId);
                    SqlParameter paramID = new SqlParameter("@ID", ID);
                    SqlParameter paramDescription = new SqlParameter("@Description", description);
                    SqlParameter paramObsolete = new SqlParameter("@Obsolete", obsolete);
                    // orderBy is sent as an int, matching the OrderBy value LoadEffortGradesData
                    // returns, where a null becomes 0.
                    SqlParameter paramOrderBy = new SqlParameter("@OrderBy", orderBy);

                    using (SqlCommand sqlcommand = new SqlCommand(sqlSP, sqlconnection))
                    {
                        sqlcommand.CommandTimeout = _TimeoutSeconds;
                        sqlcommand.CommandType = CommandType.StoredProcedure;
                        sqlcommand.Parameters.Add(paramUser);
                        sqlcommand.Parameters.Add(paramID);
                        sqlcommand.Parameters.Add(paramDescription);
                        sqlcommand.Parameters.Add(paramObsolete);
                        sqlcommand.Parameters.Add(paramOrderBy);

                        // Same scalar handling as the other grade saves: no row skips every
                        // branch, and a DBNull result is caught.
                        Object result = sqlcommand.ExecuteScalar();

                        if (result != null)
                        {
                            int intresult = Convert.ToInt32(result);
                            returnValue.ResultCount = intresult;

                            if (intresult > 0)
                            {
                                returnValue.Success = true;
                            }
                            else if (intresult == 0)
                            {
                                returnValue.ErrMsg = returnValue.FriendlyMsg = "No Changes to Save";
                                returnValue.Success = true;
                            }
                            else if (intresult == -1)
                            {
                                returnValue.ErrMsg = returnValue.FriendlyMsg = "InYear Grade ID (" + ID.ToString() + ") not found";
                                returnValue.Success = false;
                            }
                            else if (intresult == -2)
                            {
                                returnValue.ErrMsg = returnValue.FriendlyMsg = "User ID (" + userId.ToString() + ") not found";
                                returnValue.Success = false;
                            }
                            else
                            {
                                returnValue.ErrMsg = returnValue.FriendlyMsg = "InYear Grade could Not be Updated";
                                returnValue.Success = false;
                            }
                        }
                    }
                }
			}
			catch (Exception ex)
			{
				string methodError = "SQL Error from " + fullMethodName + " (" + sqlSP + "): " + ex.Message;

				if (methodError.ToUpper().Contains("TIMEOUT"))
				{
					returnValue.FriendlyMsg = "The SQL Operation Timed out";
				}
				else
				{
					returnValue.FriendlyMsg = "A SQL error has occured (" + fullMethodName + ")";
				}

				Trace.TraceErrorDAL(_SessionId, fullMethodName, methodError, this._ConnectionString, ex, this._UserName);
				returnValue.ErrMsg = methodError;
				returnValue.ResultCount = 0;
				returnValue.Success = false;
			}

			Trace.TraceTimeDifference(_SessionId, fullMethodName, returnValue, startTicks, DateTime.Now.Ticks, "");
			return (returnValue);
        }

        /// <summary>
        /// Saves one pass/fail grade through _UpdatePassFailGradeSP. The parameters match the
        /// fields LoadPassFailGradesData returns, and the result codes follow the same scheme as
        /// the other grade saves, with pass/fail wording in the messages.
        /// </summary>
        public BaseDTO SavePassFailGradeData(int userId, int ID, string grade, Decimal points,
            bool defaultGrade, bool inflatedGrade, int? gradeNo, bool viewOnWebsite, bool obsolete)
        {
            string methodName = StringUtils.ShortenFullNamespace(MethodInfo.GetCurrentMethod().Name);
            string fullMethodName = _ClassName + "." + methodName;
            long startTicks = DateTime.Now.Ticks;

            BaseDTO returnValue = new BaseDTO();

            if (string.IsNullOrEmpty(this._ConnectionString))
            {
                returnValue.FriendlyMsg =  fullMethodName + ": ConnectionString is Missing";
                returnValue.ErrMsg =  fullMethodName + ": ConnectionString is Missing";
                returnValue.Success = false;
                return (returnValue);
            }

            String sqlSP =  _UpdatePassFailGradeSP;

			try
			{
                using (SqlConnection sqlconnection = new SqlConnection(this._ConnectionString))
                {
                    sqlconnection.Open();
                    SqlParameter paramUser = new SqlParameter("@UserId", userId);
                    SqlParameter paramID = new SqlParameter("@ID", ID);
                    SqlParameter paramGrade = new SqlParameter("@Grade", grade);
                    // points is a decimal, so SqlClient sends a decimal parameter and fractional
                    // values such as 0.5 keep their value.
                    SqlParameter paramPoints = new SqlParameter("@Points", points);
                    // Boxing a null int? gives null, so the ?? operator substitutes DBNull.Value
                    // and the procedure receives SQL NULL: a null gradeNo sends NULL and a gradeNo
                    // of 3 sends 3. A parameter whose Value is plain null is treated by SqlClient
                    // as not supplied, which is why the substitution is needed.
                    SqlParameter paramGradeNo = new SqlParameter("@GradeNo", (object)gradeNo ?? DBNull.Value);
                    SqlParameter paramDefaultGrade = new SqlParameter("@DefaultGrade", defaultGrade);
                    SqlParameter paramInflatedGrade = new SqlParameter("@InflatedGrade", inflatedGrade);
					SqlParameter paramViewOnWebsite = new SqlParameter("@ViewOnWebsite", viewOnWebsite);
                    SqlParameter paramObsolete = new SqlParameter("@Obsolete", obsolete);

                    using (SqlCommand sqlcommand = new SqlCommand(sqlSP, sqlconnection))
                    {
                        sqlcommand.CommandTimeout = _TimeoutSeconds;
                        sqlcommand.CommandType = CommandType.StoredProcedure;
                        sqlcommand.Parameters.Add(paramUser);
                        sqlcommand.Parameters.Add(paramID);
                        sqlcommand.Parameters.Add(paramGrade);
                        sqlcommand.Parameters.Add(paramPoints);
                        sqlcommand.Parameters.Add(paramGradeNo);
                        sqlcommand.Parameters.Add(paramDefaultGrade);
                        sqlcommand.Parameters.Add(paramInflatedGrade);
						sqlcommand.Parameters.Add(paramViewOnWebsite);
                        sqlcommand.Parameters.Add(paramObsolete);

                        // The scalar status code is read the same way as in the other grade saves;
                        // a missing row leaves the DTO as it was created.
                        Object result = sqlcommand.ExecuteScalar();

                        if (result != null)
                        {
                            int intresult = Convert.ToInt32(result);
                            returnValue.ResultCount = intresult;

                            if (intresult > 0)
                            {
                                returnValue.Success = true;
                            }
                            else if (intresult == 0)
                            {
                                returnValue.ErrMsg = returnValue.FriendlyMsg = "No Changes to Save";
                                returnValue.Success = true;
                            }
                            else if (intresult == -1)
                            {
                                returnValue.ErrMsg = returnValue.FriendlyMsg = "PassFail Grade ID (" + ID.ToString() + ") not found";
                                returnValue.Success = false;
                            }
                            else if (intresult == -2)
                            {
                                returnValue.ErrMsg = returnValue.FriendlyMsg = "User ID (" + userId.ToString() + ") not found";
                                returnValue.Success = false;
                            }
                            else
                            {
                                returnValue.ErrMsg = returnValue.FriendlyMsg = "PassFail Grade could Not be Updated";
                                returnValue.Success = false;
                            }
                        }
                    }
                }
			}
			catch (Exception ex)
			{
				string methodError = "SQL Error from " + fullMethodName + " (" + sqlSP + "): " + ex.Message;

				if (methodError.ToUpper().Contains("TIMEOUT"))
				{
					returnValue.FriendlyMsg = "The SQL Operation Timed out";
				}
				else
				{
					returnValue.FriendlyMsg = "A SQL error has occured (" + fullMethodName + ")";
				}

				Trace.TraceErrorDAL(_SessionId, fullMethodName, methodError, this._ConnectionString, ex, this._UserName);
				returnValue.ErrMsg = methodError;
				returnValue.ResultCount = 0;
				returnValue.Success = false;
			}

			Trace.TraceTimeDifference(_SessionId, fullMethodName, returnValue, startTicks, DateTime.Now.Ticks, "");
			return (returnValue);
        }

        /// <summary>
        /// Saves one no-grade grade through _UpdateNoGradeGradeSP. Unlike SavePassFailGradeData,
        /// its gradeNo is a plain int, so a number is always sent and this method cannot write SQL
        /// NULL for it.
        /// </summary>
        public BaseDTO SaveNoGradeGradeData(int userId, int ID, string grade, string description, Decimal points,
            bool defaultGrade, int gradeNo, bool obsolete)
        {
            string methodName = StringUtils.ShortenFullNamespace(MethodInfo.GetCurrentMethod().Name);
            string fullMethodName = _ClassName + "." + methodName;
            long startTicks = DateTime.Now.Ticks;

            BaseDTO returnValue = new BaseDTO();

            if (string.IsNullOrEmpty(this._ConnectionString))
            {
                returnValue.FriendlyMsg =  fullMethodName + ": ConnectionString is Missing";
                returnValue.ErrMsg =  fullMethodName + ": ConnectionString is Missing";
                returnValue.Success = false;
                return (returnValue);
            }

            String sqlSP =  _UpdateNoGradeGradeSP;

            try
			{
                using (SqlConnection sqlconnection = new SqlConnection(this._ConnectionString))
                {
                    sqlconnection.Open();
                    SqlParameter paramUser = new SqlParameter("@UserId", userId);
                    SqlParameter paramID = new SqlParameter("@ID", ID);
                    SqlParameter paramGrade = new SqlParameter("@Grade", grade);
                    SqlParameter paramDescription = new SqlParameter("@Description", description);
                    SqlParameter paramPoints = new SqlParameter("@Points", points);
                    SqlParameter paramGradeNo = new SqlParameter("@GradeNo", gradeNo);
                    // The defaultGrade argument goes out as @DefaultGrade, although
                    // LoadNoGradeGradesData reads that flag from the DefaultTarget column.
                    SqlParameter paramDefaultGrade = new SqlParameter("@DefaultGrade", defaultGrade);
                    SqlParameter paramObsolete = new SqlParameter("@Obsolete", obsolete);

                    using (SqlCommand sqlcommand = new SqlCommand(sqlSP, sqlconnection))
                    {
                        sqlcommand.CommandTimeout = _TimeoutSeconds;
                        sqlcommand.CommandType = CommandType.StoredProcedure;
                        sqlcommand.Parameters.Add(paramUser);
                        sqlcommand.Parameters.Add(paramID);
                        sqlcommand.Parameters.Add(paramGrade);
                        sqlcommand.Parameters.Add(paramDescription);
                        sqlcommand.Parameters.Add(paramPoints);
                        sqlcommand.Parameters.Add(paramGradeNo);
                        sqlcommand.Parameters.Add(paramDefaultGrade);
                        sqlcommand.Parameters.Add(paramObsolete);

                        // The status code is interpreted as in the other grade saves: positive or
                        // 0 succeed, -1 and -2 name what was not found.
                        Object result = sqlcommand.ExecuteScalar();

                        if (result != null)
                        {
                            int intresult = Convert.ToInt32(result);
                            returnValue.ResultCount = intresult;

                            if (intresult > 0)
                            {
                                returnValue.Success = true;
                            }
                            else if (intresult == 0)
                            {
                                returnValue.ErrMsg = returnValue.FriendlyMsg = "No Changes to Save";
                                returnValue.Success = true;
                            }
                            else if (intresult == -1)
                            {
                                returnValue.ErrMsg = returnValue.FriendlyMsg = "NoGrade Grade ID (" + ID.ToString() + ") not found";
                                returnValue.Success = false;
                            }
                            else if (intresult == -2)
                            {
                                returnValue.ErrMsg = returnValue.FriendlyMsg = "User ID (" + userId.ToString() + ") not found";
                                returnValue.Success = false;
                            }
                            else
                            {
                                returnValue.ErrMsg = returnValue.FriendlyMsg = "NoGrade Grade could Not be Updated";
                                returnValue.Success = false;
                            }
                        }
                    }
                }
			}
			catch (Exception ex)
			{
				string methodError = "SQL Error from " + fullMethodName + " (" + sqlSP + "): " + ex.Message;

				if (methodError.ToUpper().Contains("TIMEOUT"))
				{
					returnValue.FriendlyMsg = "The SQL Operation Timed out";
				}
				else
				{
					returnValue.FriendlyMsg = "A SQL error has occured (" + fullMethodName + ")";
				}

				Trace.TraceErrorDAL(_SessionId, fullMethodName, methodError, this._ConnectionString, ex, this._UserName);
				returnValue.ErrMsg = methodError;
				returnValue.ResultCount = 0;
				returnValue.Success = false;
			}

			Trace.TraceTimeDifference(_SessionId, fullMethodName, returnValue, startTicks, DateTime.Now.Ticks, "");
			return (returnValue);
        }

		/// <summary>
		/// Renames one user-defined field by ID through _UpdateUserDefinedFieldSP, sending only the
		/// user id, the field id and the new name. The 0, -1 and -2 codes are read as in the grade
		/// saves.
		/// </summary>
		public BaseDTO SaveUserDefinedField(int userId, int ID, string userDefinedName)
		{
			string methodName = StringUtils.ShortenFullNamespace(MethodInfo.GetCurrentMethod().Name);
			string fullMethodName = _ClassName + "." + methodName;
			long startTicks = DateTime.Now.Ticks;

			BaseDTO returnValue = new BaseDTO();

			if (string.IsNullOrEmpty(this._ConnectionString))
			{
				returnValue.FriendlyMsg =  fullMethodName + ": ConnectionString is Missing";
				returnValue.ErrMsg =  fullMethodName + ": ConnectionString is Missing";
				returnValue.Success = false;
				return (returnValue);
			}

            String sqlSP =  _UpdateUserDefinedFieldSP;

			try
			{
                using (SqlConnection sqlconnection = new SqlConnection(this._ConnectionString))
                {
                    // Explicit open for ExecuteScalar; closed again by the using block.
                    sqlconnection.Open();
                    SqlParameter paramUser = new SqlParameter("@UserId", userId);
                    SqlParameter paramID = new SqlParameter("@ID", ID);
                    SqlParameter paramUserDefinedName = new SqlParameter("@UserDefinedName", userDefinedName);

                    using (SqlCommand sqlcommand = new SqlCommand(sqlSP, sqlconnection))
                    {
                        sqlcommand.CommandTimeout = _TimeoutSeconds;
                        sqlcommand.CommandType = CommandType.StoredProcedure;
                        sqlcommand.Parameters.Add(paramUser);
                        sqlcommand.Parameters.Add(paramID);
                        sqlcommand.Parameters.Add(paramUserDefinedName);

                        // Scalar status code; a missing row leaves Success and the messages as the
                        // new DTO had them.
                        Object result = sqlcommand.ExecuteScalar();

                        if (result != null)
                        {
                            int intresult = Convert.ToInt32(result);
                            returnValue.ResultCount = intresult;

                            if (intresult > 0)
                            {
                                returnValue.Success = true;
                            }
                            else if (intresult == 0)
                            {
                                returnValue.ErrMsg = returnValue.FriendlyMsg = "No Changes to Save";
                                returnValue.Success = true;
                            }
                            else if (intresult == -1)
                            {
                                returnValue.ErrMsg = returnValue.FriendlyMsg = "UserDefinedField ID (" + ID.ToString() + ") not found";
                                returnValue.Success = false;
                            }
                            else if (intresult == -2)
                            {
                                returnValue.ErrMsg = returnValue.FriendlyMsg = "User ID (" + userId.ToString() + ") not found";
                                returnValue.Success = false;
                            }
                            else
                            {
                                returnValue.ErrMsg = returnValue.FriendlyMsg = "UserDefinedField could Not be Updated";
                                returnValue.Success = false;
                            }
                        }
                    }
                }
			}
			catch (Exception ex)
			{
				string methodError = "SQL Error from " + fullMethodName + " (" + sqlSP + "): " + ex.Message;

				if (methodError.ToUpper().Contains("TIMEOUT"))
				{
					returnValue.FriendlyMsg = "The SQL Operation Timed out";
				}
				else
				{
					returnValue.FriendlyMsg = "A SQL error has occured (" + fullMethodName + ")";
				}

				Trace.TraceErrorDAL(_SessionId, fullMethodName, methodError, this._ConnectionString, ex, this._UserName);
				returnValue.ErrMsg = methodError;
				returnValue.ResultCount = 0;
				returnValue.Success = false;
			}

			Trace.TraceTimeDifference(_SessionId, fullMethodName, returnValue, startTicks, DateTime.Now.Ticks, "");
			return (returnValue);
		}

        /// <summary>
        /// Inserts or updates an image through _UpdateImageSP and chooses the operation from ID.
        /// The codes differ from the grade saves: 0 is a failure here, -1 means the user was not
        /// found, -2 an unknown operation and -4 a missing id. Any other code, including -3, gets
        /// the unknown-code message.
        /// </summary>
        public BaseDTO SaveImageData(int userId, int ID, string imageName, bool isActive, string base64Image)
		{
			string methodName = StringUtils.ShortenFullNamespace(MethodInfo.GetCurrentMethod().Name);
			string fullMethodName = _ClassName + "." + methodName;
			long startTicks = DateTime.Now.Ticks;

			BaseDTO returnValue = new BaseDTO();

			if (string.IsNullOrEmpty(this._ConnectionString))
			{
				returnValue.FriendlyMsg =  fullMethodName + ": ConnectionString is Missing";
				returnValue.ErrMsg =  fullMethodName + ": ConnectionString is Missing";
				returnValue.Success = false;
				return (returnValue);
			}

            // 'INSERT', 'UPDATE'
			String sqlSP = _UpdateImageSP;
			// An ID of 0 or below means a new image, so ID 0 or -1 sends "INSERT" and ID 17 sends
			// "UPDATE". Both words are six characters long and fit the VarChar(6) @OpType
			// parameter.
			String opType = (ID <= 0)?"INSERT":"UPDATE";
			// This runs before the try, so a null base64Image throws ArgumentNullException out of
			// the method instead of producing a failed DTO. The bytes are the ASCII codes of the
			// base64 characters themselves: "QUJD" becomes the four bytes 81, 85, 74 and 68. No
			// base64 decoding happens, and LoadImagesData later returns those same stored bytes.
			byte[] imageBytes = System.Text.Encoding.ASCII.GetBytes(base64Image);

			try
			{
                using(SqlConnection sqlconnection = new SqlConnection(this._ConnectionString))
                {
                    sqlconnection.Open();
                    using (SqlCommand sqlcommand = new SqlCommand(sqlSP, sqlconnection))
                    {
                        sqlcommand.CommandTimeout = _TimeoutSeconds;
                        sqlcommand.CommandType = CommandType.StoredProcedure;
						// These parameters have explicit types and sizes. A name longer than 200
						// characters is cut to the VarChar(200) size when sent. @ByteArray has no
						// size, so SqlClient sizes it from the array.
						sqlcommand.Parameters.Add("@OpType", System.Data.SqlDbType.VarChar, 6).Value = opType;
                        sqlcommand.Parameters.Add("@UserId", System.Data.SqlDbType.Int).Value = userId;
                        sqlcommand.Parameters.Add("@ImageId", System.Data.SqlDbType.Int).Value = ID;
						sqlcommand.Parameters.Add("@Name", System.Data.SqlDbType.VarChar, 200).Value = imageName;
						sqlcommand.Parameters.Add("@ByteArray", System.Data.SqlDbType.VarBinary).Value = imageBytes;
						sqlcommand.Parameters.Add("@IsActive", System.Data.SqlDbType.Bit).Value = isActive;

                        // The first column of the first row is read as the status code; if there
                        // is no row, none of the branches run.
                        Object result = sqlcommand.ExecuteScalar();

                        if (result != null)
                        {
                            int intresult = Convert.ToInt32(result);
                            returnValue.ResultCount = intresult;

                            if (intresult > 0)
                            {
                                returnValue.Success = true;
                            }
                            else if (intresult == 0)
                            {
                                // A 0 code is a failure here, unlike the grade saves, where 0
                                // still sets Success true.
                                returnValue.ErrMsg = returnValue.FriendlyMsg = "No changes to Save";
                                returnValue.Success = false;
                            }
                            else if (intresult == -1)
                            {
                                returnValue.ErrMsg = returnValue.FriendlyMsg = "User Id (" + userId.ToString() + ") not found";
                                returnValue.Success = false;
                            }
                            else if (intresult == -2)
                            {
                                // -2 reports the operation text that was sent, which can only be
                                // "INSERT" or "UPDATE" because of the derivation above.
                                returnValue.ErrMsg = returnValue.FriendlyMsg = "Unknown Optype (" + opType + ")";
                                returnValue.Success = false;
                            }
							else if (intresult == -4)
							{
                                returnValue.ErrMsg = returnValue.FriendlyMsg = "Id (" + ID.ToString() + ") not found";
                                returnValue.Success = false;
							}
                            else
                            {
                                // Any code not listed, such as -3, is reported with its number, so
                                // the caller sees the exact value in both messages and in
                                // ResultCount.
                                returnValue.ErrMsg = returnValue.FriendlyMsg = "Image not updated - Unnown error code (" + intresult.ToString() + ")";
                                returnValue.Success = false;
                            }
                        }
                    }
                }
			}
			catch (Exception ex)
			{
				string methodError = "SQL Error from " + fullMethodName + " (" + sqlSP + "): " + ex.Message;

				if (methodError.ToUpper().Contains("TIMEOUT"))
				{
					returnValue.FriendlyMsg = "The SQL Operation Timed out";
				}
				else
				{
					returnValue.FriendlyMsg = "A SQL error has occured (" + fullMethodName + ")";
				}

				Trace.TraceErrorDAL(_SessionId, fullMethodName, methodError, this._ConnectionString, ex, this._UserName);
				returnValue.ErrMsg = methodError;
				returnValue.ResultCount = 0;
				returnValue.Success = false;
			}


			Trace.TraceTimeDifference(_SessionId, fullMethodName, returnValue, startTicks, DateTime.Now.Ticks, "");
			return (returnValue);
		}

        /// <summary>
        /// Inserts or updates a data source through _UpdateDataSourceSP and chooses INSERT for IDs
        /// of 0 or below, as SaveImageData does. Here a 0 result is reported as "Id not found", and
        /// -1, -2 and -4 mean a missing user, an unknown operation and a missing id.
        /// </summary>
        public BaseDTO SaveDataSourceData(int userId, int ID, string name, bool isActive, string connectionString)
		{
			string methodName = StringUtils.ShortenFullNamespace(MethodInfo.GetCurrentMethod().Name);
			string fullMethodName = _ClassName + "." + methodName;
			long startTicks = DateTime.Now.Ticks;

			BaseDTO returnValue = new BaseDTO();

			if (string.IsNullOrEmpty(this._ConnectionString))
			{
				returnValue.FriendlyMsg =  fullMethodName + ": ConnectionString is Missing";
				returnValue.ErrMsg =  fullMethodName + ": ConnectionString is Missing";
				returnValue.Success = false;
				return (returnValue);
			}

			//  'INSERT', 'UPDATE'
			String sqlSP = _UpdateDataSourceSP;
			// ID 0 sends "INSERT" and a positive ID such as 5 sends "UPDATE"; either fits the
			// six-character @OpType parameter.
			String opType = (ID <= 0) ? "INSERT" : "UPDATE";

			try
			{
                using (SqlConnection sqlconnection = new SqlConnection(this._ConnectionString))
                {
                    sqlconnection.Open();
                    using (SqlCommand sqlcommand = new SqlCommand(sqlSP, sqlconnection))
                    {
                        sqlcommand.CommandTimeout = _TimeoutSeconds;
                        sqlcommand.CommandType = CommandType.StoredProcedure;
                        sqlcommand.Parameters.Add("@OpType", System.Data.SqlDbType.VarChar, 6).Value = opType;
                        sqlcommand.Parameters.Add("@UserId", System.Data.SqlDbType.Int).Value = userId;
                        sqlcommand.Parameters.Add("@DataSourceId", System.Data.SqlDbType.Int).Value = ID;
                        // @Name is NVarChar(100), so at most 100 characters are sent. The
                        // connection string goes as VarChar with size -1, which is SqlClient's
                        // marker for varchar(max), so it is not cut short.
                        sqlcommand.Parameters.Add("@Name", System.Data.SqlDbType.NVarChar, 100).Value = name;
                        sqlcommand.Parameters.Add("@ConnectionString", System.Data.SqlDbType.VarChar, -1).Value = connectionString;
                        sqlcommand.Parameters.Add("@IsActive", System.Data.SqlDbType.Bit).Value = isActive;

                        // The status code comes from the first column of the first row; if there
                        // is no row, none of the branches run.
                        Object result = sqlcommand.ExecuteScalar();

                        if (result != null)
                        {
                            int intresult = Convert.ToInt32(result);
                            returnValue.ResultCount = intresult;

                            if (intresult > 0)
                            {
                                returnValue.Success = true;
                            }
                            else if (intresult == 0)
                            {
                                // For this procedure a 0 code is reported as a missing id and
                                // counts as a failure.
                                returnValue.ErrMsg = returnValue.FriendlyMsg = "Id not found";
                                returnValue.Success = false;
                            }
                            else if (intresult == -1)
                            {
                                returnValue.ErrMsg = returnValue.FriendlyMsg = "User Id (" + userId.ToString() + ") not found";
                                returnValue.Success = false;
                            }
                            else if (intresult == -2)
                            {
                                returnValue.ErrMsg = returnValue.FriendlyMsg = "Unknown Optype (" + opType + ")";
                                returnValue.Success = false;
                            }
                            else if (intresult == -4)
                            {
                                returnValue.ErrMsg = returnValue.FriendlyMsg = "Id (" + ID.ToString() + ") not found";
                                returnValue.Success = false;
                            }
                            else
                            {
                                // Unlisted codes, such as -3, are reported with their number in
                                // both message fields.
                                returnValue.ErrMsg = returnValue.FriendlyMsg = "Datasource not updated - Unnown error code (" + intresult.ToString() + ")";
                                returnValue.Success = false;
                            }
                        }
                    }
                }
			}
			catch (Exception ex)
			{
				string methodError = "SQL Error from " + fullMethodName + " (" + sqlSP + "): " + ex.Message;

				if (methodError.ToUpper().Contains("TIMEOUT"))
				{
					returnValue.FriendlyMsg = "The SQL Operation Timed out";
				}
				else
				{
					returnValue.FriendlyMsg = "A SQL error has occured (" + fullMethodName + ")";
				}

				Trace.TraceErrorDAL(_SessionId, fullMethodName, methodError, this._ConnectionString, ex, this._UserName);
				returnValue.ErrMsg = methodError;
				returnValue.ResultCount = 0;
				returnValue.Success = false;
			}


			Trace.TraceTimeDifference(_SessionId, fullMethodName, returnValue, startTicks, DateTime.Now.Ticks, "");
			return (returnValue);
		}

        /// <summary>
        /// Checks that the given connection string can open a connection and run a query. The
        /// manager's own connection string is not used to connect, so this check does not depend on
        /// _ConnectionString being set.
        /// </summary>
        public BaseDTO TestDataSourceData(string connectionString)
		{
			string methodName = StringUtils.ShortenFullNamespace(MethodInfo.GetCurrentMethod().Name);
			string fullMethodName = _ClassName + "." + methodName;
			long startTicks = DateTime.Now.Ticks;

			BaseDTO returnValue = new BaseDTO();

			// Checks the argument, not the inherited field, because the argument is the connection
			// under test.
			if (string.IsNullOrEmpty(connectionString))
			{
				returnValue.FriendlyMsg =  fullMethodName + ": ConnectionString is Missing";
				returnValue.ErrMsg =  fullMethodName + ": ConnectionString is Missing";
				returnValue.Success = false;
				return (returnValue);
			}

			// A fixed query, not a procedure. A reply of 1234 shows that the connection opened and
			// a command ran. In the catch, this text takes the place of the procedure name in the
			// error message.
			String sqlSql = "SELECT 1234 AS TestValue";

			try
			{
                using (SqlConnection sqlconnection = new SqlConnection(connectionString))
                {
                    // Opening is where a wrong server name, database or login fails. That
                    // exception, and any timeout, are reported through the catch.
                    sqlconnection.Open();
                    using (SqlCommand sqlcommand = new SqlCommand(sqlSql, sqlconnection))
                    {
                        sqlcommand.CommandTimeout = _TimeoutSeconds;
                        sqlcommand.CommandType = CommandType.Text;

                        Object result = sqlcommand.ExecuteScalar();

                        // Success is set only when the reply equals 1234; any other number gives
                        // "Test Execute Failed". ResultCount is not set on either path.
                        if (result != null)
                        {
                            if (Convert.ToInt32(result) == 1234)
                            {
                                returnValue.Success = true;
                            }
                            else
                            {
                                returnValue.ErrMsg = returnValue.FriendlyMsg = "Test Execute Failed";
                                returnValue.Success = false;
                            }
                        }
                    }
                }
			}
			catch (Exception ex)
			{
				// For this method the SQL text "SELECT 1234 AS TestValue" appears in the message
				// where the other methods name their procedure.
				string methodError = "SQL Error from " + fullMethodName + " (" + sqlSql + "): " + ex.Message;

				if (methodError.ToUpper().Contains("TIMEOUT"))
				{
					returnValue.FriendlyMsg = "The SQL Operation Timed out";
				}
				else
				{
					returnValue.FriendlyMsg = "A SQL error has occured (" + fullMethodName + ")";
				}

				Trace.TraceErrorDAL(_SessionId, fullMethodName, methodError, this._ConnectionString, ex, this._UserName);
				returnValue.ErrMsg = methodError;
				returnValue.ResultCount = 0;
				returnValue.Success = false;
			}


			Trace.TraceTimeDifference(_SessionId, fullMethodName, returnValue, startTicks, DateTime.Now.Ticks, "");
			return (returnValue);
		}

        /// <summary>
        /// Inserts or updates an email template through _UpdateEmailTemplateSP. Unlike the image
        /// and data-source saves, the caller supplies opType directly; it is not derived from the
        /// id.
        /// </summary>
        public BaseDTO SaveEmailTemplateData(string opType, int userId, int id, bool isActive, string name, 
            string description, string subject, string content, int templateTypeId, string templateTypeName)
        {
            string methodName = StringUtils.ShortenFullNamespace(MethodInfo.GetCurrentMethod().Name);
            string fullMethodName = _ClassName + "." + methodName;
            long startTicks = DateTime.Now.Ticks;

            BaseDTO returnValue = new BaseDTO();

            if (string.IsNullOrEmpty(this._ConnectionString))
            {
                returnValue.FriendlyMsg = fullMethodName + ": ConnectionString is Missing";
                returnValue.ErrMsg = fullMethodName + ": ConnectionString is Missing";
                returnValue.Success = false;
                return (returnValue);
            }
            else
            {
                string sqlSP = _UpdateEmailTemplateSP;

                try
                {
                    using (SqlConnection sqlconnection = new SqlConnection(this._ConnectionString))
                    {
                        sqlconnection.Open();

                        using (SqlCommand sqlcommand = new SqlCommand(sqlSP, sqlconnection))
                        {
                            sqlcommand.CommandTimeout = _TimeoutSeconds;
                            sqlcommand.CommandType = CommandType.StoredProcedure;
                            // opType goes into a VarChar(6) parameter, so any longer text is cut
                            // to six characters before the procedure sees it; "INSERT" and
                            // "UPDATE" fit exactly.
                            sqlcommand.Parameters.Add("@OpType", System.Data.SqlDbType.VarChar, 6).Value = opType;
                            sqlcommand.Parameters.Add("@UserId", System.Data.SqlDbType.Int).Value = userId;
                            sqlcommand.Parameters.Add("@EmailTemplateId", System.Data.SqlDbType.Int).Value = id;
                            sqlcommand.Parameters.Add("@IsActive", System.Data.SqlDbType.Bit).Value = isActive;
                            sqlcommand.Parameters.Add("@Name", System.Data.SqlDbType.VarChar, 200).Value = name;
                            // Description and subject are sent as VarChar(2000) and VarChar(400),
                            // and longer text is cut to those sizes. Content uses size -1, meaning
                            // varchar(max), so long bodies are sent whole.
                            sqlcommand.Parameters.Add("@Description", System.Data.SqlDbType.VarChar, 2000).Value = description;
                            sqlcommand.Parameters.Add("@Subject", System.Data.SqlDbType.VarChar, 400).Value = subject;
                            sqlcommand.Parameters.Add("@Content", System.Data.SqlDbType.VarChar, -1).Value = content;
                            // templateTypeName is not sent to the procedure; it only fills the -5
                            // message below.
                            sqlcommand.Parameters.Add("@EmailTemplateTypeId", System.Data.SqlDbType.Int).Value = templateTypeId;

                            object tempresult = sqlcommand.ExecuteScalar();

                            if (tempresult != null)
                            {
                                int result = Convert.ToInt32(tempresult);
                                returnValue.ResultCount = result;

                                // A positive code is success. 0 is a failure with "No changes to
                                // Save". Negative codes are decoded in the else branch.
                                if (result > 0)
                                {
                                    returnValue.Success = true;
                                }
                                else if (result == 0)
                                {
                                    returnValue.ErrMsg = returnValue.FriendlyMsg = "No changes to Save";
                                    returnValue.Success = false;
                                }
                                else
                                {
                                    // Each known negative code sets its own text. Any other
                                    // negative, such as -6, sets neither ErrMsg nor FriendlyMsg
                                    // but still ends with Success false and the code in
                                    // ResultCount.
                                    if (result == -1)
                                    {
                                        returnValue.ErrMsg = returnValue.FriendlyMsg = "User ID (" + userId.ToString() + ") not found";
                                    }
                                    else if (result == -2)
                                    {
                                        returnValue.ErrMsg = returnValue.FriendlyMsg = "Unknown Optype (" + opType + ")";
                                    }
                                    else if (result == -3)
                                    {
                                        // -3 names the template by the name that was sent, and -5
                                        // by the type name passed in. A templateTypeName of
                                        // "Welcome" gives "There is already a visible template for
                                        // Type=Welcome".
                                        returnValue.ErrMsg = returnValue.FriendlyMsg = "Email Template already exists (" + name + ")";
                                    }
                                    else if (result == -4)
                                    {
                                        returnValue.ErrMsg = returnValue.FriendlyMsg = "Id not found (" + id.ToString() + ")";
                                    }
                                    else if (result == -5)
                                    {
                                        returnValue.ErrMsg = returnValue.FriendlyMsg = "There is already a visible template for Type=" + templateTypeName;
                                    }

                                    returnValue.Success = false;
                                }
                            }
                        }
                    }
                }
                catch (Exception ex)
                {
                    string methodError = "SQL Error from " + fullMethodName + " (" + sqlSP + "): " + ex.Message;

                    if (methodError.ToUpper().Contains("TIMEOUT"))
                    {
                        returnValue.FriendlyMsg = "The SQL Operation Timed out";
                    }
                    else
                    {
                        returnValue.FriendlyMsg = "A SQL error has occured (" + fullMethodName + ")";
                    }

                    Trace.TraceErrorDAL(_SessionId, fullMethodName, methodError, this._ConnectionString, ex, this._UserName);
                    returnValue.ErrMsg = methodError;
                    returnValue.ResultCount = 0;
                    returnValue.Success = false;
                }


                // The timing trace and the return sit inside the else branch, after the catch, so
                // they run on both the success path and the failure path of the try.
                Trace.TraceTimeDifference(_SessionId, fullMethodName, returnValue, startTicks, DateTime.Now.Ticks, "");
                return (returnValue);
            }
        }

        #endregion
    }

}
