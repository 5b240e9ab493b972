/*
 * Serves admin-only pages for queuing one test email or SMS into database queue tables through
 * stored procedures. After a successful insert it posts to the matching background service over
 * HTTP, and it lists recent queue and history rows in grids. Every entry point first runs the
 * session init helper, then checks the system-admin permission, and answers with a redirect, a
 * JSON error model or a JavaScript result depending on whether the caller is a page, an AJAX post
 * or a grid read. Sender, host and port settings are read one value per query from a settings
 * table, with fallbacks. Send outcomes return as JSON view models, and grid reads return a
 * data-source result or an error list.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Diagnostics;
using System.Net.Http;
using System.Net.Mail;
using System.Text.RegularExpressions;
using System.Threading.Tasks;
using System.Web;
using System.Web.Mvc;
using Kendo.Mvc.Extensions;
using Kendo.Mvc.UI;
using BrileDor.BL.Extensions;
using BrileDor.Helpers;
using BrileDor.Models;
using TC.DAL.Utils;

namespace BrileDor.Controllers
{
    public class TestCommsController : Controller
    {
        /// <summary>
        /// Resolved once, from the stack frame of the static initializer, whose declaring type is
        /// this controller. The name passed through ShortenFullNamespace feeds PathGet and
        /// PathPost, which build the path name each action uses for session init and permission
        /// checks.
        /// </summary>
        private static readonly string _ClassName = StringUtils.ShortenFullNamespace((new StackFrame()).GetMethod().DeclaringType.FullName);
        /// <summary>
        /// The single permission tested by all three check helpers, so every action here needs the
        /// same right.
        /// </summary>
        private static readonly OGWPermission.Permission _AdminPermission = OGWPermission.Permission.SystemAdmin;
        /// <summary>
        /// Requires a plus sign, a non-zero first digit, then 7 to 14 more digits, so 8 to 15
        /// digits in all. For example "+447700900123" has 12 digits and matches, while
        /// "07700900123" fails for lack of the plus.
        /// </summary>
        private static readonly Regex EsendexMsisdn = new Regex(@"^\+[1-9]\d{7,14}$", RegexOptions.Compiled);
        private const int GridTake = 200;

        [HttpGet]
        public ActionResult index()
        {
            // The default action has no page of its own and sends users to the email page.
            return RedirectToAction("Email");
        }

        [HttpGet]
        public ActionResult Email()
        {
            string pathName = this.PathGet(_ClassName);
            // The context returned here is what the permission check below inspects, so init must
            // run first.
            HttpContext context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, pathName);
            ActionResult permissionResult = CheckPagePermissions(context, pathName);
            if (permissionResult != null)
            {
                return permissionResult;
            }

            TestCommsEmailViewModel model = new TestCommsEmailViewModel();
            model.FromAddress = "";
            model.Subject = "OneGradePlus test email";
            model.BodyText = "This is a OneGradePlus test email sent from TestComms.";
            // Sender resolution reads settings and throws on a missing, invalid or unsupported
            // configuration. The page still renders, showing "Not configured" and the exception
            // text in place of the address.
            try
            {
                model.FromAddress = ResolveConfiguredEmailSender();
            }
            catch (Exception ex)
            {
                model.FromAddress = "Not configured";
                model.ErrorMsg = ex.Message;
            }

            return View(model);
        }

        [HttpGet]
        public ActionResult Sms()
        {
            // Same init-then-permission sequence as the email page. The SMS page needs no
            // settings, so its model only gets default text.
            string pathName = this.PathGet(_ClassName);
            HttpContext context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, pathName);
            ActionResult permissionResult = CheckPagePermissions(context, pathName);
            if (permissionResult != null)
            {
                return permissionResult;
            }

            TestCommsSmsViewModel model = new TestCommsSmsViewModel();
            model.MessageText = "This is a OneGradePlus SMS test message.";
            return View(model);
        }

        [HttpPost]
        [ValidateAntiForgeryToken]
        public async Task<ActionResult> SendEmail_AjaxPost(string emailAddress, string subject, string bodyText)
        {
            // The AJAX form passes ajaxCall: true and uses PathPost, and a permission failure
            // comes back as a JSON error model rather than a redirect.
            string fqProcName = this.PathPost(_ClassName);
            HttpContext context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, fqProcName, ajaxCall: true);
            BaseViewModel permissionResult = CheckAjaxPermissions(context, fqProcName);
            if (permissionResult != null)
            {
                return Json(permissionResult);
            }

            TestCommsSendResultViewModel result = new TestCommsSendResultViewModel();
            try
            {
                // Inputs are null-coalesced and trimmed before validation, so a whitespace-only
                // subject or body is rejected and only the trimmed values are queued.
                emailAddress = (emailAddress ?? "").Trim();
                subject = (subject ?? "").Trim();
                bodyText = (bodyText ?? "").Trim();
                // Validation failures return early with a BaseViewModel, not the send-result
                // model, carrying IsSuccess false and the same text in ErrorMsg and FriendlyMsg.
                if (!IsValidEmail(emailAddress))
                {
                    return Json(ErrorResult("Enter a valid email address."));
                }

                if (string.IsNullOrWhiteSpace(subject))
                {
                    return Json(ErrorResult("Enter an email subject."));
                }

                if (string.IsNullOrWhiteSpace(bodyText))
                {
                    return Json(ErrorResult("Enter an email body."));
                }

                // The queue insert runs first and its ID is reported whatever the nudge outcome.
                // HTTP failures of the nudge come back as a warning string rather than an
                // exception, so the send still counts as a success.
                long emailId = QueueEmail(emailAddress, subject, bodyText);
                // With ConfigureAwait(false) the rest of the method may run without the request
                // context, so System.Web.HttpContext.Current should not be relied on after this
                // await.
                string nudgeWarning = await NudgeServiceAsync("EmailService").ConfigureAwait(false);

                result.IsSuccess = true;
                result.MessageID = emailId;
                result.NudgeWarning = nudgeWarning;
                result.SuccessMsg = "Queued email " + emailId + " for " + emailAddress + ".";
                if (!string.IsNullOrWhiteSpace(nudgeWarning))
                {
                    result.SuccessMsg += " " + nudgeWarning;
                }
            }
            catch (Exception ex)
            {
                // Any exception from settings reads or the stored procedure lands here, with the
                // raw message in ErrorMsg and a fixed text in FriendlyMsg.
                result.IsSuccess = false;
                result.ErrorMsg = ex.Message;
                result.FriendlyMsg = "Email could not be queued.";
            }

            return Json(result);
        }

        [HttpPost]
        [ValidateAntiForgeryToken]
        public async Task<ActionResult> SendSms_AjaxPost(string toMsisdn, string messageText)
        {
            string fqProcName = this.PathPost(_ClassName);
            HttpContext context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, fqProcName, ajaxCall: true);
            BaseViewModel permissionResult = CheckAjaxPermissions(context, fqProcName);
            if (permissionResult != null)
            {
                return Json(permissionResult);
            }

            TestCommsSendResultViewModel result = new TestCommsSendResultViewModel();
            try
            {
                // Spaces and hyphens are removed before matching, so "+44 7700-900123" becomes
                // "+447700900123". Other separators such as dots or parentheses stay and will fail
                // the pattern.
                toMsisdn = NormaliseMsisdn(toMsisdn);
                messageText = (messageText ?? "").Trim();
                if (!IsValidEsendexMsisdn(toMsisdn))
                {
                    return Json(ErrorResult("Enter an Esendex-compatible number in E.164 format, for example +447700900123."));
                }

                if (string.IsNullOrWhiteSpace(messageText))
                {
                    return Json(ErrorResult("Enter an SMS message."));
                }

                // Same order as the email send: insert first, then nudge, with the nudge warning
                // folded into the success message.
                long smsId = QueueSms(toMsisdn, messageText);
                string nudgeWarning = await NudgeServiceAsync("SmsService").ConfigureAwait(false);

                result.IsSuccess = true;
                result.MessageID = smsId;
                result.NudgeWarning = nudgeWarning;
                result.SuccessMsg = "Queued SMS " + smsId + " for " + toMsisdn + ".";
                if (!string.IsNullOrWhiteSpace(nudgeWarning))
                {
                    result.SuccessMsg += " " + nudgeWarning;
                }
            }
            catch (Exception ex)
            {
                result.IsSuccess = false;
                result.ErrorMsg = ex.Message;
                result.FriendlyMsg = "SMS could not be queued.";
            }

            return Json(result);
        }

        [ValidateAntiForgeryToken]
        public ActionResult EmailQueue_AjaxRead([DataSourceRequest] DataSourceRequest request)
        {
            // The flag picks the live queue table (true) or the history table (false) for the
            // shared email reader.
            return EmailGridRead(request, true);
        }

        [ValidateAntiForgeryToken]
        public ActionResult EmailHistory_AjaxRead([DataSourceRequest] DataSourceRequest request)
        {
            return EmailGridRead(request, false);
        }

        [ValidateAntiForgeryToken]
        public ActionResult SmsQueue_AjaxRead([DataSourceRequest] DataSourceRequest request)
        {
            // The same flag selects the SMS queue or history table for the shared SMS reader.
            return SmsGridRead(request, true);
        }

        [ValidateAntiForgeryToken]
        public ActionResult SmsHistory_AjaxRead([DataSourceRequest] DataSourceRequest request)
        {
            return SmsGridRead(request, false);
        }

        /// <summary>
        /// Checks permission with the List call type, loads up to GridTake rows, then lets
        /// ToDataSourceResult apply the grid request to the in-memory list.
        /// </summary>
        private ActionResult EmailGridRead(DataSourceRequest request, bool queue)
        {
            string fqProcName = this.PathPost(_ClassName);
            HttpContext context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, fqProcName, ajaxCall: true);
            ActionResult permissionResult = CheckGridPermissions(context, fqProcName);
            if (permissionResult != null)
            {
                return permissionResult;
            }

            try
            {
                List<TestCommsEmailGridViewModel> data = ReadEmailRows(queue);
                JsonResult json = Json(data.ToDataSourceResult(request));
                // BodyText and LastError can make the payload large, and the serializer's default
                // length limit would throw. Raising the limit to int.MaxValue avoids that.
                json.MaxJsonLength = int.MaxValue;
                return json;
            }
            catch (Exception ex)
            {
                // Failures come back as a data-source result whose Errors list carries the
                // details, not as an HTTP error status.
                return Json(CreateGridError(fqProcName, "Unable to load email " + (queue ? "queue" : "history") + ".", ex.Message));
            }
        }

        private ActionResult SmsGridRead(DataSourceRequest request, bool queue)
        {
            string fqProcName = this.PathPost(_ClassName);
            HttpContext context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, fqProcName, ajaxCall: true);
            ActionResult permissionResult = CheckGridPermissions(context, fqProcName);
            if (permissionResult != null)
            {
                return permissionResult;
            }

            try
            {
                // Same flow as the email grid, using the SMS row reader and SMS wording in the
                // error text.
                List<TestCommsSmsGridViewModel> data = ReadSmsRows(queue);
                JsonResult json = Json(data.ToDataSourceResult(request));
                json.MaxJsonLength = int.MaxValue;
                return json;
            }
            catch (Exception ex)
            {
                return Json(CreateGridError(fqProcName, "Unable to load SMS " + (queue ? "queue" : "history") + ".", ex.Message));
            }
        }

        /// <summary>
        /// The three checks differ only in call type and response shape. Each returns null when the
        /// user holds the permission, and callers continue only on null.
        /// </summary>
        private ActionResult CheckPagePermissions(HttpContext context, string procName)
        {
            OGWPermission.CallType callType = OGWPermission.CallType.Action;
            if (!SecurityHelper.CheckUserAndPermission(context, this, procName, _AdminPermission))
            {
                // Page requests get a browser redirect to the URL built for the Action call type.
                return Redirect(SecurityHelper.PermissionRedirectURL(this, _AdminPermission, callType));
            }

            return null;
        }

        private BaseViewModel CheckAjaxPermissions(HttpContext context, string procName)
        {
            OGWPermission.CallType callType = OGWPermission.CallType.Ajax;
            if (!SecurityHelper.CheckUserAndPermission(context, this, procName, _AdminPermission))
            {
                // For AJAX calls the permission redirect URL becomes the message text of the error
                // model.
                return ErrorResult(SecurityHelper.PermissionRedirectURL(this, _AdminPermission, callType));
            }

            return null;
        }

        private ActionResult CheckGridPermissions(HttpContext context, string procName)
        {
            OGWPermission.CallType callType = OGWPermission.CallType.List;
            if (!SecurityHelper.CheckUserAndPermission(context, this, procName, _AdminPermission))
            {
                // For grid reads the redirect URL string is returned as the script body of a
                // JavaScriptResult.
                return JavaScript(SecurityHelper.PermissionRedirectURL(this, _AdminPermission, callType));
            }

            return null;
        }

        /// <summary>
        /// Shared failure model for validation and permission errors, with the same text in both
        /// message fields.
        /// </summary>
        private static BaseViewModel ErrorResult(string message)
        {
            return new BaseViewModel
            {
                IsSuccess = false,
                ErrorMsg = message,
                FriendlyMsg = message
            };
        }

        /// <summary>
        /// Each entry is a prefix=value string. For example, the proc name entry is "PROCNAME="
        /// followed by the path built by PathPost.
        /// </summary>
        private static DataSourceResult CreateGridError(string procName, string friendlyMsg, string errorMsg)
        {
            return new DataSourceResult
            {
                Errors = new List<string> {
                    "ERRORTYPE=AJAX",
                    "PROCNAME=" + procName,
                    "FriendlyMsg=" + friendlyMsg,
                    "ERRORMSG=" + errorMsg
                }
            };
        }

        private static bool IsValidEmail(string emailAddress)
        {
            // This check must come first. MailAddress throws ArgumentException, not
            // FormatException, for an empty string, and only FormatException is caught below.
            if (string.IsNullOrWhiteSpace(emailAddress))
            {
                return false;
            }

            try
            {
                MailAddress address = new MailAddress(emailAddress.Trim());
                return string.Equals(address.Address, emailAddress.Trim(), StringComparison.OrdinalIgnoreCase);
            }
            catch (FormatException)
            {
                return false;
            }
        }

        private static string NormaliseMsisdn(string toMsisdn)
        {
            // Only leading and trailing whitespace, inner spaces and hyphens are removed. A null
            // input becomes "" and then fails validation.
            return (toMsisdn ?? "").Trim().Replace(" ", "").Replace("-", "");
        }

        private static bool IsValidEsendexMsisdn(string toMsisdn)
        {
            return !string.IsNullOrWhiteSpace(toMsisdn) && EsendexMsisdn.IsMatch(toMsisdn);
        }

        private string ResolveConfiguredEmailSender()
        {
            int deliveryType;
            // A missing setting yields "1", and a non-numeric value also falls back to 1, so only
            // a parsable number other than 1 or 2 reaches the final throw.
            if (!int.TryParse(GetSystemSettingValue("EmailService.DeliveryType", "1"), out deliveryType))
            {
                deliveryType = 1;
            }

            if (deliveryType == 1)
            {
                string entraUser = GetSystemSettingValue("EmailService.Entra.SendAsUser", "");
                if (IsValidEmail(entraUser))
                {
                    return entraUser;
                }

                throw new InvalidOperationException("EmailService.Entra.SendAsUser is required when EmailService.DeliveryType = 1.");
            }

            if (deliveryType == 2)
            {
                string fromAddress = GetSystemSettingValue("EmailService.Smtp.FromAddress", "");
                if (!IsValidEmail(fromAddress))
                {
                    throw new InvalidOperationException("EmailService.Smtp.FromAddress is required when EmailService.DeliveryType = 2.");
                }

                string fromName = GetSystemSettingValue("EmailService.Smtp.FromName", "");
                if (!string.IsNullOrWhiteSpace(fromName))
                {
                    return fromName.Trim() + " <" + fromAddress + ">";
                }

                return fromAddress;
            }

            throw new InvalidOperationException("Unsupported EmailService.DeliveryType. Expected 1 (Entra) or 2 (SMTP).");
        }

        private long QueueEmail(string toAddress, string subject, string bodyText)
        {
            // Each queue call opens its own connection. The using blocks dispose the reader,
            // command and connection even when the method throws.
            using (SqlConnection cn = new SqlConnection(ConfigHelper.GetConnectionString()))
            using (SqlCommand cmd = new SqlCommand("dbo.sp_EmailQueue", cn))
            {
                cmd.CommandType = CommandType.StoredProcedure;
                cmd.CommandTimeout = ConfigHelper.GetDataSaveTimeoutSeconds();
                cmd.Parameters.Add(new SqlParameter("@FromAddress", SqlDbType.NVarChar, 320) { Value = DBNull.Value });
                cmd.Parameters.Add(new SqlParameter("@FromName", SqlDbType.NVarChar, GridTake) { Value = DBNull.Value });
                cmd.Parameters.Add(new SqlParameter("@ReplyToAddress", SqlDbType.NVarChar, 320) { Value = DBNull.Value });
                cmd.Parameters.Add(new SqlParameter("@Subject", SqlDbType.NVarChar, 255) { Value = subject });
                cmd.Parameters.Add(new SqlParameter("@BodyHtml", SqlDbType.NVarChar, -1) { Value = BuildEmailHtml(bodyText) });
                cmd.Parameters.Add(new SqlParameter("@BodyText", SqlDbType.NVarChar, -1) { Value = bodyText });
                cmd.Parameters.Add(new SqlParameter("@IsHtml", SqlDbType.Bit) { Value = true });
                // Both queue procedures are given priority 3 and a null schedule time.
                cmd.Parameters.Add(new SqlParameter("@Priority", SqlDbType.TinyInt) { Value = 3 });
                cmd.Parameters.Add(new SqlParameter("@ScheduledAtUtc", SqlDbType.DateTime2) { Value = DBNull.Value });
                // The table-valued parameter needs TypeName to match the server table type.
                // DataTable columns are mapped by position, so the column order in
                // BuildEmailRecipients must follow that type.
                cmd.Parameters.Add(new SqlParameter("@Recipients", SqlDbType.Structured) { TypeName = "dbo.EmailRecipientList", Value = BuildEmailRecipients(toAddress) });

                cn.Open();
                using (SqlDataReader rdr = cmd.ExecuteReader())
                {
                    // An empty result leaves no ID to report, so this throws and the caller's
                    // catch marks the send as failed.
                    if (!rdr.Read())
                    {
                        throw new InvalidOperationException("Email queue stored procedure returned no rows.");
                    }

                    // Convert.ToInt64 accepts both int and bigint column values, but a DBNull here
                    // throws InvalidCastException.
                    return Convert.ToInt64(rdr["EmailID"]);
                }
            }
        }

        private static string BuildEmailHtml(string bodyText)
        {
            // The body is HTML-encoded before line breaks are turned into tags, so user text
            // cannot add markup. For example, "a<b\nc" becomes "<p>a&lt;b<br />c</p>".
            string encoded = HttpUtility.HtmlEncode(bodyText ?? "");
            return "<p>" + encoded.Replace("\r\n", "<br />").Replace("\n", "<br />") + "</p>";
        }

        /// <summary>
        /// Builds exactly one recipient row, with Kind 0 and the address reused as display name.
        /// The grid query shows Kind 0 as "To: ", 1 as "Cc: " and any other value as "Bcc: ".
        /// </summary>
        private static DataTable BuildEmailRecipients(string toAddress)
        {
            DataTable table = new DataTable();
            table.Columns.Add("Kind", typeof(byte));
            table.Columns.Add("Address", typeof(string));
            table.Columns.Add("DisplayName", typeof(string));
            // Values are passed in column order: Kind, Address, DisplayName.
            table.Rows.Add((byte)0, toAddress, toAddress);
            return table;
        }

        /// <summary>
        /// Queues one SMS with provider 1, no variables JSON and no schedule, and expects the first
        /// result row to carry SmsID.
        /// </summary>
        private long QueueSms(string toMsisdn, string messageText)
        {
            using (SqlConnection cn = new SqlConnection(ConfigHelper.GetConnectionString()))
            using (SqlCommand cmd = new SqlCommand("dbo.sp_SmsQueue", cn))
            {
                cmd.CommandType = CommandType.StoredProcedure;
                cmd.CommandTimeout = ConfigHelper.GetDataSaveTimeoutSeconds();
                cmd.Parameters.Add(new SqlParameter("@ToMsisdn", SqlDbType.NVarChar, 32) { Value = toMsisdn });
                cmd.Parameters.Add(new SqlParameter("@MessageText", SqlDbType.NVarChar, -1) { Value = messageText });
                cmd.Parameters.Add(new SqlParameter("@VariablesJson", SqlDbType.NVarChar, -1) { Value = DBNull.Value });
                cmd.Parameters.Add(new SqlParameter("@ProviderID", SqlDbType.TinyInt) { Value = 1 });
                cmd.Parameters.Add(new SqlParameter("@Priority", SqlDbType.TinyInt) { Value = 3 });
                cmd.Parameters.Add(new SqlParameter("@ScheduledAtUtc", SqlDbType.DateTime2) { Value = DBNull.Value });

                cn.Open();
                using (SqlDataReader rdr = cmd.ExecuteReader())
                {
                    if (!rdr.Read())
                    {
                        throw new InvalidOperationException("SMS queue stored procedure returned no rows.");
                    }

                    return Convert.ToInt64(rdr["SmsID"]);
                }
            }
        }

        private async Task<string> NudgeServiceAsync(string settingPrefix)
        {
            // These setting reads sit outside the try, so a database error here propagates to the
            // caller's catch rather than becoming a warning.
            string ipAddress = GetSystemSettingValue(settingPrefix + ".IpAddress", "127.0.0.1");
            int port;
            // A missing, non-numeric or out-of-range port (0, negative or above 65535) skips the
            // HTTP call entirely and only produces a warning.
            if (!int.TryParse(GetSystemSettingValue(settingPrefix + ".Port", ""), out port) || port <= 0 || port > 65535)
            {
                return "Message is queued, but " + settingPrefix + ".Port is not configured so the service was not nudged.";
            }

            try
            {
                using (HttpClient http = new HttpClient())
                {
                    // A timeout surfaces as an exception that the catch below turns into a
                    // warning, so the send request waits at most about five seconds on the nudge.
                    http.Timeout = TimeSpan.FromSeconds(5);
                    Uri uri = new Uri("http://" + ipAddress + ":" + port + "/nudge");
                    // The POST has no content and only the status code is examined; the response
                    // body is never read.
                    using (HttpResponseMessage response = await http.PostAsync(uri, null).ConfigureAwait(false))
                    {
                        if (!response.IsSuccessStatusCode)
                        {
                            return "Message is queued, but the service nudge returned HTTP " + (int)response.StatusCode + ".";
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // Covers a bad URI, connection failures and timeouts alike, prefixing the
                // exception message.
                return "Message is queued, but the service nudge failed: " + ex.Message;
            }

            return "";
        }

        /// <summary>
        /// If the stored value is blank after trimming, the SQL uses DefaultValue in its place. If
        /// that is also null, or no row exists, the fallback is returned. For example, a value of "
        /// " with DefaultValue "2" gives "2". TOP (1) has no ORDER BY, so with duplicate names the
        /// row chosen is unspecified. Each call opens a new connection.
        /// </summary>
        private string GetSystemSettingValue(string settingName, string fallbackValue)
        {
            using (SqlConnection cn = new SqlConnection(ConfigHelper.GetConnectionString()))
            using (SqlCommand cmd = new SqlCommand(@"
SELECT TOP (1)
    COALESCE(NULLIF(LTRIM(RTRIM(SystemSettingValue)), ''), DefaultValue) AS SettingValue
FROM dbo.SystemSettingValue
WHERE SystemSettingName = @SettingName;", cn))
            {
                cmd.CommandTimeout = ConfigHelper.GetDataLoadTimeoutSeconds();
                cmd.Parameters.Add(new SqlParameter("@SettingName", SqlDbType.VarChar, 150) { Value = settingName });

                cn.Open();
                object value = cmd.ExecuteScalar();
                return value == null || value == DBNull.Value ? fallbackValue : Convert.ToString(value);
            }
        }

        private List<TestCommsEmailGridViewModel> ReadEmailRows(bool queue)
        {
            // Table and column names come only from these fixed ternaries and are concatenated
            // into the SQL, since identifiers cannot be parameters. The row limit is bound as
            // @Take.
            string table = queue ? "dbo.EmailQueue" : "dbo.EmailHistory";
            string idColumn = queue ? "EmailID" : "EmailHistoryID";
            string recipientTable = queue ? "dbo.EmailRecipient" : "dbo.EmailRecipientHistory";
            string recipientKey = queue ? "EmailID" : "EmailRecipientHistoryId";

            // STUFF with FOR XML PATH flattens recipients. For recipients To a and Cc b the
            // subquery yields ", To: a, Cc: b", and STUFF removes the first two characters to give
            // "To: a, Cc: b". TYPE with .value('.') turns XML entities back into plain characters.
            // READPAST skips rows locked by other transactions rather than waiting, so the list
            // may omit rows being written. Rows are ordered newest first, with the ID as
            // tie-breaker.
            string sql = @"
SELECT TOP (@Take)
    e." + idColumn + @" AS ID,
    e.FromAddress,
    e.Subject,
    e.BodyText,
    e.StatusID,
    ISNULL(s.Name, CONVERT(nvarchar(32), e.StatusID)) AS StatusName,
    e.RetryCount,
    e.ScheduledAtUtc,
    e.NextAttemptUtc,
    e.LastAttemptUtc,
    e.SentAtUtc,
    e.CreatedUtc,
    e.UpdatedUtc,
    e.LastError,
    STUFF((
        SELECT ', ' + CASE r.Kind WHEN 0 THEN 'To: ' WHEN 1 THEN 'Cc: ' ELSE 'Bcc: ' END + r.Address
        FROM " + recipientTable + @" r WITH (READPAST)
        WHERE r." + recipientKey + @" = e." + idColumn + @"
        ORDER BY r.Kind, r.RecipientID
        FOR XML PATH(''), TYPE
    ).value('.', 'nvarchar(max)'), 1, 2, '') AS Recipients
FROM " + table + @" e WITH (READPAST)
LEFT JOIN dbo.EmailStatus s ON s.StatusID = e.StatusID
ORDER BY e.CreatedUtc DESC, e." + idColumn + @" DESC;";

            // The rows are fully materialised before the connection closes, so paging runs later
            // on a detached list.
            List<TestCommsEmailGridViewModel> rows = new List<TestCommsEmailGridViewModel>();
            using (SqlConnection cn = new SqlConnection(ConfigHelper.GetConnectionString()))
            using (SqlCommand cmd = new SqlCommand(sql, cn))
            {
                cmd.CommandTimeout = ConfigHelper.GetDataLoadTimeoutSeconds();
                cmd.Parameters.Add(new SqlParameter("@Take", SqlDbType.Int) { Value = GridTake });
                cn.Open();
                using (SqlDataReader rdr = cmd.ExecuteReader())
                {
                    while (rdr.Read())
                    {
                        // Every column goes through the null-tolerant readers: null strings become
                        // "", null integers become 0 and null times stay null.
                        rows.Add(new TestCommsEmailGridViewModel
                        {
                            ID = ReadInt64(rdr, "ID"),
                            Recipients = ReadString(rdr, "Recipients"),
                            FromAddress = ReadString(rdr, "FromAddress"),
                            Subject = ReadString(rdr, "Subject"),
                            BodyText = ReadString(rdr, "BodyText"),
                            StatusID = ReadInt32(rdr, "StatusID"),
                            StatusName = ReadString(rdr, "StatusName"),
                            RetryCount = ReadInt32(rdr, "RetryCount"),
                            ScheduledAtUtc = ReadDateTime(rdr, "ScheduledAtUtc"),
                            NextAttemptUtc = ReadDateTime(rdr, "NextAttemptUtc"),
                            LastAttemptUtc = ReadDateTime(rdr, "LastAttemptUtc"),
                            SentAtUtc = ReadDateTime(rdr, "SentAtUtc"),
                            CreatedUtc = ReadDateTime(rdr, "CreatedUtc"),
                            UpdatedUtc = ReadDateTime(rdr, "UpdatedUtc"),
                            LastError = ReadString(rdr, "LastError")
                        });
                    }
                }
            }

            return rows;
        }

        /// <summary>
        /// Same shape as the email reader, without a recipients subquery, since each SMS row holds
        /// its single ToMsisdn.
        /// </summary>
        private List<TestCommsSmsGridViewModel> ReadSmsRows(bool queue)
        {
            string table = queue ? "dbo.SmsQueue" : "dbo.SmsHistory";
            string idColumn = queue ? "SmsID" : "SmsHistoryID";
            // StatusName falls back to the numeric StatusID as text when no status row matches.
            // For example, an unmatched status 7 shows as "7".
            string sql = @"
SELECT TOP (@Take)
    sms." + idColumn + @" AS ID,
    sms.ToMsisdn,
    sms.MessageText,
    sms.ProviderID,
    sms.StatusID,
    ISNULL(s.Name, CONVERT(nvarchar(32), sms.StatusID)) AS StatusName,
    sms.RetryCount,
    sms.ScheduledAtUtc,
    sms.NextAttemptUtc,
    sms.LastAttemptUtc,
    sms.SentAtUtc,
    sms.ProviderMessageId,
    sms.ProviderStatusCode,
    sms.CreatedUtc,
    sms.UpdatedUtc,
    sms.LastError
FROM " + table + @" sms WITH (READPAST)
LEFT JOIN dbo.SmsStatus s ON s.StatusID = sms.StatusID
ORDER BY sms.CreatedUtc DESC, sms." + idColumn + @" DESC;";

            List<TestCommsSmsGridViewModel> rows = new List<TestCommsSmsGridViewModel>();
            using (SqlConnection cn = new SqlConnection(ConfigHelper.GetConnectionString()))
            using (SqlCommand cmd = new SqlCommand(sql, cn))
            {
                cmd.CommandTimeout = ConfigHelper.GetDataLoadTimeoutSeconds();
                cmd.Parameters.Add(new SqlParameter("@Take", SqlDbType.Int) { Value = GridTake });
                cn.Open();
                using (SqlDataReader rdr = cmd.ExecuteReader())
                {
                    while (rdr.Read())
                    {
                        rows.Add(new TestCommsSmsGridViewModel
                        {
                            ID = ReadInt64(rdr, "ID"),
                            ToMsisdn = ReadString(rdr, "ToMsisdn"),
                            MessageText = ReadString(rdr, "MessageText"),
                            ProviderID = ReadInt32(rdr, "ProviderID"),
                            StatusID = ReadInt32(rdr, "StatusID"),
                            StatusName = ReadString(rdr, "StatusName"),
                            RetryCount = ReadInt32(rdr, "RetryCount"),
                            ScheduledAtUtc = ReadDateTime(rdr, "ScheduledAtUtc"),
                            NextAttemptUtc = ReadDateTime(rdr, "NextAttemptUtc"),
                            LastAttemptUtc = ReadDateTime(rdr, "LastAttemptUtc"),
                            SentAtUtc = ReadDateTime(rdr, "SentAtUtc"),
                            ProviderMessageId = ReadString(rdr, "ProviderMessageId"),
                            ProviderStatusCode = ReadNullableInt32(rdr, "ProviderStatusCode"),
                            CreatedUtc = ReadDateTime(rdr, "CreatedUtc"),
                            UpdatedUtc = ReadDateTime(rdr, "UpdatedUtc"),
                            LastError = ReadString(rdr, "LastError")
                        });
                    }
                }
            }

            return rows;
        }

        /// <summary>
        /// The name indexer throws IndexOutOfRangeException when a column is absent, so the names
        /// passed in must match the SELECT aliases exactly.
        /// </summary>
        private static string ReadString(IDataRecord rdr, string name)
        {
            object value = rdr[name];
            return value == DBNull.Value ? "" : Convert.ToString(value);
        }

        private static int ReadInt32(IDataRecord rdr, string name)
        {
            object value = rdr[name];
            // Null becomes 0, so the grid cannot tell a null from a real zero. Convert.ToInt32
            // also accepts tinyint and smallint values.
            return value == DBNull.Value ? 0 : Convert.ToInt32(value);
        }

        private static int? ReadNullableInt32(IDataRecord rdr, string name)
        {
            object value = rdr[name];
            // Keeps null distinct from zero, unlike ReadInt32.
            return value == DBNull.Value ? (int?)null : Convert.ToInt32(value);
        }

        private static long ReadInt64(IDataRecord rdr, string name)
        {
            object value = rdr[name];
            // Used for the ID alias, which is bigint or int depending on the table; null becomes
            // 0.
            return value == DBNull.Value ? 0 : Convert.ToInt64(value);
        }

        private static DateTime? ReadDateTime(IDataRecord rdr, string name)
        {
            object value = rdr[name];
            // Null stays null, so unset times such as SentAtUtc on a queued row show as empty.
            return value == DBNull.Value ? (DateTime?)null : Convert.ToDateTime(value);
        }
    }
}
