using System.Web;
using System.Web.Mvc;
using BrileDor.Cache;
using BrileDor.Helpers;

namespace BrileDor.Controllers
{
    public partial class MarkbookMaintController : Controller
    {
        /// <summary>
        /// Markbook administrators are either OneGrade administrators
        /// or users flagged as markbook administrators.
        /// </summary>
        private static bool CanAdministerMarkbook(HttpContext context)
        {
            var userDetails = SecurityHelper.GetUserLoginDetails(
                                        context);

            // Either flag alone grants markbook administration.
            return userDetails.IsAdmin ||
                userDetails.IsMarkbookAdministrator;
        }

        /// <summary>
        /// Indicates whether only markbook administrators can create
        /// new markbooks or not.
        /// </summary>
        private static bool OnlyMarkbookAdministratorsCanCreateMarkbook()
        {
            // A missing flag or a null FlagValue yields false, so creation stays open to everyone
            // unless the flag is present and set; the flag read here is
            // OrganisationsMustObtainApprovalToUseMarkbooks.
            return SystemFlagsCache
                .GetSystemFlagByID(SystemFlagID.OrganisationsMustObtainApprovalToUseMarkbooks)?.FlagValue ?? false;
        }
    }
}
