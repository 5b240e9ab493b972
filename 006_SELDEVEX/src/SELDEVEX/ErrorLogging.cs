/*
 * Writes Elmah error log entries to SQL Server. The connection string is read from application
 * state each time it is needed, instead of using the value given to the constructor.
 */
using Elmah;
using System;
using System.Collections.Generic;
using System.Web;
using System.Web.UI;

namespace SELDEVEX
{
    public class ErrorLogging : SqlErrorLog
    {
        #region Constructors

        public ErrorLogging(String connectionString) : base(connectionString) { }

        public ErrorLogging(System.Collections.IDictionary config) : base(config) { }

        #endregion

        public override string ConnectionString
        {
            get
            {
                // This needs a current HttpContext and a DatabaseConnectionString application
                // entry, or the lookup throws.
                return HttpContext.Current.Application["DatabaseConnectionString"].ToString();
            }
        }
    }
}
