/*
 * Holds a path to a PFX file and its password for certificate sign-in; construction fails if the
 * path is blank, no file exists there, or the password is null.
 */
using System;
using System.IO;

namespace QuaroMex
{
    public class PfxCertificateAuthDto : GraphAuthBaseDto
    {
        public string PfxPath { get; }
        public string PfxPassword { get; }

        public PfxCertificateAuthDto(string tenantId, string clientId, string pfxPath, string pfxPassword)
            : base(tenantId, clientId)
        {
            if (string.IsNullOrWhiteSpace(pfxPath))
                throw new ArgumentException("PfxPath is required.", nameof(pfxPath));
            // Existence is checked when this object is built and checked again when the sender
            // loads the file, so a file deleted in between still fails.
            if (!File.Exists(pfxPath))
                throw new FileNotFoundException("PFX file not found at: " + pfxPath);
            // An empty password is accepted; only null is refused.
            if (pfxPassword == null)
                throw new ArgumentException("PfxPassword is required.", nameof(pfxPassword));

            PfxPath = pfxPath;
            PfxPassword = pfxPassword;
        }
    }
}
