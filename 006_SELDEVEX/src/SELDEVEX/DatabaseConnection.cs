/*
 * Builds a SQL Server connection string from the Server, Database, UserName, Password and
 * UseWindowsAuthentication app settings, then stores it in application state under
 * "DatabaseConnectionString".
 */
#region libraries
using System.Web;
using System.Web.UI.WebControls;
using System.Configuration;
using System.Linq;
using System.Data.SqlClient;
using System.Data.Common;
using System.Data.OleDb;
using System.Text;
using System.Xml.Xsl;
#endregion

namespace SELDEVEX
{
    public class DatabaseConnection
    {
        public void GenerateConnectionString()
        {
            // bool.Parse throws if UseWindowsAuthentication is missing or not a true/false value.
            // The connection timeout is fixed at 30 seconds.
            string ConnectionString = BuildSQLConnectionString(ConfigurationManager.AppSettings["Server"],
                                                            ConfigurationManager.AppSettings["Database"],
                                                            ConfigurationManager.AppSettings["UserName"],
                                                            ConfigurationManager.AppSettings["Password"],
                                                            bool.Parse(ConfigurationManager.AppSettings["UseWindowsAuthentication"]),
                                                            30);

            System.Web.HttpContext.Current.Application["DatabaseConnectionString"] = ConnectionString;
        }

        /// <summary>
        /// With Windows authentication, Username and Password are ignored and Integrated
        /// Security=True is added instead. For example, server "S", database "D" and timeout 30
        /// give "server=S;Initial Catalog=D;Connection TimeOut=30;Integrated Security=True".
        /// </summary>
        public static string BuildSQLConnectionString(string Server, string DatabaseName, string Username, string Password, bool WindowsAuthentication, int ConnectionTimeout)
        {
            StringBuilder SB = new StringBuilder();

            SB.Append("server=");
            SB.Append(Server);
            SB.Append(";Initial Catalog=");
            SB.Append(DatabaseName);
            SB.Append(";Connection TimeOut=");
            SB.Append(ConnectionTimeout);

            if (!WindowsAuthentication)
            {
                SB.Append(";User ID=");
                SB.Append(Username);
                SB.Append(";password=");
                SB.Append(Password);
            }
            else
            {
                SB.Append(";Integrated Security=True");
            }

            return SB.ToString();
        }
    }
}
