/*
 * Names a certificate by thumbprint and store location for certificate-store sign-in; the
 * thumbprint must be non-blank, and the location defaults to the current user's store.
 */
using System;
using System.Security.Cryptography.X509Certificates;
namespace QuaroMex
{
    public class StoreCertificateAuthDto : GraphAuthBaseDto
    {
        public string Thumbprint { get; }
        public StoreLocation StoreLocation { get; }

        public StoreCertificateAuthDto(
            string tenantId,
            string clientId,
            string thumbprint,
            StoreLocation storeLocation = StoreLocation.CurrentUser)
            : base(tenantId, clientId)
        {
            if (string.IsNullOrWhiteSpace(thumbprint))
                throw new ArgumentException("Thumbprint is required.", nameof(thumbprint));

            Thumbprint = thumbprint;
            StoreLocation = storeLocation;
        }
    }
}
