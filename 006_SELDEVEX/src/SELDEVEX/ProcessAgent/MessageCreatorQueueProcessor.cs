/*
 * Loads a message-creator record chosen by the current event's foreign key, runs the SQL stored on
 * it, and turns the returned rows into email messages, one email per group of rows that share a
 * grouping column value. The constructor loads the record and marks the task Successful.
 * PreProcess then validates the record and loads and checks the data; each failed step sets
 * ErrorMessage and a Failed status and stops the later steps. Process reads the website root URL
 * and calls GenerateEmails. GenerateEmails needs the EmailDataTable that PreProcess loads. It
 * walks a sorted, filtered view of that table, fills placeholders through ReplaceText, and
 * collects the created message IDs in Messages.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Data.SqlClient;
using System.Diagnostics;
using System.Linq;
using System.ServiceProcess;
using System.Web.UI;

namespace SELDEVEX.ProcessAgent
{
    #region MessageCreatorQueueProcessor Class
    /// <summary>
    /// This will generate Emails from the Message Creator SQL
    /// </summary>
    class MessageCreatorQueueProcessor : BaseQueueEventProcessor
    {
        #region Variables
        ///<summary>
        ///Stores the Current Message Creator
        ///</summary>
        private MessageCreatorView CurrentlyProcessedMessageCreator
        {
            // Set once from the database in InitialiseImportVariables. GenerateEmails later strips
            // '@' from its grouping and order column fields in place, so any later read sees the
            // cleaned names.
            get;
            set;
        }
        ///<summary>
        ///Stores the Email Data
        ///</summary>
        private DataTable EmailDataTable
        {
            // Filled only by LoadSourceData and null until then, so CheckDataExist,
            // CheckColumnsExist and GenerateEmails all need a successful load first.
            get;
            set;
        }

        /// <summary>
        /// Lists the Messages that have been created
        /// </summary>
        public List<int> Messages { get; set; }

        ///<summary>
        ///Stores the WebSiteRootURL
        ///</summary>
        private string WebSiteRootURL
        {
            // Filled by GetWebsiteRootURL and substituted for every $WebSiteRootURL$ token in
            // ReplaceText.
            get;
            set;
        }
        #endregion


        #region Constructor
        /// <summary>
        /// Constructor passing in the EventLog (for writing Errors) and the CurrentlyProcessedEvent
        /// </summary>
        /// <param name="EventLog"></param>
        /// <param name="CurrentlyProcessedEvent"></param>
        public MessageCreatorQueueProcessor(EventLog EventLog, ProcessAgentTaskEventView CurrentlyProcessedEvent)
            : base(EventLog, CurrentlyProcessedEvent)
        {
            //Load the Message Creator
            InitialiseImportVariables();
        }
        #endregion


        #region InitialiseImportVariables
        /// <summary>
        /// Initialise the Variables and Loads the Message Creator record
        /// </summary>
        private void InitialiseImportVariables()
        {
            DataHelperProcessAgent dh = new DataHelperProcessAgent();

            // When the helper has no connection string, the application-level one is read through
            // HttpContext.Current, so this path needs a current HTTP context.
            if (string.IsNullOrEmpty(dh.SQLConnectionString))
            {
                dh.SQLConnectionString = System.Web.HttpContext.Current.Application["DatabaseConnectionString"].ToString();
            }
            dh.SQLQuery = "SELECT * FROM MessageCreator WHERE MessageCreatorID = @MessageCreatorID";
            // The event's EventForeignKeyID is the MessageCreatorID of the record to load.
            dh.AddParameter("MessageCreatorID", CurrentlyProcessedEvent.EventForeignKeyID, SqlDbType.Int);
            this.CurrentlyProcessedMessageCreator = dh.CreateRecord<MessageCreatorView>();

            //If we get through here set status to successful, if
            //problem occurs it will get set to failed inside function
            this.CurrentlyProcessedTaskStatusID = ProcessAgentHelper.ProcessAgentTaskHistoryStatusID.Successful;
        }
        #endregion


        #region PreProcess
        /// <summary>
        /// Checks the source data is usable
        /// </summary>
        public override void PreProcess()
        {
            // The checks run in a fixed order and each returns false after recording its error, so
            // no data is loaded when a required field is blank, and columns are never checked
            // against an empty or failed result.
            if (!CheckForBlanks())
            {
                return;
            }
            if (!LoadSourceData())
            {
                return;
            }
            if (!CheckDataExist())
            {
                return;
            }
            CheckColumnsExist();
        }
        #endregion

        /// <summary>
        /// Load Source Data from SQL
        /// </summary>
        private bool LoadSourceData()
        {
            #region Load SQL Data
            // Any exception from running the stored SQL is caught here and recorded with its
            // message and stack trace, so the task fails rather than the exception propagating.
            try
            {
                //Load the Source Data
                DataHelperProcessAgent dh = new DataHelperProcessAgent();

                if (string.IsNullOrEmpty(dh.SQLConnectionString))
                {
                    dh.SQLConnectionString = System.Web.HttpContext.Current.Application["DatabaseConnectionString"].ToString();
                }

                //Run the SQL
                dh.SQLQuery = CurrentlyProcessedMessageCreator.SQL;
                //Load any special parameters
                dh.SQLQuery = dh.SQLQuery.Replace("$CurrentAcademicYearCode$", "'" + CodeLibrary.GetCurrentAcademicYearCode() + "'");
                // The $CurrentAcademicYearCode$ token in the stored SQL has already been replaced
                // by the current code wrapped in single quotes, so it acts as a SQL string
                // literal. For example, code X becomes 'X'.
                this.EmailDataTable = dh.CreateDataTable();
                return true;
            }
            catch (Exception ex)
            {
                this.ErrorMessage = "Unable to Load SQL Data.";
                this.ErrorMessage += Environment.NewLine + ex.Message + ex.StackTrace;
                this.CurrentlyProcessedTaskStatusID = ProcessAgentHelper.ProcessAgentTaskHistoryStatusID.Failed;
                return false;
            }
            #endregion
        }

        /// <summary>
        /// An empty result fails the task instead of completing it with no emails.
        /// </summary>
        private bool CheckDataExist()
        {
            //Check if no data to import
            if (EmailDataTable.Rows.Count == 0)
            {
                this.ErrorMessage = "No Data was returned from the SQL.";
                this.CurrentlyProcessedTaskStatusID = ProcessAgentHelper.ProcessAgentTaskHistoryStatusID.Failed;
                return false;
            }
            return true;
        }
        /// <summary>
        /// Only the first blank field found is reported. Header, Body, Footer and the body order
        /// column are not checked here.
        /// </summary>
        private bool CheckForBlanks()
        {
            if (string.IsNullOrEmpty(CurrentlyProcessedMessageCreator.SQL))
            {
                this.ErrorMessage = "The SQL field is blank.";
                this.CurrentlyProcessedTaskStatusID = ProcessAgentHelper.ProcessAgentTaskHistoryStatusID.Failed;
                return false;
            }
            if (string.IsNullOrEmpty(CurrentlyProcessedMessageCreator.ColumnToAddress))
            {
                this.ErrorMessage = "The 'To Address' field is blank.";
                this.CurrentlyProcessedTaskStatusID = ProcessAgentHelper.ProcessAgentTaskHistoryStatusID.Failed;
                return false;
            }
            if (string.IsNullOrEmpty(CurrentlyProcessedMessageCreator.ColumnAggregatorEmail))
            {
                this.ErrorMessage = "The 'Send Email for each' field is blank.";
                this.CurrentlyProcessedTaskStatusID = ProcessAgentHelper.ProcessAgentTaskHistoryStatusID.Failed;
                return false;
            }
            if (string.IsNullOrEmpty(CurrentlyProcessedMessageCreator.Subject))
            {
                this.ErrorMessage = "The 'Subject' field is blank.";
                this.CurrentlyProcessedTaskStatusID = ProcessAgentHelper.ProcessAgentTaskHistoryStatusID.Failed;
                return false;
            }
            return true;
        }

        /// <summary>
        /// Checks that all Columns required within the SQL, actually exist
        /// </summary>
        private bool CheckColumnsExist()
        {
            // The grouping column is always checked, because CheckForBlanks already required it.
            // The body order column is checked only when it is set. ColumnToAddress is left out
            // because it may hold a literal address instead of a column name.
            List<string> LookupSQLColumns = new List<string>();
            LookupSQLColumns.Add(CurrentlyProcessedMessageCreator.ColumnAggregatorEmail);
            LookupSQLColumns.Add(CurrentlyProcessedMessageCreator.ColumnOrderByBody);

            foreach (var LookupSQLColumn in LookupSQLColumns)
            {
                //If LookupSQLColumn is populated, it is mandatory and must reference a column within the SQL
                if (!string.IsNullOrEmpty(LookupSQLColumn))
                {
                    //We remove the '@'
                    string LookupSQLColumnNoAt = LookupSQLColumn.Replace("@", string.Empty);
                    // Every '@' is removed before matching, so both '@Email@' and 'Email' match a
                    // result column named Email.
                    if (!EmailDataTable.Columns.Contains(LookupSQLColumnNoAt))
                    {
                        this.ErrorMessage = "Unable to load column '" + LookupSQLColumnNoAt + "'. The column does not exist within the SQL.";
                        this.CurrentlyProcessedTaskStatusID = ProcessAgentHelper.ProcessAgentTaskHistoryStatusID.Failed;
                        return false;
                    }
                }
            }
            return true;
        }

        #region Process

        /// <summary>
        /// Loads the Website Root URL and generates the Emails
        /// </summary>
        protected override void Process()
        {
            //Load URL
            if (!GetWebsiteRootURL())
            {
                return;
            }
            // The bool result of GenerateEmails is not used here; its failures surface only
            // through ErrorMessage and the task status.
            GenerateEmails();
        }

        private bool GetWebsiteRootURL()
        {
            //Load URL
            try
            {
                DataHelperProcessAgent dh = new DataHelperProcessAgent();
                // The setting's own value is used when it is non-empty; otherwise the setting's
                // default value is used.
                dh.SQLQuery = "SELECT CASE WHEN LEN(SystemSettingValue) > 0 THEN SystemSettingValue ELSE DefaultValue END FROM SystemSetting WHERE SystemSettingName = 'Website Root URL'";
                this.WebSiteRootURL = dh.ExecuteScalar();
                return true;
            }
            catch (Exception ex)
            {
                this.ErrorMessage = "Error Generating WebSiteRootURL." + ex.Message;
                this.CurrentlyProcessedTaskStatusID = ProcessAgentHelper.ProcessAgentTaskHistoryStatusID.Failed;
                return false;
            }
        }

        /// <summary>
        /// Generates the Emails from the SQL
        /// </summary>
        private bool GenerateEmails()
        {
            try
            {
                //Sort by Email Column
                DataView DataTableView = this.EmailDataTable.DefaultView;

                //Remove @
                CurrentlyProcessedMessageCreator.ColumnAggregatorEmail = CurrentlyProcessedMessageCreator.ColumnAggregatorEmail.Replace("@", string.Empty);
                // The '@' characters are stripped on the record itself, so the sort, filter and
                // row lookups below all use plain column names.
                if (!string.IsNullOrEmpty(CurrentlyProcessedMessageCreator.ColumnOrderByBody))
                {
                    CurrentlyProcessedMessageCreator.ColumnOrderByBody = CurrentlyProcessedMessageCreator.ColumnOrderByBody.Replace("@", string.Empty);
                }

                // Sorting by the grouping column puts each group's rows next to each other, which
                // the first and last row detection below depends on. For example, unsorted values
                // B, A, B would give three emails, while sorted A, B, B gives two.
                DataTableView.Sort = CurrentlyProcessedMessageCreator.ColumnAggregatorEmail + " ASC";

                //Remove NULL records
                DataTableView.RowFilter = CurrentlyProcessedMessageCreator.ColumnAggregatorEmail + " IS NOT NULL";

                //Create a new sort
                if (!string.IsNullOrEmpty(CurrentlyProcessedMessageCreator.ColumnOrderByBody))
                {
                    // The body order column is added as a second sort key, so rows stay grouped by
                    // the first key but are ordered within each email. CodeLibrary.NZ receives
                    // OrderBySortType together with "ASC". Rows with a null grouping value were
                    // already filtered out above.
                    DataTableView.Sort += ", " + CurrentlyProcessedMessageCreator.ColumnOrderByBody + " " + CodeLibrary.NZ<string>(CurrentlyProcessedMessageCreator.OrderBySortType, "ASC");
                }

                //Variables
                string EmailTo = string.Empty;
                string Body = string.Empty;
                string EmailSubject = string.Empty;
                DataRowView OldRow = null;
                bool FirstRecord = false;
                bool LastRecord = false;
                // Messages is replaced on each run, so it lists only the emails created by this
                // call.
                Messages = new List<int>();

                // i is the 1-based position of the current row, so DataTableView[i] is the next
                // row and i == Count marks the final row.
                int i = 1;
                foreach (DataRowView row in DataTableView)
                {
                    #region Start of a New Email
                    // A row starts a new email when it is the first row or when its grouping value
                    // differs from the previous row's value, compared as strings.
                    if (i == 1)
                    {
                        FirstRecord = true;
                    }
                    else if (OldRow[CurrentlyProcessedMessageCreator.ColumnAggregatorEmail].ToString() != row[CurrentlyProcessedMessageCreator.ColumnAggregatorEmail].ToString())
                    {
                        FirstRecord = true;
                    }
                    else
                    {
                        FirstRecord = false;
                    }
                    #endregion

                    #region End of an Email
                    // A row closes the email when it is the last row or when the next row has a
                    // different grouping value. For example, the values A, A, B mark row 1 as
                    // first, row 2 as last, and row 3 as both, which gives two emails.
                    if (i == DataTableView.Count)
                    {
                        LastRecord = true;
                    }
                    else if (DataTableView[i][CurrentlyProcessedMessageCreator.ColumnAggregatorEmail].ToString() != row[CurrentlyProcessedMessageCreator.ColumnAggregatorEmail].ToString())
                    {
                        LastRecord = true;
                    }
                    else
                    {
                        LastRecord = false;
                    }
                    #endregion

                    #region Get Email and set Subject and Header
                    if (FirstRecord)
                    {
                        // The body is reset at the start of each group, so text never carries over
                        // into the next recipient's email.
                        Body = string.Empty;

                        //Get the Email
                        //If the To Address names a column within the SQL, the value of that column is used
                        if (this.EmailDataTable.Columns.Contains(CurrentlyProcessedMessageCreator.ColumnToAddress.Replace("@", string.Empty)))
                        {
                            EmailTo = ReplaceText(row[CurrentlyProcessedMessageCreator.ColumnToAddress.Replace("@", string.Empty)].ToString(), row);
                        }
                        else //Otherwise we assume it has been submitted with an email address
                        {
                            EmailTo = CurrentlyProcessedMessageCreator.ColumnToAddress;
                        }

                        // The subject and header are filled from the group's first row only.
                        EmailSubject = ReplaceText(CurrentlyProcessedMessageCreator.Subject, row);
                        Body = Body + ReplaceText(CurrentlyProcessedMessageCreator.Header, row);
                    }
                    #endregion

                    // Each row in the group adds one filled copy of the Body template.
                    Body = Body + ReplaceText(CurrentlyProcessedMessageCreator.Body, row);
                    if (LastRecord)
                    {
                        // The footer is filled from the group's last row. The message is then
                        // created, and its ID is recorded.
                        Body = Body + ReplaceText(CurrentlyProcessedMessageCreator.Footer, row);
                        int NewMessageID = Email.CreateEmailMessageCreator(EmailTo, EmailSubject, Body);
                        this.Messages.Add(NewMessageID);
                    }
                    // The current row is kept so that the next row can be compared against it.
                    OldRow = row;
                    i++;
                }
                return true;
            }
            catch (Exception ex)
            {
                // An exception stops processing of the remaining rows. Messages already created
                // stay, and their IDs remain in Messages.
                this.ErrorMessage = "Error Generating Emails." + ex.Message;
                this.CurrentlyProcessedTaskStatusID = ProcessAgentHelper.ProcessAgentTaskHistoryStatusID.Failed;
                return false;
            }
        }

        private string ReplaceText(string Text, DataRowView row)
        {
            foreach (DataColumn col in this.EmailDataTable.Columns)
            {
                Text = Text.Replace("@" + col.ColumnName + "@", row[col.ColumnName].ToString());
            }
            // If WebSiteRootURL is null, String.Replace removes the token instead of inserting
            // text.
            Text = Text.Replace("$WebSiteRootURL$", this.WebSiteRootURL);
            return Text;
        }
        #endregion
    }
    #endregion
}
