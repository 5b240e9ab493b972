/*
 * Holds the string keys under which values are stored in system, session and application-level
 * storage, plus a plain data class describing one system year. The classes carry only constants or
 * properties and no logic, so behaviour depends wholly on the code that reads these keys. A key's
 * text, not its constant name, decides which stored entry is used, so changing a value means
 * entries written under the old text are no longer found.
 */
using System.Collections.Concurrent;
using System.Web;

namespace BrileDor.Cache
{
    /// <summary>
    /// Keys for system-wide data such as years, flags and values; each value is distinct, so each
    /// names its own entry.
    /// </summary>
    public class SystemConstants
    {
        public const string BUILD_TYPE = "Release";
        public const string SYSTEM_YEARS_CACHE = "SYSTEM_YEARS_CACHE";
        public const string SYSTEM_FLAGS_CACHE = "SYSTEM_FLAGS_CACHE";
        public const string SYSTEM_VALUES_CACHE = "SYSTEM_VALUES_CACHE";
    }

    /// <summary>
    /// Per-user session keys; several values carry a common "KEEPCACHE_" prefix that the other keys
    /// lack, so code matching on that prefix would treat those keys apart.
    /// </summary>
    public class SessionConstants
    {
        public const string SESSION_StudentBeingEditedVA = "STUDENTS_BEING_EDITED_VA";
        public const string SESSION_StudentBeingEditedEM = "STUDENTS_BEING_EDITED_EM";
        public const string SESSION_ALL_FIELD_INFO_VALUES = "SESSION_ALL_FIELD_INFO_VALUES";
        public const string SESSION_VASTUDENTGRID_FIELD_INFO_VALUES = "SESSION_STUDENTGRID_FIELD_INFO_VALUES";
        public const string SESSION_GROUPGRID_FIELD_INFO_VALUES = "SESSION_GROUPGRID_FIELD_INFO_VALUES";
        public const string SESSION_START_TIME = "KEEPCACHE_SESSION_START_TIME";
        public const string SESSION_DISPLAY_GRID_INFO_ICON = "SESSION_DISPLAY_GRID_INFO_ICON";
        public const string SESSION_SYSTEM_VERSION_WEB = "SYSTEM_VERSION_WEB";
        public const string SESSION_LAST_OPTION_SELECTED = "LAST_OPTION_SELECTED";
        public const string SESSION_LAST_SEARCH_RESULTS_VA = "LAST_SEARCH_RESULTS_VA";
        public const string SESSION_LAST_SEARCH_RESULTS_ENGLISH = "LAST_SEARCH_RESULTS_ENGLISH";
        public const string SESSION_LAST_SEARCH_RESULTS_MATHS = "LAST_SEARCH_RESULTS_MATHS";
        public const string SESSION_SELECTED_YEAR = "KEEPCACHE_SELECTED_YEAR";
        public const string SESSION_USER_LASTOPERATION_TIME = "KEEPCACHE_USER_LASTOPERATION_TIME";
        public const string SESSION_USER_LASTOPERATION_URL = "KEEPCACHE_USER_LASTOPERATION_URL";
        public const string SESSION_USER_PREVOPERATION_URL = "KEEPCACHE_USER_PREVOPERATION_URL";
        public const string SESSION_USER_LASTAJAXCALL_URL = "KEEPCACHE_USER_LASTAJAXCALL_URL";
        public const string SESSION_USER_EXTRA_INFO1 = "USER_EXTRA_INFO1";
        public const string SESSION_USER_EXTRA_INFO2 = "USER_EXTRA_INFO2";
        public const string SESSION_USER_LOGIN_DATA = "KEEPCACHE_USER_LOGIN_DATA";
        public const string SESSION_USER_STUDENT_LOGIN_DATA = "SESSION_USER_STUDENT_LOGIN_DATA";
        public const string SESSION_POPUP_MSGS = "POPUP_MSGS";
        public const string SESSION_LOGGED_OUT = "SESSION_LOGGED_OUT";

        /// <summary>
        /// These keys contain the literal token {YEAR}; used without replacing it, every year would
        /// read and write one shared entry.
        /// </summary>
        public const string SESSION_ALL_GROUPS = "SESSION_ALL_GROUPS_FOR_{YEAR}";
        public const string SESSION_COUNTER_MY_GROUPS = "SESSION_COUNTER_MY_GROUPS_FOR_{YEAR}";
        public const string SESSION_COUNTER_VA_GROUPS = "SESSION_COUNTER_VA_GROUPS_FOR_{YEAR}";
        public const string SESSION_COUNTER_ENGLISH_GROUPS = "SESSION_COUNTER_ENGLISH_GROUPS_FOR_{YEAR}";
        public const string SESSION_COUNTER_MATHS_GROUPS = "SESSION_COUNTER_MATHS_GROUPS_FOR_{YEAR}";
        public const string SESSION_COUNTER_PASTORAL_GROUPS = "SESSION_COUNTER_PASTORAL_GROUPS_FOR_{YEAR}";
        public const string SESSION_COUNTER_ALL_DEPTS = "SESSION_COUNTER_ALL_DEPTS_FOR_{YEAR}";
        public const string SESSION_COUNTER_MY_DEPTS = "SESSION_COUNTER_MY_DEPTS_FOR_{YEAR}";

        public const string SESSION_STUDENT_IMPERSONATE = "SESSION_STUDENT_IMPERSONATE";
    }

    /// <summary>
    /// Application-level keys, including year-templated ones that follow the same {YEAR} form as
    /// the session keys.
    /// </summary>
    public class ApplicationConstants
    {
        public const string SESSION_TIMESTAMP = "SESSION_TIMESTAMP";
        public const string SESSION_All_STAFF = "SESSION_All_STAFF";

        /// <summary>
        /// Courses and grade headings are keyed per year through the {YEAR} token in the text.
        /// </summary>
        public const string SESSION_COURSES_FOR_YEAR = "SESSION_COURSES_FOR_{YEAR}";

        public const string SESSION_GRADE_HEADINGS_FOR_YEAR = "SESSION_GRADE_HEADINGS_FOR_{YEAR}";
    }

    /// <summary>
    /// Describes one year, with an integer ID and number alongside string value and name.
    /// </summary>
    public class SystemYear 
    {
        public int ID { get; set; }
        public string YearValue { get; set; }
        public string YearName { get; set; }
        public int YearNo { get; set; }
        /// <summary>
        /// Marks whether this year is the current one; nothing here stops several years from being
        /// flagged at once.
        /// </summary>
        public bool IsCurrent { get; set; }
    }
}
