/*
 * Keeps shared, process-wide settings as strings in ASP.NET application state, which every request
 * and user sees. Values are keyed either by an ApplicationVariable name or by a free-form string.
 * ApplicationStartup runs a fixed sequence of steps: it stores the assembly version, builds the
 * connection string and tests the database. Only if the test succeeds does it read the database
 * version, check licences when GlobalSetting.RequiresLicence is set, and compile the theme. Each
 * step writes its outcome back through SetApplicationValue, with booleans stored as "True" or
 * "False", so later pages read results rather than repeat the checks.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using System.IO;
using System.Net;
using System.Web;
using System.Web.Configuration;

namespace SELDEVEX
{
    public class ApplicationHelper
    {
        /// <summary>
        /// Each member's ToString() name is the storage key, so renaming a member changes the key.
        /// ThemeHelper builds the ThemeOneGrade* keys by string concatenation and must keep
        /// matching these names.
        /// </summary>
        public enum ApplicationVariable
        {
            DatabaseConnectionString,
            DatabaseConnectionValid,
            DatabaseConnectionInvalidReason,
            DatabaseVersion,
            ApplicationVersion,
            Office365ConnectionValid,
            Office365ConnectionInvalidReason,
            UseRegisters,
            ThemeCSS,
            ThemeOneGradeName,
            ThemeOneGradeLogo,
            ThemeOneGradeFavicon
        }

        public static void SetApplicationValue(ApplicationVariable ApplicationVariable, string ApplicationValue)
        {
            System.Web.HttpContext.Current.Application[ApplicationVariable.ToString()] = ApplicationValue;
        }

        public static void SetApplicationValue(string ApplicationVariable, string ApplicationValue)
        {
            System.Web.HttpContext.Current.Application[ApplicationVariable] = ApplicationValue;
        }

        /// <summary>
        /// Precondition: the key must already be set. A missing entry is null, and calling ToString
        /// on it throws NullReferenceException.
        /// </summary>
        public static string GetApplicationValue(ApplicationVariable ApplicationVariable)
        {
            return System.Web.HttpContext.Current.Application[ApplicationVariable.ToString()].ToString();
        }

        /// <summary>
        /// Throws the same way as the enum overload when the key is absent, so callers unsure of
        /// the key should test it with HasApplicationValue first.
        /// </summary>
        public static string GetApplicationValue(string ApplicationVariable)
        {
            return System.Web.HttpContext.Current.Application[ApplicationVariable].ToString();
        }

        public static bool HasApplicationValue(string ApplicationVariable)
        {
            return System.Web.HttpContext.Current.Application[ApplicationVariable] != null;
        }

        public static void ApplicationStartup()
        {
            // The connection string is generated before CheckDatabaseConnection because the check
            // opens a connection with it.
            SetApplicationVersion();

            DatabaseConnection databaseConnection = new DatabaseConnection();
            databaseConnection.GenerateConnectionString();

            // On a failed check the method returns early, leaving DatabaseVersion, the licence
            // entries and the theme values unset, so getters for those keys would throw.
            if (!CheckDatabaseConnection()) return;
            CheckDatabaseVersion();

            if (GlobalSetting.RequiresLicence) CheckLicenceKeys();
            ThemeHelper.SetApplicationTheme();
        }

        public static void CheckLicenceKeys()
        {
            // Marks every licence already held in application state as Invalid before rereading
            // the table. A product whose row has gone then stays Invalid instead of keeping its
            // old result; keys that were never set are not created here.
            foreach (LicenceKey.LicenceType LicenceType in Enum.GetValues(typeof(LicenceKey.LicenceType)))
            {
                string _ApplicationVariable = "Licence" + LicenceType.ToString();
                if (HasApplicationValue(_ApplicationVariable)) SetApplicationValue(_ApplicationVariable, LicenceKey.LicenceValidity.Invalid.ToString());
            }

            DataHelper db = new DataHelper();
            db.SQLQuery = "SELECT * FROM SystemLicenceKey";

            // Each row overwrites "Licence" plus its ProductCode with the VerifyLicenceKey result
            // text; if two rows share a product, the later row wins.
            foreach (OneGradeWeb.SystemLicenceKeyView row in db.CreateList<OneGradeWeb.SystemLicenceKeyView>())
            {
                LicenceKeyQuavaRo licenceKey = new LicenceKeyQuavaRo();
                licenceKey.Product = row.ProductCode;
                licenceKey.OrganisationCode = row.OrganisationCode;
                licenceKey.LicenceKey = row.LicenceKey;

                string licenceValidity = licenceKey.VerifyLicenceKey().ToString();

                //Put the value into an application.
                System.Web.HttpContext.Current.Application["Licence" + licenceKey.Product] = licenceValidity;

            }

        }

        /// <summary>
        /// Fetches the URL with a 10-second timeout and returns the response body as text; any
        /// exception during the request or read returns the string "true".
        /// </summary>
        private static string IsLicenceValid(string url)
        {
            //Create a stream for the file
            Stream stream = null;

            //This variable represents the WebRequest that is going to fetch 
            //the file from the position (url).
            WebRequest req = WebRequest.Create(url);

            req.Timeout = 10000;

            //Allocate response for WebRequest.
            try
            {
                HttpWebResponse resp = (HttpWebResponse)req.GetResponse();
                //Get Data Stream from the response.
                stream = resp.GetResponseStream();
                StreamReader SR = new StreamReader(stream);
                string docContent = SR.ReadToEnd();
                SR.Close();
                stream.Close();
                resp.Close();

                return docContent;
            }
            catch (Exception)
            {
                return "true";
            }
        }

        /// <summary>
        /// ValidateConnection reports success as the exact string "true"; any other text is kept as
        /// the failure reason. The valid flag is stored as "True" or "False" from bool.ToString.
        /// </summary>
        public static bool CheckDatabaseConnection()
        {
            DataHelper db = new DataHelper();
            string dbstatus = db.ValidateConnection();

            SetApplicationValue(ApplicationVariable.DatabaseConnectionValid, (dbstatus == "true").ToString());
            if (dbstatus != "true") SetApplicationValue(ApplicationVariable.DatabaseConnectionInvalidReason, dbstatus);

            return (dbstatus == "true");
        }

        public static void CheckDatabaseVersion()
        {
            DataHelper db = new DataHelper();
            db.SQLQuery = "SELECT * FROM SystemVersionWeb";
            DataTable retVal = new DataTable();

            try
            {
                retVal = db.CreateDataTable();
                SetApplicationValue(ApplicationVariable.DatabaseVersion, retVal.Rows[0]["Major"].ToString() + "." + retVal.Rows[0]["Minor"].ToString() + "." + retVal.Rows[0]["Build"].ToString() + "." + retVal.Rows[0]["Revision"].ToString());
            }
            catch (Exception ex)
            {
                SetApplicationValue(ApplicationVariable.DatabaseConnectionValid, "False");
                SetApplicationValue(ApplicationVariable.DatabaseConnectionInvalidReason, ex.Message);
            }
        }

        /// <summary>
        /// At run time ApplicationInstance is the generated global.asax type, so its BaseType is
        /// the application's own class and the version comes from the web application's assembly.
        /// </summary>
        public static void SetApplicationVersion()
        {
            SetApplicationValue(ApplicationVariable.ApplicationVersion, System.Web.HttpContext.Current.ApplicationInstance.GetType().BaseType.Assembly.GetName().Version.ToString());
        }
    }
}
