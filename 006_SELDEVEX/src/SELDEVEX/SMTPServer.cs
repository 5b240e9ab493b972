namespace SELDEVEX
{
    /// <summary>
    /// Shared library to call email server
    /// </summary>
    public class SMTPServer
    {
        //Declare static properties of the email server
        public static bool Enabled { get; set; }
        public static string ServerName { get; set; }
        public static string Username { get; set; }
        public static string Password { get; set; }
        public static string FromAddress { get; set; }
        public static int? Port { get; set; }
        public static bool? EnableSSL { get; set; }
    }
}
