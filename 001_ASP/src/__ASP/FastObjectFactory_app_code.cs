/*
 * Holds one static method that creates OneGradeHelper objects. The private constructor stops the
 * holder itself from being created.
 */
using System.Web;

#pragma warning disable 1591

namespace __ASP
{
    using System.Web;
    using System.Web.Helpers;
    using System.Web.Mvc;
    using System.Web.Mvc.Ajax;
    using System.Web.Mvc.Html;
    using System.Web.Routing;
    using System.Web.Security;
    using System.Web.UI;
    using System.Web.WebPages;
    
    [System.Runtime.CompilerServices.CompilerGlobalScopeAttribute()]
    [System.Runtime.CompilerServices.CompilerGeneratedAttribute()]
    internal class FastObjectFactory_app_code
    {
        private FastObjectFactory_app_code()
        {
        }

        private static object Create_ASP_OneGradeHelper()
        {
            // Each call returns a new helper object; nothing is cached.
            return new ASP.OneGradeHelper();
        }
    }
}
#pragma warning restore 1591
