using System;
using System.Collections.Generic;
using System.Linq;
using System.IO; //Allow to stream files
using System.Web;
using System.Text.RegularExpressions;

namespace SELDEVEX
{
    /// <summary>
    /// General SELDEVEX code library
    /// </summary>
    public class CodeLibrary
    {   
        public static String GetCurrentAcademicYearCode()
        {
            String AcademicYearCode = "";
            DateTime now = DateTime.Now;
            if (now.Month >= 8)
            {
                AcademicYearCode += (now.Year - 2000).ToString();
            }
            else
            {
                AcademicYearCode += (now.Year - 2000 - 1).ToString();
            }
            AcademicYearCode += "/";

            if (now.Month >= 8)
            {
                AcademicYearCode += (now.Year - 2000 + 1).ToString();
            }
            else
            {
                AcademicYearCode += (now.Year - 2000).ToString();
            }

            return AcademicYearCode;
        }

        public static int GetCurrentAcademicYearID()
        {
            DataHelper dataHelper = new DataHelper { SQLQuery = "SELECT AcademicYearID FROM AcademicYear WHERE AcademicYearCode = @AcademicYearCode" };
            dataHelper.AddParameter("AcademicYearCode", CodeLibrary.GetCurrentAcademicYearCode(), System.Data.SqlDbType.VarChar);

            return Int32.Parse(dataHelper.ExecuteScalar());
        }

        /// <summary>
        /// Null values. Similar affect to the coalesce statement
        /// </summary>
        /// <param name="Value"></param>
        /// <param name="ValueIfNull"></param>
        /// <returns></returns>
        public static string NZ(string Value, string ValueIfNull)
        {
            if (Value == null)
            {
                return ValueIfNull;
            }
            else
            {
                return Value;
            }
        }

        public static T NZ<T>(T Value, T ValueIfNull)
        {
            return Value == null ? ValueIfNull : Value;
        }

        /// <summary>
        /// Enumerate values from an enum class
        /// </summary>
        /// <typeparam name="T"></typeparam>
        /// <returns></returns>
        public static IEnumerable<T> GetEnumValues<T>()
        {
            return Enum.GetValues(typeof(T)).Cast<T>();
        }

        /// <summary>
        /// Download a file
        /// </summary>
        /// <param name="file"></param>
        /// <param name="FileName"></param>
        public static void DownloadFile(byte[] file, String FileName)
        {
            HttpResponse response = HttpContext.Current.Response;

            response.Clear();
            response.ClearContent();
            response.ClearHeaders();
            response.ContentType = "application/file";

            response.AddHeader("content-disposition", "attachment;filename=" + FileName);
            response.OutputStream.Write(file, 0, file.Length);

            response.Flush();
            response.End();
        }

        public static void DownloadFile(String path, String FileName)
        {
            CodeLibrary.DownloadFile(System.IO.File.ReadAllBytes(AppDomain.CurrentDomain.BaseDirectory + path + FileName), FileName);
        }

        /// <summary>
        /// Remove HTML markup from string
        /// </summary>
        /// <param name="HTML"></param>
        /// <returns></returns>
        public static String RemoveHTML(String HTML)
        {
            if (HTML == null)
            {
                return null;
            }
            HTML = System.Web.HttpUtility.HtmlDecode(HTML);
            return Regex.Replace(HTML, "<.*?>", String.Empty);
        }

        /// <summary>
        /// Split string by capital letter
        /// </summary>
        /// <param name="StringToSplit"></param>
        /// <returns></returns>
        public static String SplitStringByCapitalLetter(String StringToSplit)
        {
            return string.Join(" ", Regex.Split(StringToSplit, @"(?<!^)(?=[A-Z](?![A-Z]|$))"));
        }

        #region Conversion
        /// <summary>
        /// Check if string is numeric
        /// </summary>
        /// <param name="input"></param>
        /// <returns></returns>
        public static Boolean IsNumeric(String input)
        {
            double test;
            return double.TryParse(input, out test);
        }

        /// <summary>
        /// Check if string is Int32
        /// </summary>
        /// <param name="input"></param>
        /// <returns></returns>
        public static Boolean IsInt32(String input)
        {
            Int32 test;
            return Int32.TryParse(input, out test);
        }

        /// <summary>
        /// Check if string is date
        /// </summary>
        /// <param name="input"></param>
        /// <returns></returns>
        public static Boolean IsDate(String input)
        {
            DateTime test;
            return DateTime.TryParse(input, out test);
        }

        /// <summary>
        /// Check if string is time
        /// </summary>
        /// <param name="input"></param>
        /// <returns></returns>
        public static Boolean IsTime(String input)
        {
            TimeSpan test;
            return TimeSpan.TryParse(input, out test);
        }

        /// <summary>
        /// Check if string is boolean
        /// </summary>
        /// <param name="input"></param>
        /// <returns></returns>
        public static Boolean IsBoolean(String input)
        {
            Boolean test;
            return Boolean.TryParse(input, out test);
        }
        #endregion

        #region Date Time
        /// <summary>
        /// Convert any date time into human readable text
        /// </summary>
        /// <param name="ComparisionDate"></param>
        /// <param name="FutureIsPositive"></param>
        /// <param name="ComparisonWithMidnight"></param>
        /// <returns></returns>
        public static String DateAge(DateTime ComparisionDate, Boolean FutureIsPositive, Boolean ComparisonWithMidnight)
        {
            DateTime ComparisonDate = ComparisonWithMidnight ? DateTime.Today : DateTime.Now;
            Double HourDifference = System.Math.Abs((ComparisonDate - ComparisionDate).TotalHours);
            TimeSpan timeSpan;

            if (FutureIsPositive)
            {
                timeSpan = ComparisionDate - ComparisonDate;
            }
            else
            {   
                timeSpan = ComparisonDate - ComparisionDate;
            }

            if (HourDifference < 1) //Check minutes
            {
                return timeSpan.Minutes == 0 ? "now" : timeSpan.Minutes + "m";
            }
            else if (HourDifference < 24) //Check hours
            {
                return timeSpan.Hours + "h";
            }
            else if (HourDifference < 168) //Check days
            {                
                return timeSpan.Days + "d";
            }
            else if (HourDifference < 744) //Check weeks
            {                
                return (timeSpan.Days / 7) + "w";
            }
            else
            {
                return (timeSpan.Days / 31) + "mo";
            }
        }
        #endregion
    }
}
