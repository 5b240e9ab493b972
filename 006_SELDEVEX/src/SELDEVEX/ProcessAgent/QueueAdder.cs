/*
 * Feeds the work queues. Initialise starts a thread that only sets up a repeating one-minute
 * timer. On each tick, tasks that are ready are added to ProcessAgentTaskQueue, then emails that
 * are ready are added to MessageQueue. Each half catches its own exceptions, logs them to the
 * event log and records them in the agent status, so a failure in one does not stop the other or
 * later ticks.
 */
using System;
using System.Diagnostics;
using System.Threading;
using System.Timers;

namespace SELDEVEX.ProcessAgent
{
    public class QueueAdder
    {
        protected EventLog EventLog { get; set; }

        public QueueAdder(EventLog EventLog)
        {
            this.EventLog = EventLog;
        }

        public void Initialise()
        {
            // The thread ends as soon as the timer is enabled. The ticks themselves are then
            // raised by the timer, not on this thread.
            ThreadStart job = new ThreadStart(StartThread);
            Thread thread = new Thread(job);
            thread.Start();
        }

        private void StartThread()
        {
            System.Timers.Timer myTimer = new System.Timers.Timer();
            myTimer.Elapsed += new ElapsedEventHandler(OnTimedEvent);
            myTimer.Interval = 60000; //Every minute.
            // AutoReset keeps the timer firing every minute whether or not the previous tick has
            // finished, so a pass taking longer than a minute can overlap the next one.
            myTimer.AutoReset = true;
            myTimer.Enabled = true;
        }

        private void OnTimedEvent(object source, ElapsedEventArgs e)
        {
            this.TaskAdder();
            this.EmailAdder();
        }

        /// <summary>
        /// Each row of vProcessAgentTask_ReadyForQueue becomes one new queue entry with status
        /// Queued and the current time as its start time. The ProcessAgentTaskQueue SELECT tells
        /// UpdateTable the target table and columns.
        /// </summary>
        private void TaskAdder()
        {

            try
            {
                DataHelperProcessAgent dataHelper = new DataHelperProcessAgent();
                dataHelper.SQLQuery = "SELECT * FROM vProcessAgentTask_ReadyForQueue";
                var dataTable = dataHelper.CreateList<vProcessAgentTask_ReadyForQueueView>();

                dataHelper.SQLQuery = "SELECT ProcessAgentTaskQueueID, StartTime, ProcessAgentTaskID, ProcessAgentTaskQueueStatusID, CreatedBy, CreatedDate FROM ProcessAgentTaskQueue";
                int counter = 0;
                foreach (var dataRow in dataTable)
                {
                    ProcessAgentTaskQueueView processAgentTaskQueue = new ProcessAgentTaskQueueView();
                    processAgentTaskQueue.ProcessAgentTaskID = dataRow.ProcessAgentTaskID;
                    processAgentTaskQueue.StartTime = DateTime.Now;
                    processAgentTaskQueue.ProcessAgentTaskQueueStatusID = (int)ProcessAgentHelper.ProcessAgentTaskQueueStatusID.Queued; //Queued
                    dataHelper.UpdateTable(processAgentTaskQueue, "ProcessAgentTaskQueueID");
                    counter++;
                }
                // The agent is reported as Running in both outcomes; only the message differs.
                ProcessAgentHelper.UpdateProcessAgentStatus(ProcessAgentHelper.ProcessAgentStatusTypeID.Running, "Running Successfully");
            }
            catch (Exception ex)
            {
                EventLog.WriteEntry(ex.Message + ex.StackTrace, EventLogEntryType.Error);
                ProcessAgentHelper.UpdateProcessAgentStatus(ProcessAgentHelper.ProcessAgentStatusTypeID.Running, "Unexpected Error Occurred while adding Task to Queue: " + ex.Message + ex.StackTrace);
            }
        }

        /// <summary>
        /// Reloads the email configuration and writes an information entry to the event log on
        /// every tick. It then adds one MessageQueue entry of type Email for each row of
        /// vEmail_ReadyForQueue.
        /// </summary>
        private void EmailAdder()
        {
            Email.SetEmailConfiguration();
            EventLog.WriteEntry("Attempting to Add Processes to Queue", EventLogEntryType.Information);
            try
            {
                DataHelperProcessAgent dataHelper = new DataHelperProcessAgent();
                dataHelper.SQLQuery = "SELECT EmailID FROM vEmail_ReadyForQueue";
                var dataTable = dataHelper.CreateList<EmailView>();
                int counter = 0;
                foreach (var dataRow in dataTable)
                {
                    vMessageQueueView MessageQueue = new vMessageQueueView();
                    MessageQueue.MessageForeignKeyID = dataRow.EmailID;
                    MessageQueue.MessageTypeID = (int)Message.MessageTypeID.Email;//Email
                    // The target table query is set inside the loop, after the ready list has been
                    // read with the earlier query.
                    dataHelper.SQLQuery = "SELECT * FROM MessageQueue";
                    dataHelper.UpdateTable(MessageQueue, "MessageQueueID");
                    counter++;
                }
                ProcessAgentHelper.UpdateProcessAgentStatus(ProcessAgentHelper.ProcessAgentStatusTypeID.Running, "Running Successfully");
            }
            catch (Exception ex)
            {
                EventLog.WriteEntry(ex.Message + ex.StackTrace, EventLogEntryType.Error);
                ProcessAgentHelper.UpdateProcessAgentStatus(ProcessAgentHelper.ProcessAgentStatusTypeID.Running, "Unexpected Error Occurred while adding Email to Queue: " + ex.Message + ex.StackTrace);
            }
        }
    }
}
