/*
 * Wraps an access token that was obtained elsewhere, together with tenant and client IDs; after
 * the base checks, a null, empty or whitespace token throws ArgumentException.
 */
using System;

namespace QuaroMex
{
    public class ExistingTokenDto : GraphAuthBaseDto
    {
        public string AccessToken { get; }

        public ExistingTokenDto(string tenantId, string clientId, string accessToken)
            : base(tenantId, clientId)
        {
            if (string.IsNullOrWhiteSpace(accessToken))
                throw new ArgumentException("AccessToken is required.", nameof(accessToken));

            AccessToken = accessToken;
        }
    }
}
