/*
 * Holds the tenant and client IDs that every sign-in settings type shares; the protected
 * constructor throws ArgumentException for a null, empty or whitespace value, and the get-only
 * properties are set only there.
 */
using System;

namespace QuaroMex
{
    public abstract class GraphAuthBaseDto
    {
        public string TenantId { get; }
        public string ClientId { get; }

        protected GraphAuthBaseDto(string tenantId, string clientId)
        {
            if (string.IsNullOrWhiteSpace(tenantId))
                throw new ArgumentException("TenantId is required.", nameof(tenantId));
            if (string.IsNullOrWhiteSpace(clientId))
                throw new ArgumentException("ClientId is required.", nameof(clientId));

            TenantId = tenantId;
            ClientId = clientId;
        }
    }
}
