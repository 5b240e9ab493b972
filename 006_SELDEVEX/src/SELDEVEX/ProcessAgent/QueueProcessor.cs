/*
 * Runs an endless background loop that takes queued process-agent tasks one at a time, runs each
 * task's enabled events and moves the task from the queue to a history table. On each pass,
 * PreProcess claims the waiting task with the highest priority and marks it Processing. Process
 * then runs its events through import or message-creator processors, recording the status, error
 * text and message IDs they report. PostProcess deletes the queue row, writes a history row plus
 * one row per created message, and logs failures to the event log. When nothing is queued, the
 * loop sleeps ten seconds.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Web;
using System.Diagnostics;
using System.Threading;

namespace SELDEVEX.ProcessAgent
{
    public class QueueProcessor
    {
        protected EventLog EventLog { get; set; }

        public QueueProcessor(EventLog EventLog)
        {
            this.EventLog = EventLog;
            new vProcessAgentTaskQueueView();
        }

        /// <summary>
        /// Status and error text carry a task's outcome from Process, or from the exception
        /// handler, into PostProcess.
        /// </summary>
        string ErrorMessage { get; set; }
        ProcessAgentHelper.ProcessAgentTaskHistoryStatusID CurrentlyProcessedTaskStatusID { get; set; }
        protected vProcessAgentTaskQueueView CurrentlyProcessedTask { get; set; }
        /// <summary>
        /// IDs of messages created for the current task; PreProcess resets the list on every pass.
        /// </summary>
        List<int> Messages { get; set; }

        public void Initialise()
        {
            // The loop runs on its own thread, so Initialise returns at once. The thread is a
            // foreground thread by default, so it keeps the process alive.
            Thread ProcessQueueThread = new Thread(ProcessQueue);
            ProcessQueueThread.Start();
        }

        private void ProcessQueue()
        {
            // An exception sets the failed status and error text and, when a task was picked, runs
            // PostProcess so that task is moved to history by this pass.
            while (true)
            {
                try
                {
                    PreProcess();

                    // Null means no waiting task was found on this pass.
                    if (CurrentlyProcessedTask != null)
                    {
                        Process();
                        PostProcess();
                        // Clearing the task keeps a later exception from post-processing a
                        // finished task a second time.
                        CurrentlyProcessedTask = null;
                    }
                    else
                        Thread.Sleep(10000);

                    // The agent status is refreshed on every pass, idle passes included.
                    ProcessAgentHelper.UpdateProcessAgentStatus(ProcessAgentHelper.ProcessAgentStatusTypeID.Running, "Running Successfully");
                }
                catch (Exception ex)
                {
                    // If recording the failure throws as well, the loop waits ten seconds and
                    // tries again.
                    try
                    {
                        CurrentlyProcessedTaskStatusID = ProcessAgentHelper.ProcessAgentTaskHistoryStatusID.Failed;
                        ErrorMessage = ex.Message + ex.StackTrace;
                        if (CurrentlyProcessedTask != null)
                        {
                            PostProcess();
                            CurrentlyProcessedTask = null;
                        }
                        else
                            EventLog.WriteEntry(ErrorMessage, EventLogEntryType.Error);
                        // The status type stays Running; only its text reports the error.
                        ProcessAgentHelper.UpdateProcessAgentStatus(ProcessAgentHelper.ProcessAgentStatusTypeID.Running, "Unexpected Error Occurred: " + ex.Message + ex.StackTrace);
                    }
                    catch (Exception)
                    {
                        Thread.Sleep(10000);
                    }
                }


            }
        }

        #region PreProcess

        protected void PreProcess()
        {
            // A fresh list keeps message IDs from the previous task out of this task's history.
            Messages = new List<int>();

            FindNextTaskToProcess();
        }

        private void FindNextTaskToProcess()
        {
            DataHelperProcessAgent dh = new DataHelperProcessAgent();

            // Takes one waiting row with status 1, choosing the lowest priority ID first and
            // breaking ties by CreatedBy ascending.
            dh.SQLQuery = "" +
                            "SELECT TOP 1 * " +
                            "FROM vProcessAgentTaskQueue " +
                            "WHERE ProcessAgentTaskQueueStatusID = 1 " +
                            "ORDER BY ProcessAgentTaskPriorityID ASC, CreatedBy ASC";

            // Cleared before the query, so an empty queue or a failing query leaves no task
            // selected.
            CurrentlyProcessedTask = null;
            List<vProcessAgentTaskQueueView> TaskToProcessList = dh.CreateList<vProcessAgentTaskQueueView>();

            if (TaskToProcessList.Count > 0)
            {
                CurrentlyProcessedTask = TaskToProcessList[0];
                CurrentlyProcessedTask.ProcessAgentTaskQueueStatusID = (int)ProcessAgentHelper.ProcessAgentTaskQueueStatusID.Processing;
                CurrentlyProcessedTask.StartTime = DateTime.Now;

                // The task is read from the view but written back to the base queue table, keyed
                // on ProcessAgentTaskQueueID, with Processing status and its start time.
                dh.SQLQuery = "SELECT * FROM ProcessAgentTaskQueue";
                dh.UpdateTable(CurrentlyProcessedTask, "ProcessAgentTaskQueueID");
            }
        }

        #endregion

        #region Process

        protected void Process()
        {
            DataHelperProcessAgent dh = new DataHelperProcessAgent();

            // Only enabled events of the task are loaded, in EventOrder.
            dh.SQLQuery = "" +
                        "SELECT * " +
                        "FROM ProcessAgentTaskEvent " +
                        "WHERE ProcessAgentTaskID = @ProcessAgentTaskID " +
                        "AND Enabled = 1 " +
                        "ORDER BY EventOrder";

            dh.AddParameter("ProcessAgentTaskID", CurrentlyProcessedTask.ProcessAgentTaskID, System.Data.SqlDbType.Int);
            List<ProcessAgentTaskEventView> EventList = dh.CreateList<ProcessAgentTaskEventView>();

            if (EventList.Count == 0)
            {
                ErrorMessage = "The Task does not have any enabled Events attached to it.";
                CurrentlyProcessedTaskStatusID = ProcessAgentHelper.ProcessAgentTaskHistoryStatusID.Failed;
                return;
            }


            // Failed is the default, and it stays if none of the events has a handled type.
            ErrorMessage = "The Task does not have any enabled Events of a handled type.";
            CurrentlyProcessedTaskStatusID = ProcessAgentHelper.ProcessAgentTaskHistoryStatusID.Failed;

            foreach (ProcessAgentTaskEventView eventView in EventList)
            {
                if (eventView.ProcessAgentTaskEventTypeID == (int)ProcessAgentHelper.ProcessAgentTaskEventTypeID.ImportHandler) 
                {
                    ImportQueueProcessor ImportProccsor = new ImportQueueProcessor(EventLog, eventView);
                    ImportProccsor.Initialise();

                    ErrorMessage = ImportProccsor.ErrorMessage;
                    // Each handled event overwrites the status and error text, so the last handled
                    // event decides the task's outcome; an earlier failure can be replaced by a
                    // later success.
                    CurrentlyProcessedTaskStatusID = ImportProccsor.CurrentlyProcessedTaskStatusID;
                }
                else if (eventView.ProcessAgentTaskEventTypeID == (int)ProcessAgentHelper.ProcessAgentTaskEventTypeID.MessageCreator)
                {
                    MessageCreatorQueueProcessor MessageCreatorProccsor = new MessageCreatorQueueProcessor(EventLog, eventView);
                    MessageCreatorProccsor.Initialise();

                    ErrorMessage = MessageCreatorProccsor.ErrorMessage;
                    CurrentlyProcessedTaskStatusID = MessageCreatorProccsor.CurrentlyProcessedTaskStatusID;
                    // The list is replaced, not extended, so only the last message creator's IDs
                    // reach the history.
                    Messages = MessageCreatorProccsor.Messages;
                }
            }
        }

        #endregion

        #region PostProcess

        protected void PostProcess()
        {
            // The queue row is removed before the history row is written. A task whose history
            // insert throws is therefore already gone from the queue.
            DeleteQueuedTask();
            AddTaskToQueueHistory();

            if (CurrentlyProcessedTaskStatusID == ProcessAgentHelper.ProcessAgentTaskHistoryStatusID.Failed)
                EventLog.WriteEntry(ErrorMessage, EventLogEntryType.Error);
        }

        private void DeleteQueuedTask()
        {
            DataHelperProcessAgent dh = new DataHelperProcessAgent();

            dh.SQLQuery = "" +
                            "SELECT * " +
                            "FROM ProcessAgentTaskQueue " +
                            "WHERE ProcessAgentTaskQueueID = @ProcessAgentTaskQueueID";

            dh.AddParameter("ProcessAgentTaskQueueID", CurrentlyProcessedTask.ProcessAgentTaskQueueID, System.Data.SqlDbType.Int);
            // The queue row is reloaded by its ID and then deleted by that key.
            vProcessAgentTaskQueueView processAgentTaskQueueRow = dh.CreateRecord<vProcessAgentTaskQueueView>();

            dh.DeleteData(processAgentTaskQueueRow, "ProcessAgentTaskQueueID");
        }

        private void AddTaskToQueueHistory()
        {
            DataHelperProcessAgent dh = new DataHelperProcessAgent();
             
            // WHERE 1=0 returns no rows, only the table's columns, and the new history row is
            // inserted into that shape.
            dh.SQLQuery = "SELECT * FROM ProcessAgentTaskHistory WHERE 1=0";

            ProcessAgentTaskHistoryView processAgentHistoryRow = new ProcessAgentTaskHistoryView();
            processAgentHistoryRow.ProcessAgentTaskID = CurrentlyProcessedTask.ProcessAgentTaskID;
            processAgentHistoryRow.ProcessAgentTaskTitle = CurrentlyProcessedTask.ProcessAgentTaskTitle;
            processAgentHistoryRow.StartTime = CurrentlyProcessedTask.StartTime;
            processAgentHistoryRow.EndTime = DateTime.Now;
            processAgentHistoryRow.ProcessAgentTaskHistoryStatusID = (int)CurrentlyProcessedTaskStatusID;

            // Error text is stored only for failed tasks.
            if (CurrentlyProcessedTaskStatusID == ProcessAgentHelper.ProcessAgentTaskHistoryStatusID.Failed)
                processAgentHistoryRow.ErrorMessage = ErrorMessage;

            dh.UpdateTable(processAgentHistoryRow, "ProcessAgentTaskHistoryID");

            // The identity of the inserted history row links the message rows to it. Value throws
            // if no ID was returned.
            int ProcessAgentTaskHistoryID = dh.NewRecordID.Value;
            MessageHistory(ProcessAgentTaskHistoryID);
        }

        private void MessageHistory(int ProcessAgentTaskHistoryID)
        {
            // One row is written per message ID, in a single call. For example, history 42 with
            // messages 5 and 9 writes rows (42, 5) and (42, 9). Nothing is written when the list
            // is empty.
            if (Messages.Any())
            {
                DataHelperProcessAgent dh = new DataHelperProcessAgent();
                List<MessageCreatorHistoryView> MessageCreatorHistoryList = new List<MessageCreatorHistoryView>();

                foreach (int MessageID in Messages)
                {

                    MessageCreatorHistoryView MessageCreatorHistoryRow = new MessageCreatorHistoryView();
                    MessageCreatorHistoryRow.ProcessAgentTaskHistoryID = ProcessAgentTaskHistoryID;
                    MessageCreatorHistoryRow.MessageID = MessageID;
                    MessageCreatorHistoryList.Add(MessageCreatorHistoryRow);
                }

                dh.SQLQuery = "SELECT * FROM MessageCreatorHistory WHERE 1=0";
                dh.UpdateTable(MessageCreatorHistoryList, "MessageCreatorHistoryID");
            }
        }

        #endregion
    }
}
