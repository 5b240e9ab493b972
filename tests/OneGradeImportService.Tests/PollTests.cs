/*
 * Runs the import service's poll against a single job row built by each test and reads the
 * decision back from the day's trace log. Poll fills the static _jobs table from its schedule
 * arguments and builds the settings list. It deletes the log and calls PerformPoll. The patched
 * methods hand back copies of _jobs and the text in _jobResult, so each test must set those before
 * it polls. The tests share these static fields and the log file, which xUnit allows because tests
 * of one class run one at a time.
 */
using HarmonyLib;
using OneGradeImportService.DataMGT;
using OneGradeImportService.Helpers;
using System;
using System.Data;
using System.IO;
using ValnoRa;
using Xunit;

namespace OneGradeImportService.Tests
{
    // There is no SQL Server here: Harmony replaces the database calls at the edge (the job rows,
    // the LastExecuted stamp, ValnoRa's job check and job run); the poll itself runs unchanged.
    public class PollTests
    {
        /// <summary>
        /// Connect Timeout=1 keeps any connection that is not patched out from waiting more than
        /// about a second.
        /// </summary>
        private const string Cs = "Server=localhost;Database=OneGrade;Connect Timeout=1";
        /// <summary>
        /// Read by the patched methods during a poll; Poll and each test set them before
        /// PerformPoll runs.
        /// </summary>
        private static DataTable _jobs;
        private static string _jobResult;

        /// <summary>
        /// The trace folder must exist before a poll writes its log or old files are placed there.
        /// </summary>
        static PollTests() => Directory.CreateDirectory(ConfigHelper.TraceLocation());

        // Patched once, by the first test that polls; the tests that need no patch run without it.
        private static readonly Lazy<Harmony> Patched = new Lazy<Harmony>(() =>
        {
            var h = new Harmony("OneGradeImportService.Tests");
            h.Patch(AccessTools.Method(typeof(JobMGR), "PollScheduledJobs"), new HarmonyMethod(typeof(PollTests), nameof(Rows)));
            h.Patch(AccessTools.Method(typeof(JobMGR), "UpdateLastExecuted"), new HarmonyMethod(typeof(PollTests), nameof(Stamped)));
            h.Patch(AccessTools.Method(typeof(RetDTO).Assembly.GetType("ValnoRa.DAL"), "CheckJobExists"), new HarmonyMethod(typeof(PollTests), nameof(JobExists)));
            h.Patch(AccessTools.Method(typeof(RetDTO).Assembly.GetType("ValnoRa.JobExecution"), "DoJob"), new HarmonyMethod(typeof(PollTests), nameof(DoJob)));
            return h;
        });

        /// <summary>
        /// A Harmony prefix that returns false skips the original method, and the value set through
        /// __result becomes its return value. The job table is copied for each call, so the poll
        /// works on a fresh copy every time.
        /// </summary>
        private static bool Rows(ref BaseDTO __result) { __result = new BaseDTO { Success = true, ds = new DataSet() }; __result.ds.Tables.Add(_jobs.Copy()); return false; }
        private static bool Stamped(ref BaseDTO __result) { __result = new BaseDTO { Success = true }; return false; }
        private static bool JobExists(ref RetDTO __result) { __result = new RetDTO { Success = true }; return false; }
        private static bool DoJob(ref string __result) { __result = _jobResult; return false; }

        // The same path TraceHelper writes to (its backslash is a folder under MONO_IOMAP=all).
        private static string LogFile => ConfigHelper.TraceLocation() + "\\OneGradeImportService_Log_" + DateTime.Now.ToString("yyyyMMdd") + ".txt";

        /// <summary>
        /// The day arguments are offsets from today, and the times are parsed as TimeSpan.
        /// lastRunDay stamps 01:00 on that day. settings lists alternating setting names and
        /// values.
        /// </summary>
        private static string Poll(bool today, int? startDay, string startTime, int? stopDay, string stopTime, int? lastRunDay, bool reRun, params string[] settings)
        {
            _ = Patched.Value;
            _jobs = new DataTable();
            foreach (string c in "JobScheduleID JobID JobName JobType JobDescription".Split(' ')) _jobs.Columns.Add(c);
            foreach (DayOfWeek d in Enum.GetValues(typeof(DayOfWeek))) _jobs.Columns.Add("Execute" + d, typeof(bool));
            foreach (string c in "StartExecution StopExecution LastExecuted".Split(' ')) _jobs.Columns.Add(c, typeof(DateTime));
            _jobs.Columns.Add("ReRunNextPoll", typeof(bool));
            DataRow r = _jobs.Rows.Add(3, 7, "Nightly", "IMPORT", "Students");
            // The Execute columns are named after DayOfWeek, from ExecuteSunday to
            // ExecuteSaturday. Only today's column is true, and only when today is true.
            foreach (DayOfWeek d in Enum.GetValues(typeof(DayOfWeek))) r["Execute" + d] = today == (d == DateTime.Now.DayOfWeek);
            if (startDay.HasValue) r["StartExecution"] = DateTime.Today.AddDays(startDay.Value) + TimeSpan.Parse(startTime);
            if (stopDay.HasValue) r["StopExecution"] = DateTime.Today.AddDays(stopDay.Value) + TimeSpan.Parse(stopTime);
            if (lastRunDay.HasValue) r["LastExecuted"] = DateTime.Today.AddDays(lastRunDay.Value).AddHours(1);
            r["ReRunNextPoll"] = reRun;

            var dto = new SystemSettingListDTO { Success = true };
            // Sending of test emails is turned off first, and any pairs passed in are appended
            // after it.
            dto.DTOlist.Add(new SystemSettingDTO(JobMGR.SystemSettings.ImportServiceSendTestEmail) { SettingValue = "NO" });
            for (int i = 0; i < settings.Length; i += 2)
                dto.DTOlist.Add(new SystemSettingDTO((JobMGR.SystemSettings)Enum.Parse(typeof(JobMGR.SystemSettings), settings[i])) { SettingValue = settings[i + 1] });
            // Deleting the log first means the text read back holds only this poll.
            File.Delete(LogFile);
            PollHelper.PerformPoll(Cs, dto, 1);
            return File.ReadAllText(LogFile);
        }

        /// <summary>
        /// Some rows, each with a start of yesterday: a last run at 01:00 today means the job
        /// already ran. A last run yesterday with a start time of 23:59:59.999 means today's time
        /// has not been reached. A stop of yesterday at 23:59:59 means the stop date has passed. A
        /// stop of today at 00:00 means the stop time has passed. The last row runs through
        /// ReRunNextPoll, even with no start time and no matching day.
        /// </summary>
        [Theory]
        [InlineData(false, -1, "00:00", null, null, null, false, "Execution Day Doesnt Match")]
        [InlineData(true, null, null, null, null, null, false, "Start DateTime Not Specified")]
        [InlineData(true, 1, "00:00", null, null, null, false, "Start DateTime Not Reached")]
        [InlineData(true, -1, "00:00", null, null, 0, false, "Job Already Executed Today")]
        [InlineData(true, -1, "23:59:59.999", null, null, -1, false, "Execution Time Not Yet Reached")]
        [InlineData(true, -5, "00:00", -1, "23:59:59", null, false, "StopExecution Date Has Elapsed")]
        [InlineData(true, -5, "00:00", 0, "00:00", null, false, "StopExecution Time Has Elapsed")]
        [InlineData(true, -5, "00:00", 1, "00:00", -1, false, null)]
        [InlineData(false, null, null, null, null, 0, true, null)]
        public void ScheduleRulesDecideWhetherAJobIsDue(bool today, int? startDay, string startTime, int? stopDay, string stopTime, int? lastRunDay, bool reRun, string reason)
        {
            _jobResult = "SUCCESS";
            string log = Poll(today, startDay, startTime, stopDay, stopTime, lastRunDay, reRun);
            if (reason == null)
                Assert.Contains("Successfully Executed Job ID=7", log);
            else
                Assert.Contains("Not Executing Job ID=7 Reason=" + reason + " ", log);
        }

        /// <summary>
        /// The leading "SUCCESS:", "ERROR:" or lowercase "error" is removed from the logged text,
        /// which leaves " 5 rows", " bad file" and " no rows". A result containing "WARNING" counts
        /// as success and is logged whole.
        /// </summary>
        [Theory]
        [InlineData("SUCCESS: 5 rows", "Successfully Executed Job ID=7  ( 5 rows)")]
        [InlineData("Imported with WARNING", "Successfully Executed Job ID=7  (Imported with WARNING)")]
        [InlineData("ERROR: bad file", "Error Executing Job ID=7  ( bad file)")]
        [InlineData("error no rows", "Error Executing Job ID=7  ( no rows)")]
        public void JobResultTextMapsToSuccessOrFailureAndIsMailed(string jobResult, string logged)
        {
            _jobResult = jobResult;
            string log = Poll(true, -1, "00:00", null, null, null, false,
                "ImportServiceEmailSendWhen", "ALWAYS", "EmailServer", "localhost", "EmailPort", "1", "EmailSenderAddress", "ogi@localhost", "ImportServiceEmailToAddress", "admin@localhost");
            Assert.Contains(logged, log);
            // With ALWAYS, a mail is attempted for every result, and sending to port 1 of
            // localhost fails, so the logged email error shows that the attempt was made.
            Assert.Contains("Error Sending Email:", log);
        }

        [Fact]
        public void OldLogFilesAreDeletedByAge()
        {
            string dir = ConfigHelper.TraceLocation();
            string oldFile = Path.Combine(dir, "OneGradeImportService_Log_old.txt"), newFile = Path.Combine(dir, "OneGradeImportService_Log_new.txt");
            File.WriteAllText(oldFile, "");
            File.WriteAllText(newFile, "");
            // Files 31 days old must be deleted and files 29 days old kept, so the age limit lies
            // between the two.
            File.SetLastWriteTime(oldFile, DateTime.Now.AddDays(-31));
            File.SetLastWriteTime(newFile, DateTime.Now.AddDays(-29));
            TraceHelper.DeleteOldFiles();
            Assert.False(File.Exists(oldFile));
            Assert.True(File.Exists(newFile));
        }

        [Fact]
        public void PollWithoutDatabaseLogsTheSqlError()
        {
            File.Delete(LogFile);
            // The poll settings come from the database through a method that is not patched, so
            // with no server the check fails and logs the SQL error from RetrievePollSettings.
            Assert.False(PollHelper.PerformPollTest(ConfigHelper.GetConnectionString(), 1).Success);
            Assert.Contains("SQL Error from RetrievePollSettings", File.ReadAllText(LogFile));
        }
    }
}
