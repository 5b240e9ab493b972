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
            UNKNOWN = 0,
            // Names the web app uses for the same products.
            ILP = LP, OneGradeILP = LP, Markbook = MB, MarkBook = MB, MG = MB, DELTA = DL, DeltaTracking = DL, NONE = UNKNOWN,
            ONEGRADE_WEB = WEBPLUS, ONEGRADEWEB = WEBPLUS, OneGradeWeb = WEBPLUS, OneWeb_Plus = WEBPLUS, BrileDor = WEBPLUS,
            WebPlusHomeAccess = WEBPLUS, OGW_Classroom = WEBPLUS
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
            _DummyAlwaysNotAllowed = 256,
            // 2^8 to allow for future expansion
            // Names the web app uses for the same levels.
            NONE = None, View = None, STUDENT = Student, StudentUser = Student, STUDENT_ACCESS = Student, Student_Maint = Student,
            STAFF = Staff, StaffUser = Staff, STAFF_ACCESS = Staff, Staff_Maint = Staff, Depts_Staff = Staff, READ = Staff, Read = Staff,
            ReadOnly = Staff, ReadWrite = Staff, Limited = Staff, ADMIN = Admin, AdminUser = Admin, Admin_Maint = Admin, SystemAdmin = Admin,
            AuditAdmin = Admin, Maintenance = Admin, Update = Admin, U = Admin, INTERNAL = _DummyAlwaysNotAllowed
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
            AJAX_MANUAL = 2,     // these access agular http calls to controller methods as well, e.g. PopupChangePassword, but where the permissions are set inside the JS file
            // Names the web app uses: a page URL, a script that redirects, or the bare message.
            Action = ACTION_METHOD, RegularCall = ACTION_METHOD, Unknown = ACTION_METHOD, NotSet = ACTION_METHOD,
            FromJavaScript = AJAX_METHOD, Ajax = AJAX_METHOD, AJAX = AJAX_METHOD, ajax = AJAX_METHOD, AjaxCall = AJAX_METHOD, IsAjax = AJAX_METHOD,
            AJAXGet = AJAX_METHOD, AJAXPost = AJAX_METHOD, AjaxPOST = AJAX_METHOD, AjaxGridRead = AJAX_METHOD, Get = AJAX_METHOD, POST = AJAX_METHOD,
            READ = AJAX_METHOD, Read = AJAX_METHOD, View = AJAX_METHOD, List = AJAX_METHOD, SEARCH = AJAX_METHOD, Screen = AJAX_METHOD,
            SYNCH = AJAX_METHOD, FirstLevel = AJAX_METHOD, Domestic = AJAX_METHOD, NOTATTEMPTED = AJAX_METHOD, recall = AJAX_METHOD,
            AddNew = AJAX_METHOD, Create = AJAX_METHOD, Update = AJAX_METHOD, WRITE = AJAX_METHOD,
            FromAjax = AJAX_MANUAL, OTHER = AJAX_MANUAL, INFO = AJAX_MANUAL, Delete = AJAX_MANUAL, Staff = AJAX_MANUAL
        }
    }
}
