/*
 * Builds the email management screens: three email grids, the email settings load and save, a test
 * email, and the email creator grid. CreateGridEmail turns an EmailGridType into a fully
 * configured Grid. It picks the columns, the buttons, the controller action that reloads the grid
 * and the SQL, and then calls InitialiseGrid once every property is set. The settings methods read
 * and write the EmailSetting table through DataHelper, encrypting a supplied password before it is
 * written. The email creator grid wires a Command handler that queues a creator and a PreSave
 * handler that copies an existing creator when a source is chosen.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Web;

namespace SELDEVEX
{
    /// <summary>
    /// Page model for the email screen. The constructor only creates PagePanel, so Grid stays null
    /// until Initialise runs, and EmailSettingView is left for the caller to fill.
    /// </summary>
    public class EmailViewModel
    {
        public Grid Grid { get; set; }
        public PagePanel PagePanel { get; set; }
        public EmailSettingView EmailSettingView { get; set; }
        public EmailViewModel()
        {
            PagePanel = new PagePanel();
        }
        public void Initialise()
        {
            // The page opens on the pending list; the history grids are built separately through
            // CreateGridEmail with another EmailGridType.
            Grid = CreateGridEmail(EmailGridType.Pending);
        }
        /// <summary>
        /// FilterID is only read by the EmailCreatorHistory branch, as the
        /// ProcessAgentTaskHistoryID parameter. It is also copied into HiddenVariables for every
        /// type. For example, 42 gives "42", while a null int? gives an empty string.
        /// </summary>
        public static Grid CreateGridEmail(EmailGridType EmailGridType, int? FilterID = null)
        {
            List<GridColumn> _gridColumns = new List<GridColumn>();

            // Pending and creator-history lists share a column set that shows the status. The
            // sent-history list swaps the status for SentDate, since every row in it has the same
            // status.
            if (EmailGridType == EmailGridType.Pending || EmailGridType == EmailGridType.EmailCreatorHistory)
            {
                _gridColumns.Add(new GridColumn { ColumnID = "ToAddress", ColumnName = "To Address", Width = 2 }); 
                _gridColumns.Add(new GridColumn { ColumnID = "Subject", ColumnName = "Subject", Width = 2 });
                // In both branches the widths add up to 13. Here Body gets 3 instead of 2 because
                // the status column takes only 1, where Sent Date in the other branch takes 2.
                _gridColumns.Add(new GridColumn { ColumnID = "Body", ColumnName = "Message", Width = 3 });
                _gridColumns.Add(new GridColumn { ColumnID = "EmailStatusName", ColumnName = "Status", Width = 1 });
                _gridColumns.Add(new GridColumn { ColumnID = "CreatedBy", ColumnName = "Created By", Width = 1 });
                _gridColumns.Add(new GridColumn { ColumnID = "ProcessAgentTaskTitle", ColumnName = "Email Creator", Width = 2, Tooltip = "If the email was created by an email creator task then the name of the task will show here." });
                _gridColumns.Add(new GridColumn { ColumnID = "CreatedDate", ColumnName = "Created Date", Width = 2 });
                // EmailStatusID is in the column set with zero width, so it takes no share of the
                // layout, unlike the visible Status name column above.
                _gridColumns.Add(new GridColumn { ColumnID = "EmailStatusID", ColumnName = "Status", Width = 0 });
            }
            else
            {
                _gridColumns.Add(new GridColumn { ColumnID = "ToAddress", ColumnName = "To Address", Width = 2 });
                _gridColumns.Add(new GridColumn { ColumnID = "Subject", ColumnName = "Subject", Width = 2 });
                _gridColumns.Add(new GridColumn { ColumnID = "Body", ColumnName = "Message", Width = 2 });
                _gridColumns.Add(new GridColumn { ColumnID = "SentDate", ColumnName = "Sent Date", Width = 2 });
                _gridColumns.Add(new GridColumn { ColumnID = "CreatedBy", ColumnName = "Created By", Width = 1 });
                _gridColumns.Add(new GridColumn { ColumnID = "ProcessAgentTaskTitle", ColumnName = "Email Creator", Width = 2, Tooltip = "If the email was created by an email creator task then the name of the task will show here." });
                _gridColumns.Add(new GridColumn { ColumnID = "CreatedDate", ColumnName = "Created Date", Width = 2 });
            }

            List<GridButton> _gridButtons = new List<GridButton>();

            // Only pending emails get a Delete button; sent history and creator history are
            // view-only apart from the popup.
            if (EmailGridType == EmailGridType.Pending)
            {
                _gridButtons.Add(new GridButton { ButtonType = GridButton.buttonType.Delete, CommandName = "Delete" });
            }

            // Every grid type gets the detail popup. It points at the same view used as
            // AddNewPopUpFile, even though the add-new button is switched off below.
            _gridButtons.Add(new GridButton { ButtonType = GridButton.buttonType.Popup, CommandName = "Popup", URL = "~/Views/Manage/EmailGridDetail.cshtml" });           

            GridSort _gridSort = new GridSort();

            Grid _grid = new Grid();
            _grid.AddNewPopUpFile = "~/Views/Manage/EmailGridDetail.cshtml";
            // HTML is allowed because bodies can contain markup, as the test email's own body does
            // with a line break tag.
            _grid.AllowHTML = true;
            _grid.HasScrollHeader = true;
            _grid.HasAddNewButton = false;
            _grid.HasFilter = true;
            _grid.HasPager = true;
            _grid.HasExportPDFButton = true;
            _grid.HasExportExcelButton = true;
            _grid.IsEditable = false;
            _grid.GridButtonWidth = "1";
            _grid.Title = "Emails";
            _grid.ID = "GridEmail";
            _grid.DataListName = "vEmailView";
            _grid.PrimaryKeyColumn = "EmailID";
            _grid.MethodController = "Manage";
            _grid.HiddenVariables = FilterID.ToString();
            // MethodLoad names the Manage controller action used to reload the grid. The three
            // branches cover every value of EmailGridType.
            if (EmailGridType == EmailGridType.Pending)
            {
                _grid.MethodLoad = "GridEmailPending";
            }
            else if (EmailGridType == EmailGridType.EmailHistory)
            {
                _grid.MethodLoad = "GridEmailHistory";
            }
            else if (EmailGridType == EmailGridType.EmailCreatorHistory)
            {
                _grid.MethodLoad = "GridEmailCreatorEmailHistory";
            }
            // Pending means any status other than 'Sent Successful', so failed emails stay in this
            // list; history is exactly that status, newest sent first. Only the pending grid gets
            // a save query.
            if (EmailGridType == EmailGridType.Pending)
            {
                _grid.SQLQueryLoad = @"SELECT * FROM vEmail WHERE EmailStatusName <> 'Sent Successful'";
                _grid.SQLQuerySave = @"SELECT * FROM Email";
            }
            else if (EmailGridType == EmailGridType.EmailHistory)
            {
                _grid.SQLQueryLoad = @"SELECT * FROM vEmail WHERE EmailStatusName = 'Sent Successful' ORDER BY SentDate DESC";
            }
            else if (EmailGridType == EmailGridType.EmailCreatorHistory)
            {
                // Creator history lists the emails whose EmailID appears as a MessageID in
                // MessageCreatorHistory for one task history run. That run's ID comes from
                // FilterID through the parameter below.
                _grid.SQLQueryLoad = @"SELECT * FROM vEmail WHERE EmailID IN (SELECT MessageID FROM MessageCreatorHistory WHERE ProcessAgentTaskHistoryID = @ProcessAgentTaskHistoryID)";
                _grid.SQLQueryParameters = new List<QueryParameter>() {
                    new QueryParameter { Tag = "ProcessAgentTaskHistoryID", ReplaceValue = FilterID, DataType = SqlDbType.Int }
                };
            }
                        
            _grid.GridColumns = _gridColumns;
            _grid.GridButtons = _gridButtons;
            // InitialiseGrid is called last so it sees the finished columns, buttons and queries,
            // typed to the vEmailView row class.
            _grid.InitialiseGrid<vEmailView>();
            return _grid;
        }
        /// <summary>
        /// Reads the settings by running a SELECT * on EmailSetting and mapping the result into an
        /// EmailSettingView through CreateRecord.
        /// </summary>
        public static EmailSettingView LoadEmailSetting()
        {
            DataHelper _dataHelper = new DataHelper();
            _dataHelper.SQLQuery = "SELECT * FROM EmailSetting";
            return _dataHelper.CreateRecord<EmailSettingView>();
        }
        /// <summary>
        /// The query's column list decides what UpdateTable writes, keyed on EmailSettingID. With a
        /// password, the full row is used and the password is encrypted first. Without one,
        /// Password is left out so the stored value is kept.
        /// </summary>
        public MessageViewer SaveEmailSetting(EmailSettingView EmailSettingView)
        {
            DataHelper dataHelper = new DataHelper();
            dataHelper.SQLQuery = "SELECT * FROM EmailSetting";            
            if (EmailSettingView.Password != null)
            {
                /* If a password has been entered before saving into the database it must be encrypted */
                dataHelper.SQLQuery = "SELECT * FROM EmailSetting";
                // The encryption overwrites the Password on the passed-in view, so after this call
                // the caller's object holds the encrypted text.
                EmailSettingView.Password = Security.EncrytPassword(EmailSettingView.Password);
            }
            else
            {
                dataHelper.SQLQuery = "SELECT Enabled, EmailSettingID, ExchangeServer, UserName, FromAddress, Port, EnableSSL, LastModifiedBy, LastModifiedDate FROM EmailSetting";
            }
            // Database failures are caught and turned into a danger message that carries the
            // exception text; the method reports through its return value rather than throwing.
            MessageViewer MessageViewer = new MessageViewer();
            try
            {                
                dataHelper.UpdateTable(EmailSettingView, "EmailSettingID");
                MessageViewer.MessageText = "Email Settings Saved Successfully";
                MessageViewer.MessageType = SELDEVEX.MessageViewer.messageType.success;
            }
            catch (Exception ex)
            {
                MessageViewer.MessageText = "Email Settings data was not successfully saved: " + ex.Message;
                MessageViewer.MessageType = SELDEVEX.MessageViewer.messageType.danger; ;
            }
            return MessageViewer;
        }
        /// <summary>
        /// Queues a test email to the signed-in user's address taken from the session. Success
        /// means the email was created for the Process Agent to send, not that it was delivered.
        /// </summary>
        public static MessageViewer SendTestEmail()
        {
            EmailView _emailView = new EmailView();
            _emailView.ToAddress = SessionHelper.GetSessionValue(SessionHelper.SessionVariable.UserEmailAddress);
            _emailView.Subject = "Process Agent Test Email";
            _emailView.Body = "This is a test email. <br/> Receipt of this email indicates the the Process Agent is successfully set up to send emails.";

            MessageViewer MessageViewer = new MessageViewer();

            // With no address in the session, no email is created and the method returns the
            // danger message at once.
            if (string.IsNullOrEmpty(_emailView.ToAddress))
            {
                MessageViewer.MessageText = "Test Email was not successfully sent: Your user does not have an email address.";
                MessageViewer.MessageType = SELDEVEX.MessageViewer.messageType.danger;
                return MessageViewer;
            }
            try
            {
                // The sender-side argument is the user's forenames from the session; subject and
                // body are the fixed test text set above.
                Email.CreateEmail(SessionHelper.GetSessionValue(SessionHelper.SessionVariable.UserForenames), _emailView.ToAddress, _emailView.Subject, _emailView.Body);
                MessageViewer.MessageText = "Test Email added successfully for " + SessionHelper.GetSessionValue(SessionHelper.SessionVariable.UserEmailAddress) + ". The Process Agent will process this email.";
                MessageViewer.MessageType = SELDEVEX.MessageViewer.messageType.success;
            }
            catch (Exception ex)
            {
                MessageViewer.MessageText = "Test Email was not successfully sent:" + ex.Message;
                MessageViewer.MessageType = SELDEVEX.MessageViewer.messageType.danger;
            }
            return MessageViewer;
        }        
       
        #region Email Creator Methods

        /// <summary>
        /// Grid of email-type message creators with their schedule state. It allows adding,
        /// editing, deleting, opening the detail page and queuing a creator to run.
        /// </summary>
        public static Grid CreateGridEmailCreator()
        {
            List<GridColumn> _gridColumns = new List<GridColumn>();
             
            /* Names the columns and sets the width for each column */
            _gridColumns.Add(new GridColumn { ColumnID = "MessageCreatorName", ColumnName = "Name", Width = 3 });
            _gridColumns.Add(new GridColumn { ColumnID = "MessageCreatorDescription", ColumnName = "Description", Width = 4 });
            _gridColumns.Add(new GridColumn { ColumnID = "IsScheduled", ColumnName = "Is Scheduled", Width = 1 });
            _gridColumns.Add(new GridColumn { ColumnID = "ScheduleLastRun", ColumnName = "Last Run", Width = 1 });
            _gridColumns.Add(new GridColumn { ColumnID = "ScheduleLastStatus", ColumnName = "Last Status", Width = 1 });
            _gridColumns.Add(new GridColumn { ColumnID = "ScheduleLastErrorMessage", ColumnName = "Last Error", Width = 2 });

            // The zero-width CopyFromMessageCreatorID column carries the copy source that
            // GridEmailCreator_PreSave checks when a new row is saved.
            _gridColumns.Add(new GridColumn { ColumnID = "CopyFromMessageCreatorID", ColumnName = "CopyFromMessageCreatorID", Width = 0 });

            List<GridButton> _gridButtons = new List<GridButton>();

            _gridButtons.Add(new GridButton { ButtonType = GridButton.buttonType.Delete, CommandName = "Delete" } );
            // The link button opens the creator's detail page; the Import command button is
            // handled by GridEmailCreator_Command, which queues the creator.
            _gridButtons.Add(new GridButton { ButtonType = GridButton.buttonType.Link, CommandName = "Link", ButtonClass = "glyphicon-option-horizontal", URL = "Manage/EmailCreatorDetail" });
            _gridButtons.Add(new GridButton { ButtonType = GridButton.buttonType.Command, CommandName = "Import", ButtonClass = "glyphicon glyphicon-play", ToolTip = "Click to add email creator to queue" });

            GridSort _gridSort = new GridSort();

            Grid _grid = new Grid();
            _grid.AddNewPopUpFile = "~/Views/Manage/EmailGridCreatorDetail.cshtml";
            _grid.AddNewDetailsURL = "Manage/EmailCreatorDetail";
            _grid.HasAddNewButton = true;
            _grid.HasFilter = true;
            _grid.HasPager = true;
            _grid.HasExportPDFButton = true;
            _grid.HasExportExcelButton = true;
            _grid.IsEditable = true;
            _grid.GridButtonWidth = "1";
            _grid.Title = "Email Creator";
            _grid.ID = "GridEmailCreator";
            _grid.DataListName = "MessageCreatorView";
            _grid.PrimaryKeyColumn = "MessageCreatorID";
            _grid.MethodController = "Manage";
            _grid.MethodLoad = "GridEmailCreator";
            // Each creator is left-joined to a task event of type 3 whose EventForeignKeyID is the
            // creator ID, then to that task and its latest history run. ROW_NUMBER per task,
            // ordered by StartTime descending, with Record = 1 keeps only the newest run: runs at
            // 09:00 and 10:00 keep 10:00. Left joins keep creators with no task, whose schedule
            // columns come back null. Only MessageTypeID 1 rows are listed.
            _grid.SQLQueryLoad = @"SELECT MC.*, H.StartTime AS ScheduleLastRun, H.ProcessAgentTaskHistoryStatusName AS ScheduleLastStatus, H.ErrorMessage AS ScheduleLastErrorMessage, T.Enabled AS IsScheduled 
                                FROM MessageCreator MC  
                                LEFT JOIN ProcessAgentTaskEvent TE ON MC.MessageCreatorID = TE.EventForeignKeyID AND TE.ProcessAgentTaskEventTypeID = 3
                                LEFT JOIN ProcessAgentTask T ON TE.ProcessAgentTaskID = T.ProcessAgentTaskID
                                LEFT JOIN
                                (SELECT* FROM
                                (SELECT H.*, HS.ProcessAgentTaskHistoryStatusName, ROW_NUMBER() OVER(PARTITION BY ProcessAgentTaskID ORDER BY StartTime DESC) AS Record
                                    FROM ProcessAgentTaskHistory H
                                    INNER JOIN ProcessAgentTaskHistoryStatus HS ON H.ProcessAgentTaskHistoryStatusID = HS.ProcessAgentTaskHistoryStatusID) A
                                    WHERE Record = 1) H ON T.ProcessAgentTaskID = H.ProcessAgentTaskID
                                WHERE MC.MessageTypeID = 1
                                ORDER BY MC.MessageCreatorName";
            _grid.SQLQuerySave = @"SELECT * FROM MessageCreator";
             
            _grid.GridColumns = _gridColumns;
            _grid.GridButtons = _gridButtons;
            // Handlers are attached before InitialiseGrid so they are in place for any command or
            // save the grid handles.
            _grid.Command += GridEmailCreator_Command;
            _grid.PreSave += GridEmailCreator_PreSave;

            _grid.InitialiseGrid<MessageCreatorView>();    

            return _grid;
        }

        /// <summary>
        /// The handler ignores CommandName, so any grid command runs this queueing path. The
        /// outcome message from AddEmailCreatorToQueue is shown on the grid.
        /// </summary>
        private static void GridEmailCreator_Command(Grid grid, baseView row, string CommandName)
        {
            MessageCreatorView _MessageCreator = (MessageCreatorView)row;
            grid.MessageViewer = EmailCreatorDetailViewModel.AddEmailCreatorToQueue(_MessageCreator.MessageCreatorID).MessageViewer;
        }

        /// <summary>
        /// When a copy source is chosen, the source creator is loaded by ID, and the new name and
        /// any non-empty description are laid over it. With an empty description the source's
        /// description is kept. ContinueSave is never changed here.
        /// </summary>
        private static void GridEmailCreator_PreSave(ref Grid grid, baseView row, ref bool ContinueSave)
        {
            MessageCreatorView _MessageCreator = (MessageCreatorView)row;

            if (_MessageCreator.CopyFromMessageCreatorID != null)
            {
                DataHelper _dataHelper = new DataHelper();
                _dataHelper.SQLQuery = @"SELECT * FROM MessageCreator WHERE MessageCreatorID = @CopyFromMessageCreatorID";
                _dataHelper.AddParameter("CopyFromMessageCreatorID", _MessageCreator.CopyFromMessageCreatorID, System.Data.SqlDbType.Int);
                MessageCreatorView _ImportMessageCreatorView = _dataHelper.CreateRecord<MessageCreatorView>();

                _ImportMessageCreatorView.MessageCreatorName = _MessageCreator.MessageCreatorName;

                if (!string.IsNullOrEmpty(_MessageCreator.MessageCreatorDescription))
                {
                    _ImportMessageCreatorView.MessageCreatorDescription = _MessageCreator.MessageCreatorDescription;
                }
                row = _ImportMessageCreatorView;
            }
        }
        /// <summary>
        /// Feeds the copy-from dropdown; aliasing the columns to DataValue and DataText gives the
        /// shape the DropDownList reads. Every MessageCreator is listed, not only email ones.
        /// </summary>
        public static DropDownList LoadDDLCopyFromMessageCreator()
        {
            DropDownList DropDownList = new DropDownList();
            DropDownList.SQLQuery = @"SELECT MessageCreatorID AS DataValue, MessageCreatorName AS DataText FROM MessageCreator";
            return DropDownList;
        }
        #endregion

        #region Private Data

        /// <summary>
        /// Selects the column set, buttons, load action and SQL in CreateGridEmail; Pending is also
        /// the only type with a delete button and a save query.
        /// </summary>
        public enum EmailGridType
        {
            Pending,
            EmailHistory,
            EmailCreatorHistory
        }

        #endregion
    }
}
