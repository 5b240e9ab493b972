/*
 * Builds the detail page for one email-type message creator and serves the actions behind it:
 * loading the creator with its linked process-agent task and schedule, showing its queue and run
 * history, queueing it, validating it and saving it. Initialise reads the record ID from the URL
 * once and reuses it for three queries on the same DataHelper. It then builds the queue and
 * history grids and the side panel. The static methods run on their own, one per request, and each
 * rebuilds what it needs. CreateGridQueue and CreateGridHistory also check the URL record ID, so
 * the same builders give either a single-creator view or a view of every email task.
 */
using System;
using System.Collections.Generic;
using System.Web;
using System.Data;
using System.Web.UI.HtmlControls;

namespace SELDEVEX
{
    public class EmailCreatorDetailViewModel
    {

        public MessageCreatorView EmailCreator { get; set; }

        public ProcessAgentTaskScheduleView ProcessAgentTaskScheduleView { get; set; }

        public ProcessAgentTaskView ProcessAgentTaskView { get; set; }

        public Grid GridQueue { get; set; }

        public Grid GridHistory { get; set; }

        public PagePanel PagePanel { get; set; }

        public MessageViewer MessageViewer { get; set; }


        public void Initialise()
        {
            // The @MessageCreatorID parameter is added only once, here. The two later queries on
            // this DataHelper still refer to it, so it must stay on the helper when SQLQuery is
            // replaced.
            DataHelper dataHelper = new DataHelper();
            dataHelper.SQLQuery = "SELECT * FROM MessageCreator WHERE MessageCreatorID = @MessageCreatorID";
            dataHelper.AddParameter("MessageCreatorID", URLHelper.RecordID(), SqlDbType.Int);
            this.EmailCreator = dataHelper.CreateRecord<MessageCreatorView>();
            this.GridQueue = EmailCreatorDetailViewModel.CreateGridQueue();
            this.GridHistory = EmailCreatorDetailViewModel.CreateGridHistory();

            // Reaches the schedule through task events whose EventForeignKeyID is this creator and
            // whose event type is 3. The task query below uses the same join path, so the schedule
            // and the task come from the same event link.
            dataHelper.SQLQuery = "SELECT S.* FROM ProcessAgentTaskEvent E INNER JOIN MessageCreator MC ON E.EventForeignKeyID = MC.MessageCreatorID INNER JOIN ProcessAgentTask T ON E.ProcessAgentTaskID = T.ProcessAgentTaskID INNER JOIN ProcessAgentTaskSchedule S ON T.ProcessAgentTaskID = S.ProcessAgentTaskID WHERE MC.MessageCreatorID = @MessageCreatorID AND E.ProcessAgentTaskEventTypeID = 3";
            ProcessAgentTaskScheduleView processAgentTaskScheduleView = dataHelper.CreateRecord<ProcessAgentTaskScheduleView>();
            this.ProcessAgentTaskScheduleView = processAgentTaskScheduleView;

            dataHelper.SQLQuery = "SELECT T.* FROM ProcessAgentTaskEvent E INNER JOIN MessageCreator MC ON E.EventForeignKeyID = MC.MessageCreatorID INNER JOIN ProcessAgentTask T ON E.ProcessAgentTaskID = T.ProcessAgentTaskID WHERE MC.MessageCreatorID = @MessageCreatorID AND E.ProcessAgentTaskEventTypeID = 3";
            this.ProcessAgentTaskView = dataHelper.CreateRecord<ProcessAgentTaskView>();

            // Only two page actions are offered, and each one just names a client-side JavaScript
            // function to call on click.
            this.PagePanel = new PagePanel();
            this.PagePanel.PanelPageActions = new List<PagePanelAction>();
            this.PagePanel.PanelPageActions.Add(new PagePanelAction() { Name = "Add To Queue", OnClickJQuery = "AddEmailCreatorToQueue();" });
            this.PagePanel.PanelPageActions.Add(new PagePanelAction() { Name = "Validate", OnClickJQuery = "ValidateEmailCreator();" });

            // This wrapper only carries the grid. The query, URL and key settings live on a
            // separate selector that is built inside PanelRecordSelector().
            PagePanelRecordSelector PanelRecordSelector = new PagePanelRecordSelector();
            PanelRecordSelector.RecordSelectorGrid = this.PanelRecordSelector();
            this.PagePanel.PagePanelRecordSelectors = new List<PagePanelRecordSelector>();
            this.PagePanel.PagePanelRecordSelectors.Add(PanelRecordSelector);
        }


        /// <summary>
        /// The two options come from a constant SQL UNION, not from a table, so the list is always
        /// the fixed pair ASC and DESC.
        /// </summary>
        public static DropDownList LoadDDLOrderBySortType()
        {
            DropDownList newDDL = new DropDownList();
            newDDL.SQLQuery = "SELECT 'ASC' AS DataValue, 'ASC' AS DataText UNION SELECT 'DESC' AS DataValue, 'DESC' AS DataText";
            return newDDL;
        }


        /// <summary>
        /// Lists every message creator by name. Choosing a row goes to Manage/EmailCreatorDetail
        /// with that MessageCreatorID, which becomes the URL record ID that Initialise reads.
        /// </summary>
        public Grid PanelRecordSelector()
        {
            PagePanelRecordSelector recordSelector = new PagePanelRecordSelector();
            recordSelector.SQLQuery = "SELECT MessageCreatorID, MessageCreatorName FROM MessageCreator ORDER BY MessageCreatorName";
            recordSelector.GridColumn = new GridColumn() { ColumnName = "Message Creator", ColumnID = "MessageCreatorName", Width = 9 };
            recordSelector.URL = "Manage/EmailCreatorDetail";
            recordSelector.DataListName = "EmailCreator";
            recordSelector.PrimaryKeyColumn = "MessageCreatorID";
            recordSelector.MethodController = "Manage";
            recordSelector.GenerateGrid<MessageCreatorView>();
            return recordSelector.RecordSelectorGrid;
        }

        /// <summary>
        /// Puts one Queued entry for the creator's task into ProcessAgentTaskQueue, starting now.
        /// It always returns a freshly built queue grid with a success or failure message attached,
        /// so the caller can redraw the queue either way.
        /// </summary>
        public static Grid AddEmailCreatorToQueue(int MessageCreatorID)
        {
            MessageViewer newMessageViewer = new MessageViewer();
            try
            {
                DataHelper dataHelper = new DataHelper();

                // The creator is loaded only to put its name into the success message.
                dataHelper.SQLQuery = "SELECT * FROM MessageCreator WHERE MessageCreatorID = @MessageCreatorID";
                dataHelper.AddParameter("MessageCreatorID", MessageCreatorID, SqlDbType.Int);
                MessageCreatorView currentMessageCreatorView = dataHelper.CreateRecord<MessageCreatorView>();

                ProcessAgentTaskQueueView processAgentTaskQueueView = new ProcessAgentTaskQueueView();

                // Finds the task through the 'Email' event that points at this creator, reusing
                // the @MessageCreatorID parameter added above. If the lookup gives nothing
                // int.Parse can read, the exception goes to the catch block and the failure
                // message is returned.
                dataHelper.SQLQuery = "SELECT ProcessAgentTaskID FROM vProcessAgentTaskEvent WHERE ProcessAgentTaskEventTypeName = 'Email' AND EventForeignKeyID = @MessageCreatorID";
                processAgentTaskQueueView.ProcessAgentTaskID = int.Parse(dataHelper.ExecuteScalar());
                processAgentTaskQueueView.ProcessAgentTaskQueueStatusID = (int)SELDEVEX.ProcessAgent.ProcessAgentHelper.ProcessAgentTaskQueueStatusID.Queued;
                processAgentTaskQueueView.StartTime = DateTime.Now;

                // This SELECT tells UpdateTable which table and columns to write.
                // ProcessAgentTaskQueueID is given as the key column.
                dataHelper.SQLQuery = "SELECT ProcessAgentTaskQueueID, ProcessAgentTaskID, StartTime, ProcessAgentTaskQueueStatusID, CreatedBy, CreatedDate FROM ProcessAgentTaskQueue";
                dataHelper.UpdateTable(processAgentTaskQueueView, "ProcessAgentTaskQueueID");

                newMessageViewer.MessageType = MessageViewer.messageType.success;
                newMessageViewer.MessageText = "The Email Creator '" + currentMessageCreatorView.MessageCreatorName + "' has been successfully added to the queue.";
            }
            catch (Exception ex)
            {
                newMessageViewer.MessageType = MessageViewer.messageType.danger;
                // The exception text is added straight after the fixed sentence, with no space
                // between them.
                newMessageViewer.MessageText = "The Email Creator has not been added to the queue." + ex.Message;
            }

            Grid newGrid = CreateGridQueue();
            newGrid.MessageViewer = newMessageViewer;
            return newGrid;
        }

        /// <summary>
        /// Builds a read-only, unpaged grid of queue entries with a Delete button on each row. The
        /// column widths 4+4+3 plus the button width of 1 add up to 12.
        /// </summary>
        public static Grid CreateGridQueue()
        {
            List<GridColumn> tempGridColumns = new List<GridColumn>();
            tempGridColumns.Add(new GridColumn() { ColumnID = "ProcessAgentTaskTitle", ColumnName = "Email Creator", Width = 4 });
            tempGridColumns.Add(new GridColumn() { ColumnID = "StartTime", ColumnName = "Start Time", Width = 4 });
            tempGridColumns.Add(new GridColumn() { ColumnID = "ProcessAgentTaskQueueStatusName", ColumnName = "Status", Width = 3 });

            List<GridButton> tempGridButtons = new List<GridButton>();
            tempGridButtons.Add(new GridButton() { ButtonType = GridButton.buttonType.Delete, CommandName = "Delete" });
            
            Grid NewGrid = new Grid();
            NewGrid.HasAddNewButton = false;
            NewGrid.HasFilter = true;
            NewGrid.HasPager = false;
            NewGrid.HasExportPDFButton = true;
            NewGrid.HasExportExcelButton = true;
            NewGrid.IsEditable = false;
            NewGrid.GridButtonWidth = "1";
            NewGrid.Title = "Email Creator Queue";
            NewGrid.ID = "GridQueue";
            NewGrid.DataListName = "vProcessAgentTaskQueueView";
            NewGrid.PrimaryKeyColumn = "ProcessAgentTaskQueueID";
            NewGrid.MethodController = "Manage";
            NewGrid.MethodLoad = "GridEmailCreatorQueue";
            
            // When the URL has a record ID, the grid shows only queue entries whose task event
            // points at that creator. With no ID, it shows every queue entry of event type 'Email'
            // from the vProcessAgentTaskQueue view.
            if (!string.IsNullOrEmpty(URLHelper.RecordID())) {

                NewGrid.SQLQueryLoad = "SELECT Q.ProcessAgentTaskQueueID, T.ProcessAgentTaskTitle,Q.StartTime,S.ProcessAgentTaskQueueStatusName FROM ProcessAgentTaskQueue Q INNER JOIN ProcessAgentTask T ON Q.ProcessAgentTaskID = T.ProcessAgentTaskID INNER JOIN ProcessAgentTaskEvent E ON T.ProcessAgentTaskID = E.ProcessAgentTaskID INNER JOIN ProcessAgentTaskQueueStatus S ON Q.ProcessAgentTaskQueueStatusID = S.ProcessAgentTaskQueueStatusID INNER JOIN MessageCreator MC ON E.EventForeignKeyID = MC.MessageCreatorID WHERE MC.MessageCreatorID = @MessageCreatorID";
                NewGrid.SQLQueryParameters = new List<QueryParameter>();
                NewGrid.SQLQueryParameters.Add(new QueryParameter() { Tag = "MessageCreatorID", ReplaceValue = URLHelper.RecordID(), DataType = SqlDbType.Int });
            }
            else {
                NewGrid.SQLQueryLoad = "SELECT * FROM vProcessAgentTaskQueue WHERE ProcessAgentTaskEventTypeName = 'Email'";
            }
            // The load query joins several tables, but saves, such as the Delete button, go to the
            // base ProcessAgentTaskQueue table.
            NewGrid.SQLQuerySave = "SELECT * FROM ProcessAgentTaskQueue";
            NewGrid.GridColumns = tempGridColumns;
            NewGrid.GridButtons = tempGridButtons;
            NewGrid.InitialiseGrid<vProcessAgentTaskQueueView>();
            return NewGrid;
        }


        /// <summary>
        /// Builds a paged, read-only history grid with a "Messages" command button. Widths
        /// 2+2+2+1+1+2+1 plus the button width of 1 add up to 12. Both query branches keep only
        /// runs with status Successful or Failed, newest first.
        /// </summary>
        public static Grid CreateGridHistory()
        {
            List<GridColumn> tempGridColumns = new List<GridColumn>();
            tempGridColumns.Add(new GridColumn() { ColumnID = "ProcessAgentTaskTitle", ColumnName = "Email Creator", Width = 2 });
            tempGridColumns.Add(new GridColumn() { ColumnID = "StartTime", ColumnName = "Start Time", Width = 2 });
            tempGridColumns.Add(new GridColumn() { ColumnID = "EndTime", ColumnName = "End Time", Width = 2 });
            tempGridColumns.Add(new GridColumn() { ColumnID = "Duration", ColumnName = "Duration (mins)", Width = 1 });
            tempGridColumns.Add(new GridColumn() { ColumnID = "ProcessAgentTaskHistoryStatusName", ColumnName = "Status", Width = 1 });
            tempGridColumns.Add(new GridColumn() { ColumnID = "ErrorMessage", ColumnName = "Error Message", Width = 2 });
            tempGridColumns.Add(new GridColumn() { ColumnID = "CountOfMessages", ColumnName = "No. Emails Sent", Width = 1 });
            List<GridButton> tempGridButtons = new List<GridButton>();
            tempGridButtons.Add(new GridButton() { ButtonType = GridButton.buttonType.Command, CommandName = "Messages", ButtonClass = "glyphicon-menu-down", ToolTip = "View messages sent..." });
            // tempGridSort is created but never given to the grid.
            GridSort tempGridSort = new GridSort();

            Grid NewGrid = new Grid();
            NewGrid.HasAddNewButton = false;
            NewGrid.HasFilter = true;
            NewGrid.HasPager = true;
            NewGrid.HasExportPDFButton = true;
            NewGrid.HasExportExcelButton = true;
            NewGrid.IsEditable = false;
            NewGrid.GridButtonWidth = "1";
            NewGrid.Title = "Email Creator History";
            NewGrid.ID = "GridEmailCreatorHistory";
            NewGrid.DataListName = "vProcessAgentTaskHistoryView";
            NewGrid.PrimaryKeyColumn = "ProcessAgentTaskHistoryID";
            NewGrid.MethodController = "Manage";
            NewGrid.MethodLoad = "GridEmailCreatorHistory";
            // The handler is attached before InitialiseGrid runs, so it is already in place when
            // rows are built.
            NewGrid.RowCreating += new GridRowCreatingEventHandler(GridHistory_RowCreating);

            if (!string.IsNullOrEmpty(URLHelper.RecordID()))
            {
                NewGrid.SQLQueryLoad = "SELECT * FROM vProcessAgentTaskHistory WHERE ProcessAgentTaskEventTypeName = 'Email' AND EventForeignKeyID = @MessageCreatorID AND ProcessAgentTaskHistoryStatusName IN ('Successful','Failed') ORDER BY StartTime DESC";
                NewGrid.SQLQueryParameters = new List<QueryParameter>();
                NewGrid.SQLQueryParameters.Add(new QueryParameter() { Tag = "MessageCreatorID", ReplaceValue = URLHelper.RecordID(), DataType = SqlDbType.Int });
            }
            else {
                NewGrid.SQLQueryLoad = "SELECT * FROM vProcessAgentTaskHistory WHERE ProcessAgentTaskEventTypeName = 'Email' AND ProcessAgentTaskHistoryStatusName IN ('Successful','Failed') ORDER BY StartTime DESC";
            }
            NewGrid.GridColumns = tempGridColumns;
            NewGrid.GridButtons = tempGridButtons;
            NewGrid.InitialiseGrid<vProcessAgentTaskHistoryView>();
            return NewGrid;
        }


        /// <summary>
        /// Shows the grid's buttons when the row has a CountOfMessages value and hides them when
        /// that value is null. The visibility flag is set on the grid's shared button list, not on
        /// each row. That is why the else branch must turn the buttons back on, or a row with
        /// messages would keep the hidden state left by an earlier row.
        /// </summary>
        private static void GridHistory_RowCreating(ref Grid grid, ref baseView Row)
        {
            // The cast only works when the grid is built with vProcessAgentTaskHistoryView rows,
            // as CreateGridHistory does.
            vProcessAgentTaskHistoryView processAgentTaskHistoryView = (vProcessAgentTaskHistoryView)Row;
            if (processAgentTaskHistoryView.CountOfMessages == null)
            {
                foreach (GridButton gridButton in grid.GridButtons)
                {
                    gridButton.IsVisible = false;
                }
            }
            else
            {
                foreach (GridButton gridButton in grid.GridButtons)
                {
                    gridButton.IsVisible = true;
                }
            }
        }



        /// <summary>
        /// Writes the posted creator to MessageCreator, matched on MessageCreatorID. On failure,
        /// the returned message holds only the raw exception text.
        /// </summary>
        public static MessageViewer SaveEmailCreatorDetail(MessageCreatorView EmailCreator)
        {
            MessageViewer newMessageViewer = new MessageViewer();
            try
            {
                DataHelper DataHelper = new DataHelper();
                DataHelper.SQLQuery = "SELECT * FROM MessageCreator";
                DataHelper.UpdateTable(EmailCreator, "MessageCreatorID");
                newMessageViewer.MessageType = MessageViewer.messageType.success;
                newMessageViewer.MessageText = "The Email Creator Details have saved successfully";
            }
            catch (Exception ex)
            {
                newMessageViewer.MessageType = MessageViewer.messageType.danger;
                newMessageViewer.MessageText = ex.Message;
            }
            return newMessageViewer;
        }


        /// <summary>
        /// Checks a task without running it. It loads the task's first enabled event in EventOrder
        /// and runs only PreProcess of the queue processor on it. The processor's status then
        /// decides the result: Failed gives a danger message carrying the processor's own
        /// ErrorMessage, and any other status gives a success message.
        /// </summary>
        public static MessageViewer ValidateEmailCreator(int ProcessAgentTaskID)
        {
            DataHelper dataHelper = new DataHelper();
            dataHelper.SQLQuery = "SELECT * FROM ProcessAgentTaskEvent WHERE ProcessAgentTaskID = @ProcessAgentTaskID AND Enabled = 1 ORDER BY EventOrder";
            dataHelper.AddParameter("ProcessAgentTaskID", ProcessAgentTaskID, SqlDbType.Int);
            ProcessAgentTaskEventView processAgentTaskEventView = dataHelper.CreateRecord<ProcessAgentTaskEventView>();

            // The first constructor argument is given as null here. PreProcess is the only step
            // called.
            SELDEVEX.ProcessAgent.MessageCreatorQueueProcessor newMessageCreatorQueueProcessor = new SELDEVEX.ProcessAgent.MessageCreatorQueueProcessor(null, processAgentTaskEventView);
            newMessageCreatorQueueProcessor.PreProcess();

            MessageViewer newMessageViewer = new MessageViewer();
            if (newMessageCreatorQueueProcessor.CurrentlyProcessedTaskStatusID == SELDEVEX.ProcessAgent.ProcessAgentHelper.ProcessAgentTaskHistoryStatusID.Failed) {
                newMessageViewer.MessageType = MessageViewer.messageType.danger;
                newMessageViewer.MessageText = newMessageCreatorQueueProcessor.ErrorMessage;
            }
            else {
                newMessageViewer.MessageType = MessageViewer.messageType.success;
                newMessageViewer.MessageText = "The Email Creator was successfully validated.";
            }
            return newMessageViewer;
        }
        
    }

}
