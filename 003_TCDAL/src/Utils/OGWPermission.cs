namespace TC.DAL.Utils
{
    using System;

    public class OGWPermission
    {
        /// <summary>
        /// Mirror of TC_Product controller automatic function enum
        /// </summary>
        [Flags]
        public enum Products
        {
            LP = 7,
            MB = 6,
            WEBPLUS = 5,
            DL = 4,
            EM = 2,
            VA = 1,
            UNKNOWN = 0
        }

        /// <summary>
        /// Permissions which determine if the user is allowed to call a method depending on
        /// how the calling url is mapped (action method or ajax method) and his permission level
        ///utilised to limit access the URLs and Actions based on no. users / students
        /// </summary>
        [Flags]
        public enum Permission
        {
            None = 0,
            Student = 1,
            Staff = 2,
            Admin = 4,
            _DummyAlwaysNotAllowed = 256
            // 2^8 to allow for future expansion
        }

        /// <summary>
        /// Normally calls are assumed to be ajax so permissions have to be applied
        /// by the developer. However if this is flagged as auto, then the 
        /// permission level can be set once here in OGWPermissions.cs
        /// and automatically applied.
        /// </summary>
        [Flags]
        public enum CallType
        {
            ACTION_METHOD = 0,   // action methods, e.g. on MyDetails controller these access urls to direct user pages
            AJAX_METHOD = 1,     // these access agular http calls to controller methods, e.g. on PopupChangePassword controller
            AJAX_MANUAL = 2      // these access agular http calls to controller methods as well, e.g. PopupChangePassword, but where the permissions are set inside the JS file
        }
    }
}
