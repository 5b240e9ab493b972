using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Linq;
using System.Web;
using System.Text.RegularExpressions;
using System.Threading;
using System.ServiceProcess;
using System.Data.SqlClient;
using System.Net.Mail;
using System.Data;
using System.Web.Mail;

namespace SELDEVEX.ProcessAgent
{
    public class MessageProcessor
    {
        #region Constructors
        /// <summary>
        /// Constructor taking in EventLog
        /// </summary>
        /// <param name="EventLog"></param>
        public MessageProcessor(EventLog EventLog)
        {
            this.EventLog = EventLog;
        }
        #endregion

        #region Initialise
        /// <summary>
        /// Starts the Email Processing Thread
        /// </summary>
        public void Initialise()
        {
            // The loop never ends, so this thread runs for the life of the process.
            Thread EmailThread = new Thread(ProcessMessage);
            EmailThread.Start();
        }

        private void ProcessMessage()
        {
            while (true)
            {
                try
                {
                    DataHelperProcessAgent dh = new DataHelperProcessAgent();

                    List<vMessageQueueView> vMessageQueues = new List<vMessageQueueView>();
                    if (SMTPServer.Enabled)
                    {
                        //Get Messages - Max 20 at a time
                        dh.SQLQuery = "SELECT TOP 20 * FROM vMessageQueue ORDER BY CreatedDate ASC";
                        vMessageQueues = dh.CreateList<vMessageQueueView>();

                        //Process Each Message
                        foreach (var vMessageQueue in vMessageQueues)
                        {
                            //Determine Message Type
                            if (vMessageQueue.MessageTypeID == (int)Message.MessageTypeID.Email) //Email
                            {
                                this.CurrentlyProcessedEmailID = vMessageQueue.MessageForeignKeyID;
                                ProcessEmail();
                            }
                        }
                    }
                    //If No Enabled SMTPServer or no emails found
                    if (!SMTPServer.Enabled || vMessageQueues.Count == 0)
                    {
                        //Sleep for 10 seconds to avoid a high Processor
                        Thread.Sleep(10000); //10 Seconds
                    }
                    //SELDEVEX-934 - If a set number of emails fail, then we should pause the process and check back later. 
                    if (this.CountOfFailedEmails > 2)
                    {
                        Thread.Sleep(600000); //10 Minutes
                    }
                }
                catch (Exception ex)
                {
                    try
                    {
                        //Capture the entire General Exception, centralise error reporting.
                        string Message = ex.Message + ex.StackTrace;

                        //Write to Event Viewer
                        EventLog.WriteEntry(Message, EventLogEntryType.Information);

                        //Update the Process Agent Status with the error
                        ProcessAgentHelper.UpdateProcessAgentStatus(ProcessAgentHelper.ProcessAgentStatusTypeID.Running, "Unexpected Error Occurred while procesing message: " + ex.Message + ex.StackTrace);
                    }
                    catch (Exception)
                    {
                        Thread.Sleep(10000);
                    }
                }
            }
        }
        #endregion

        #region ProcessEmail

        /// <summary>
        /// Processes the Email
        /// </summary>
        private void ProcessEmail()
        {
            try
            {
                //Create the SMTP Client
                SMTPServer cSMTPServer = new SMTPServer();

                //Try to Send Email
                Email.SendEmail(CurrentlyProcessedEmailID, cSMTPServer);
                // A success resets the run of consecutive failures that drives the pause.
                CountOfFailedEmails = 0;
                //Set value of Email Status
                SetEmailStatus(Email.EmailStatusID.SentSuccessful, string.Empty);

            }
            catch (Exception ex)
            {
                //Capture the entire General Exception, centralise error reporting.
                string Message = ex.Message + ex.StackTrace;

                //Write to Event Viewer
                EventLog.WriteEntry(Message, EventLogEntryType.Information);

                //Update the Process Agent Status with the error
                ProcessAgentHelper.UpdateProcessAgentStatus(ProcessAgentHelper.ProcessAgentStatusTypeID.Running, "Unexpected Error Occurred while processing email: " + ex.Message + ex.StackTrace);

                //Set value of Email Status
                SetEmailStatus(Email.EmailStatusID.SentFailed, ex.InnerException != null && ex.InnerException.InnerException != null ? ex.InnerException.InnerException.Message : (ex.InnerException ?? ex).Message);
                CountOfFailedEmails++;
            }
            finally 
            {
                //Remove Email from Queue
                DeleteQueuedEmail();
            }
        }

        /// <summary>
        /// Removes the email from the queue
        /// </summary>
        private void DeleteQueuedEmail()
        {
            DataHelperProcessAgent dh = new DataHelperProcessAgent();
            // The queue row is matched on email ID and type 1, the same type that was processed.
            dh.SQLQuery = "SELECT * FROM MessageQueue WHERE MessageForeignKeyID = @EmailID AND MessageTypeID = @MessageTypeID";
            dh.AddParameter("EmailID", this.CurrentlyProcessedEmailID, SqlDbType.Int);
            dh.AddParameter("MessageTypeID", (int)Message.MessageTypeID.Email, SqlDbType.Int);
            vMessageQueueView vMessageQueue = dh.CreateRecord<vMessageQueueView>();
            dh.DeleteData(vMessageQueue, "MessageQueueID");
        }

        /// <summary>
        /// Sets the value of Email Status
        /// </summary>
        /// <param name="EmailStatus">EmailStatus</param>
        /// <param name="ErrorMessage">ErrorMessage</param>
        private void SetEmailStatus(Email.EmailStatusID EmailStatus, string ErrorMessage)
        {
            DataHelperProcessAgent dh = new DataHelperProcessAgent();
            dh.SQLQuery = "SELECT * FROM Email WHERE EmailID = @EmailID";
            dh.AddParameter("EmailID", this.CurrentlyProcessedEmailID, SqlDbType.Int);
            EmailView EmailRecord = dh.CreateRecord<EmailView>();

            //Set the Email Status
            EmailRecord.EmailStatusID = (int)EmailStatus;

            //Set other details
            if (EmailStatus == Email.EmailStatusID.SentSuccessful)
            {
                // Clearing the error on success removes any message left from an earlier failed
                // attempt.
                EmailRecord.SentDate = DateTime.Now;
                EmailRecord.SentErrorMessage = null;
            }

            else if (EmailStatus == Email.EmailStatusID.SentFailed)
            {
                EmailRecord.SentErrorMessage = ErrorMessage;
            }
            dh.UpdateTable(EmailRecord, "EmailID");
        }
        #endregion

        #region Variables
        protected EventLog EventLog
        {
            get;
            set;
        }

        /// <summary>
        /// Stores the Currently Processed Email ID
        /// </summary>
        private int CurrentlyProcessedEmailID
        {
            get;
            set;
        }

        /// <summary>
        /// Keeps track of how many emails have failed in current batch so we can postpone for a while
        /// </summary>
        private int CountOfFailedEmails
        {
            get;
            set;
        }
        #endregion
    }
}
