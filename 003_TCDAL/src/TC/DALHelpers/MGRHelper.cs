/*
 * Declares the per-session settings that each data manager receives in its constructor, and the
 * enum of command-timeout kinds.
 */
using System.Web;

namespace TC.DALHelpers
{
    public class MGRHelper
    {
        public class SessionParams
        {
            public int TimeoutSeconds { get; set; }
            /// <summary>
            /// Defaults to 0 until set, and no member of TimeoutTypes has that value.
            /// </summary>
            public TimeoutTypes TimeoutType { get; set; }
            public string SessionID { get; set; }

            public string AcademicYear { get; set; }

            public string ConnectionString { get; set; }
            public string LoggedInUserName { get; set; }

            public int StaffID { get; set; }
            public bool IsAdmin { get; set; }
        }

        /// <summary>
        /// Members without an explicit value number on from LONGEXECUTE = 4, so Normal is 5 and
        /// AdHoc is 27. Each alias shares its target's number, so Delete == SAVE is true. A switch
        /// cannot list both as cases, and ToString on such a value may print any of the names that
        /// share it.
        /// </summary>
        public enum TimeoutTypes
        {
            LOAD = 1,
            SAVE = 2,
            SEARCH = 3,
            LONGEXECUTE = 4,
            // Names the web app passes: kinds of their own (the caller's default timeout), then aliases of the four above.
            Normal, Short, ShortTimeout, Standard, STANDARD, Medium, UI, Summary, markBookTimeout, Session, Current, Application, None,
            DefaultProvider, Maintenance, ManualDatabase, Notification, COURSE, ACADEMICYEAR, SQLHelper_Normal, CommandTimeout_Normal,
            CommandTimeout_Visualisation, AdHoc,
            DataLoad = LOAD, TimeoutDataLoad = LOAD, DataRead = LOAD, Read = LOAD, READ = LOAD, DATA_LOOKUP = LOAD, ReadOnlyTimeout = LOAD,
            DataSave = SAVE, DataSaveTimeout = SAVE, SaveData = SAVE, WRITE = SAVE, InsertUpdate = SAVE, Create = SAVE, Delete = SAVE,
            DATA_UPDATE = SAVE, UpdateTimeout = SAVE, DataActionTimeout = SAVE,
            Search = SEARCH, SearchesFast = SEARCH,
            SlowReport = LONGEXECUTE, Long = LONGEXECUTE, LONG = LONGEXECUTE, LONGRUNNING = LONGEXECUTE, LongOperation = LONGEXECUTE,
            Heavy = LONGEXECUTE, INFINITE = LONGEXECUTE, TEN_MINUTES = LONGEXECUTE, Max = LONGEXECUTE
        }



    }
}
