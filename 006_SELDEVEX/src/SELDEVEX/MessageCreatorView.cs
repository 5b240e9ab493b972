/*
 * Represents a message creator, a SQL-driven email definition, and keeps its process agent task in
 * step through the add, edit and delete hooks. PreAddNew fixes the type to email and can copy
 * content from an existing creator. PostAddNew then writes a disabled task, an event row of the
 * MessageCreator type pointing at this creator, and a schedule with no days set. PostEdit copies
 * the creator name onto that task. PostDelete removes the task and every row hanging off it,
 * reaching it through the event link.
 */
using System;
using System.ComponentModel.DataAnnotations;
using System.Web.Mvc;
using System.Data;

namespace SELDEVEX
{
    public class MessageCreatorView : baseView
    {
        [Required]        
        public int MessageCreatorID { get; set; }
        [StringLength(250), Required]        
        public string MessageCreatorName { get; set; }
        [StringLength(1000)]        
        public string MessageCreatorDescription { get; set; }
        [Required]        
        public int MessageTypeID { get; set; }
        [StringLength(2147483647)]        
        public string SQL { get; set; }  //2147483647 is equivalent to nvarchar(max).
        [StringLength(100)]        
        public string ColumnToAddress { get; set; }
        [StringLength(100)]        
        public string ColumnAggregatorEmail { get; set; }
        [StringLength(1000)]         
        public string Subject { get; set; }       
        /// <summary>
        /// AllowHtml lets MVC model binding accept markup in Header, Body and Footer without
        /// request validation rejecting it.
        /// </summary>
        [StringLength(2147483647), AllowHtml]        
        public string Header { get; set; }        
        [StringLength(100)]        
        public string ColumnOrderByBody { get; set; }
        [StringLength(4)]        
        public string OrderBySortType { get; set; }
        [StringLength(2147483647), AllowHtml]        
        public string Body { get; set; }
        [StringLength(1000), AllowHtml]        
        public string Footer { get; set; }       
        public int? CopyFromMessageCreatorID { get; set; }
        public string CopyFromMessageCreatorName { get; set; }
        public bool IsScheduled { get; set; }
        public DateTime? ScheduleLastRun { get; set; }
        public string ScheduleLastStatus { get; set; }
        public string ScheduleLastErrorMessage { get; set; }

        public override void PreAddNew()
        {
            MessageTypeID = (int)Message.MessageTypeID.Email; //Only email type implemented, don't let user change this value on add.

            // Copies the query, addressing columns, subject, header, body, ordering and footer
            // from the source record. The name and schedule fields keep the values entered for the
            // new record.
            if (CopyFromMessageCreatorID.HasValue)
            {
                DataHelper dataHelper = new DataHelper();
                dataHelper.SQLQuery = "SELECT * FROM MessageCreator WHERE MessageCreatorID = @CopyFromMessageCreatorID";
                dataHelper.AddParameter("CopyFromMessageCreatorID", CopyFromMessageCreatorID, SqlDbType.Int);

                MessageCreatorView messageCreatorView = dataHelper.CreateRecord<MessageCreatorView>();

                SQL = messageCreatorView.SQL;
                ColumnToAddress = messageCreatorView.ColumnToAddress;
                ColumnAggregatorEmail = messageCreatorView.ColumnAggregatorEmail;
                Subject = messageCreatorView.Subject;
                Header = messageCreatorView.Header;
                Body = messageCreatorView.Body;
                ColumnOrderByBody = messageCreatorView.ColumnOrderByBody;
                OrderBySortType = messageCreatorView.OrderBySortType;
                Footer = messageCreatorView.Footer;

                // The source description is used only when the user left their own description
                // null or empty.
                if (string.IsNullOrEmpty(MessageCreatorDescription))
                {
                    MessageCreatorDescription = messageCreatorView.MessageCreatorDescription;
                }
            }
        }

        public override void PostAddNew()
        {
            // Title and description both start as the creator name; PostEdit later overwrites both
            // with the current name.
            ProcessAgentTaskView processAgentTaskView = new ProcessAgentTaskView();
            processAgentTaskView.ProcessAgentTaskTitle = MessageCreatorName;
            processAgentTaskView.ProcessAgentTaskDescription = MessageCreatorName;
            processAgentTaskView.ProcessAgentTaskPriorityID = 3;
            processAgentTaskView.Enabled = false; //New tasks start disabled and are enabled once the associated message creator is complete.

            DataHelper dataHelper = new DataHelper();
            // WHERE 1 = 0 returns no rows but carries the table's columns, which UpdateTable uses
            // when writing the new task row.
            dataHelper.SQLQuery = "SELECT * FROM ProcessAgentTask WHERE 1 = 0";
            dataHelper.UpdateTable(processAgentTaskView, "ProcessAgentTaskID");

            ProcessAgentTaskEventView processAgentTaskEventView = new ProcessAgentTaskEventView();
            // The ID reported in NewRecordID after the task save ties this event to that task.
            // Reading .Value throws InvalidOperationException if no ID was reported.
            processAgentTaskEventView.ProcessAgentTaskID = dataHelper.NewRecordID.Value;
            processAgentTaskEventView.ProcessAgentTaskEventTypeID = (int)SELDEVEX.ProcessAgent.ProcessAgentHelper.ProcessAgentTaskEventTypeID.MessageCreator;
            processAgentTaskEventView.EventForeignKeyID = MessageCreatorID;
            processAgentTaskEventView.Enabled = true;
            processAgentTaskEventView.EventOrder = 1;

            dataHelper.SQLQuery = "SELECT * FROM ProcessAgentTaskEvent WHERE 1 = 0";
            dataHelper.UpdateTable(processAgentTaskEventView, "ProcessAgentTaskEventID");

            // With every day false and TimeOfDay at zero, the schedule starts with no day
            // selected.
            ProcessAgentTaskScheduleView processAgentTaskScheduleView = new ProcessAgentTaskScheduleView();
            processAgentTaskScheduleView.ProcessAgentTaskID = processAgentTaskEventView.ProcessAgentTaskID;
            processAgentTaskScheduleView.Monday = false;
            processAgentTaskScheduleView.Tuesday = false;
            processAgentTaskScheduleView.Wednesday = false;
            processAgentTaskScheduleView.Thursday = false;
            processAgentTaskScheduleView.Friday = false;
            processAgentTaskScheduleView.Saturday = false;
            processAgentTaskScheduleView.Sunday = false;
            processAgentTaskScheduleView.TimeOfDay = new TimeSpan();

            dataHelper.SQLQuery = "SELECT * FROM ProcessAgentTaskSchedule WHERE 1 = 0";
            dataHelper.UpdateTable(processAgentTaskScheduleView, "ProcessAgentTaskScheduleID");
        }

        public override void PostEdit()
        {
            DataHelper dataHelper = new DataHelper();
            // Finds the task through its event row of type 3 whose EventForeignKeyID is this
            // creator, the same link that PostDelete follows.
            dataHelper.SQLQuery = "SELECT * FROM ProcessAgentTask WHERE ProcessAgentTaskID IN (SELECT ProcessAgentTaskID FROM ProcessAgentTaskEvent WHERE ProcessAgentTaskEventTypeID = 3 AND EventForeignKeyID = @MessageCreatorID)";
            dataHelper.AddParameter("MessageCreatorID", MessageCreatorID, SqlDbType.Int);

            ProcessAgentTaskView processAgentTaskView = dataHelper.CreateRecord<ProcessAgentTaskView>();
            // Only the title and description change; Enabled, priority and schedule keep their
            // stored values.
            processAgentTaskView.ProcessAgentTaskTitle = MessageCreatorName;
            processAgentTaskView.ProcessAgentTaskDescription = MessageCreatorName;

            dataHelper.UpdateTable(processAgentTaskView, "ProcessAgentTaskID");
        }

        public override void PostDelete()
        {
            DataHelper dataHelper = new DataHelper();
            dataHelper.SQLQuery = "SELECT * FROM ProcessAgentTaskEvent WHERE ProcessAgentTaskEventTypeID = 3 AND EventForeignKeyID = @MessageCreatorID"; //ProcessAgentTaskEventTypeID = 3 means Message Creator.
            dataHelper.AddParameter("MessageCreatorID", MessageCreatorID, SqlDbType.Int);

            // The event row is read first because its ProcessAgentTaskID drives every later query.
            // The in-memory view still holds that ID after its row is deleted.
            ProcessAgentTaskEventView processAgentTaskEventView = dataHelper.CreateRecord<ProcessAgentTaskEventView>();
            dataHelper.DeleteData(processAgentTaskEventView, "ProcessAgentTaskEventID");

            dataHelper.SQLQuery = "SELECT * FROM ProcessAgentTaskSchedule WHERE ProcessAgentTaskID = @ProcessAgentTaskID";
            dataHelper.AddParameter("ProcessAgentTaskID", processAgentTaskEventView.ProcessAgentTaskID, SqlDbType.Int);

            ProcessAgentTaskScheduleView processAgentTaskScheduleView = dataHelper.CreateRecord<ProcessAgentTaskScheduleView>();
            dataHelper.DeleteData(processAgentTaskScheduleView, "ProcessAgentTaskScheduleID");

            // Message creator history rows are found through the task's history entries. They must
            // therefore be removed before ProcessAgentTaskHistory is cleared, or this subquery
            // would match nothing.
            dataHelper.SQLQuery = "SELECT * FROM MessageCreatorHistory WHERE ProcessAgentTaskHistoryID IN (SELECT ProcessAgentTaskHistoryID FROM ProcessAgentTaskHistory WHERE ProcessAgentTaskID = @ProcessAgentTaskID)";
            dataHelper.AddParameter("ProcessAgentTaskID", processAgentTaskEventView.ProcessAgentTaskID, SqlDbType.Int);
            // Each of these steps loads the task's rows with CreateRecord and then calls
            // DeleteRecords for that type, using its key column.
            dataHelper.CreateRecord<MessageCreatorHistoryView>();
            dataHelper.DeleteRecords<MessageCreatorHistoryView>("MessageCreatorHistoryID");

            dataHelper.SQLQuery = "SELECT * FROM ProcessAgentTaskHistory WHERE ProcessAgentTaskID = @ProcessAgentTaskID";
            dataHelper.AddParameter("ProcessAgentTaskID", processAgentTaskEventView.ProcessAgentTaskID, SqlDbType.Int);
            dataHelper.CreateRecord<ProcessAgentTaskHistoryView>();
            dataHelper.DeleteRecords<ProcessAgentTaskHistoryView>("ProcessAgentTaskHistoryID");

            dataHelper.SQLQuery = "SELECT * FROM ProcessAgentTaskQueue WHERE ProcessAgentTaskID = @ProcessAgentTaskID";
            dataHelper.AddParameter("ProcessAgentTaskID", processAgentTaskEventView.ProcessAgentTaskID, SqlDbType.Int);
            dataHelper.CreateRecord<ProcessAgentTaskQueueView>();
            dataHelper.DeleteRecords<ProcessAgentTaskQueueView>("ProcessAgentTaskQueueID");

            // The task row goes last, after the event, schedule, history and queue rows that carry
            // its ID.
            dataHelper.SQLQuery = "SELECT * FROM ProcessAgentTask WHERE ProcessAgentTaskID = @ProcessAgentTaskID";
            dataHelper.AddParameter("ProcessAgentTaskID", processAgentTaskEventView.ProcessAgentTaskID, SqlDbType.Int);

            ProcessAgentTaskView processAgentTaskView = dataHelper.CreateRecord<ProcessAgentTaskView>();
            dataHelper.DeleteData(processAgentTaskView, "ProcessAgentTaskID");
        }
    }
}
