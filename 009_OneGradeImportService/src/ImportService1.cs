/*
 * Runs the poll loop as a Windows service. The timer first fires one second after start. Each tick
 * reads the connection settings, loads the poll settings, and calls PollHelper.PerformPoll when
 * they loaded successfully. The tick then restarts the timer with the interval for the next poll.
 */
using OneGradeImportService.DataMGT;
using OneGradeImportService.Helpers;
using System;
using System.ServiceProcess;
using System.Timers;

namespace OneGradeImportService
{
    /// <summary>
    /// The Windows service: polls once at start, then every ImportServicePollFrequency minutes
    /// (1 minute while the setting cannot be read), one poll at a time.
    /// </summary>
    public class ImportService1 : ServiceBase
    {
        private const int DefaultPollFrequencyMinutes = 1;
        private readonly Timer _timer = new Timer();

        public ImportService1()
        {
            string serviceSuffix = ConfigHelper.GetServiceSuffixFromFile(AppDomain.CurrentDomain.BaseDirectory);
            // The name depends on the suffix file; for example, suffix 'B' gives the service name
            // OneGradeImportService_B.
            ServiceName = string.IsNullOrEmpty(serviceSuffix) ? "OneGradeImportService" : "OneGradeImportService_" + serviceSuffix;
            // AutoReset is off so each start fires only once. OnPollTimer restarts the timer after
            // the poll, so each interval is counted from the end of the previous poll.
            _timer.AutoReset = false;
            _timer.Elapsed += OnPollTimer;
        }

        protected override void OnStart(string[] args)
        {
            TraceHelper.TraceMsg(UtilsHelper.GetLongTimeString() + " " + ServiceName + " Started");
            // The first poll runs after one second rather than after a full poll interval.
            _timer.Interval = 1000;
            _timer.Start();
        }

        protected override void OnStop()
        {
            _timer.Stop();
            TraceHelper.TraceMsg(UtilsHelper.GetLongTimeString() + " " + ServiceName + " Stopped");
        }

        private void OnPollTimer(object sender, ElapsedEventArgs e)
        {
            // The interval stays at 1 minute when any step throws or when the setting is not a
            // positive number.
            int pollFrequencyMinutes = DefaultPollFrequencyMinutes;
            try
            {
                string cs = ConfigHelper.GetConnectionString();
                int jobTimeoutSeconds = ConfigHelper.GetConnectionTimeoutSeconds();
                TraceHelper.TraceMsg(UtilsHelper.GetLongTimeString() + " Poll Started");
                SystemSettingListDTO settings = new JobMGR(cs, jobTimeoutSeconds).RetrievePollSettings();
                // If the settings failed to load, the poll is skipped, but the frequency is still
                // read from the returned settings.
                if (settings.Success) PollHelper.PerformPoll(cs, settings, jobTimeoutSeconds);
                string frequency = settings.GetSettingValue(JobMGR.SystemSettings.ImportServicePollFrequency);
                if (UtilsHelper.IsPositiveNumeric(frequency))
                {
                    pollFrequencyMinutes = Convert.ToInt32(frequency);
                }
            }
            catch (Exception ex)
            {
                TraceHelper.TraceMsg(UtilsHelper.GetLongTimeString() + " Error PerformingPoll: " + ex.Message);
            }
            TraceHelper.TraceMsg(UtilsHelper.GetLongTimeString() + " Next Poll in " + pollFrequencyMinutes + " minutes");
            // For example, a setting of 5 gives 5 * 60000 = 300000 ms before the next poll.
            _timer.Interval = pollFrequencyMinutes * 60000;
            _timer.Start();
        }
    }
}
