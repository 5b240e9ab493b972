/*
 * Prepares the process agent at start-up. It builds the agent's own database connection string
 * from app settings into a static property, tests that connection and, only when the test passes,
 * loads the email configuration. IsSuccessful starts true and is cleared by a failed test, so the
 * caller can read it after construction to decide whether to continue. A connection failure is
 * written to the Windows event log with the password masked.
 */
using System;
using System.Configuration;
using System.Diagnostics;
using System.Text;
using System.Text.RegularExpressions;


namespace SELDEVEX.ProcessAgent
{
    public class ProcessAgentStartUp
    {
        /// <summary>
        /// Static, so the value is shared by all code using this class and is rebuilt each time an
        /// instance is constructed.
        /// </summary>
        public static string SQLConnectionString { get; set; }
        private EventLog EventLog { get; set; }

        public ProcessAgentStartUp(EventLog eventLog)
        {
            IsSuccessful = true;
            EventLog = eventLog;
            BuildSQLConnectionString();
            ValidateConnection();
            SetEmailConfiguration();
        }

        public bool IsSuccessful { get; set; }

        private void BuildSQLConnectionString()
        {
            StringBuilder sb = new StringBuilder();
            sb.Append("server=");
            sb.Append(ConfigurationManager.AppSettings["Server"]);
            sb.Append(";Database=");
            sb.Append(ConfigurationManager.AppSettings["Database"]);
            sb.Append(";Connection TimeOut=30");
            // Only the exact setting value "false" selects a SQL login. Any other value, or a
            // missing setting, uses integrated security.
            if (ConfigurationManager.AppSettings["WindowsAuthentication"] == "false")
            {
                sb.Append(";User ID=");
                sb.Append(ConfigurationManager.AppSettings["UserName"]);
                sb.Append(";password=");
                sb.Append(ConfigurationManager.AppSettings["Password"]);
            }
            else
            {
                sb.Append(";Integrated Security=True");
            }
            SQLConnectionString = sb.ToString();
        }

        private void ValidateConnection()
        {
            // The string is built again here before the test, so it is built twice during
            // construction.
            BuildSQLConnectionString();
            DataHelperProcessAgent dataHelper = new DataHelperProcessAgent();
            var outputMessage = dataHelper.ValidateConnection();
            if (outputMessage != "true")
            {
                // The password value is replaced with asterisks before the connection string is
                // written to the event log.
                string maskedConnectionString = Regex.Replace(SQLConnectionString, "password=[^;]*", "password=*****", RegexOptions.IgnoreCase);
                EventLog.WriteEntry("Unable to connection to the database with the supplied datasource parameters: " + maskedConnectionString + "," + outputMessage, EventLogEntryType.Error);
                IsSuccessful = false;
            }
        }

        private void SetEmailConfiguration()
        {
            // Email setup is skipped when the connection test failed.
            if (IsSuccessful)
            {
                Email.SetEmailConfiguration();
            }
        }
    }
}
