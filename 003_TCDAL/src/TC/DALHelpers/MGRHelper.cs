using System.Web;

namespace TC.DALHelpers
{
    public class MGRHelper
    {
        /// <summary>
        /// Per-user session values handed to each manager; the managers need ConnectionString.
        /// </summary>
        public class SessionParams
        {
            public int TimeoutSeconds { get; set; }
            public TimeoutTypes TimeoutType { get; set; }
            public string SessionID { get; set; }

            public string AcademicYear { get; set; }

            public string ConnectionString { get; set; }
            public string LoggedInUserName { get; set; }

            public int StaffID { get; set; }
            public bool IsAdmin { get; set; }
        }

        public enum TimeoutTypes
        {
            LOAD = 1,
            SAVE = 2,
            SEARCH = 3,
            LONGEXECUTE = 4
        }



    }
}
