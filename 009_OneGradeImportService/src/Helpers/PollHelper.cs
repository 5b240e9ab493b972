/*
 * Runs one poll of scheduled import jobs. PerformPollTest loads the poll settings through JobMGR
 * and passes them to PerformPoll only when that load succeeds. PerformPoll prunes old trace logs
 * and may send a one-off test email. It then fetches the scheduled job rows through
 * JobMGR.PollScheduledJobs and, for each row, uses its weekday flags, start and stop date-times
 * and last run date to decide whether to call ImportJob.ExecuteJob. Each decision and outcome is
 * traced, each run is recorded through JobMGR.UpdateLastExecuted, and emails go out via
 * EmailHelper; PerformPoll reports failures through the returned RetDTO instead of throwing.
 */
using ValnoRa;
using OneGradeImportService.DataMGT;
using System;
using System.Data;
using System.Linq;

namespace OneGradeImportService.Helpers
{
    public static class PollHelper
    {

        /// <summary>
        /// Loads the poll settings with a JobMGR built from the given timeout and runs PerformPoll
        /// only if that load succeeds. Otherwise it returns a fresh RetDTO with no messages set, so
        /// the caller gets no error text for a failed settings load.
        /// </summary>
        public static RetDTO PerformPollTest(string cs, int jobTimeoutSeconds)
        {
            RetDTO RetDTO = new RetDTO();
            JobMGR JobMGR = new JobMGR(cs, jobTimeoutSeconds);
            SystemSettingListDTO settingsDTO =  JobMGR.RetrievePollSettings();
            if (settingsDTO.Success)
            {
                RetDTO = PerformPoll(cs, settingsDTO, jobTimeoutSeconds);
            }
            return RetDTO;
        }
        /// <summary>
        /// Evaluates and runs every job row returned for this poll. It returns Success true once
        /// the job query succeeds, unless a job fails. The first failed job sets the result to
        /// failed, and later successes do not restore it. An exception from any step, including one
        /// raised while handling a single job, ends the whole poll in the catch block, so the
        /// remaining rows are not processed.
        /// </summary>
        public static RetDTO PerformPoll(string cs, SystemSettingListDTO settingsDTO, int jobTimeoutSeconds)
        {
            RetDTO RetDTO = new RetDTO();
            try
            {
                
                //-----------------------------------------------------------
                // Tidy up Trace Logs
                //-----------------------------------------------------------
                TraceHelper.DeleteOldFiles();
                //-----------------------------------------------------------
                string assemblyName = typeof(ImportService1).Assembly.GetName().Name;
                // The assembly name and version are used only in the test email text and the
                // updatedBy string passed to PollScheduledJobs.
                string assemblyVersion = typeof(ImportService1).Assembly.GetName().Version.ToString();
                string serviceSuffix = ConfigHelper.GetServiceSuffixFromFile(AppDomain.CurrentDomain.BaseDirectory);
                //-----------------------------------------------------------
                if (string.IsNullOrEmpty(cs))
                {
                    // Log pruning above has already run before this check, so old files are
                    // deleted even when no connection string is available.
                    string err = UtilsHelper.GetLongTimeString() + " Error PerformingPoll: Missing ConnectionString";
                    RetDTO.Success = false;
                    RetDTO.FriendlyMsg = "Error during PerformPoll()";
                    RetDTO.ErrMsg = err;
                    TraceHelper.TraceMsg(err);
                    return RetDTO;
                }
                //------------------------------------------------------------
                //  Poll SQL Server for Schedule Jobs
                //------------------------------------------------------------
                JobMGR JobMGR = new JobMGR(cs);
                // The machine name and poll frequency are only copied into message text, not used
                // for scheduling decisions.
                string machineName = System.Environment.MachineName;
                string pollFrequency = settingsDTO.GetSettingValue( JobMGR.SystemSettings.ImportServicePollFrequency);
                string SendTestEmail = settingsDTO.GetSettingValue(JobMGR.SystemSettings.ImportServiceSendTestEmail);
                // Stays false for every job launched from a poll; it is passed unchanged to each
                // ImportJob.ExecuteJob call.
                bool allowWinAuthJobs = false;
                // The comparison is case-insensitive, so "yes" or "Yes" also triggers the test
                // email.
                if (SendTestEmail.ToUpper() == "YES")
                {
                    TraceHelper.TraceMsg(UtilsHelper.GetLongTimeString() + " Sending Test Email:");
                    string assemblyNameUnderscoreServiceSuffix = "";
                    // Builds the name used in the email text, for example assembly "Svc" with
                    // suffix "02" gives "Svc_02", and no suffix gives just "Svc".
                    if (string.IsNullOrEmpty(serviceSuffix))
                    {
                        assemblyNameUnderscoreServiceSuffix = assemblyName ?? "";
                    }
                    else
                    {
                        assemblyNameUnderscoreServiceSuffix = $"{assemblyName}_{serviceSuffix}";
                    }

                    var body = $"This is a Test Email from {assemblyNameUnderscoreServiceSuffix} v{assemblyVersion}  Sent @ {DateTime.Now.ToString("dd/MM/yyyy")} {UtilsHelper.GetLongTimeString()} Server={machineName} PollFrequency={pollFrequency} minutes  DefaultJobTimeout={jobTimeoutSeconds} seconds";
                    var subject = $"{assemblyNameUnderscoreServiceSuffix} Test Email";
                    // The setting is reset only when the email was sent. If sending fails, the
                    // setting stays YES and the send is tried again whenever it is next read as
                    // YES.
                    if (EmailHelper.CheckIfSendGeneralEmail(EmailHelper.TypeOfEmail.TEST, body, subject, settingsDTO))
                    {
                        if ( JobMGR.ResetSendTestEmailSetting().Success)
                        {
                            TraceHelper.TraceMsg(UtilsHelper.GetLongTimeString() + "   SystemSetting " +  JobMGR.SystemSettings.ImportServiceSendTestEmail + " set to NO");
                        }
                        else
                        {
                            TraceHelper.TraceMsg(UtilsHelper.GetLongTimeString() + "   Unable to set " +  JobMGR.SystemSettings.ImportServiceSendTestEmail + " Setting to NO");
                        }
                    }
                    else
                    {
                        TraceHelper.TraceMsg(UtilsHelper.GetLongTimeString() + "   Unable to send Test Email");
                    }
                }
                // This text goes to PollScheduledJobs together with the assembly name; its date
                // and time are taken at this moment, not at poll start.
                var updatedBy = $"Performing Poll @ {DateTime.Now.ToString("dd/MM/yyyy")} {UtilsHelper.GetLongTimeString()} {assemblyName}=v{assemblyVersion} Server={machineName} PollFrequency={pollFrequency} minutes  DefaultJobTimeout={jobTimeoutSeconds} seconds";
                BaseDTO BaseDTO = JobMGR.PollScheduledJobs(assemblyName, updatedBy);
                if (BaseDTO.Success)
                {
                    RetDTO.Success = true;
                    // Only the first table of the returned DataSet is read, and each of its rows
                    // is one scheduled job.
                    DataRowCollection drc = BaseDTO.ds.Tables[0].Rows;
                    int jobCount = drc.Count;
                    string servername = ConfigHelper.GetConfigurationManagerAppSettings("OGI_CONNECTION_SERVER");
                    string database = ConfigHelper.GetConfigurationManagerAppSettings("OGI_CONNECTION_DATABASE");
                    // Server "SRV" and database "DB" give "SRV\DB"; this value is used only in the
                    // trace line below.
                    string sqlServerDatabaseName = servername + @"\" + database;
                    TraceHelper.TraceMsg($"{UtilsHelper.GetLongTimeString()} Polling Database: {sqlServerDatabaseName}  JobCount: {jobCount}");
                    string ImportServiceEmailSubject = settingsDTO.GetSettingValue(JobMGR.SystemSettings.ImportServiceEmailSubject);
                    foreach (DataRow dr in drc)
                    {
                        // The current time is taken per row, so a job's schedule checks and the
                        // time recorded for it reflect when that row is evaluated, not when the
                        // poll started.
                        DateTime currentDateTime = DateTime.Now;
                        DayOfWeek currentDayOfWeek = currentDateTime.DayOfWeek;
                        // Convert.ToInt32 throws on a DBNull ID, which ends the whole poll in the
                        // catch block, while Convert.ToString turns DBNull text columns into empty
                        // strings.
                        int JobScheduleID = Convert.ToInt32(dr["JobScheduleID"]);
                        int JobID = Convert.ToInt32(dr["JobID"]);
                        string JobName = Convert.ToString(dr["JobName"]);
                        string JobType = Convert.ToString(dr["JobType"]);
                        string JobDescription = Convert.ToString(dr["JobDescription"]);
                        var jobDetails = new EmailHelper.JobDetails();
                        jobDetails.JobID = JobID;
                        jobDetails.JobType = JobType;
                        jobDetails.JobName = JobName;
                        jobDetails.JobDescription = JobDescription;
                        bool ShouldRunJobNow = false;
                        bool ShouldRunJobToday = false;
                        string reasonNotExecuted = "";
                        // Only the flag column for today's weekday is checked; a DBNull flag
                        // counts as false, so the job is skipped with "Execution Day Doesnt
                        // Match".
                        switch (currentDayOfWeek)
                        {
                            case DayOfWeek.Sunday:
                                if ((!Convert.IsDBNull(dr["ExecuteSunday"]) && Convert.ToBoolean(dr["ExecuteSunday"])))
                                {
                                    ShouldRunJobToday = true;
                                }
                                break;
                            case DayOfWeek.Monday:
                                if ((!Convert.IsDBNull(dr["ExecuteMonday"]) && Convert.ToBoolean(dr["ExecuteMonday"])))
                                {
                                    ShouldRunJobToday = true;
                                }
                                break;
                            case DayOfWeek.Tuesday:
                                if ((!Convert.IsDBNull(dr["ExecuteTuesday"]) && Convert.ToBoolean(dr["ExecuteTuesday"])))
                                {
                                    ShouldRunJobToday = true;
                                }
                                break;
                            case DayOfWeek.Wednesday:
                                if ((!Convert.IsDBNull(dr["ExecuteWednesday"]) && Convert.ToBoolean(dr["ExecuteWednesday"])))
                                {
                                    ShouldRunJobToday = true;
                                }
                                break;
                            case DayOfWeek.Thursday:
                                if ((!Convert.IsDBNull(dr["ExecuteThursday"]) && Convert.ToBoolean(dr["ExecuteThursday"])))
                                {
                                    ShouldRunJobToday = true;
                                }
                                break;
                            case DayOfWeek.Friday:
                                if ((!Convert.IsDBNull(dr["ExecuteFriday"]) && Convert.ToBoolean(dr["ExecuteFriday"])))
                                {
                                    ShouldRunJobToday = true;
                                }
                                break;
                            case DayOfWeek.Saturday:
                                if ((!Convert.IsDBNull(dr["ExecuteSaturday"]) && Convert.ToBoolean(dr["ExecuteSaturday"])))
                                {
                                    ShouldRunJobToday = true;
                                }
                                break;
                        }
                        if (ShouldRunJobToday)
                        {
                            // A missing StartExecution means the job never runs on its schedule;
                            // only ReRunNextPoll below can still start it.
                            if (!Convert.IsDBNull(dr["StartExecution"]))
                            {
                                DateTime StartExecution = Convert.ToDateTime(dr["StartExecution"]);
                                // Only the date part of StartExecution decides whether the
                                // schedule has begun; its time-of-day is used separately below as
                                // the daily earliest start time.
                                if (currentDateTime.Date >= StartExecution.Date)
                                {
                                    // MinValue stands for "never executed", and its date is
                                    // earlier than any real today, so the once-a-day check passes.
                                    DateTime LastExecuted = DateTime.MinValue;
                                    if (!Convert.IsDBNull(dr["LastExecuted"]))
                                    {
                                        LastExecuted = Convert.ToDateTime(dr["LastExecuted"]);
                                    }
                                    // Limits scheduled runs to one per calendar day. A job whose
                                    // LastExecuted falls earlier today is skipped until midnight
                                    // passes.
                                    if (LastExecuted.Date < currentDateTime.Date)
                                    {
                                        // StartExecution's time acts as a daily threshold. With a
                                        // start time of 06:00, a poll at 05:30 logs "Execution
                                        // Time Not Yet Reached", and a poll at 06:05 goes on to
                                        // the stop checks.
                                        if (currentDateTime.TimeOfDay >= StartExecution.TimeOfDay)
                                        {
                                            // A missing StopExecution means the schedule never
                                            // ends.
                                            if (Convert.IsDBNull(dr["StopExecution"]))
                                            {
                                                ShouldRunJobNow = true;
                                            }
                                            else
                                            {
                                                DateTime StopExecution = Convert.ToDateTime(dr["StopExecution"]);
                                                // Before the stop date the job runs at any time
                                                // after the start time, because the stop time-of-day
                                                // only applies on the stop date itself. With a stop
                                                // time of 18:00, a poll at 17:59 on that date runs
                                                // the job and one at 18:00 does not.
                                                if (currentDateTime.Date > StopExecution.Date)
                                                {
                                                    ShouldRunJobNow = false;
                                                    reasonNotExecuted = "StopExecution Date Has Elapsed";
                                                }
                                                else if (currentDateTime.Date < StopExecution.Date)
                                                {
                                                    ShouldRunJobNow = true;
                                                }
                                                else
                                                {
                                                    if (currentDateTime.TimeOfDay >= StopExecution.TimeOfDay)
                                                    {
                                                        ShouldRunJobNow = false;
                                                        reasonNotExecuted = "StopExecution Time Has Elapsed";
                                                    }
                                                    else
                                                    {
                                                        ShouldRunJobNow = true;
                                                    }
                                                }
                                            }
                                        }
                                        else
                                        {
                                            ShouldRunJobNow = false;
                                            reasonNotExecuted = "Execution Time Not Yet Reached";
                                        }

                                    }
                                    else
                                    {
                                        ShouldRunJobNow = false;
                                        reasonNotExecuted = "Job Already Executed Today";
                                    }
                                }
                                else
                                {
                                    ShouldRunJobNow = false;
                                    reasonNotExecuted = "Start DateTime Not Reached";
                                }
                            }
                            else
                            {
                                ShouldRunJobNow = false;
                                reasonNotExecuted = "Start DateTime Not Specified";
                            }
                        }
                        else
                        {
                            ShouldRunJobNow = false;
                            reasonNotExecuted = "Execution Day Doesnt Match";
                        }
                        // ReRunNextPoll is optional. When the column exists and is true, it forces
                        // a run and overrides every reason above, including "Job Already Executed
                        // Today" and a non-matching weekday.
                        if (dr.Table.Columns.Contains("ReRunNextPoll") && Convert.ToBoolean(dr["ReRunNextPoll"]))
                        {
                            ShouldRunJobNow = true;
                        }
                        if (ShouldRunJobNow)
                        {
                            TraceHelper.TraceMsg(String.Format("{0}  Executing Job ID={1} JobScheduleID={2} JobName={3} ", UtilsHelper.GetLongTimeString(), JobID, JobScheduleID, JobName));
                            // Each job runs synchronously, so jobs in the same poll execute one
                            // after another in row order.
                            RetDTO jobResult = ImportJob.ExecuteJob(cs, JobID, jobTimeoutSeconds, allowWinAuthJobs);
                            string FriendlyMsg = jobResult.FriendlyMsg;
                            string ErrMsg = jobResult.ErrMsg;
                            if (jobResult.Success)
                            {
                                string msg = "";
                                // The friendly message is appended in parentheses only when
                                // ExecuteJob supplied one.
                                if (string.IsNullOrEmpty(FriendlyMsg))
                                {
                                    msg = $"{UtilsHelper.GetLongTimeString()}   Successfully Executed Job ID={JobID} ";
                                }
                                else
                                {
                                    msg = $"{UtilsHelper.GetLongTimeString()}   Successfully Executed Job ID={JobID}  ({FriendlyMsg})";
                                }
                                TraceHelper.TraceMsg(msg);
                                // The success and failure paths both pass this row's evaluation
                                // time and the traced message to UpdateLastExecuted, then hand the
                                // same message to EmailHelper as a SUCCESS or ERROR job email.
                                JobMGR.UpdateLastExecuted(JobScheduleID, currentDateTime, msg);
                                EmailHelper.CheckIfSendJobEmail(EmailHelper.TypeOfEmail.SUCCESS, msg, jobDetails, settingsDTO);
                            }
                            else
                            {
                                string msg = "";
                                // If the friendly text already carries the generic "an error
                                // occurred executing job ID" wording, it is dropped and only
                                // ErrMsg is shown in parentheses, so the job ID is not stated
                                // twice.
                                if (FriendlyMsg.ToUpper().Contains("AN ERROR OCCURRED EXECUTING JOB ID"))
                                {
                                    msg = $"{UtilsHelper.GetLongTimeString()}   Error Executing Job ID={JobID}  ({ErrMsg}) ";
                                }
                                else
                                {
                                    msg = $"{UtilsHelper.GetLongTimeString()}   Error Executing Job ID={JobID}  {FriendlyMsg} ({ErrMsg}) ";
                                }
                                TraceHelper.TraceMsg(msg);
                                // Marks the whole poll as failed, but the loop goes on to evaluate
                                // and run the remaining jobs.
                                RetDTO.Success = false;
                                RetDTO.FriendlyMsg = "Error during PerformPoll()";
                                RetDTO.ErrMsg = msg;
                                JobMGR.UpdateLastExecuted(JobScheduleID, currentDateTime, msg);
                                EmailHelper.CheckIfSendJobEmail(EmailHelper.TypeOfEmail.ERROR, msg, jobDetails, settingsDTO);

                            }


                        }
                        else
                        {
                            TraceHelper.TraceMsg(String.Format("{0}  Not Executing Job ID={1} Reason={2} JobScheduleID={3} JobName={4} ", UtilsHelper.GetLongTimeString(), JobID, reasonNotExecuted, JobScheduleID, JobName));
                        }
                    }
                }
                else
                {
                    // The job query failed, so no rows are evaluated; the wrapped error is traced
                    // and returned and may be emailed.
                    string ErrMsg = "Error Polling Jobs: (" + BaseDTO.ErrMsg + ")";
                    string err = UtilsHelper.GetLongTimeString() + " " + ErrMsg;
                    RetDTO.Success = false;
                    RetDTO.FriendlyMsg = "Error during PerformPoll()";
                    RetDTO.ErrMsg = ErrMsg;
                    TraceHelper.TraceMsg(err);
                    var outcome = ErrMsg;
                    // No $ prefix is used, so {ASSEMBLYNAME} and {OUTCOME} reach EmailHelper as
                    // literal brace text.
                    var subject = "{ASSEMBLYNAME} - {OUTCOME}";
                    EmailHelper.CheckIfSendGeneralEmail(EmailHelper.TypeOfEmail.ERROR, outcome, subject, settingsDTO);
                }
            }
            catch (Exception ex)
            {
                //-----------------------
                // Unexpected Errors
                //-----------------------
                string ErrMsg = "Error PerformingPoll: (" + ex.Message + ")";
                // The emailed text keeps the exception message in parentheses without a time,
                // while the returned and traced text is prefixed with the current time.
                string err = UtilsHelper.GetLongTimeString() + " Error PerformingPoll: " + ex.Message;
                RetDTO.Success = false;
                RetDTO.FriendlyMsg = "Error during PerformPoll()";
                RetDTO.ErrMsg = err;
                TraceHelper.TraceMsg(err);
                var outcome = ErrMsg;
                var subject = "{ASSEMBLYNAME} - {OUTCOME}";
                EmailHelper.CheckIfSendGeneralEmail(EmailHelper.TypeOfEmail.ERROR, outcome, subject, settingsDTO);
            }
            return RetDTO;
        }
    }
}
