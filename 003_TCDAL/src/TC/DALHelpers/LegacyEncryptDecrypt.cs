/*
 * Wraps an encrypt/decrypt helper. Only decryption is given a pass phrase, looked up through
 * Utils.GetPassPhrase. A failed decrypt is traced and returned as an empty string.
 */
using System;
using System.Linq;
using ValnoRa;
using TC.DAL.Utils;

namespace TC.DALHelpers
{
    public class LegacyEncryptDecrypt
    {
        public static string Encrypt(string plainText)
        {
            return EncryptDecrypt.Encrypt(plainText);
        }

        public static string Decrypt(string cipherText)
        {
            try
            {
                return EncryptDecrypt.Decrypt(cipherText, Utils.GetPassPhrase("PASSPHRASE_PLACEHOLDER"));
            }
            catch (Exception ex)
            {
                string methodName = "LegacyEncryptDecrypt.Decrypt";
                string errMsg = "Error from " + methodName + ": " + ex.Message;
                Trace.TraceErrorDAL("", methodName, errMsg, "", null);
                // Callers cannot tell a failed decrypt from one whose plain text was empty.
                return "";
            }
        }

    }
}
