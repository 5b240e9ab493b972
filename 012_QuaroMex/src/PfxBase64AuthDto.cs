/*
 * Holds Base64-encoded PFX data and its password; unlike the other settings types, it stores both
 * without checks and leaves validation to the sender.
 */
namespace QuaroMex
{
    public class PfxBase64AuthDto : GraphAuthBaseDto
    {
        public string Base64Pfx { get; }
        public string Password  { get; }

        public PfxBase64AuthDto(string tenantId, string clientId, string base64Pfx, string password)
            : base(tenantId, clientId)
        {
            Base64Pfx = base64Pfx;
            Password  = password;
        }
    }
}
