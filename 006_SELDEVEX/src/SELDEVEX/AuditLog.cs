/*
 * Declares an empty class with no members, data or behaviour.
 */
using System.Web;

namespace SELDEVEX
{
    public class AuditLog
    {
    }
}
