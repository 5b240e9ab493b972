using SELDEVEX;

namespace PlanningLive.Controllers
{
    /// <summary>
    /// The cache refreshes that the Process Agent calls after staff and non-staff imports; the sid is
    /// the agent's encrypted current time.
    /// </summary>
    public partial class AnonymousController
    {
        public void ImportStaffRefreshPermissionCache(string sid)
        {
            if (Encryption.DecryptCurrentTimeIsValid(sid))
                new CacheUserPermission().SetCacheExpired();
        }

        public void ImportNonStaffRefreshPermissionCache(string sid)
        {
            if (Encryption.DecryptCurrentTimeIsValid(sid))
                new CacheUserPermission().SetCacheExpired();
        }
    }
}
