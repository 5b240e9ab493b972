/*
 * Gathers system information for display. The version, server and licence properties are filled in
 * by the caller, and the constructor only guarantees an empty licence list. The methods read live
 * values when called: the session timeout from the session, CPU and memory load from Windows
 * performance counters, and the machine name from the current HTTP context. The counter methods
 * return an error text instead of throwing.
 */
using System;
using System.Collections.Generic;
using System.Web;

namespace SELDEVEX
{
    public class SystemInfoModel
    {
        public string ApplicationVersion { get; set; }
        public string DatabaseVersionWeb { get; set; }
        public string DatabaseVersionWindows { get; set; }
        public string ServerName { get; set; }
        public string DatabaseName { get; set; }
        public string ServerUserName { get; set; }
        public bool ServerUseWindowsAuthentication { get; set; }
        public List<LicenceKey> LicenceKeys { get; set; }

        public SystemInfoModel()
        {
            LicenceKeys = new List<LicenceKey>();
        }
        /// <summary>
        /// Converts the session timeout from milliseconds to whole minutes with integer division:
        /// 1,200,000 gives 20, and 90,000 gives 1. A missing or non-numeric session value makes
        /// int.Parse throw.
        /// </summary>
        public int WebsiteTimeout()
        {
            return int.Parse(SessionHelper.GetSessionValue(SessionHelper.SessionVariable.SessionTimeoutInMilliseconds)) / 60000;
        }

        public string WebsiteCPUUsage()
        {
            try
            {
                System.Diagnostics.PerformanceCounter cpuCounter = new System.Diagnostics.PerformanceCounter("Processor", "% Processor Time", "_Total");
                // A processor-time counter needs two samples, and its first NextValue is 0. So the
                // first read primes it, and the call blocks for one second before the real
                // reading.
                cpuCounter.NextValue();
                System.Threading.Thread.Sleep(1000);
                int value = (int)cpuCounter.NextValue();
                return value.ToString() + "%";
            }
            catch (Exception ex)
            {
                // The failure text is returned in place of the percentage, so callers display it
                // as the value.
                return "Unable to access. Please check permissions" + ex.Message;
            }
        }

        public string WebsiteMemoryUsage()
        {
            try
            {
                System.Diagnostics.PerformanceCounter memoryCounter = new System.Diagnostics.PerformanceCounter("Memory", "% Committed Bytes In Use");
                // Committed-bytes percentage can be read in a single sample, so no priming read or
                // wait is needed, unlike the CPU counter.
                int value = (int)memoryCounter.NextValue();
                return value.ToString() + "%";
            }
            catch (Exception ex)
            {
                return "Unable to access. Please check permissions" + ex.Message;
            }
        }

        /// <summary>
        /// Needs a live HttpContext; outside a web request HttpContext.Current is null.
        /// </summary>
        public string WebsiteServerName()
        {
            return System.Web.HttpContext.Current.Server.MachineName;
        }
    }
}
