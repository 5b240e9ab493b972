/*
 * Maps the link between a permission group and one permission, and expires the cached user
 * permissions when such a link is added or deleted. When the group ID is not posted on add, it is
 * filled from the RecordID request value.
 */
using System.ComponentModel.DataAnnotations;
using System.Security.Claims;

namespace SELDEVEX
{
    public class vPermissionGroupPermissionView : baseView
    {
        [Required]
        public int PermissionGroupPermissionID { get; set; }

        [Required]
        public int PermissionGroupID { get; set; }

        [Required]
        [StringLength(150)]
        public string PermissionGroupName { get; set; }

        [Required]
        public int PermissionID { get; set; }

        [Required]
        [StringLength(50)]
        public string PermissionCategory { get; set; }

        [Required]
        [StringLength(50)]
        public string PermissionType { get; set; }

        [Required]
        [StringLength(250)]
        public string PermissionName { get; set; }

        [StringLength(250)]
        public string Location { get; set; }

        [StringLength(250)]
        public string Products { get; set; }
        public int PermissionGroupTypeID { get; set; }
        public string PermissionGroupTypeName { get; set; }

        /// <summary>
        /// Fills the group from the page's RecordID when the posted model leaves it at 0, then
        /// expires the permission cache.
        /// </summary>
        public override void PreAddNew()
        {
            if (PermissionGroupID == 0)
            {
                // If RecordID is missing or not numeric, int.Parse throws and the add stops there.
                PermissionGroupID = int.Parse(SELDEVEX.URLHelper.GetRequestValue(URLHelper.RequestParameter.RecordID));
            }

            // Updates cache
            CacheUserPermission cachePermission = new CacheUserPermission();
            // Here the cache is expired in the pre-add hook, while vPermissionGroupUser does it in
            // PostAddNew.
            cachePermission.SetCacheExpired();
        }

        /// <summary>
        /// A removed permission is not served from the cached user permissions once the cache is
        /// expired here.
        /// </summary>
        public override void PostDelete()
        {
            // Updates cache
            CacheUserPermission cachePermission = new CacheUserPermission();
            cachePermission.SetCacheExpired();
        }
    }
}
