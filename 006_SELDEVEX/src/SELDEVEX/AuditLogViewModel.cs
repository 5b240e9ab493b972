using System.Web;

namespace SELDEVEX
{
    /// <summary>
    /// Audit Log View Model
    /// </summary>
    public class AuditLogViewModel
    {
        /// <summary>
        /// Constructor
        /// </summary>
        public AuditLogViewModel()
        {
        }
    }
}
