/*
 * Creates outgoing email records, builds mailto links and sends stored emails over SMTP.
 * CreateEmail and CreateEmailMessageCreator each write a Pending row to the Email table and return
 * its new id, through DataHelper and DataHelperProcessAgent respectively. SetEmailConfiguration
 * copies the EmailSetting record into the static SMTPServer properties, and SendEmail reads its
 * server settings from those properties, so configuration must be loaded before a send. SendEmail
 * loads one Email row by id and delivers it as an HTML message.
 */
using System;
using System.Linq;
using System.Text;
using System.Net.Mail;
using System.Net;
using System.Data;
using SELDEVEX.ProcessAgent;

namespace SELDEVEX
{
    /// <summary>
    /// Class library for email methods
    /// </summary>
    public class Email
    {
        #region New User

        /// <summary>
        /// Create profile email. This email has the account activation link
        /// </summary>
        /// <param name="Forenames"></param>
        /// <param name="ToAddress"></param>
        /// <param name="Subject"></param>
        /// <param name="Body"></param>
        /// <returns></returns>
        public static int CreateEmail(String Forenames, String ToAddress, String Subject, String Body)
        {
            // An empty or null address creates no record and returns 0, so callers must treat 0 as
            // nothing queued.
            if (String.IsNullOrEmpty(ToAddress))
            {
                return 0;
            }

            EmailView email = new EmailView();
            email.ToAddress = ToAddress;
            // The subject is prefixed with the product name, so "Welcome" becomes the product name
            // followed by ": Welcome".
            email.Subject = GlobalSetting.ProductName + ": " + Subject;

            // The body is HTML: with Forenames "A" and Body "B" the result is "Hi A,
            // <br/><br/>B<br/><br/>Regards,<br/>" followed by the product name; Body is appended
            // as given, so it may already hold markup.
            StringBuilder sb = new StringBuilder();
            sb.Append("Hi ");
            sb.Append(Forenames);
            sb.Append(", <br/><br/>");
            sb.Append(Body);
            sb.Append("<br/><br/>Regards,<br/>");
            sb.Append(GlobalSetting.ProductName);
            

            email.Body = sb.ToString();
            // New records start Pending, stored as the numeric value of the enum below.
            email.EmailStatusID = (int)EmailStatusID.Pending;

            // WHERE 1 = 0 returns no rows, only the Email table's column layout; the new record is
            // then written with EmailID named as the key column.
            DataHelper dataHelper = new DataHelper{SQLQuery = "SELECT * FROM Email WHERE 1 = 0"};
            
            dataHelper.UpdateTable(email, "EmailID");

            // NewRecordID is read only after UpdateTable has run and is cast to int for the
            // caller.
            return (int)dataHelper.NewRecordID;
        }

        /// <summary>
        /// Create Email used in the message creator
        /// </summary>
        /// <param name="ToAddress"></param>
        /// <param name="Subject"></param>
        /// <param name="Body"></param>
        /// <returns></returns>
        public static int CreateEmailMessageCreator(String ToAddress, String Subject, String Body)
        {
            // Same empty-address rule as CreateEmail: returns 0 and writes nothing.
            if (String.IsNullOrEmpty(ToAddress))
            {
                return 0;
            }

            EmailView email = new EmailView();
            email.ToAddress = ToAddress;
            // Unlike CreateEmail, subject and body are stored exactly as given, with no greeting,
            // sign-off or product prefix.
            email.Subject = Subject;
            email.Body = Body;
            email.EmailStatusID = (int)EmailStatusID.Pending;

            DataHelperProcessAgent dataHelper = new DataHelperProcessAgent { SQLQuery = "SELECT * FROM Email WHERE 1 = 0" };

            dataHelper.UpdateTable(email, "EmailID");

            return (int)dataHelper.NewRecordID;
        }

        /// <summary>
        /// Send Email
        /// </summary>
        /// <param name="EmailID"></param>
        /// <param name="SMTPServer"></param>
        public static void SendEmail(int EmailID, SMTPServer SMTPServer)
        {
            // The email is read back from the database by id, so it must have been created first,
            // for example by one of the methods above.
            DataHelperProcessAgent dataHelper = new DataHelperProcessAgent { SQLQuery = "SELECT * FROM Email WHERE EmailID = @EmailID" };
            dataHelper.AddParameter("EmailID", EmailID, SqlDbType.Int);
            EmailView email = dataHelper.CreateRecord<EmailView>();

            MailMessage mail = new MailMessage();

            //Set Email
            mail.From = new MailAddress(SELDEVEX.SMTPServer.FromAddress);
            mail.To.Add(email.ToAddress);
            mail.Subject = email.Subject;
            mail.Body = email.Body;
            // Stored bodies contain <br/> markup, so the message is sent as HTML.
            mail.IsBodyHtml = true;

            //Set SMTP
            SmtpClient client = new SmtpClient();
            // Server settings come from the static SMTPServer properties filled by
            // SetEmailConfiguration; if that has not run, the strings are still null.
            client.Host = SELDEVEX.SMTPServer.ServerName;            
            client.DeliveryMethod = SmtpDeliveryMethod.Network;
            // A null or non-positive port leaves SmtpClient on its default port.
            if (SELDEVEX.SMTPServer.Port != null && SELDEVEX.SMTPServer.Port > 0)
            {
                client.Port = (int)SELDEVEX.SMTPServer.Port;
            }

            //Authenticate Server
            if (!String.IsNullOrEmpty(SELDEVEX.SMTPServer.Username))
            {
                // Credentials are set only when a username is configured; the stored password goes
                // through Security.DecrytPassword before use.
                client.Credentials = new System.Net.NetworkCredential(SELDEVEX.SMTPServer.Username, SELDEVEX.Security.DecrytPassword(SELDEVEX.SMTPServer.Password));
            }

            if (SELDEVEX.SMTPServer.EnableSSL != null)
            {
                // A null EnableSSL leaves the client's own SSL setting in place.
                client.EnableSsl = (bool)SELDEVEX.SMTPServer.EnableSSL;
            }

            //Send email
            client.Send(mail);
        }

        /// <summary>
        /// Get email configuration details from the database and set within class library
        /// </summary>
        public static void SetEmailConfiguration()
        {
            DataHelperProcessAgent dataHelper = new DataHelperProcessAgent { SQLQuery = "SELECT * FROM EmailSetting" };
            // Only the record returned by CreateRecord is used, and every SMTPServer property is
            // overwritten on each call.
            EmailSettingView emailSettingView = dataHelper.CreateRecord<EmailSettingView>();
            
            SMTPServer.Enabled = emailSettingView.Enabled;
            SMTPServer.ServerName = emailSettingView.ExchangeServer;
            SMTPServer.Username = emailSettingView.UserName;
            SMTPServer.Password = emailSettingView.Password; //Leave password encrypted
            SMTPServer.FromAddress = emailSettingView.FromAddress;
            SMTPServer.Port = emailSettingView.Port;
            SMTPServer.EnableSSL = emailSettingView.EnableSSL;
        }


        public static String MailTo(String Forenames, String ToAddress, String Subject, String Body)
        {
            // %0D%0A is a URL-encoded carriage return and line feed; it is used twice to leave a
            // blank line after the greeting.
            String breakCharacter = "%0D%0A"; //ASCII break character

            // ToAddress is inserted unescaped, while Subject, Forenames and Body are escaped, e.g.
            // Subject "Hi there" becomes Subject=Hi%20there; a null Forenames yields "Hi%20,", and
            // a null Subject or Body makes Uri.EscapeDataString throw ArgumentNullException.
            String Link = "mailTo:" +
                ToAddress + //To address

                "?Subject=" +
                Uri.EscapeDataString(Subject) + //Subject

                "&Body=" + "Hi%20" +
                (Forenames != null ? Uri.EscapeDataString(Forenames.Trim()) : string.Empty) + //Forename,
                ","+
                breakCharacter +
                breakCharacter +
                Uri.EscapeDataString(Body); //Body text            

            return Link;
        }
        #endregion

        #region Email Enumerator
        /// <summary>
        /// Email status identifiers
        /// </summary>
        public enum EmailStatusID
        {
            /// <summary>
            /// These numbers are what is stored as EmailStatusID on Email records; both create
            /// methods use Pending (1).
            /// </summary>
            Pending = 1,
            Queuing = 2,
            SentSuccessful = 3,
            SentFailed = 4
        }

        #endregion
    }
}
