/*
 * Guards MVC actions or controllers with a list of one to five permissions, any single one of
 * which is enough for the current user. Each constructor turns its flat arguments into Permission
 * objects. When a request is authorized, AuthorizeCore asks CacheUserPermission about each one. If
 * none is held, it builds a message listing all of them, asks for the no-access page and refuses
 * the request.
 */
using System;
using System.Collections.Generic;
using System.Web;

namespace SELDEVEX
{
    /// <summary>
    /// Deriving from AuthorizeAttribute means MVC calls AuthorizeCore before the action runs and
    /// treats a false result as an unauthorized request.
    /// </summary>
    public class PermissionAttribute : System.Web.Mvc.AuthorizeAttribute
    {
        /// <summary>
        /// Filled once by whichever constructor is used and only read afterwards; its order is the
        /// argument order, which also sets the order of the listing in the refusal message.
        /// </summary>
        private List<Permission> Permissions { get; set; }

        private Permission.PermissionCategory PermissionCategory1 { get; set; }
        private Permission.PermissionType PermissionType1 { get; set; }
        private string PermissionName1 { get; set; }

        private Permission.PermissionCategory PermissionCategory2 { get; set; }
        private Permission.PermissionType PermissionType2 { get; set; }
        private string PermissionName2 { get; set; }

        #region Constructor

        /// <summary>
        /// Attribute arguments must be constants, so permissions arrive as category/type/name
        /// triples, with one overload for each count from one to five; allowing a sixth needs
        /// another overload.
        /// </summary>
        public PermissionAttribute(Permission.PermissionCategory PermissionCategory1, Permission.PermissionType PermissionType1, string PermissionName1)
        {
            Permissions = new List<Permission>();
            Permissions.Add(new Permission { PermissionName = PermissionName1, permissionCategory = PermissionCategory1, permissionType = PermissionType1 });
        }

        /// <summary>
        /// Two triples checked as alternatives: holding either permission is enough to pass.
        /// </summary>
        public PermissionAttribute(Permission.PermissionCategory PermissionCategory1, Permission.PermissionType PermissionType1, string PermissionName1, Permission.PermissionCategory PermissionCategory2, Permission.PermissionType PermissionType2, string PermissionName2)
        {
            Permissions = new List<Permission>();
            Permissions.Add(new Permission { PermissionName = PermissionName1, permissionCategory = PermissionCategory1, permissionType = PermissionType1 });
            Permissions.Add(new Permission { PermissionName = PermissionName2, permissionCategory = PermissionCategory2, permissionType = PermissionType2 });
        }

        public PermissionAttribute(Permission.PermissionCategory PermissionCategory1, Permission.PermissionType PermissionType1, string PermissionName1, Permission.PermissionCategory PermissionCategory2, Permission.PermissionType PermissionType2, string PermissionName2, Permission.PermissionCategory PermissionCategory3, Permission.PermissionType PermissionType3, string PermissionName3)
        {
            Permissions = new List<Permission>();
            Permissions.Add(new Permission { PermissionName = PermissionName1, permissionCategory = PermissionCategory1, permissionType = PermissionType1 });
            Permissions.Add(new Permission { PermissionName = PermissionName2, permissionCategory = PermissionCategory2, permissionType = PermissionType2 });
            Permissions.Add(new Permission { PermissionName = PermissionName3, permissionCategory = PermissionCategory3, permissionType = PermissionType3 });
        }

        public PermissionAttribute(Permission.PermissionCategory PermissionCategory1, Permission.PermissionType PermissionType1, string PermissionName1, Permission.PermissionCategory PermissionCategory2, Permission.PermissionType PermissionType2, string PermissionName2, Permission.PermissionCategory PermissionCategory3, Permission.PermissionType PermissionType3, string PermissionName3, Permission.PermissionCategory PermissionCategory4, Permission.PermissionType PermissionType4, string PermissionName4)
        {
            Permissions = new List<Permission>();
            Permissions.Add(new Permission { PermissionName = PermissionName1, permissionCategory = PermissionCategory1, permissionType = PermissionType1 });
            Permissions.Add(new Permission { PermissionName = PermissionName2, permissionCategory = PermissionCategory2, permissionType = PermissionType2 });
            Permissions.Add(new Permission { PermissionName = PermissionName3, permissionCategory = PermissionCategory3, permissionType = PermissionType3 });
            Permissions.Add(new Permission { PermissionName = PermissionName4, permissionCategory = PermissionCategory4, permissionType = PermissionType4 });
        }

        public PermissionAttribute(Permission.PermissionCategory PermissionCategory1, Permission.PermissionType PermissionType1, string PermissionName1, Permission.PermissionCategory PermissionCategory2, Permission.PermissionType PermissionType2, string PermissionName2, Permission.PermissionCategory PermissionCategory3, Permission.PermissionType PermissionType3, string PermissionName3, Permission.PermissionCategory PermissionCategory4, Permission.PermissionType PermissionType4, string PermissionName4, Permission.PermissionCategory PermissionCategory5, Permission.PermissionType PermissionType5, string PermissionName5)
        {
            Permissions = new List<Permission>();
            Permissions.Add(new Permission { PermissionName = PermissionName1, permissionCategory = PermissionCategory1, permissionType = PermissionType1 });
            Permissions.Add(new Permission { PermissionName = PermissionName2, permissionCategory = PermissionCategory2, permissionType = PermissionType2 });
            Permissions.Add(new Permission { PermissionName = PermissionName3, permissionCategory = PermissionCategory3, permissionType = PermissionType3 });
            Permissions.Add(new Permission { PermissionName = PermissionName4, permissionCategory = PermissionCategory4, permissionType = PermissionType4 });
            Permissions.Add(new Permission { PermissionName = PermissionName5, permissionCategory = PermissionCategory5, permissionType = PermissionType5 });
        }
        #endregion

        /// <summary>
        /// One match is enough (OR semantics), but the loop does not stop at a hit, so every listed
        /// permission is looked up on each request. A new CacheUserPermission is created per call,
        /// and the answer depends on what that cache holds for the current user.
        /// </summary>
        protected override bool AuthorizeCore(System.Web.HttpContextBase httpContext)
        {
            CacheUserPermission CUP = new CacheUserPermission();
            bool Pass = false;

            foreach (Permission P in Permissions)
            {
                if (CUP.HasPermission(P.permissionCategory, P.permissionType, P.PermissionName))
                {
                    Pass = true;
                }
            }

            // The refusal message lists every accepted permission, not just the first one that
            // failed.
            if (!Pass)
            {
                NoAccess NA = new NoAccess();
                NA.MessageHeader = "You do not have appropriate permissions";
                NA.MessageText = "The permissions required to access this area are as follows:";

                foreach (Permission P in Permissions)
                {
                    // Each entry ends with " OR ", so two permissions give "...Name = 'A' OR
                    // ...Name = 'B' OR ", and the trailing separator is cut below.
                    NA.MessageText += "Permission Category = '" + P.permissionCategory + "', Permission Type = '" + P.permissionType + "', Permission Name = '" + P.PermissionName + "' OR ";
                }

                // Removes the last four characters, which are exactly the trailing " OR "; every
                // constructor adds at least one permission, so the string is always long enough.
                NA.MessageText = NA.MessageText.Remove(NA.MessageText.Length - 4);
                // The no-access redirect is issued first; the false result then tells MVC that the
                // request is not authorized.
                NA.RedirectToNoAccessPage();
                return false;
            }
            else
            {
                return true;
            }
        }
    }
}
