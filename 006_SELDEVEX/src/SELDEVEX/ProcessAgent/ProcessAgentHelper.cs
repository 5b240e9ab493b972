/*
 * Holds the status and type codes shared across the process agent, plus one method that records
 * the agent's current state and last contact time in the ProcessAgentStatus table.
 */
using System;

namespace SELDEVEX.ProcessAgent
{
    public class ProcessAgentHelper
    {
        /// <summary>
        /// ImportHandler and MessageCreator are aliases with the same values as Import and Email,
        /// so either name can be used.
        /// </summary>
        public enum ProcessAgentTaskEventTypeID { Import = 1, Script = 2, Email = 3, SMS = 4, ImportHandler = Import, MessageCreator = Email }
        public enum ProcessAgentTaskQueueStatusID { Queued = 1, Processing = 2 }
        public enum ProcessAgentTaskHistoryStatusID { Failed = 1, Successful = 2, Cancelled = 3 }
        public enum ProcessAgentStatusTypeID { Stopped = 1, Running = 2 }

        /// <summary>
        /// Always writes the status row with ID 1, stamping the current time, so the table holds a
        /// single row for the agent. The SELECT tells UpdateTable which table the object maps to.
        /// </summary>
        public static void UpdateProcessAgentStatus(ProcessAgentStatusTypeID ProcessAgentStatusTypeID, string Message)
        {
            string CommandText = "SELECT * FROM ProcessAgentStatus";

            DataHelperProcessAgent dataHelper = new DataHelperProcessAgent();
            dataHelper.SQLQuery = CommandText;

            ProcessAgentStatusView processAgentStatus = new ProcessAgentStatusView();
            processAgentStatus.ProcessAgentStatusID = 1;
            processAgentStatus.ProcessAgentStatusTypeID = (int)ProcessAgentStatusTypeID;
            processAgentStatus.Message = Message;
            processAgentStatus.LastContactTime = DateTime.Now;

            dataHelper.UpdateTable(processAgentStatus, "ProcessAgentStatusID");
        }
    }
}
