/*
 * Decides whether an import-service email goes out, and sends it. A job email first builds a body
 * listing the job's ID, name, type and description. CheckIfSendGeneralEmail then filters by
 * ImportServiceEmailSendWhen and fills the subject placeholders. SendEmail chooses the recipient
 * and sends through either Graph or SMTP. Every setting is read from the SystemSettingListDTO
 * passed in with each call. Password-like settings may be stored with an ENCRYPTED: prefix and are
 * decrypted just before use.
 */
using OneGradeImportService.DataMGT;
using QuaroMex;
using System;
using System.Net;
using System.Net.Mail;
using System.Security.Cryptography.X509Certificates;
using ValnoRa;
using static OneGradeImportService.DataMGT.JobMGR;

namespace OneGradeImportService.Helpers
{
    /// <summary>
    /// Sends the service's test, success and error emails when ImportServiceEmailSendWhen asks for
    /// them, by SMTP or, where EmailMethod is OAUTH, through QuaroMex's Graph sender. A failed send
    /// is traced and reported as false, never thrown.
    /// </summary>
    public static class EmailHelper
    {
        /// <summary>
        /// Each member's name is also the text matched against ImportServiceEmailSendWhen and the
        /// text written into {OUTCOME}.
        /// </summary>
        public enum TypeOfEmail
        {
            TEST,
            SUCCESS,
            ERROR,
        }

        /// <summary>
        /// Used only to build the email body. An unset string field prints as empty and an unset
        /// JobID prints as 0.
        /// </summary>
        public class JobDetails
        {
            public int JobID;
            public string JobType;
            public string JobName;
            public string JobDescription;
        }

        /// <summary>
        /// A test email is always sent; others only when ImportServiceEmailSendWhen is ALWAYS or
        /// names the outcome (e.g. ERROR). {ASSEMBLYNAME} and {OUTCOME} in the subject are filled in.
        /// </summary>
        public static bool CheckIfSendGeneralEmail(TypeOfEmail typeOfEmail, string body, string subject, SystemSettingListDTO settingsDTO)
        {
            // The setting is upper-cased so it can be compared with the upper-case enum names
            // regardless of how it was typed.
            string sendWhen = settingsDTO.GetSettingValue(SystemSettings.ImportServiceEmailSendWhen).ToUpper();
            // This uses Contains rather than equality, so a value naming several outcomes matches
            // each of them. For example, 'ERROR' lets ERROR emails through and returns false for
            // SUCCESS, while 'SUCCESS ERROR' lets both through.
            if (typeOfEmail != TypeOfEmail.TEST && sendWhen != "ALWAYS" && !sendWhen.Contains(typeOfEmail.ToString()))
            {
                return false;
            }
            // The subject names the running service instance. With suffix 'B', an assembly name X
            // becomes X_B, the same suffix rule ImportService1 applies to its service name.
            string assemblyName = typeof(ImportService1).Assembly.GetName().Name;
            string serviceSuffix = ConfigHelper.GetServiceSuffixFromFile(AppDomain.CurrentDomain.BaseDirectory);
            if (!string.IsNullOrEmpty(serviceSuffix))
            {
                assemblyName += "_" + serviceSuffix;
            }
            // Replace is case-sensitive, so only the exact upper-case placeholders are filled in.
            subject = subject.Replace("{ASSEMBLYNAME}", assemblyName).Replace("{OUTCOME}", typeOfEmail.ToString());
            return SendEmail(subject, body, settingsDTO);
        }

        /// <summary>
        /// The subject is ImportServiceEmailSubject (or "{ASSEMBLYNAME} - {OUTCOME}" when empty).
        /// </summary>
        public static bool CheckIfSendJobEmail(TypeOfEmail typeOfEmail, string msg, JobDetails jobDetails, SystemSettingListDTO settingsDTO)
        {
            string subject = settingsDTO.GetSettingValue(SystemSettings.ImportServiceEmailSubject);
            if (string.IsNullOrEmpty(subject))
            {
                subject = "{ASSEMBLYNAME} - {OUTCOME}";
            }
            // The message comes first, then each job detail on its own CRLF-separated line, for
            // example "msg\r\nJob ID=7\r\nJob Name=...".
            string body = $"{msg}\r\nJob ID={jobDetails.JobID}\r\nJob Name={jobDetails.JobName}\r\nJob Type={jobDetails.JobType}\r\nJob Description={jobDetails.JobDescription}";
            return CheckIfSendGeneralEmail(typeOfEmail, body, subject, settingsDTO);
        }

        /// <summary>
        /// Returns true only after the provider has accepted the message. Any exception here,
        /// including one from a settings lookup or a decryption, is caught and traced along with
        /// its inner exception's message.
        /// </summary>
        private static bool SendEmail(string subject, string body, SystemSettingListDTO s)
        {
            try
            {
                // The import-service recipient takes priority; the general EmailToAddress is used
                // only when it is empty.
                string to = s.GetSettingValue(SystemSettings.ImportServiceEmailToAddress);
                if (string.IsNullOrEmpty(to))
                {
                    to = s.GetSettingValue(SystemSettings.EmailToAddress);
                }
                if (s.GetSettingValue(SystemSettings.EmailMethod).ToUpper() == "OAUTH")
                {
                    // The async Graph send is waited on synchronously, so a failure comes out as
                    // an exception caught below, and the trace and true are reached only after the
                    // send completes.
                    GetGraphEmailSender(s).SendEmailAsync(s.GetSettingValue(SystemSettings.OAuthEmailSenderAddress), to, subject, body).GetAwaiter().GetResult();
                }
                else
                {
                    // The message and the client are both disposed whether the send completes or
                    // throws.
                    using (MailMessage mail = new MailMessage())
                    using (SmtpClient client = new SmtpClient(s.GetSettingValue(SystemSettings.EmailServer)))
                    {
                        mail.From = new MailAddress(s.GetSettingValue(SystemSettings.EmailSenderAddress), s.GetSettingValue(SystemSettings.EmailSenderFriendlyName));
                        // MailAddressCollection.Add accepts a comma-separated list, so this
                        // setting may hold several addresses.
                        mail.To.Add(to);
                        mail.Subject = subject;
                        mail.Body = body;
                        // The port is set only when the setting is a positive number; otherwise
                        // the client keeps its default port.
                        if (UtilsHelper.IsPositiveNumeric(s.GetSettingValue(SystemSettings.EmailPort)))
                        {
                            client.Port = Convert.ToInt32(s.GetSettingValue(SystemSettings.EmailPort));
                        }
                        client.EnableSsl = IsYes(s.GetSettingValue(SystemSettings.EmailUseSSL));
                        client.UseDefaultCredentials = IsYes(s.GetSettingValue(SystemSettings.EmailUseDefaultCredentials));
                        // Explicit credentials are used only when default credentials are off and
                        // a login user is given. With default credentials on, the client signs in
                        // as the process's Windows identity; with neither, no credentials are
                        // sent.
                        if (!client.UseDefaultCredentials && !string.IsNullOrEmpty(s.GetSettingValue(SystemSettings.EmailLoginUser)))
                        {
                            client.Credentials = new NetworkCredential(s.GetSettingValue(SystemSettings.EmailLoginUser), Plain(s.GetSettingValue(SystemSettings.EmailLoginPassword)));
                        }
                        client.Send(mail);
                    }
                }
                TraceHelper.TraceMsg(UtilsHelper.GetLongTimeString() + "   Email Sent To: " + to + " Subject: " + subject);
                return true;
            }
            catch (Exception ex)
            {
                TraceHelper.TraceMsg(UtilsHelper.GetLongTimeString() + "   Error Sending Email: " + ex.Message + (ex.InnerException == null ? "" : " (" + ex.InnerException.Message + ")"));
                return false;
            }
        }

        /// <summary>
        /// OAuthEmailSecurityType picks the sign-in: SECRET (CertificateSecretCode), PFX (a file at
        /// CertificateLocation), BASE64 (CertificateData) or STORE (thumbprint in CertificateData,
        /// store named by CertificateLocation).
        /// </summary>
        private static GraphEmailSender GetGraphEmailSender(SystemSettingListDTO s)
        {
            string tenantId = s.GetSettingValue(SystemSettings.OAuthEmailTenantId);
            string appId = s.GetSettingValue(SystemSettings.OAuthEmailAppId);
            string password = Plain(s.GetSettingValue(SystemSettings.OAuthEmailCertificatePassword));
            switch (s.GetSettingValue(SystemSettings.OAuthEmailSecurityType).ToUpper())
            {
                case "SECRET":
                    return new GraphEmailSender(new ClientSecretAuthDto(tenantId, appId, Plain(s.GetSettingValue(SystemSettings.OAuthEmailCertificateSecretCode))));
                case "PFX":
                    return new GraphEmailSender(new PfxCertificateAuthDto(tenantId, appId, s.GetSettingValue(SystemSettings.OAuthEmailCertificateLocation), password));
                case "BASE64":
                    return new GraphEmailSender(new PfxBase64AuthDto(tenantId, appId, s.GetSettingValue(SystemSettings.OAuthEmailCertificateData), password));
                // Any other value, including an empty one, uses sign-in with a certificate from
                // the certificate store.
                default:
                    StoreLocation location;
                    // The store location is parsed case-insensitively, so 'currentuser' gives
                    // StoreLocation.CurrentUser; anything that does not parse uses LocalMachine.
                    if (!Enum.TryParse(s.GetSettingValue(SystemSettings.OAuthEmailCertificateLocation), true, out location))
                    {
                        location = StoreLocation.LocalMachine;
                    }
                    return new GraphEmailSender(new StoreCertificateAuthDto(tenantId, appId, s.GetSettingValue(SystemSettings.OAuthEmailCertificateData), location));
            }
        }

        /// <summary>
        /// Accepts YES, Y, TRUE or 1 in any case; every other value, including an empty one, is
        /// false.
        /// </summary>
        private static bool IsYes(string value)
        {
            value = value.ToUpper();
            return value == "YES" || value == "Y" || value == "TRUE" || value == "1";
        }

        /// <summary>
        /// Settings may be stored as "ENCRYPTED:" followed by the Encrypt output.
        /// </summary>
        private static string Plain(string value)
        {
            // The whole value, prefix included, is passed to Decrypt, just as
            // ConfigHelper.GetConnectionString passes the password after cutting off "Password=".
            if (value.ToUpper().StartsWith("ENCRYPTED:"))
            {
                return EncryptDecrypt.Decrypt(value, Utils.GetPassPhrase("PASSPHRASE_PLACEHOLDER"));
            }
            return value;
        }
    }
}
