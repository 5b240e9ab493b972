/*
 * Authorizes dashboard actions against the current URL's record id. It asks CacheUserPermission
 * whether the user holds the configured permission type on that dashboard. If not, it redirects to
 * the no-access page with a message naming the required category, type and name.
 */
using System;
using System.Web;
using System.Web.Mvc;

namespace SELDEVEX
{
    public class PermissionDashboardAttribute : AuthorizeAttribute
    {
        private Permission Permission { get; set; }
        private Permission.PermissionType PermissionType { get; set; }

        public PermissionDashboardAttribute(Permission.PermissionType PermissionType)
        {
            this.Permission = new Permission();
            this.Permission.permissionType = PermissionType;
            this.Permission.permissionCategory = Permission.PermissionCategory.Dashboard;
            // The name is built from the record id at the moment the attribute is constructed, and
            // is used only in the failure message.
            this.Permission.PermissionName = "Dashboard" + URLHelper.RecordID();
        }

        protected override Boolean AuthorizeCore(HttpContextBase httpContext)
        {
            CacheUserPermission c = new CacheUserPermission();

            Boolean Passed = false;

            // The record id is read again for each request and must convert to Int32.
            if (c.HasDashboardPermission(Convert.ToInt32(URLHelper.RecordID()), this.Permission.permissionType))
            {
                Passed = true;
            }

            if (!Passed)
            {
                NoAccess n = new NoAccess();
                n.MessageHeader = "You do not have appropriate permissions";
                n.MessageText = "The permissions required to access this area are as follows:";
                n.MessageText += "Permission Category = '" + this.Permission.permissionCategory + "', Permission Type = '" + this.Permission.permissionType + "', Permission Name = '" + this.Permission.PermissionName + "'";
                n.RedirectToNoAccessPage();
                return false;
            }

            return true;
        }
    }
}
