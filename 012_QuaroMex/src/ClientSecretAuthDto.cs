/*
 * Carries the app secret for client-credential sign-in; after the base checks tenant and client
 * IDs, a null, empty or whitespace secret throws ArgumentException.
 */
using System;

namespace QuaroMex
{
    public class ClientSecretAuthDto : GraphAuthBaseDto
    {
        public string ClientSecret { get; }

        public ClientSecretAuthDto(string tenantId, string clientId, string clientSecret)
            : base(tenantId, clientId)
        {
            if (string.IsNullOrWhiteSpace(clientSecret))
                throw new ArgumentException("ClientSecret is required.", nameof(clientSecret));

            ClientSecret = clientSecret;
        }
    }
}
