/*
 * Connects the site's users to Office 365 through Microsoft Graph. It builds the OAuth sign-in
 * link, trades the returned code for access and refresh tokens, and keeps those tokens and their
 * expiry in the user's session. It then reads, creates, updates and deletes calendar events with
 * them. Every Graph call gets its bearer token from FindAccessToken, which renews the token pair
 * once the stored expiry has passed. CheckConnectionToMicrosoftGraphWebsite records an
 * application-wide validity flag that UseOffice365 reads, and the classes at the end give the
 * Graph event JSON a typed shape for Json.NET.
 */
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;

using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Data;
using System.Globalization;
using System.Net;
using System.Net.Http;
using System.Text;

namespace SELDEVEX {
    public class Office365 {

        public static string Resource = "https://outlook.office.com";
        /// <summary>
        /// Space-separated delegated permissions, where offline_access is what makes the token
        /// endpoint return a refresh token. The value is sent raw in both token requests and
        /// URL-escaped in LoginURL.
        /// </summary>
        public static string Scope = "user.read offline_access calendars.read calendars.read.shared calendars.readwrite calendars.readwrite.shared";
        /// <summary>
        /// Base of every Graph request. The trailing slash lets paths such as users/ be appended
        /// directly, and on its own it is the address CheckConnectionToMicrosoftGraphWebsite
        /// probes.
        /// </summary>
        public static string MicrosoftGraphURL = "https://graph.microsoft.com/v1.0/";

        /// <summary>
        /// Return the Client ID from the Application Settings Table
        /// </summary>
        /// <returns></returns>
        public static string ClientID() {
            // Read from system settings on every call. It is sent as client_id in LoginURL and
            // both token requests, and an empty value makes UseOffice365 return false.
            return SystemSetting.GetSystemSettingValue(SystemSetting.SystemSettingValueName.Office365ApplicationID);
        }

        /// <summary>
        /// Return the Client Secret from the Application Settings Table
        /// </summary>
        /// <returns></returns>
        public static string ClientSecret() {
            // Only the two token requests send this value, as client_secret.
            return SystemSetting.GetSystemSettingValueEncrypted(SystemSetting.SystemSettingValueName.Office365SecretCode);
        }

        /// <summary>
        /// Returns the redirect URL from the program
        /// </summary>
        /// <returns></returns>
        public static string RedirectURL() {
            // The redirect_uri in LoginURL and in both token requests must match exactly, which is
            // why all of them build it here from the site's base URL.
            return URLHelper.GetBaseUrl() + "Account/Office365LoginConfirmed";
        }

        /// <summary>
        /// Generates the login url required to login to Microsoft Office 365, with a new state kept
        /// in the session for Office365LoginConfirmed to check
        /// </summary>
        /// <returns></returns>
        public static string LoginURL() {
            // A new 32-character hex GUID (format N, no hyphens) replaces any earlier state on
            // every call, so only the most recently generated link carries the state held in the
            // session.
            SessionHelper.SetSessionValue(SessionHelper.SessionVariable.Office365State, Guid.NewGuid().ToString("N"));
            // The URL is assembled by hand: the client ID goes in as is, while the redirect URL
            // and scope are escaped with Uri.EscapeDataString. response_mode=query makes the code
            // and state come back in the query string, and two further escaped scopes follow
            // Scope. The state is read back from the session, so the set above must come first.
            return "https://login.microsoftonline.com/common/oauth2/v2.0/authorize?client_id=" + ClientID() + "&response_type=code&redirect_uri=" +
                    Uri.EscapeDataString(RedirectURL()) + "&" + "response_mode=query&scope=" + Uri.EscapeDataString(Scope) + "%20offline_access%20https%3A%2F%2Fgraph.microsoft.com%2Fmail.read&state=" + SessionHelper.GetSessionValue(SessionHelper.SessionVariable.Office365State);
        }

        /// <summary>
        /// Takes the access code and generates the access and refresh token
        /// </summary>
        /// <param name="AccessCode"></param>
        public static void GenerateAccessToken(string AccessCode) {

            // WebClient.UploadValues throws a WebException when the token endpoint answers with an
            // error status, so a rejected or already used code reaches the caller as an exception.
            using (var client = new WebClient()) {
                client.Headers[HttpRequestHeader.ContentType] = "application/x-www-form-urlencoded";

                var postData = new NameValueCollection();
                postData["client_id"] = ClientID();
                postData["scope"] = Scope;
                postData["code"] = AccessCode;
                postData["redirect_uri"] = RedirectURL();
                postData["grant_type"] = "authorization_code";
                postData["client_secret"] = ClientSecret();

                byte[] response = client.UploadValues("https://login.microsoftonline.com/common/oauth2/v2.0/token", "POST", postData);

                string rawResponse = Encoding.Default.GetString(response);

                JObject json = JObject.Parse(rawResponse);

                // All three session values are overwritten together, so the access token, refresh
                // token and expiry always come from the same response.
                SessionHelper.SetSessionValue(SessionHelper.SessionVariable.Office365AccessToken, json["access_token"].ToString());
                SessionHelper.SetSessionValue(SessionHelper.SessionVariable.Office365RefreshToken, json["refresh_token"].ToString());
                // The expiry is stored 60 seconds early as local-time text, so an expires_in of
                // 3600 gives now plus 3540 seconds. FindAccessToken parses this text with
                // DateTime.Parse, so writing and reading both use the current culture's date
                // format.
                SessionHelper.SetSessionValue(SessionHelper.SessionVariable.Office365AccessTokenExpiryDate, DateTime.Now.AddSeconds((int)json["expires_in"]).AddSeconds(-60).ToString());

            }
        }

        /// <summary>
        /// Uses the refresh token to regenerate the access token. Be aware that both the access
        /// token and the refresh token are changed.
        /// </summary>
        public static void GenerateRefreshToken() {
            // Same request shape as GenerateAccessToken, but it uses the refresh_token grant and
            // takes the refresh token from the session instead of a code.
            using (var client = new WebClient()) {
                client.Headers[HttpRequestHeader.ContentType] = "application/x-www-form-urlencoded";

                var postData = new NameValueCollection();
                postData["client_id"] = ClientID();
                postData["scope"] = Scope;
                // The stored refresh token is spent here, and the refresh_token in the response
                // replaces it below, so nothing should keep hold of the old one.
                postData["refresh_token"] = SessionHelper.GetSessionValue(SessionHelper.SessionVariable.Office365RefreshToken);
                postData["redirect_uri"] = RedirectURL();
                postData["grant_type"] = "refresh_token";
                postData["client_secret"] = ClientSecret();

                byte[] response = client.UploadValues("https://login.microsoftonline.com/common/oauth2/v2.0/token", "POST", postData);

                string rawResponse = Encoding.Default.GetString(response);

                JObject json = JObject.Parse(rawResponse);

                // Writes the same three session values as GenerateAccessToken, which lets
                // FindAccessToken read the new token straight back from the session.
                SessionHelper.SetSessionValue(SessionHelper.SessionVariable.Office365AccessToken, json["access_token"].ToString());
                SessionHelper.SetSessionValue(SessionHelper.SessionVariable.Office365RefreshToken, json["refresh_token"].ToString());
                SessionHelper.SetSessionValue(SessionHelper.SessionVariable.Office365AccessTokenExpiryDate, DateTime.Now.AddSeconds((int)json["expires_in"]).AddSeconds(-60).ToString());
            }
        }

        /// <summary>
        /// Returns the access token by checking the expiry date and if it is out of date then refreshing the 
        /// token
        /// </summary>
        /// <returns></returns>
        public static string FindAccessToken() {
            // When the user never signed in, an empty string comes back and callers send a bearer
            // header with no token after it.
            string access_token = SessionHelper.GetSessionValue(SessionHelper.SessionVariable.Office365AccessToken);

            if (string.IsNullOrEmpty(access_token)) {
                return string.Empty;
            }

            // The expiry is read only once a token exists. Both token methods write it together
            // with the token, so it is present whenever the token is.
            DateTime expiryDate = DateTime.Parse(SessionHelper.GetSessionValue(SessionHelper.SessionVariable.Office365AccessTokenExpiryDate));

            // Because the stored expiry is already 60 seconds early, a token returned here still
            // has about a minute of margin.
            if (DateTime.Now <= expiryDate) {
                return access_token;
            }

            //Need to Regenerate Access Token
            GenerateRefreshToken();
            // GenerateRefreshToken returns nothing, so the fresh token is read back from the
            // session it just wrote.
            return SessionHelper.GetSessionValue(SessionHelper.SessionVariable.Office365AccessToken);
        }

        /// <summary>
        /// Returns whether the Users should login via Office 365 or not
        /// </summary>
        /// <returns></returns>
        public static bool UseOffice365() {
            // Every check must hold. Integration must be switched on: Convert.ToBoolean accepts
            // True/False text, treats null as false and throws on other text. The flag written by
            // CheckConnectionToMicrosoftGraphWebsite must equal the text True from bool.ToString,
            // and an application ID must be present. Until a connection check succeeds in this
            // application, the result is false.
            return Convert.ToBoolean(SystemSetting.GetSystemSettingValue(SystemSetting.SystemSettingValueName.Office365Integration)) &&
                ApplicationHelper.GetApplicationValue(ApplicationHelper.ApplicationVariable.Office365ConnectionValid) == true.ToString() &&
                !string.IsNullOrEmpty(ClientID()) && 
                !string.IsNullOrEmpty(SystemSetting.GetSystemSettingValue(SystemSetting.SystemSettingValueName.Office365ApplicationID));

        }

        /// <summary>
        /// Returns whether the user has logged into Office 365 or not
        /// </summary>
        /// <returns></returns>
        public static bool UserHasLoggedIntoOffice365() {
            // Signed in means a refresh token is in the session. An expired access token does not
            // count as signed out, since FindAccessToken can renew it.
            return !string.IsNullOrEmpty(SessionHelper.GetSessionValue(SessionHelper.SessionVariable.Office365RefreshToken));
        }

        /// <summary>
        /// Returns whether the websites checks that Office 365 uses are true
        /// </summary>
        /// <returns></returns>
        public static bool UserIsRequiredtoLoginOffice365() {
            // True when integration is available but this session holds no refresh token yet, so
            // the user still has to go through the sign-in link.
            return UseOffice365() && !UserHasLoggedIntoOffice365();
        }

        /// <summary>
        /// Checks the connection to the Microsoft Graph Website to ensure the access keys are correct
        /// </summary>
        public static void CheckConnectionToMicrosoftGraphWebsite() {
            // Starts false so that every path except a clean response, including an exception,
            // leaves the stored flag false.
            bool valid = false;

            try {
                System.Net.Http.HttpClient httpClient = new System.Net.Http.HttpClient();
                // FindAccessToken may refresh the tokens here, so a failed refresh lands in the
                // catch and is recorded as the reason.
                httpClient.DefaultRequestHeaders.Add("Authorization", "Bearer " + FindAccessToken());
                string graphUrl = MicrosoftGraphURL;

                // The status code is not checked. A body with an error property marks failure, and
                // a body that is not JSON throws and is handled by the catch.
                JObject json = JObject.Parse((httpClient.GetAsync(graphUrl)).Result.Content.ReadAsStringAsync().Result);
                if (json["error"] != null) {
                    // The whole error JSON is kept as the reason.
                    ApplicationHelper.SetApplicationValue(ApplicationHelper.ApplicationVariable.Office365ConnectionInvalidReason, json.ToString());
                }
                else {
                    valid = true;
                    // A success clears any reason left by an earlier failed check.
                    ApplicationHelper.SetApplicationValue(ApplicationHelper.ApplicationVariable.Office365ConnectionInvalidReason, string.Empty);
                }
            }
            catch (Exception excp) {
                ApplicationHelper.SetApplicationValue(ApplicationHelper.ApplicationVariable.Office365ConnectionInvalidReason, excp.Message);
            }

            // Written after the try so the flag is set on every path. UseOffice365 compares it
            // with True.
            ApplicationHelper.SetApplicationValue(ApplicationHelper.ApplicationVariable.Office365ConnectionValid, valid.ToString());
        }

        #region Api's for the Office 365 Connection

        /// <summary>
        /// Shows the details of the User
        /// </summary>
        public static void DownloadUserFile() {
            // Serialises the FindUser result as UTF-8 and hands the bytes to
            // CodeLibrary.DownloadFile under the name User.txt.
            CodeLibrary.DownloadFile(Encoding.UTF8.GetBytes(FindUser().ToString()), "User.txt");
        }

        /// <summary>
        /// Shows the details of the calendar entries for the User between 1 months ago and 1 months ahead.
        /// </summary>
        public static void DownloadCalendarFile() {
            HttpClient httpClient = new System.Net.Http.HttpClient();
            httpClient.DefaultRequestHeaders.Add("Authorization", "Bearer " + FindAccessToken());
            // The signed-in user's email address from the session is used as the Graph user key.
            string findCalendarUrl = MicrosoftGraphURL + "users/" + SessionHelper.GetSessionValue(SessionHelper.SessionVariable.UserEmailAddress) + "/calendarview";

            // The window runs from one month before now to one month after, in local time,
            // formatted to the minute with no zone or offset.
            findCalendarUrl = URLHelper.AddParameterNoAcademicYear(findCalendarUrl, new URLParameter[] {
                new URLParameter {
                    ParameterName= "startdatetime",
                    ParameterValue= DateTime.Now.AddMonths(-1).ToString("yyyy-MM-ddTHH:mm")
                },
                new URLParameter {
                    ParameterName= "enddatetime",
                    ParameterValue= DateTime.Now.AddMonths(1).ToString("yyyy-MM-ddTHH:mm")
                }
            });

            // No status check is made, so whatever JSON comes back, events or an error, is written
            // to Calendar.txt.
            JObject json = JObject.Parse((httpClient.GetAsync(findCalendarUrl)).Result.Content.ReadAsStringAsync().Result);

            CodeLibrary.DownloadFile(Encoding.UTF8.GetBytes(json.ToString()), "Calendar.txt");
        }

        /// <summary>
        /// Returns the Users information from Office 365. This uses
        /// json notation to interface with the Office 365 Application.
        /// https://graph.microsoft.io/en-us/docs/api-reference/v1.0/resources/user
        /// </summary>
        public static JObject FindUser() {
            // Requests the users collection (users/), not just the signed-in user, and returns the
            // parsed body whatever the status code.
            HttpClient httpClient = new System.Net.Http.HttpClient();
            httpClient.DefaultRequestHeaders.Add("Authorization", "Bearer " + FindAccessToken());
            string findUserUrl = MicrosoftGraphURL + "users/";
            return JObject.Parse((httpClient.GetAsync(findUserUrl)).Result.Content.ReadAsStringAsync().Result);
        }

        /// <summary>
        /// Find Calendar By Staff
        /// </summary>
        /// <returns />
        public static JObject FindCalendarByStaffID(int StaffID, DateTime StartTime, DateTime EndTime) {
            // Looks up the staff member's address. A missing row or an empty address returns null
            // without calling Graph.
            DataHelper dh = new DataHelper {
                SQLQuery = "SELECT EmailAddress FROM Staff WHERE StaffID = @StaffID"
            };
            dh.AddParameter("StaffID", StaffID, SqlDbType.Int);

            string email = dh.ExecuteScalar();

            if (!string.IsNullOrEmpty(email)) {
                return FindCalendarByEmailAddress(email, StartTime, EndTime);
            }

            return null;
        }

        /// <summary>
        /// Finds the calendar by email address
        /// </summary>
        public static JObject FindCalendarByEmailAddress(string EmailAddress, DateTime StartTime, DateTime EndTime) {
            // An empty address skips the request and falls through to null.
            if (!string.IsNullOrEmpty(EmailAddress)) {
                HttpClient httpClient = new System.Net.Http.HttpClient();
                httpClient.DefaultRequestHeaders.Add("Authorization", "Bearer " + FindAccessToken());
                // The address is concatenated into the path as given.
                string findCalendarUrl = MicrosoftGraphURL + "users/" + EmailAddress + "/calendarview";

                findCalendarUrl = URLHelper.AddParameterNoAcademicYear(findCalendarUrl, new URLParameter[] {
                new URLParameter {
                    ParameterName= "startdatetime",
                    ParameterValue= StartTime.ToString("yyyy-MM-ddTHH:mm")
                },
                new URLParameter {
                    ParameterName= "enddatetime",
                    ParameterValue= EndTime.ToString("yyyy-MM-ddTHH:mm")
                }
            });

                var response = httpClient.GetAsync(findCalendarUrl).Result;
                // Any status other than 200 returns null, so callers see null both for a failed
                // request and for a body without value.
                if (response.StatusCode != HttpStatusCode.OK) {
                    return null;
                }

                JObject json = JObject.Parse(response.Content.ReadAsStringAsync().Result);

                // A calendar view response lists its events under value, and a body without it
                // returns null. An empty value array is still returned as JSON.
                if (json["value"] != null) {
                    return json;
                }
            }

            return null;
        }

        /// <summary>
        /// Finds the calendar event by event id
        /// </summary>
        public static JObject FindCalendarByEventID(string EventID, string EmailAddress) {
            if (!string.IsNullOrEmpty(EmailAddress)) {

                HttpClient httpClient = new System.Net.Http.HttpClient();
                httpClient.DefaultRequestHeaders.Add("Authorization", "Bearer " + FindAccessToken());
                string findCalendarUrl = MicrosoftGraphURL + "users/" + EmailAddress + "/events/" + EventID;

                var response = httpClient.GetAsync(findCalendarUrl).Result;
                // Any status other than 200, including an unknown event ID, returns null.
                if (response.StatusCode != HttpStatusCode.OK) {
                    return null;
                }

                JObject json = JObject.Parse(response.Content.ReadAsStringAsync().Result);

                // A single event is a top-level object, so its id property marks a usable result.
                if (json["id"] != null) {
                    return json;
                }
            }

            return null;
        }

        /// <summary>
        /// Returns a string message about the Calendar Entries
        /// https://graph.microsoft.io/en-us/docs/api-reference/v1.0/resources/user
        /// </summary>
        public static string CalendarInformation(JObject Json, bool ShowWebLink, bool ShowBody) {
            StringBuilder sb = new StringBuilder();

            // A calendarview result holds events in a value array. Anything else, such as the
            // object from FindCalendarByEventID, is treated as one event.
            if (Json["value"] != null) {
                foreach (var Calendar in Json["value"]) {
                    // Each item is re-serialised and then deserialised into Office365CalendarEvent
                    // so the private overload can use typed properties. Every event appends to the
                    // same builder.
                    CalendarInformation(JsonConvert.DeserializeObject<Office365CalendarEvent>(Calendar.ToString()), ref sb, ShowWebLink, ShowBody);
                }
            }
            else {
                CalendarInformation(JsonConvert.DeserializeObject<Office365CalendarEvent>(Json.ToString()), ref sb, ShowWebLink, ShowBody);
            }

            return sb.ToString();
        }

        /// <summary>
        /// Returns a string message about the Calendar Entries
        /// https://graph.microsoft.io/en-us/docs/api-reference/v1.0/resources/user
        /// </summary>
        private static void CalendarInformation(Office365CalendarEvent Calendar, ref StringBuilder sb, bool ShowWebLink, bool ShowBody) {
            // Writes one event as lines of subject, location, start, end and show-as status. The
            // location, start and end objects must be present, or the property reads below throw.
            sb.Append("Type: Office365");
            sb.AppendLine().Append("Subject: ");
            sb.Append(Calendar.subject);
            sb.AppendLine().Append("Location: ");
            sb.Append(Calendar.location.displayName);
            sb.AppendLine().Append("Start Time: ");
            // Uses day/month/year with a 24-hour clock, so a start at 9:05 PM shows its time as
            // 21:05.
            sb.Append(Calendar.start.dateTime.ToString("dd/MM/yyyy HH:mm"));
            sb.AppendLine().Append("End Time: ");
            sb.Append(Calendar.end.dateTime.ToString("dd/MM/yyyy HH:mm"));
            sb.AppendLine().Append("Show As: ");
            sb.Append(Calendar.showAs);
            if (ShowWebLink) {
                // The link is written as an HTML anchor, so the text mixes plain lines with HTML.
                sb.AppendLine().Append("URL: <a href ='");
                sb.Append(Calendar.webLink);
                sb.Append("' >Link</a>");
            }
            if (ShowBody) {
                // The body preview follows a blank line inside a bold element.
                sb.AppendLine().AppendLine().Append("<b>Details: ").AppendLine();
                sb.Append(Calendar.bodyPreview);
                sb.Append("</b>");
            }
            // Two line breaks separate this event from the next one in the same builder.
            sb.AppendLine().AppendLine();
        }

        /// <summary>
        /// Create a new Calendar Event
        /// </summary>
        /// <param name="Event"></param>
        /// <param name="EmailAddress"></param>
        /// <returns></returns>
        public static string CreateCalendarEvent(Office365CalendarEvent Event, string EmailAddress) {
            // Runs only when the session holds a refresh token. Otherwise it returns an empty
            // string without sending a request.
            if (UserHasLoggedIntoOffice365()) {
                // Null properties are left out, so only what the caller set is sent. Non-nullable
                // values such as dateTime inside a present start or end are always written, and
                // the class defaults supply HTML, UTC and Required.
                string jsonBody = JsonConvert.SerializeObject(Event, Newtonsoft.Json.Formatting.None,
                               new JsonSerializerSettings {
                                   NullValueHandling = NullValueHandling.Ignore
                               });
                // Construct the Graph endpoint URL to use in the HTTPS POST request.
                string postUrl = MicrosoftGraphURL + "users/" + EmailAddress + "/events";

                // Use the WebClient object to submit a POST command to Microsoft Graph.
                using (WebClient client = new WebClient()) {
                    client.Headers[HttpRequestHeader.ContentType] = "application/json";
                    // FindAccessToken runs after serialisation and may refresh the token pair
                    // first.
                    client.Headers[HttpRequestHeader.Authorization] = "Bearer " + FindAccessToken();

                    // Returns the response body, the created event's JSON. An error status throws
                    // a WebException.
                    return client.UploadString(new Uri(postUrl), "POST", jsonBody);
                }

            }

            return string.Empty;
        }

        /// <summary>
        /// Edits a Calendar Event
        /// https://graph.microsoft.io/en-us/docs/api-reference/v1.0/resources/event
        /// </summary>
        /// <param name="Event"></param>
        /// <param name="EventID"></param>
        /// <param name="EmailAddress"></param>
        /// <returns></returns>
        public static string UpdateCalendarEvent(Office365CalendarEvent Event, string EventID, string EmailAddress) {
            // Same guard and serialisation as CreateCalendarEvent. With nulls omitted, the PATCH
            // changes only the properties that are not null on Event.
            if (UserHasLoggedIntoOffice365()) {
                string jsonBody = JsonConvert.SerializeObject(Event, Newtonsoft.Json.Formatting.None,
                               new JsonSerializerSettings {
                                   NullValueHandling = NullValueHandling.Ignore
                               });
                // Construct the Graph endpoint URL to use in the HTTPS PATCH request.
                string postUrl = MicrosoftGraphURL + "users/" + EmailAddress + "/events/" + EventID;

                // Use the WebClient object to submit a PATCH command to Microsoft Graph.
                using (WebClient client = new WebClient()) {
                    client.Headers[HttpRequestHeader.ContentType] = "application/json";
                    client.Headers[HttpRequestHeader.Authorization] = "Bearer " + FindAccessToken();

                    // Returns the updated event's JSON, and an error status throws a WebException.
                    return client.UploadString(new Uri(postUrl), "PATCH", jsonBody);
                }

            }

            return string.Empty;
        }

        /// <summary>
        /// Removes / Deletes a Calendar event
        /// https://graph.microsoft.io/en-us/docs/api-reference/v1.0/api/event_delete
        /// </summary>
        /// <param name="EventID"></param>
        /// <param name="EmailAddress"></param>
        /// <returns></returns>
        public static bool DeleteCalendarByEventID(string EventID, string EmailAddress) {
            if (!string.IsNullOrEmpty(EmailAddress)) {

                HttpClient httpClient = new System.Net.Http.HttpClient();
                httpClient.DefaultRequestHeaders.Add("Authorization", "Bearer " + FindAccessToken());
                string findCalendarUrl = MicrosoftGraphURL + "users/" + EmailAddress + "/events/" + EventID;

                var response = httpClient.DeleteAsync(findCalendarUrl).Result;
                // A successful delete answers 204 No Content. Every other status gives false.
                return response.StatusCode == HttpStatusCode.NoContent;
            }

            return false;
        }

        #endregion

    }

    #region Calendar Classes


    /// <summary>
    /// See https://graph.microsoft.io/en-us/docs/api-reference/v1.0/resources/event
    /// </summary>
    public class Office365CalendarEvent {
        /// <summary>
        /// Property names are lower case so the serialised requests use Graph's JSON field names
        /// exactly.
        /// </summary>
        public string subject { get; set; }
        public Office365CalendarEventBody body { get; set; }
        public Office365CalendarEventStart start { get; set; }
        public Office365CalendarEventEnd end { get; set; }
        public Office365CalendarEventLocation location { get; set; }
        /// <summary>
        /// id, webLink and bodyPreview are filled when events are read. Left null, they are dropped
        /// from create and update requests by the null-ignoring serialiser.
        /// </summary>
        public string id { get; set; }
        public string showAs { get; set; }
        public string webLink { get; set; }
        public string bodyPreview { get; set; }
        public List<Office365CalendarEventAttendees> attendees { get; set; }
    }

    /// <summary>
    /// Office of 365 Calendar Event Body
    /// See https://graph.microsoft.io/en-us/docs/api-reference/v1.0/api/event_post_events
    /// </summary>
    public class Office365CalendarEventBody {
        /// <summary>
        /// Defaults to HTML, so a body created without a content type is still sent with one.
        /// </summary>
        private string _contentType = "HTML";
        public string contentType {
            get {
                return _contentType;
            }
            set {
                _contentType = value;
            }
        }
        public string content { get; set; }
    }

    /// <summary>
    ///  Office of 365 Calendar Event Start
    ///  See https://graph.microsoft.io/en-us/docs/api-reference/v1.0/api/event_post_events
    /// </summary>
    public class Office365CalendarEventStart {
        /// <summary>
        /// Defaults to UTC, so dateTime is sent as a UTC time unless the caller names another zone.
        /// </summary>
        private string _timeZone = "UTC";
        public string timeZone {
            get {
                return _timeZone;
            }
            set {
                _timeZone = value;
            }
        }
        /// <summary>
        /// Being non-nullable, it is always serialised, and left unset it goes out as
        /// DateTime.MinValue.
        /// </summary>
        public DateTime dateTime { get; set; }
    }

    /// <summary>
    ///  Office of 365 Calendar Event End
    ///  See https://graph.microsoft.io/en-us/docs/api-reference/v1.0/api/event_post_events
    /// </summary>

    public class Office365CalendarEventEnd {
        /// <summary>
        /// Same UTC default as the start.
        /// </summary>
        private string _timeZone = "UTC";
        public string timeZone {
            get {
                return _timeZone;
            }
            set {
                _timeZone = value;
            }
        }
        public DateTime dateTime { get; set; }
    }

    /// <summary>
    ///  Office of 365 Calendar Event Location
    ///  See https://graph.microsoft.io/en-us/docs/api-reference/v1.0/api/event_post_events
    /// </summary>
    public class Office365CalendarEventLocation {
        public string displayName { get; set; }
    }

    /// <summary>
    ///  Office of 365 Calendar Event Attendees
    ///  See https://graph.microsoft.io/en-us/docs/api-reference/v1.0/api/event_post_events
    /// </summary>
    public class Office365CalendarEventAttendees {
        /// <summary>
        /// Attendees are sent as Required when no type is given.
        /// </summary>
        private string _type = "Required";
        public Office365CalendarEmailAddress emailAddress { get; set; }
        public string type {
            get {
                return _type;
            }
            set {
                _type = value;
            }
        }
    }

    /// <summary>
    ///  Office of 365 Calendar Email Address
    ///  See https://graph.microsoft.io/en-us/docs/api-reference/v1.0/api/event_post_events
    /// </summary>
    public class Office365CalendarEmailAddress {
        public string address { get; set; }
        public string name { get; set; }
    }

    #endregion

}
