// Stand-in for ELMAH's SqlErrorLog (Elmah.dll), which can't be had here: only the members that
// SELDEVEX.ErrorLogging calls (its two constructors and the overridable connection string).
using System.Collections;

namespace Elmah
{
    public class SqlErrorLog
    {
        private readonly string connectionString;

        public SqlErrorLog(string connectionString) { this.connectionString = connectionString; }

        public SqlErrorLog(IDictionary config) { this.connectionString = config?["connectionString"] as string; }

        public virtual string ConnectionString { get { return connectionString; } }
    }
}
