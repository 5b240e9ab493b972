/*
 * Checks credentials and Windows logins against the enabled rows of the User table, reads the
 * configured authentication mode, wraps password encryption, and creates and emails random
 * passwords. CheckWindowsAuthentication combines these: under Windows authentication it strips the
 * domain from the login name and refuses names not found as enabled users.
 */
using System;
using System.Text;
using System.Web;
using System.Web.Configuration;
using System.Data;

namespace SELDEVEX
{
    public class Security
    {
        public static bool IsUserValid(string UserName, string Password)
        {
            UserView U = new UserView();
            DataHelper DH = new DataHelper();
            DH.SQLQuery = "SELECT * FROM [User] WHERE UserName = @UserName AND Enabled=1";
            DH.AddParameter("UserName", UserName, System.Data.SqlDbType.VarChar);
            // Any failure makes the method return false rather than throw, including no matching
            // row (the [0] index throws) or a database error.
            try
            {
                U = DH.CreateList<UserView>()[0]; 
                // The entered password is compared with the stored value after decryption, so the
                // match is exact and case-sensitive.
                if (Password == EncryptionQuavaRo.Decrypt(U.Password))
                {
                    return true;
                }
                else
                {
                    return false;
                }
            }
            catch
            {
                return false;
            }
        }

        public static bool IsUserValid(string UserName)
        {
            UserView U = new UserView();
            DataHelper DH = new DataHelper();
            DH.SQLQuery = "SELECT * FROM [User] WHERE UserName = @UserName AND Enabled=1";
            DH.AddParameter("UserName", UserName, System.Data.SqlDbType.VarChar);
            try
            {
                // Only existence matters: an enabled row with this name makes the user valid,
                // while no row throws and gives false.
                U = DH.CreateList<UserView>()[0];
                return true;
            }
            catch
            {
                return false;
            }
        }

        public static AuthenticationMode AuthenticationMode()
        { 
            // Reads the authentication mode from the system.web section of the configuration at
            // the application root.
            return ((System.Web.Configuration.SystemWebSectionGroup)(System.Web.Configuration.WebConfigurationManager.OpenWebConfiguration("~").GetSectionGroup("system.web"))).Authentication.Mode;
        }

        public static string WindowsUsername()
        {
            return ((System.Security.Principal.WindowsIdentity)HttpContext.Current.User.Identity).Name.Split('\\')[1];
        }

        public static bool CheckWindowsAuthentication()
        {
            // Only Windows authentication is checked here; any other mode passes.
            if (SELDEVEX.Security.AuthenticationMode() == System.Web.Configuration.AuthenticationMode.Windows)
            {
                string UserName = SELDEVEX.Security.WindowsUsername();

                if (!IsUserValid(UserName))
                {
                    NoAccess NA = new NoAccess();
                    NA.MessageHeader = "Unable To login to the Website with Window Authentication";
                    NA.MessageText = "The Username '" + UserName + "' is not a valid username within the system.";
                    NA.RedirectToNoAccessPage();

                    return false;
                }
                else
                {
                    return true;
                }

            }
            else
            {
                return true;
            }
        }

        public static string EncrytPassword(string Password)
        {
            return EncryptionQuavaRo.Encrypt(Password);
        }

        public static string DecrytPassword(string EncryptedPassword)
        {
            return EncryptionQuavaRo.Decrypt(EncryptedPassword);
        }

        private static System.Security.Cryptography.RandomNumberGenerator rd { get; set; }

        public static string CreateRandomPassword()
        {
            // The generator is created lazily on first use and then shared by every later call
            // through the static property.
            if (rd == null)
                rd = System.Security.Cryptography.RandomNumberGenerator.Create();

            int PasswordLength = 16;

            string ValidChars = "ABCDEFGHJKLMNOPQRSTUVWXYZabcdefghijkmnopqrstuvwxyz0123456789!@$?_-";
            char[] chars = new char[PasswordLength];
            byte[] RandomBytes = new byte[4];
            for (int i = 0; i < PasswordLength; i++)
            {
                rd.GetBytes(RandomBytes);
                chars[i] = ValidChars[(int)(BitConverter.ToUInt32(RandomBytes, 0) % (uint)ValidChars.Length)];
            }

            return new string(chars);
        }

        public static void EmailPassword(SELDEVEX.UserView User, string Password)
        {
            // The body is HTML and carries the site's base URL, the username and the password
            // exactly as passed in.
            SELDEVEX.Email.CreateEmail(User.Forenames, User.EmailAddress, "Change of Password for " + User.Forenames + " " + User.Surname, "The details to access " + SELDEVEX.GlobalSetting.ProductName + " are as follows...<br/>URL: <a href='" + URLHelper.GetBaseUrl() + "'>" + URLHelper.GetBaseUrl() + "</a><br/>Username: " + User.UserName + "<br/> Password: " + Password
                                                        );
        }
    }
}
