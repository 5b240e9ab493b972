/*
 * Pairs a dashboard section with an error message string.
 */
using System.Web;

namespace SELDEVEX
{
    public class DashboardSectionError
    {
        public DashboardSection DashboardSection { get; set; }
        public string ErrorMessage { get; set; }
    }
}
