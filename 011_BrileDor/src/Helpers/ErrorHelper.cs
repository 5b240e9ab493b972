/*
 * Flattens an exception into one line of text for logging, appending the message, inner exception,
 * source and stack trace, each only when present. A null exception or null message yields an empty
 * string.
 */
using System;
using System.Linq;
using System.Text;
using System.Web;

namespace BrileDor.Helpers
{
    public class ErrorHelper
    {
        public static string FormatErrorString(Exception ex)
        {
            StringBuilder sb = new StringBuilder();
            if (ex != null && ex.Message != null)
            {
                sb.Append(" Error start: Message:" + ex.Message);
            }
            else
            {
                return "";
            }
            if (ex.InnerException != null)
            {
                sb.Append(" InnerException:" + ex.InnerException.ToString());
            }
            if (ex.Source != null)
            {
                sb.Append(" Source: " + ex.Source);
            }
            if (ex.StackTrace != null)
            {
                sb.Append(" StackTrace: " + ex.StackTrace);
            }
            return sb.ToString();
        }
    }
}
