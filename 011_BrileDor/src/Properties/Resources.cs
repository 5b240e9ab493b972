/*
 * Fixed English texts kept as compile-time constants, so each use is copied into the calling
 * assembly when it is built, and a changed text needs its callers rebuilt. Nothing here is read
 * from a resource file or chosen by culture.
 */
namespace BrileDor.Properties
{
    /// <summary>The messages the error pages, sign-out and student access checks show.</summary>
    public static class Resources
    {
        public const string MSG_GENERIC_AJAX_ERROR = "An error occurred while talking to the server. Please try again.";
        public const string MSG_GENERIC_DATABASE_ERROR = "A database error occurred. Please try again or contact your administrator.";
        public const string MSG_GENERIC_GRID_EROR = "An error occurred loading the grid data.";
        public const string MSG_GENERIC_UNKNOWN_ERROR = "An unexpected error occurred.";
        public const string MSG_LOGOUT_INFO = "Close your browser to complete signing out.";
        public const string MSG_LOGOUT_MSG = "You have been logged out.";
        public const string MSG_MISSING_CONNECTION_STRING_ERROR = "The database connection is not configured (OGP_CONNECTION_* settings in Web.config).";
        public const string MSG_MISSING_DATA_ERROR = "The requested data could not be found.";
        public const string MSG_MISSING_STUDENT_ACCESS = "You do not have access to this student.";
        public const string MSG_TECH_MSG = "Technical details have been written to the log.";
    }
}
