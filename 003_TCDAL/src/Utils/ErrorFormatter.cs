/*
 * Turns an exception into multi-line text: its message, then its inner exception, source and stack
 * trace, each on its own line and skipped when null.
 */
namespace TC.DAL.Utils
{
    using System;
    using System.Linq;
    using System.Text;
    
    /// <summary>
    /// custom class to format errors in a consistent class
    /// </summary>
    public static class ErrorFormatter
    {
        public static string FormatErrorString(Exception ex)
        {

            StringBuilder sbuilder = new StringBuilder("");

            // A null exception or message gives an empty string; otherwise the text starts with a
            // line break, so it can be appended straight after other trace text.
            if (ex != null && ex.Message != null)
            {
                sbuilder.Append(Environment.NewLine);
                sbuilder.Append(" Error Message:" + ex.Message); //mandatory
                sbuilder.Append(Environment.NewLine);
            }
            else
            {
                return "";
            }

            if (ex.InnerException != null)
            {
                // The inner exception's ToString already includes its own message and stack trace.
                sbuilder.Append(" InnerException:" + ex.InnerException.ToString());
                sbuilder.Append(Environment.NewLine);
            }

            if (ex.Source != null)
            {
                sbuilder.Append(" Source: " + ex.Source);
                sbuilder.Append(Environment.NewLine);
            }

            if (ex.StackTrace != null)
            {
                sbuilder.Append(" StackTrace: " + ex.StackTrace);
                sbuilder.Append(Environment.NewLine);
            }
            return sbuilder.ToString();
           
        }
    }
}
