/*
 * Controls access to MVC actions by licence. A request is refused, and redirected to the no-access
 * page, when the licence for the configured type is not valid. If an excluded permission group is
 * set, only authenticated users outside that group are checked. Unauthenticated users and members
 * of the excluded group pass regardless of the licence.
 */
using System;
using System.Web;
using System.Web.Mvc;
using System.Web.Routing;

namespace SELDEVEX
{
    public class LicenceCheckAttribute : AuthorizeAttribute
    {
        public LicenceKey.LicenceType LicenceType { get; set; }
        /// <summary>
        /// Null, which is the value left by the one-argument constructor, means every request is
        /// checked against the licence.
        /// </summary>
        public Permission.PermissionGroupType? PermissionGroupTypeToExclude { get; set; }

        public LicenceCheckAttribute(LicenceKey.LicenceType LicenceType)
        {
            this.LicenceType = LicenceType;
        }

        public LicenceCheckAttribute(LicenceKey.LicenceType LicenceType, Permission.PermissionGroupType PermissionGroupTypeToExclude)
        {
            this.LicenceType = LicenceType;
            this.PermissionGroupTypeToExclude = PermissionGroupTypeToExclude;
        }

        /// <summary>
        /// Redirect is called before returning false, so the no-access redirect is issued here
        /// rather than through MVC's unauthorized result.
        /// </summary>
        protected override Boolean AuthorizeCore(HttpContextBase httpContext)
        {
            if (this.PermissionGroupTypeToExclude == null)
            {
                if (!LicenceKey.IsValid(this.LicenceType))
                {
                    Redirect();
                    return false;
                }
            }
            else
            {
                if (System.Web.HttpContext.Current.User.Identity.IsAuthenticated)
                {
                    if (this.PermissionGroupTypeToExclude != SessionHelper.GetPermissionGroupType())
                    {
                        if (!LicenceKey.IsValid(this.LicenceType))
                        {
                            Redirect();
                            return false;
                        }
                    }
                }
                
            }

            return true;
        }

        /// <summary>
        /// Example message for LicenceType.VA: "The Licence for VA Is Invalid.".
        /// </summary>
        private void Redirect()
        {
            new NoAccess() { MessageHeader = "Unable To Access the Web Page", MessageText = "The Licence for " + this.LicenceType.ToString().Replace("Licence", "") + " Is Invalid." }.RedirectToNoAccessPage();
        }
    }
}
