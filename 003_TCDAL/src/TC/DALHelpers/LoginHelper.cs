/*
 * LoginPageDetails only carries login-page display settings. LoginHelper provides two static
 * checks: one compares an entered password with the decrypted stored value, and one strips a
 * domain or folder prefix from a login name.
 */
using System;
using System.Linq;
using TC.DAL.Exceptions;
using TC.DAL.DataMGT;

namespace TC.DALHelpers
{
    public class LoginPageDetails
    {
        public string buttonColour { get; set; }
        public string buttonColourHover { get; set; }
        public string backgroundColour { get; set; }
        public string brandingImageUrl { get; set; }
        public bool Display2FAInput{ get; set; }
        public bool EnableSubmitButton { get; set; }
    }

    public class LoginHelper
    {

        /// <summary>
        /// Two empty values count as a match. Otherwise the stored value is decrypted with
        /// LegacyEncryptDecrypt and compared case-sensitively, so the result rests on what Decrypt
        /// returns when only one side is empty.
        /// </summary>
        public static bool ValidateUserPassword(string userEnteredPassowrd, string databasePassword)
        {
            bool blnMatched = false;

            var databasePasswordEncrypted = databasePassword;

            if (string.IsNullOrEmpty(userEnteredPassowrd) == true && string.IsNullOrEmpty(databasePassword) == true)
            {
                blnMatched = true;


            }
            else if (LegacyEncryptDecrypt.Decrypt(databasePasswordEncrypted) == userEnteredPassowrd)
            {
                blnMatched = true;

            }

            return blnMatched;
        }

        public static string ExtractUsername(string fullUsername)
        {
            //split login account, e.g timetable windows account, e.g timetable\admin
            string loginUsername = fullUsername;
            // A forward slash is checked first, so "a/b\c" gives "b\c". Last takes the text after
            // the final separator, and a name ending in a separator gives an empty string. A null
            // name throws on Contains.
            if (fullUsername.Contains("/"))
            {
                loginUsername = fullUsername.Split('/').Last();
            }
            else if (fullUsername.Contains("\\"))
            {
                loginUsername = fullUsername.Split('\\').Last();
            }
            return loginUsername;
        }

    }
}
