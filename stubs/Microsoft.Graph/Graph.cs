// Stand-in for the Microsoft.Graph 4 client library (GraphServiceClient and the mail model), whose
// Microsoft.Graph.Core 2 is not served here. Only the members 012_QuaroMex calls: it posts the
// message as JSON to {BaseUrl}/users/{id}/sendMail with the header the auth provider sets.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Net.Http;
using System.Text;
using System.Threading.Tasks;
using System.Web.Script.Serialization;

namespace Microsoft.Graph
{
    public interface IAuthenticationProvider
    {
        Task AuthenticateRequestAsync(HttpRequestMessage request);
    }

    public delegate Task AuthenticateRequestAsyncDelegate(HttpRequestMessage request);

    public class DelegateAuthenticationProvider : IAuthenticationProvider
    {
        private readonly AuthenticateRequestAsyncDelegate _authenticate;

        public DelegateAuthenticationProvider(AuthenticateRequestAsyncDelegate authenticate)
        {
            _authenticate = authenticate;
        }

        public Task AuthenticateRequestAsync(HttpRequestMessage request)
        {
            return _authenticate(request);
        }
    }

    public class GraphServiceClient
    {
        public string BaseUrl { get; set; } = "https://graph.microsoft.com/v1.0";
        public IAuthenticationProvider AuthenticationProvider { get; }
        public HttpClient HttpClient { get; set; } = new HttpClient();

        public GraphServiceClient(IAuthenticationProvider authenticationProvider)
        {
            AuthenticationProvider = authenticationProvider;
        }

        public UsersRequestBuilder Users => new UsersRequestBuilder(this);
    }

    public class UsersRequestBuilder
    {
        private readonly GraphServiceClient _client;
        internal UsersRequestBuilder(GraphServiceClient client) { _client = client; }
        public UserRequestBuilder this[string id] => new UserRequestBuilder(_client, _client.BaseUrl + "/users/" + Uri.EscapeDataString(id));
    }

    public class UserRequestBuilder
    {
        private readonly GraphServiceClient _client;
        private readonly string _url;
        internal UserRequestBuilder(GraphServiceClient client, string url) { _client = client; _url = url; }

        public UserSendMailRequestBuilder SendMail(Message message, bool? saveToSentItems = null)
        {
            return new UserSendMailRequestBuilder(_client, _url + "/sendMail", message, saveToSentItems);
        }
    }

    public class UserSendMailRequestBuilder
    {
        private readonly UserSendMailRequest _request;
        internal UserSendMailRequestBuilder(GraphServiceClient client, string url, Message message, bool? saveToSentItems)
        {
            _request = new UserSendMailRequest(client, url, message, saveToSentItems);
        }
        public UserSendMailRequest Request() => _request;
    }

    public class UserSendMailRequest
    {
        private readonly GraphServiceClient _client;
        private readonly string _url;
        private readonly Message _message;
        private readonly bool? _saveToSentItems;

        internal UserSendMailRequest(GraphServiceClient client, string url, Message message, bool? saveToSentItems)
        {
            _client = client; _url = url; _message = message; _saveToSentItems = saveToSentItems;
        }

        public async Task PostAsync()
        {
            // Only the subject, the body and each To address go into the JSON. An
            // EmailAddress.Name that is set is left out, whereas Microsoft.Graph sends the name
            // along with the address.
            var payload = new Dictionary<string, object>
            {
                ["message"] = new Dictionary<string, object>
                {
                    ["subject"] = _message.Subject,
                    ["body"] = new Dictionary<string, object> { ["contentType"] = _message.Body?.ContentType?.ToString().ToLower(), ["content"] = _message.Body?.Content },
                    ["toRecipients"] = (_message.ToRecipients ?? Enumerable.Empty<Recipient>())
                        .Select(r => new Dictionary<string, object> { ["emailAddress"] = new Dictionary<string, object> { ["address"] = r.EmailAddress?.Address } }).ToList(),
                },
            };
            if (_saveToSentItems.HasValue) payload["saveToSentItems"] = _saveToSentItems.Value;
            using (var request = new HttpRequestMessage(HttpMethod.Post, _url))
            {
                request.Content = new StringContent(new JavaScriptSerializer().Serialize(payload), Encoding.UTF8, "application/json");
                await _client.AuthenticationProvider.AuthenticateRequestAsync(request);
                using (var response = await _client.HttpClient.SendAsync(request))
                {
                    // A failed status raises a ServiceException whose only content is this
                    // message, with the status code and the response body. Microsoft.Graph's
                    // ServiceException also exposes them as its StatusCode property and a parsed
                    // Error object.
                    if (!response.IsSuccessStatusCode)
                        throw new ServiceException("Code: " + (int)response.StatusCode + " " + await response.Content.ReadAsStringAsync());
                }
            }
        }
    }

    public class ServiceException : Exception
    {
        public ServiceException(string message) : base(message) { }
    }

    public enum BodyType { Text, Html }

    public class ItemBody
    {
        public BodyType? ContentType { get; set; }
        public string Content { get; set; }
    }

    public class EmailAddress
    {
        public string Address { get; set; }
        public string Name { get; set; }
    }

    public class Recipient
    {
        public EmailAddress EmailAddress { get; set; }
    }

    public class Message
    {
        public string Subject { get; set; }
        public ItemBody Body { get; set; }
        public IEnumerable<Recipient> ToRecipients { get; set; }
    }
}
