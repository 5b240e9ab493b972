/*
 * Holds display flags for a dashboard section's buttons plus LoadDashboardSectionID. Through their
 * backing fields, filter, export and refresh default to on, and load and expand default to off.
 */
using System.Web;

namespace SELDEVEX
{
    public class DashboardSectionButton
    {
        private bool _HasFilter = true;
        public bool HasFilter { get { return _HasFilter; } set { _HasFilter = value; } }
        private bool _HasExport = true;
        public bool HasExport { get { return _HasExport; } set { _HasExport = value; } }
        private bool _HasLoad = false;

        private bool _HasRefresh = true;
        public bool HasLoad { get { return _HasLoad; } set { _HasLoad = value; } }
        public bool HasRefresh { get { return _HasRefresh; } set { _HasRefresh = value; } }

        private bool _HasExpand = false;
        public bool HasExpand { get { return _HasExpand; } set { _HasExpand = value; } }

        public int LoadDashboardSectionID { get; set; }
    }
}
