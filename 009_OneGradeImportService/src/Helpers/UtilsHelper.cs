/*
 * Small string checks on digit-only input and a current-time string used to prefix trace messages.
 */
using System;
using System.Linq;
namespace OneGradeImportService.Helpers
{
    public static class UtilsHelper
    {
        /// <summary>
        /// An empty string counts as numeric, since All is true for no characters. A null value
        /// throws inside the try and returns false.
        /// </summary>
        public static bool IsNumeric(string value)
        {
            bool isNum = false;
            try
            {
                isNum = value.All(char.IsNumber);
            }
            catch
            {
                isNum = false;
            }
            return isNum;
        }

        /// <summary>
        /// Empty, overflowing or non-ASCII numeric strings pass IsNumeric but make Convert.ToInt32
        /// throw, so they return false, as do zero and "0000".
        /// </summary>
        public static bool IsPositiveNumeric(string value)
        {
            bool isNum = false;
            try
            {
                if (IsNumeric(value))
                {
                    if (Convert.ToInt32(value) > 0)
                    {
                        isNum = true;
                    }
                }
            }
            catch
            {
                isNum = false;
            }
            return isNum;
        }
        public static string GetLongTimeString()
        {
            return DateTime.Now.ToLongTimeString();
        }
    }

}
