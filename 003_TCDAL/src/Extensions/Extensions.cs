/*
 * Shared helpers for the data layer: a DataSet that also carries a success flag with a technical
 * and a user-facing message, fixed-format date strings, and string checks. Both date methods build
 * their patterns from the two format getters, so changing a getter changes every string they
 * produce.
 */
using System;
using System.Data;
using System.Globalization;
using System.Linq;

namespace TC.DAL.Extensions
{
    public class TCDataSet : DataSet
    {
        #region Public Help Variables

        /// <summary>
        /// The backing fields start at their defaults, so a new TCDataSet reports Success false
        /// with null messages until they are set.
        /// </summary>
        bool _Success;
        public bool Success
        {
            get { return _Success; }
            set { _Success = value; }
        }

        string _ErrMsg;
        public string ErrMsg
        {
            get { return _ErrMsg; }
            set { _ErrMsg = value; }
        }

        string _FriendlyMsg;
        public string FriendlyMsg
        {
            get { return _FriendlyMsg; }
            set { _FriendlyMsg = value; }
        }

        #endregion
    }

    public static class DateExtensions
    {
        public static string GetOnegradeDateFormat()
        {
            return "dd/MM/yyyy"; 
        }

        public static string GetOnegradeTimeFormat()
        {
            return "HH:mm:ss";
        }

        /// <summary>
        /// Formats with the invariant culture, so the slash in the pattern comes out as a slash on
        /// any machine; DateTime.MinValue gives an empty string as the no-date value.
        /// </summary>
        public static string ToOnegradeDateString(this DateTime value)
        {
            string _return = "";
            var _format = GetOnegradeDateFormat();

            if (Convert.IsDBNull(value))
            {
                _return = "";
            }
            else if (value == DateTime.MinValue)
            {
                _return = "";
            }
            else
            {
                _return = value.ToString(_format, CultureInfo.InvariantCulture);
            }

            return _return;
        }

        public static string ToQuavaroDateString(this DateTime value) => value.ToOnegradeDateString();

        /// <summary>
        /// The pattern is dd/MM/yyyy HH:mm:ss on a 24-hour clock; MinValue again gives an empty
        /// string.
        /// </summary>
        public static string ToOnegradeDateTimeString(this DateTime value)
        {
            string _return = "";
            var _format = GetOnegradeDateFormat() + " " + GetOnegradeTimeFormat();

            if (Convert.IsDBNull(value))
            {
                _return = "";
            }
            else if (value == DateTime.MinValue)
            {
                _return = "";
            }
            else
            {
                _return = value.ToString(_format, CultureInfo.InvariantCulture);
            }

            return _return;
        }
    }

    public static class StringExtensions
    {
        public static bool IsStringNumeric(this string value) 
        {
            Console.WriteLine(string.Format("{0}", value));
            // True only if every character is a Unicode number, so "-5" and "1.5" give false, an
            // empty string gives true, and null throws from All.
            return value.All(Char.IsNumber);
        }

        public static string ToTitleCase(this string value)
        {
            var cultureInfo = new CultureInfo("en-US", false);
            TextInfo textInfo = cultureInfo.TextInfo;
            // Lower-cases first because ToTitleCase leaves all-capital words unchanged; "JOHN
            // SMITH" becomes "John Smith".
            return textInfo.ToTitleCase(value.ToLower());
        }

        public static bool Is_Numeric(this string value)
        {
            Console.WriteLine(string.Format("{0}", value));
            return value.All(Char.IsNumber);
        }
    }
}
