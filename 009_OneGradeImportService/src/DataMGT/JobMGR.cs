/*
 * Reads and updates job-scheduling data in a SQL Server database: it polls scheduled jobs into a
 * DataSet, stamps when a job last ran, clears the test-email flag, and loads system settings into
 * a typed list. Every public data method first rejects an empty connection string, then opens its
 * own connection and command using the shared connection string and timeout fields inherited from
 * BaseMGR. Each of these methods catches any exception, traces its message and returns a result
 * object whose Success, ErrMsg and FriendlyMsg report the outcome. Settings are keyed by the
 * nested SystemSettings enum, and after a retrieve call, SystemSettingListDTO.GetSettingValue
 * looks values up by that key.
 */
using OneGradeImportService.Helpers;
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Linq;

namespace OneGradeImportService.DataMGT
{
    /// <summary>
    /// Each instance holds only the connection string and timeout set by its constructor, and each
    /// method builds and disposes its own SqlConnection, so calls share no open connection or
    /// transaction.
    /// </summary>
    public class JobMGR : BaseMGR
    {
        /// <summary>
        /// Default Constructor
        /// </summary>
        /// <param name="connectionString"></param>
        public JobMGR(string connectionString)
        {
            // Null and "" are both rejected here with a plain Exception, so a JobMGR built through
            // this constructor always carries a non-empty connection string; the timeout field is
            // left as BaseMGR sets it.
            if (string.IsNullOrEmpty(connectionString))
            {
                throw new Exception("Missing Connection String");
            }
            _ConnectionString = connectionString;
        }

        /// <summary>
        /// Same connection-string check as the other constructor, plus an explicit command timeout
        /// that every method below copies into SqlCommand.CommandTimeout.
        /// </summary>
        public JobMGR(string connectionString, int timeoutSeconds)
        {
            if (string.IsNullOrEmpty(connectionString))
            {
                throw new Exception("Missing Connection String");
            }
            _ConnectionString = connectionString;
            // The value is passed straight to SqlCommand.CommandTimeout, where 0 means no time
            // limit and a negative number makes that assignment throw, which the calling method's
            // catch turns into Success = false.
            _TimeoutSeconds = timeoutSeconds;
        }

        /// <summary>
        /// Runs the scheduled-jobs stored procedure with the import name and poll details, and
        /// returns every result set it produces in DTO.ds for the caller to read.
        /// </summary>
        public BaseDTO PollScheduledJobs(string importName, string pollDetails)
        {
            BaseDTO DTO = new BaseDTO();
            if (string.IsNullOrEmpty(_ConnectionString))
            {
                DTO.Success = false;
                DTO.ErrMsg = DTO.FriendlyMsg = "Missing ConnectionString";
                return DTO;
            }

            // The DataSet is created before the try block, so on failure the caller still gets a
            // non-null ds, possibly holding whatever tables were filled before the error.
            DTO.ds = new DataSet();
            string sql = _SelectScheduledJobsSP;
            try
            {
                // The connection is never opened explicitly here; SqlDataAdapter.Fill opens a
                // closed connection itself and closes it again when it finishes.
                using (SqlConnection conn = new SqlConnection(_ConnectionString))
                {
                    string impNameParam = "@ImportName";
                    string pollParam = "@PollDetails";

                    // Passing the values as parameters keeps the import name and poll details out
                    // of the SQL text; a null argument here leaves the parameter with no value
                    // rather than sending DBNull.
                    SqlParameter paramImportName = new SqlParameter(impNameParam, importName);
                    SqlParameter paramDetails = new SqlParameter(pollParam, pollDetails);

                    using (SqlCommand cmd = new SqlCommand(sql, conn))
                    {
                        cmd.CommandTimeout = _TimeoutSeconds;
                        cmd.CommandType = CommandType.StoredProcedure;
                        cmd.Parameters.Add(paramImportName);
                        cmd.Parameters.Add(paramDetails);

                        using (SqlDataAdapter da = new SqlDataAdapter(cmd))
                        {
                            // Fill adds one DataTable per result set the procedure returns, in
                            // order, so callers index DTO.ds.Tables by position.
                            da.Fill(DTO.ds);
                        }
                    }
                    // Success is set only after Fill returns, so an empty result (zero rows) still
                    // counts as success.
                    DTO.Success = true;
                }
            }
            catch (Exception ex)
            {
                // The prefix names LoadScheduledJobs rather than this method, so search the trace
                // log for that text when diagnosing poll failures.
                string combinedError = "SQL Error from LoadScheduledJobs: " + ex.Message;
                TraceHelper.TraceMsg(combinedError);
                DTO.Success = false;
                DTO.ErrMsg = DTO.FriendlyMsg = combinedError;
            }

            return DTO;
        }

        /// <summary>
        /// Records a job's last run time and a message through a stored procedure, and reports
        /// success only when the procedure's first returned value converts to the integer 1.
        /// </summary>
        public BaseDTO UpdateLastExecuted(int jobScheduleID, DateTime lastExecuted, string msg)
        {
            BaseDTO DTO = new BaseDTO();
            if (string.IsNullOrEmpty(_ConnectionString))
            {
                DTO.FriendlyMsg = "UpdateLastExecuted: ConnectionString is Missing";
                DTO.ErrMsg = "UpdateLastExecuted: ConnectionString is Missing";
                DTO.Success = false;
                return DTO;
            }

            string sql = _UpdateLastExecutedSP;
            try
            {
                using (SqlConnection conn = new SqlConnection(_ConnectionString))
                {
                    // ExecuteScalar, unlike Fill, needs an already open connection, so Open must
                    // come before the command runs.
                    conn.Open();

                    string jobScheduleParam = "@JobScheduleID";
                    string lastExecutedParam = "@LastExecuted";
                    string msgParam = "@ExecutionMessage";

                    SqlParameter paramScheduledID = new SqlParameter(jobScheduleParam, jobScheduleID);
                    SqlParameter paramLastExecuted = new SqlParameter(lastExecutedParam, lastExecuted);
                    SqlParameter paramMessage = new SqlParameter(msgParam, msg);

                    using (SqlCommand cmd = new SqlCommand(sql, conn))
                    {
                        cmd.CommandTimeout = _TimeoutSeconds;
                        cmd.CommandType = CommandType.StoredProcedure;
                        cmd.Parameters.Add(paramScheduledID);
                        cmd.Parameters.Add(paramLastExecuted);
                        cmd.Parameters.Add(paramMessage);

                        // ExecuteScalar returns the first column of the first row of the first
                        // result set, or null when the procedure returns no rows.
                        object SPReturn = cmd.ExecuteScalar();
                        if (SPReturn != null)
                        {
                            // Convert.ToInt32 accepts numeric types or numeric strings; for
                            // example, 1 or "1" gives success, 0 gives the "could Not be Updated"
                            // message, and a non-numeric value throws into the catch below.
                            if ((Convert.ToInt32(SPReturn) == 1))
                            {
                                DTO.Success = true;
                            }
                            else
                            {
                                DTO.ErrMsg = DTO.FriendlyMsg = "LastExecuted could Not be Updated";
                                DTO.Success = false;
                            }
                        }
                        else
                        {
                            // Reached when the procedure returned no result row at all, which is
                            // reported as a failure distinct from a returned value other than 1.
                            DTO.ErrMsg = DTO.FriendlyMsg = "Missing return Value";
                            DTO.Success = false;
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                string combinedError = "SQL Error from UpdateLastExecuted: " + ex.Message;
                TraceHelper.TraceMsg(combinedError);

                // Matching is case-insensitive on the whole combined text, so for example a
                // message containing "Execution Timeout Expired" yields the timed-out friendly
                // message, while ErrMsg keeps the full detail.
                if (combinedError.ToUpper().Contains("TIMEOUT"))
                {
                    DTO.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    DTO.FriendlyMsg = "An error occured Updating Last Executed";
                }
                DTO.ErrMsg = combinedError;
                // ResultCount is explicitly zeroed on failure so callers reading it never see a
                // stale or partial count.
                DTO.ResultCount = 0;
                DTO.Success = false;
            }

            return DTO;
        }

        /// <summary>
        /// Sets the ImportServiceSendTestEmail setting back to 'NO' with an inline SQL batch, and
        /// succeeds only when exactly one row was changed.
        /// </summary>
        public BaseDTO ResetSendTestEmailSetting()
        {
            BaseDTO DTO = new BaseDTO();
            if (string.IsNullOrEmpty(_ConnectionString))
            {
                // The missing-connection text, the trace text and the friendly messages in this
                // method are the same as those in UpdateLastExecuted.
                DTO.FriendlyMsg = "UpdateLastExecuted: ConnectionString is Missing";
                DTO.ErrMsg = "UpdateLastExecuted: ConnectionString is Missing";
                DTO.Success = false;
                return DTO;
            }

            string sql = _UpdateSendTestEmailSQL;
            try
            {
                using (SqlConnection conn = new SqlConnection(_ConnectionString))
                {
                    conn.Open();

                    using (SqlCommand cmd = new SqlCommand(sql, conn))
                    {
                        cmd.CommandTimeout = _TimeoutSeconds;
                        cmd.CommandType = CommandType.Text;
                        // ExecuteNonQuery counts only rows changed by the UPDATE; the trailing
                        // SELECT adds nothing to that count.
                        int sqlRet = cmd.ExecuteNonQuery();
                        // Zero matching rows, or two or more rows carrying that setting name, both
                        // give a count other than 1 and so report failure, although in the second
                        // case the rows were still updated.
                        if (sqlRet == 1)
                        {
                            DTO.Success = true;
                        }
                        else
                        {
                            DTO.ErrMsg = DTO.FriendlyMsg = "SendTestEmail could Not be Updated";
                            DTO.Success = false;
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                string combinedError = "SQL Error from UpdateLastExecuted: " + ex.Message;
                TraceHelper.TraceMsg(combinedError);

                if (combinedError.ToUpper().Contains("TIMEOUT"))
                {
                    DTO.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    DTO.FriendlyMsg = "An error occured Updating Last Executed";
                }
                DTO.ErrMsg = combinedError;
                DTO.ResultCount = 0;
                DTO.Success = false;
            }

            return DTO;
        }

        /// <summary>
        /// Stored procedure names and one inline SQL batch used by the methods above and below;
        /// each is executed under the instance's timeout.
        /// </summary>
        private static string _SelectScheduledJobsSP = "sp_JobSchedule_Select";
        private static string _UpdateLastExecutedSP = "sp_JobSchedule_LastExecuted_Update";
        /// <summary>
        /// The setting name and new value are fixed literals in the SQL text, so this statement
        /// takes no parameters.
        /// </summary>
        private static string _UpdateSendTestEmailSQL = "UPDATE SystemSettingValue SET SystemSettingValue = 'NO' WHERE SystemSettingName = 'ImportServiceSendTestEmail'; SELECT 1";
        private static string _SelectSettingsSP = "sp_JobSchedule_SystemSettings_Select";

        /// <summary>
        /// Loads system settings from name/value rows, keeping only rows whose SystemSettingName
        /// matches a SystemSettings member, and returns them as a list of typed entries.
        /// </summary>
        public SystemSettingListDTO RetrievePollSettings()
        {
            SystemSettingListDTO DTO = new SystemSettingListDTO();
            if (string.IsNullOrEmpty(_ConnectionString))
            {
                DTO.Success = false;
                DTO.ErrMsg = DTO.FriendlyMsg = "Missing ConnectionString";
                return DTO;
            }

            string sql = _SelectSettingsSP;
            try
            {
                using (SqlConnection conn = new SqlConnection(_ConnectionString))
                {
                    using (SqlCommand cmd = new SqlCommand(sql, conn))
                    {
                        cmd.CommandTimeout = _TimeoutSeconds;
                        cmd.CommandType = CommandType.StoredProcedure;

                        using (SqlDataAdapter adapter = new SqlDataAdapter(cmd))
                        {
                            // The DataSet is local and disposed here, so only the copied string
                            // values survive in the returned list.
                            using (DataSet ds = new DataSet())
                            {
                                adapter.Fill(ds);

                                // Only the first result set is read; if the procedure returns
                                // none, Tables[0] throws and the catch reports failure.
                                foreach (DataRow dr in ds.Tables[0].Rows)
                                {
                                    // DataRow values that are DBNull turn into "" through
                                    // ToString, so a null SystemSettingValue is treated the same
                                    // as an empty one below.
                                    string dbSetting = dr["SystemSettingName"].ToString();
                                    string dbValue = dr["SystemSettingValue"].ToString();
                                    string dbDefault = dr["SystemSettingDefaultValue"].ToString();

                                    // Each row is compared against every enum name in turn; a row
                                    // whose name matches no member is skipped, so unknown settings
                                    // in the database are silently ignored.
                                    foreach (SystemSettings settingName in Enumerable.Cast<SystemSettings>(Enum.GetValues(typeof(SystemSettings))))
                                    {
                                        // Both sides are upper-cased, so a row named "emailport"
                                        // matches SystemSettings.EmailPort.
                                        if (dbSetting.ToUpper() == settingName.ToString().ToUpper())
                                        {
                                            SystemSettingDTO tDTO = new SystemSettingDTO(settingName);
                                            // An empty or null value falls back to the default
                                            // column; for example, a row with value "" and default
                                            // "25" stores "25", while a row with value "587"
                                            // stores "587".
                                            if (string.IsNullOrEmpty(dbValue))
                                            {
                                                tDTO.SettingValue = dbDefault;
                                            }
                                            else
                                            {
                                                tDTO.SettingValue = dbValue;
                                            }

                                            DTO.DTOlist.Add(tDTO);
                                            // Stops scanning enum names after the first match; two
                                            // rows with the same name still add two entries, and
                                            // GetSettingValue then returns the later one.
                                            break;

                                        }
                                    }
                                }

                            }
                        }
                    }
                    // Success is true even when no row matched any setting, in which case DTOlist
                    // is empty and every lookup returns "".
                    DTO.Success = true;
                }
            }
            catch (Exception ex)
            {
                // Unlike the other methods, FriendlyMsg here omits the exception text, which goes
                // only to ErrMsg and the trace.
                string friendly = "SQL Error from RetrievePollSettings";
                string combinedError = friendly + ": " + ex.Message;
                TraceHelper.TraceMsg(combinedError);
                DTO.Success = false;
                DTO.ErrMsg = combinedError;
                DTO.FriendlyMsg = friendly;
            }

            return DTO;
        }

        /// <summary>
        /// Reads the same stored procedure but expects a single wide row with one column per
        /// setting, each column named exactly after a SystemSettings member, and builds eleven
        /// entries from it.
        /// </summary>
        public SystemSettingListDTO OLD_RetrievePollSettings()
        {
            SystemSettingListDTO DTO = new SystemSettingListDTO();
            if (string.IsNullOrEmpty(_ConnectionString))
            {
                DTO.Success = false;
                DTO.ErrMsg = DTO.FriendlyMsg = "Missing ConnectionString";
                return DTO;
            }

            string sql = _SelectSettingsSP;
            try
            {
                using (SqlConnection conn = new SqlConnection(_ConnectionString))
                {
                    using (SqlCommand cmd = new SqlCommand(sql, conn))
                    {
                        cmd.CommandTimeout = _TimeoutSeconds;
                        cmd.CommandType = CommandType.StoredProcedure;

                        using (SqlDataAdapter adapter = new SqlDataAdapter(cmd))
                        {
                            using (DataSet ds = new DataSet())
                            {
                                adapter.Fill(ds);
                                // The break at the end of this loop means only the first row is
                                // used; an empty result leaves DTOlist empty with Success still
                                // true.
                                foreach (DataRow dr in ds.Tables[0].Rows)
                                {
                                    SystemSettings sysSetting = SystemSettings.ImportServicePollFrequency;
                                    SystemSettingDTO tDTO = new SystemSettingDTO(sysSetting);
                                    // Indexing by column name throws when the procedure lacks that
                                    // column, which the catch turns into Success = false with no
                                    // partial guarantee about which entries were added.
                                    if (!Convert.IsDBNull(dr[sysSetting.ToString()]))
                                    {
                                        tDTO.SettingValue = Convert.ToString(dr[sysSetting.ToString()]);
                                    }
                                    else
                                    {
                                        // Unlike RetrievePollSettings, a DBNull here becomes ""
                                        // and no default value is consulted.
                                        tDTO.SettingValue = "";
                                    }
                                    DTO.DTOlist.Add(tDTO);

                                    sysSetting = SystemSettings.ImportServiceEmailSendWhen;
                                    SystemSettingDTO tDTO2 = new SystemSettingDTO(sysSetting);
                                    if (!Convert.IsDBNull(dr[sysSetting.ToString()]))
                                    {
                                        tDTO2.SettingValue = Convert.ToString(dr[sysSetting.ToString()]);
                                    }
                                    else
                                    {
                                        tDTO2.SettingValue = "";
                                    }
                                    DTO.DTOlist.Add(tDTO2);

                                    sysSetting = SystemSettings.ImportServiceEmailToAddress;
                                    SystemSettingDTO tDTO3 = new SystemSettingDTO(sysSetting);
                                    if (!Convert.IsDBNull(dr[sysSetting.ToString()]))
                                    {
                                        tDTO3.SettingValue = Convert.ToString(dr[sysSetting.ToString()]);
                                    }
                                    else
                                    {
                                        tDTO3.SettingValue = "";
                                    }
                                    DTO.DTOlist.Add(tDTO3);

                                    sysSetting = SystemSettings.ImportServiceEmailSubject;
                                    SystemSettingDTO tDTO4 = new SystemSettingDTO(sysSetting);
                                    if (!Convert.IsDBNull(dr[sysSetting.ToString()]))
                                    {
                                        tDTO4.SettingValue = Convert.ToString(dr[sysSetting.ToString()]);
                                    }
                                    else
                                    {
                                        tDTO4.SettingValue = "";
                                    }
                                    DTO.DTOlist.Add(tDTO4);

                                    sysSetting = SystemSettings.EmailServer;
                                    SystemSettingDTO tDTO5 = new SystemSettingDTO(sysSetting);
                                    if (!Convert.IsDBNull(dr[sysSetting.ToString()]))
                                    {
                                        tDTO5.SettingValue = Convert.ToString(dr[sysSetting.ToString()]);
                                    }
                                    else
                                    {
                                        tDTO5.SettingValue = "";
                                    }
                                    DTO.DTOlist.Add(tDTO5);

                                    sysSetting = SystemSettings.EmailPort;
                                    SystemSettingDTO tDTO6 = new SystemSettingDTO(sysSetting);
                                    if (!Convert.IsDBNull(dr[sysSetting.ToString()]))
                                    {
                                        tDTO6.SettingValue = Convert.ToString(dr[sysSetting.ToString()]);
                                    }
                                    else
                                    {
                                        tDTO6.SettingValue = "";
                                    }
                                    DTO.DTOlist.Add(tDTO6);

                                    sysSetting = SystemSettings.EmailLoginUser;
                                    SystemSettingDTO tDTO7 = new SystemSettingDTO(sysSetting);
                                    if (!Convert.IsDBNull(dr[sysSetting.ToString()]))
                                    {
                                        tDTO7.SettingValue = Convert.ToString(dr[sysSetting.ToString()]);
                                    }
                                    else
                                    {
                                        tDTO7.SettingValue = "";
                                    }
                                    DTO.DTOlist.Add(tDTO7);

                                    sysSetting = SystemSettings.EmailLoginPassword;
                                    SystemSettingDTO tDTO8 = new SystemSettingDTO(sysSetting);
                                    if (!Convert.IsDBNull(dr[sysSetting.ToString()]))
                                    {
                                        tDTO8.SettingValue = Convert.ToString(dr[sysSetting.ToString()]);
                                    }
                                    else
                                    {
                                        tDTO8.SettingValue = "";
                                    }
                                    DTO.DTOlist.Add(tDTO8);

                                    sysSetting = SystemSettings.EmailSenderAddress;
                                    SystemSettingDTO tDTO9 = new SystemSettingDTO(sysSetting);
                                    if (!Convert.IsDBNull(dr[sysSetting.ToString()]))
                                    {
                                        tDTO9.SettingValue = Convert.ToString(dr[sysSetting.ToString()]);
                                    }
                                    else
                                    {
                                        tDTO9.SettingValue = "";
                                    }
                                    DTO.DTOlist.Add(tDTO9);

                                    sysSetting = SystemSettings.EmailSenderFriendlyName;
                                    SystemSettingDTO tDTO10 = new SystemSettingDTO(sysSetting);
                                    if (!Convert.IsDBNull(dr[sysSetting.ToString()]))
                                    {
                                        tDTO10.SettingValue = Convert.ToString(dr[sysSetting.ToString()]);
                                    }
                                    else
                                    {
                                        tDTO10.SettingValue = "";
                                    }
                                    DTO.DTOlist.Add(tDTO10);

                                    sysSetting = SystemSettings.EmailUseSSL;
                                    SystemSettingDTO tDTO11 = new SystemSettingDTO(sysSetting);
                                    if (!Convert.IsDBNull(dr[sysSetting.ToString()]))
                                    {
                                        tDTO11.SettingValue = Convert.ToString(dr[sysSetting.ToString()]);
                                    }
                                    else
                                    {
                                        tDTO11.SettingValue = "";
                                    }
                                    DTO.DTOlist.Add(tDTO11);

                                    // Ends the row loop after its first pass, so any further rows
                                    // are ignored.
                                    break;
                                }

                            }
                        }
                    }
                    // Set only after all eleven columns were read without an exception.
                    DTO.Success = true;
                }
            }
            catch (Exception ex)
            {
                // The friendly text names RetrievePollSettings, so failures from either retrieve
                // method produce the same message.
                string friendly = "SQL Error from RetrievePollSettings";
                string combinedError = friendly + ": " + ex.Message;
                TraceHelper.TraceMsg(combinedError);
                DTO.Success = false;
                DTO.ErrMsg = combinedError;
                DTO.FriendlyMsg = friendly;
            }

            return DTO;
        }

        #region "DTO"

        /// <summary>
        /// Member names must match the SystemSettingName values in the database, ignoring case, for
        /// RetrievePollSettings to pick a row up; the shown lookups use only the names, never the
        /// numeric values.
        /// </summary>
        public enum SystemSettings
        {
            ImportServicePollFrequency = 1,
            ImportServiceEmailSendWhen = 2,
            ImportServiceEmailToAddress = 3,
            ImportServiceEmailSubject = 4,
            ImportServiceSendTestEmail = 5,
            EmailServer = 10,
            EmailPort = 11,
            EmailLoginUser = 12,
            EmailLoginPassword = 13,
            EmailSenderAddress = 14,
            EmailSenderFriendlyName = 15,
            EmailToAddress = 16,
            EmailUseSSL = 17,
            EmailMethod = 35,
            OAuthEmailTenantId = 36,
            OAuthEmailAppId = 37,
            OAuthEmailSecurityType = 38,
            OAuthEmailCertificateData = 39,
            OAuthEmailCertificatePassword = 40,
            OAuthEmailCertificateLocation = 41,
            OAuthEmailCertificateSecretCode = 42,
            OAuthEmailSenderAddress = 43,
            OneGradePlusAuthenticationType = 44,
            EmailUseDefaultCredentials = 45,
        }

        #endregion
    }

    /// <summary>
    /// One setting as a name and a raw string value; callers parse numbers or flags from
    /// SettingValue themselves.
    /// </summary>
    public class SystemSettingDTO
    {
        public JobMGR.SystemSettings SettingName;
        public string SettingValue;

        /// <summary>
        /// Leaves SettingName at 0, which is not a named SystemSettings member, until the field is
        /// assigned.
        /// </summary>
        public SystemSettingDTO()
        {
        }

        /// <summary>
        /// Used by both retrieve methods, which fill in SettingValue after construction.
        /// </summary>
        public SystemSettingDTO(JobMGR.SystemSettings settingName)
        {
            SettingName = settingName;
        }
    }

    /// <summary>
    /// A Data Transfer Object that is used to hold multiple System Settings
    /// </summary>
    public class SystemSettingListDTO
    {
        /// <summary>
        /// Success is false when the retrieve failed, and then ErrMsg holds the traced detail while
        /// FriendlyMsg holds shorter text.
        /// </summary>
        public bool Success;
        public string ErrMsg;
        public string FriendlyMsg;
        /// <summary>
        /// Created with the object so retrieve methods can append directly and GetSettingValue
        /// never meets a null list.
        /// </summary>
        public List<SystemSettingDTO> DTOlist = new List<SystemSettingDTO>();

        #region "Methods"

        /// <summary>
        /// Returns the value of the matching entry, or "" when no entry has that name, so callers
        /// cannot tell a missing setting from one stored as empty.
        /// </summary>
        public string GetSettingValue(JobMGR.SystemSettings settingName)
        {
            string val = "";

            // The loop does not stop at the first match, so with duplicate entries the last one in
            // list order wins.
            foreach (SystemSettingDTO tempDTO in DTOlist)
            {
                if (tempDTO.SettingName == settingName)
                {
                    val = tempDTO.SettingValue;
                }
            }

            return val;
        }

        #endregion


    }
}
