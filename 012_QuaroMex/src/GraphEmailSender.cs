/*
 * Sends plain-text mail through Microsoft Graph as a named user, using an app-only bearer token.
 * Each constructor checks its settings object, and all but the ready-token one build an MSAL
 * confidential client from a secret or from a certificate taken from a PFX file, Base64 PFX bytes
 * or the certificate store. Every constructor then passes a token-fetching delegate to
 * BuildGraphClient, which calls it before each Graph request and sets the Authorization header.
 * SendEmailAsync posts the message, and Dump returns a text report of the process identity and how
 * the store certificate's private key can be reached.
 */
using Microsoft.Graph;
using Microsoft.Identity.Client;
using System;
using System.IO;
using System.Net.Http.Headers;
using System.Security.Cryptography;
using 
System.Security.Cryptography.X509Certificates;
using System.Security.Principal;

using System.Threading.Tasks;

namespace QuaroMex
{
    public class GraphEmailSender
    {
        /// <summary>
        /// Set once by whichever constructor ran, and used for every send.
        /// </summary>
        private readonly GraphServiceClient _graphClient;
        /// <summary>
        /// The .default scope requests all application permissions already granted to the app in
        /// the tenant, which is the scope form the client credentials flow uses.
        /// </summary>
        private readonly string[] _scopes = new[] { "https://graph.microsoft.com/.default" };

        // Flow A: Client Secret
        public GraphEmailSender(ClientSecretAuthDto dto)
        {
            // Besides repeating the base field checks, this throws ArgumentNullException when dto
            // itself is null.
            ValidateBaseDto(dto);
            if (string.IsNullOrWhiteSpace(dto.ClientSecret))
                throw new ArgumentException("ClientSecret is required.", nameof(dto.ClientSecret));

            var app = ConfidentialClientApplicationBuilder
                .Create(dto.ClientId)
                .WithTenantId(dto.TenantId)
                .WithClientSecret(dto.ClientSecret)
                .Build();

            // The lambda runs on each request; MSAL returns a cached app token for the same scope
            // until it nears expiry, so most sends do not reach the token endpoint.
            _graphClient = BuildGraphClient(async () =>
                (await app.AcquireTokenForClient(_scopes).ExecuteAsync()).AccessToken);
        }

        // Flow B (PFX): Certificate auth by PFX path/password
        public GraphEmailSender(PfxCertificateAuthDto dto)
        {
            ValidateBaseDto(dto);
            if (string.IsNullOrWhiteSpace(dto.PfxPath))
                throw new ArgumentException("PfxPath is required.", nameof(dto.PfxPath));
            // File.Exists also returns false when the caller may not read the path, so a
            // permission problem shows up here as file not found.
            if (!File.Exists(dto.PfxPath))
                throw new FileNotFoundException("Certificate file not found: " + dto.PfxPath);
            // Only null is rejected; an empty password string passes.
            if (dto.PfxPassword == null)
                throw new ArgumentException("PfxPassword is required.", nameof(dto.PfxPassword));

            // MachineKeySet stores the private key in the machine store rather than the user
            // profile; the key is removed from there when the certificate is released.
            var certificate = new X509Certificate2(
                dto.PfxPath,
                dto.PfxPassword,
                X509KeyStorageFlags.MachineKeySet
                | X509KeyStorageFlags.Exportable);



            // WithCertificate makes MSAL sign its client assertion with the certificate's private
            // key, so that key must stay usable by this process.
            var app = ConfidentialClientApplicationBuilder
                .Create(dto.ClientId)
                .WithTenantId(dto.TenantId)
                .WithCertificate(certificate)
                .Build();

            _graphClient = BuildGraphClient(async () =>
                (await app.AcquireTokenForClient(_scopes).ExecuteAsync()).AccessToken);
        }

        // Flow B (Base64 PFX): Certificate auth with Base64 PFX data + password
        public GraphEmailSender(PfxBase64AuthDto dto)
        {
            ValidateBaseDto(dto);
            if (string.IsNullOrWhiteSpace(dto.Base64Pfx))
                throw new ArgumentException("Base64 PFX data is required.", nameof(dto.Base64Pfx));

            byte[] pfxBytes;
            // Malformed Base64 is rethrown as ArgumentException with the FormatException as its
            // inner exception, which matches the exception type used for other bad settings.
            try
            {
                pfxBytes = Convert.FromBase64String(dto.Base64Pfx);
            }
            catch (FormatException ex)
            {
                throw new ArgumentException("Base64Pfx is not valid Base64.", ex);
            }

            // Password goes to the loader as it is; it is checked neither here nor in
            // PfxBase64AuthDto, so a wrong value surfaces as an exception from the
            // X509Certificate2 constructor. The key flags match the path flow.
            var certificate = new X509Certificate2(
                pfxBytes,
                dto.Password,
                X509KeyStorageFlags.MachineKeySet
                | X509KeyStorageFlags.Exportable);




            var app = ConfidentialClientApplicationBuilder
                .Create(dto.ClientId)
                .WithTenantId(dto.TenantId)
                .WithCertificate(certificate)
                .Build();

            _graphClient = BuildGraphClient(async () =>
                (await app.AcquireTokenForClient(_scopes).ExecuteAsync()).AccessToken);
        }

        // Flow C: Certificate store auth by thumbprint
        public GraphEmailSender(StoreCertificateAuthDto dto)
        {
            ValidateBaseDto(dto);
            if (string.IsNullOrWhiteSpace(dto.Thumbprint))
                throw new ArgumentException("Certificate thumbprint is required.", nameof(dto.Thumbprint));

            // Throws a plain Exception when no certificate in the chosen store matches the
            // thumbprint.
            X509Certificate2 certificate = LoadCertificate(dto);

            var app = ConfidentialClientApplicationBuilder
                .Create(dto.ClientId)
                .WithTenantId(dto.TenantId)
                .WithCertificate(certificate)
                .Build();

            _graphClient = BuildGraphClient(async () =>
                (await app.AcquireTokenForClient(_scopes).ExecuteAsync()).AccessToken);
        }

        // Flow D: Existing access token
        public GraphEmailSender(ExistingTokenDto dto)
        {
            ValidateBaseDto(dto);
            if (string.IsNullOrWhiteSpace(dto.AccessToken))
                throw new ArgumentException("AccessToken is required.", nameof(dto.AccessToken));

            // The same token string is returned on every request, so after it expires, sends fail
            // until a sender is built with a new token.
            _graphClient = BuildGraphClient(() => Task.FromResult(dto.AccessToken));
        }

        /// <summary>
        /// Wraps the token delegate in a DelegateAuthenticationProvider, which the Graph SDK calls
        /// before it sends each request; the provider awaits a token and sets an Authorization
        /// header using the Bearer scheme.
        /// </summary>
        private GraphServiceClient BuildGraphClient(Func<Task<string>> tokenProvider)
        {
            return new GraphServiceClient(new DelegateAuthenticationProvider(async request =>
            {
                string accessToken = await tokenProvider();
                request.Headers.Authorization = new AuthenticationHeaderValue("Bearer", accessToken);
            }));
        }


        // SendEmailAsync method
        public async Task SendEmailAsync(string sendAsUser, string to, string subject, string body)
        {
            // Only the sender and the recipient are checked; a null subject or body goes into the
            // message unchanged.
            if (string.IsNullOrWhiteSpace(sendAsUser))
                throw new ArgumentException("sendAsUser is required.");
            if (string.IsNullOrWhiteSpace(to))
                throw new ArgumentException("Recipient email is required.");

            // One To recipient and a Text body type, so any HTML in body arrives as literal text.
            var message = new Microsoft.Graph.Message
            {
                Subject = subject,
                Body = new ItemBody
                {
                    Content = body,
                    ContentType = BodyType.Text
                },
                ToRecipients = new[]
                {
                    new Recipient
                    {
                        EmailAddress = new EmailAddress { Address = to }
                    }
                }
            };

            // Users[sendAsUser] addresses that mailbox by ID or user principal name, and the true
            // argument saves a copy in the sender's Sent Items.
            await _graphClient.Users[sendAsUser]
                .SendMail(message, true)
                .Request()
                .PostAsync();
        }

        /// <summary>
        /// Repeats the checks that the base DTO constructor already enforces, and adds the null
        /// check that a constructor cannot make on its own object.
        /// </summary>
        private void ValidateBaseDto(GraphAuthBaseDto dto)
        {
            if (dto == null) throw new ArgumentNullException(nameof(dto), "DTO cannot be null.");
            if (string.IsNullOrWhiteSpace(dto.TenantId))
                throw new ArgumentException("TenantId is required.", nameof(dto.TenantId));
            if (string.IsNullOrWhiteSpace(dto.ClientId))



                throw new ArgumentException("ClientId is required.", nameof(dto.ClientId));
        }

        /// <summary>
        /// Opens the personal store at the DTO's location read-only and searches by thumbprint;
        /// because validOnly is false, expired or untrusted certificates still match.
        /// </summary>
        private X509Certificate2 LoadCertificate(StoreCertificateAuthDto dto)
        {
            using (var store = new X509Store(dto.StoreLocation))
            {
                store.Open(OpenFlags.ReadOnly);
                var certs = store.Certificates.Find(
                    X509FindType.FindByThumbprint,
                    dto.Thumbprint,
                    validOnly: false);

                // A plain Exception rather than a specific type, so callers have to catch
                // Exception to handle a missing certificate.
                if (certs.Count == 0)
                    throw new Exception(
                        $"Certificate with thumbprint '{dto.Thumbprint}' not found in {dto.StoreLocation}.");

                // When several certificates match, the first in the collection is used.
                return certs[0];
            }
        }



        /// <summary>
        /// Builds a one-line diagnostic for the store-certificate flow; a load failure, including a
        /// null dto, returns early as text, and private-key access failures are folded into the
        /// text instead of being thrown.
        /// </summary>
        public string Dump(StoreCertificateAuthDto dto)
        {
            X509Certificate2 cert = null;
            try
            {
                cert = LoadCertificate(dto);
            }
            catch (Exception ex)
            {
                return "EXCEPTION LOADING CERTIFICATE: " + ex.GetType().FullName + " | " + ex.Message;
            }

            // The Windows account the process runs as, which decides whether the user or machine
            // private key can be opened.
            string identity = WindowsIdentity.GetCurrent()?.Name ?? "CURRENT NAME NOT FOUND";

            bool is64Bit = Environment.Is64BitProcess;
            bool hasPrivateKey = cert != null && cert.HasPrivateKey;

            string rsaInfo;
            try
            {
                // GetRSAPrivateKey uses the newer key API and returns null when there is no RSA
                // private key, which is reported as NULL.
                using (var rsaKey = cert.GetRSAPrivateKey())  // extension method
                {
                    rsaInfo = rsaKey == null ? "NULL" : rsaKey.GetType().FullName;
                }
            }
            catch (Exception ex)
            {
                rsaInfo = ex.GetType().FullName + " | " + ex.Message;
            }

            string legacyInfo = "";
            try
            {
                // legacyInfo stays empty unless the legacy PrivateKey property yields an
                // RSACryptoServiceProvider; if reading it throws, CSP_EX records the error.
                var provider = cert.PrivateKey as RSACryptoServiceProvider;
                if (provider != null)
                {
                    CspKeyContainerInfo info = provider.CspKeyContainerInfo;
                    // MachineKeyStore tells whether the key container is machine-wide or per-user.
                    legacyInfo = " | CSP=" + info.ProviderName +
                                 " ProviderType=" + info.ProviderType +
                                 " MachineKeyStore=" + info.MachineKeyStore;
                }
            }
            catch (Exception ex)
            {
                legacyInfo = " | CSP_EX=" + ex.GetType().FullName + " " + ex.Message;
            }

            // Output looks like "Identity=<account> Is64Bit=True Thumb=<hex> HasPrivateKey=True
            // RSA=NULL", followed by any CSP details.
            return
                "Identity=" + identity +
                " Is64Bit=" + is64Bit +
                " Thumb=" + (cert == null ? "NULL" : cert.Thumbprint) +
                " HasPrivateKey=" + hasPrivateKey +
                " RSA=" + rsaInfo +
                legacyInfo;
        }



    }
}
