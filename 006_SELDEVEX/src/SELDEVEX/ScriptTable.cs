using System.Web;
using System.Web.Security;
using System.Data.SqlClient;

namespace SELDEVEX
{
    /// <summary>
    /// This class can be used to generate scripts for populating a basic data onto a blank appstore database
    /// </summary>
    public class ScriptTable
    {
        #region Properties

        public string Table { get; set; }

        public string ParentTable { get; set; }

        public string ColumnLink { get; set; }

        public string Filter { get; set; }

        public string InsertScript { get; set; }

        public string OrderBy { get; set; }

        #endregion
    }
}
