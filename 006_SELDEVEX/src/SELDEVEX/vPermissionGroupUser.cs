/*
 * Maps a user's membership of a permission group. On add it takes the user or group key from
 * RecordID depending on the referring page, and on add or delete it expires the cached user
 * permissions.
 */
using System.ComponentModel.DataAnnotations;

namespace SELDEVEX
{
    public class vPermissionGroupUser : baseView
    {
        [Required]
        public int PermissionGroupUserID { get; set; }

        [Required]
        public int UserID { get; set; }

        [Required]
        public int PermissionGroupID { get; set; }

        [Required]
        [StringLength(150)]
        public string PermissionGroupName { get; set; }

        [Required]
        [StringLength(24)]
        public string UserName { get; set; }

        [Required]
        [StringLength(24)]
        public string Title { get; set; }

        [Required]
        [StringLength(100)]
        public string Forenames { get; set; }

        [Required]
        [StringLength(100)]
        public string Surname { get; set; }

        [Required]
        [StringLength(100)]
        public string EmailAddress { get; set; }

        [StringLength(15)]
        public string MobileTelephone { get; set; }

        [Required]
        public bool Enabled { get; set; }
        public int PermissionGroupTypeID { get; set; }
        public string PermissionGroupTypeName { get; set; }

        public override void PreAddNew()
        {            
            // The referring page decides which key RecordID fills: the user from the user detail
            // page, the group from the group detail page. A request with no referrer fills neither.
            if (System.Web.HttpContext.Current.Request.UrlReferrer != null && System.Web.HttpContext.Current.Request.UrlReferrer.AbsolutePath.Contains("Account/ManageUserDetail") == true)
            {
                // int.Parse throws when RecordID is absent or not numeric, which stops the add.
                UserID = int.Parse(URLHelper.GetRequestValue(URLHelper.RequestParameter.RecordID));
            }
            // The two checks are separate, so a referrer path that contains both fragments would
            // set both keys from the same RecordID.
            if (System.Web.HttpContext.Current.Request.UrlReferrer != null && System.Web.HttpContext.Current.Request.UrlReferrer.AbsolutePath.Contains("Account/PermissionGroupDetail") == true)
            {
                PermissionGroupID = int.Parse(URLHelper.GetRequestValue(URLHelper.RequestParameter.RecordID));
            }
        }

        /// <summary>
        /// Expiry comes after the add, so the cached permissions are refreshed for the new
        /// membership.
        /// </summary>
        public override void PostAddNew()
        {
            // Updates cache
            CacheUserPermission cachePermission = new CacheUserPermission();
            cachePermission.SetCacheExpired();
        }

        /// <summary>
        /// Expiring after the delete keeps cached permissions from still granting the removed
        /// group.
        /// </summary>
        public override void PostDelete()
        {
            // Updates cache
            CacheUserPermission cachePermission = new CacheUserPermission();
            cachePermission.SetCacheExpired();
        }
    }
}
