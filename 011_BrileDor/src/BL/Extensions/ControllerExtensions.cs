/*
 * Extension methods that forward to the config, session, security and string helpers, plus
 * builders of the path name for the running action. The builders join the class name, the route's
 * action and an HTTP verb.
 */
using System.Web;
using System.Web.Mvc;
using BrileDor.Helpers;
using TC.DAL.DataMGT.DTO;
using TC.DAL.Utils;

namespace BrileDor.BL.Extensions
{
    /// <summary>
    /// Controller helpers: the path name of the running action ("Class.Action GET/POST") that tracing and the
    /// security checks are given, and the connection string from the settings.
    /// </summary>
    public static class ControllerExtensions
    {
        public static string PathGet(this Controller controller, string className)
        {
            return Path(controller, className, "GET");
        }

        public static string PathPost(this Controller controller, string className)
        {
            return Path(controller, className, "POST");
        }

        /// <summary>
        /// For example, class "AdminILP", action "Save" and verb POST give "AdminILP.Save POST".
        /// With no RouteData the action part is null and joins as empty, giving "AdminILP. POST".
        /// </summary>
        static string Path(Controller controller, string className, string verb)
        {
            return className + "." + controller.RouteData?.Values["action"] + " " + verb;
        }

        /// <summary>
        /// The controller argument is not used; it only lets this be called as an extension method
        /// on a controller.
        /// </summary>
        public static string GetConnectionString(this Controller controller)
        {
            return ConfigHelper.GetConnectionString();
        }

        /// <summary>
        /// These wrappers extend HttpContext rather than the controller and pass their arguments
        /// straight to the helper.
        /// </summary>
        public static string GetSessionId(this HttpContext context) => SessionHelper.GetSessionId(context);

        public static UserDetsDTO GetUserLoginDetails(this HttpContext context) => SecurityHelper.GetUserLoginDetails(context);

        public static bool CheckUserAndPermission(this HttpContext context, Controller ctrl, string callingRoutine, OGWPermission.Permission requiredPermission)
            => SecurityHelper.CheckUserAndPermission(context, ctrl, callingRoutine, requiredPermission);

        public static bool CheckLicenceProductOk(this HttpContext context, Controller ctrl, string callingRoutine, OGWPermission.Products productCode)
            => SecurityHelper.CheckLicenceProductOk(context, ctrl, callingRoutine, productCode);

        public static string ShortenFullNamespace(this string fullNamespace) => StringUtils.ShortenFullNamespace(fullNamespace);
    }
}
