/*
 * Decides whether the current web user may use a feature, reading one UserDetsDTO kept in session
 * under KEEPCACHE_USER_LOGIN_DATA for login state, user type, role and per-product licence flags.
 * SetUserLoginDetails has to store that DTO after login. When the session holds none,
 * GetUserLoginDetails stores and returns a fresh default, so readers never get null. Failed checks
 * can write to TraceHelper. The redirect helpers turn a refusal into a URL, a JavaScript
 * assignment or a plain message, depending on how the action was called. Student details sit under
 * a separate session key and are loaded through UserMGR.
 */
using System.Diagnostics;
using System.Reflection;
using BrileDor.Cache;
using BrileDor.Controllers;
using TC.DAL.DataMGT;
using TC.DAL.DataMGT.DTO;
using TC.DAL.Utils;
using System.Web;
using System.Web.Mvc;

namespace BrileDor.Helpers
{
    public class SecurityHelper
    {
        /// <summary>
        /// Evaluated once when the class is initialised. The stack frame belongs to the static
        /// initializer, whose declaring type is this class, and its full name goes through
        /// StringUtils.ShortenFullNamespace to prefix trace messages.
        /// </summary>
        static string _ClassName = StringUtils.ShortenFullNamespace(new StackFrame().GetMethod().DeclaringType.FullName);


        /// <summary>
        /// Checks determines if a user login session then if a type of user is required
        /// </summary>
        /// <param name="context"></param>
        /// <param name="ctrl"></param>
        /// <param name="callingRoutine"></param>
        /// <param name="requiredPermission"></param>
        /// <returns></returns>
        public static bool CheckUserAndPermission(HttpContext context, Controller ctrl, string callingRoutine, OGWPermission.Permission requiredPermission = OGWPermission.Permission.NONE)
        {
            bool res = false;

            string currName = StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
            string postfix = _ClassName + "." + currName;

            // GetUserLoginDetails never returns null, so the role checks below can use this DTO
            // directly once IsUserLoggedIn has passed.
            UserDetsDTO dto = GetUserLoginDetails(context);

            // Check for Active UserLogin
            //
            if (!IsUserLoggedIn(context))
            {
                // A user who is not logged in, has no WebPlus licence, or has an expired one fails
                // here without a trace entry.
                res = false;
            }
            // Check for Type of UserLogin = Staff | Admin | Student
            //
            else if (!dto.IsStaff && !dto.IsAdmin && !dto.IsStudent )
            {

                TraceHelper.TraceNonError(context,
                    postfix + "." + currName + "(" + callingRoutine + ")",
                    "User not a valid type (Staff, Admin or Student)");
                res = false;
            }
            else if ( requiredPermission!=OGWPermission.Permission.NONE && !IsPermissionAllowed(context, requiredPermission))
            {

                 // Permission is tested only when one is requested. IsPermissionAllowed always
                 // refuses INTERNAL, so passing it makes this method return false for every user.
                 TraceHelper.TraceNonError(context,
                    postfix + "." + currName + "(" + callingRoutine + ")",
                    string.Format("User doesnt have {0} Permission ",requiredPermission));
                res = false;
            }
            else
            {
                TraceHelper.TraceNonError(context,
                    postfix + "." + currName + "(" + callingRoutine + ")",
                    string.Format("User and '{0}' Permission are Valid", requiredPermission));
                // Success is traced as well. With the default NONE, the message reads "User and
                // 'NONE' Permission are Valid".
                res = true;
            }
            return res;
        }

        /// <summary>
        /// Retrieves the student details for a logged in student user
        /// </summary>
        /// <param name="context"></param>
        /// <param name="logonDetails"></param>
        /// <returns></returns>
        public static StudentDetsDTO CheckStudentUser(HttpContext context, string cs, UserDetsDTO logonDetails)
        {
            // Each early exit fills Success, FriendlyMsg and ErrMsg on this fresh DTO. Once the
            // lookup runs, this object is replaced by the one UserMGR returns.
            StudentDetsDTO res = new StudentDetsDTO();


            // The academic year is checked first, so a missing year is reported even for a
            // non-student login.
            string selectedYear = SystemCache.GetSelectedYear();
            if (string.IsNullOrEmpty(selectedYear))
            {
                res.Success = false;
                res.FriendlyMsg = Properties.Resources.MSG_MISSING_STUDENT_ACCESS;
                res.ErrMsg = "Academic Year is Missing";
                return res;
            }

           

            // Check logonDetails for the userid
            //
            if (!logonDetails.IsStudent)
            {
                res.Success = false;
                res.FriendlyMsg = res.ErrMsg = "User is Not a Student";
                return res;
            }

            // The manager is built from the session id and the caller's cs argument. The lookup
            // passes the selected year together with both the id and the name from the login DTO.
            UserMGR mgr = new UserMGR(SessionHelper.GetSessionId(context), cs); 
            int userId = logonDetails.UserId;
            string userName = logonDetails.UserName;
            res = mgr.RetrieveStudentUser(selectedYear, userId, userName);

            // Check for StudentRef missing in Dto
            //
            if ( res.Success && string.IsNullOrEmpty(res.StudentRef))
            {
                // A lookup that reports success without a StudentRef is turned into a failure, so
                // StudentRef is set whenever this method returns Success true.
                res.Success = false;
                res.FriendlyMsg = res.ErrMsg = "StudentRef is Missing";
            }

            return res;
        }

        /// <summary>
        /// One message is shared by three outputs. FromJavaScript gives a script that assigns
        /// window.location, FromAjax gives only the message text, and any other call type,
        /// including the default NotSet, gives the bare URL. Example: product VA gives "You do not
        /// have the required Licence (VA)".
        /// </summary>
        public static string LicenceRedirectURL(Controller controller, OGWPermission.Products productCode, OGWPermission.CallType callType = OGWPermission.CallType.NotSet)
        {
            string scriptText;

            string unauthLogonError = string.Format("You do not have the required Licence ({0})", productCode);
            // The message travels as the msg query value, which Url.Action encodes.
            var actionUrl = controller.Url.Action("Unauthorised", "Error", new { msg = unauthLogonError });
            if (callType == OGWPermission.CallType.FromJavaScript)
                scriptText = "window.location = '" + actionUrl + "'";
            else if (callType == OGWPermission.CallType.FromAjax)
                scriptText = unauthLogonError;
            else
                scriptText = actionUrl;

            return scriptText;
        }

        /// <summary>
        /// Same three outputs as LicenceRedirectURL, but here the default call type is
        /// FromJavaScript, so omitting it yields the script form.
        /// </summary>
        public static string PermissionRedirectURL(Controller controller, OGWPermission.Permission requiredPermission = OGWPermission.Permission.NONE, OGWPermission.CallType callType = OGWPermission.CallType.FromJavaScript)
        {
            string unauthLogonError = string.Format("You do not have the required Permission ({0})", requiredPermission);
            var actionUrl = controller.Url.Action("Unauthorised", "Error", new { msg = unauthLogonError });

            string scriptText;

            if (callType == OGWPermission.CallType.FromJavaScript)
                scriptText = "window.location = '" + actionUrl + "'";
            else if (callType == OGWPermission.CallType.FromAjax)
                scriptText = unauthLogonError;
            else
                scriptText = actionUrl;

            return scriptText;
        }

        /// <summary>
        /// Uses a fixed message that names no product or permission. The call type has no default
        /// and picks the output as in the two methods above.
        /// </summary>
        public static string AdminOrGroupPermissionRedirectURL(Controller controller, OGWPermission.CallType callType)
        {
            string unauthLogonError = "You must be an Administrator or Allocated to the Group in order to modify details";
            var actionUrl = controller.Url.Action("Unauthorised", "Error", new { msg = unauthLogonError });

            string scriptText;

            if (callType == OGWPermission.CallType.FromJavaScript)
                scriptText = "window.location = '" + actionUrl + "'";
            else if (callType == OGWPermission.CallType.FromAjax)
                scriptText = unauthLogonError;
            else
                scriptText = actionUrl;

            return scriptText;
        }

        /// <summary>
        /// Maps the product to its licence flag on the login DTO and traces only refusals. It reads
        /// licence flags only, not IsLoggedInOk.
        /// </summary>
        public static bool CheckLicenceProductOk(HttpContext context, Controller ctrler, string callingRoutine, OGWPermission.Products productCode, string optionalSetting = "")
        {
            bool res = false;
            string currName = StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
            string postfix = _ClassName + "." + currName;

            UserDetsDTO dto = GetUserLoginDetails(context);


            if (productCode == OGWPermission.Products.VA)
            {
                if (dto.VALicenceKeyOk)
                {
                    res = true;
                }
            }
            else if (productCode == OGWPermission.Products.EM)
            {
                if (dto.EMLicenceKeyOk)
                {
                    res = true;
                }
            }
            else if (productCode == OGWPermission.Products.DL)
            {
                if (dto.DLLicenceKeyOk)
                {
                    res = true;
                }
            }
            else if (productCode == OGWPermission.Products.WEBPLUS)
            {
                if (dto.WebPlusLicenceKeyOk)
                {
                    res = true;
                }
            }
            else if (productCode == OGWPermission.Products.MB)
            {
                if (dto.MBLicenceKeyOk)
                {
                    res = true;
                }
                else if (!string.IsNullOrEmpty(optionalSetting))
                {
                    // Without its own MB licence, MB can still be allowed when optionalSetting
                    // names a system setting that SystemSettingsHelper.IsSettingValue matches
                    // against "SHOW".
                    res = BrileDor.Helpers.SystemSettingsHelper.IsSettingValue(optionalSetting, "SHOW");
                }
                else
                    res = false;
            }
            else if (productCode == OGWPermission.Products.ILP)
            {
                if (dto.ILPLicenceKeyOk)
                {
                    res = true;
                }
                else
                    res = false;
            }
            else
            {
                // A product with no branch, such as NONE, calls Debugger.Break and leaves res
                // false, so it is traced and refused.
                Debugger.Break();
            }

            if ( ! res)
            {
                TraceHelper.TraceNonError(context,
                    postfix + "(" + callingRoutine + ")",
                    string.Format("Not Licenced for {0}", productCode));
            }

            return res;
        }

        /// <summary>
        /// Makes the same decisions as CheckLicenceProductOk, including the MB setting fallback,
        /// but writes no trace.
        /// </summary>
        public static bool IsProductLicensed(HttpContext context, OGWPermission.Products productCode, string optionalSetting = "")
        {
            bool res = false;
            string currName = StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
            string postfix = _ClassName + "." + currName;

            UserDetsDTO dto = GetUserLoginDetails(context);


            if (productCode == OGWPermission.Products.VA)
            {
                if (dto.VALicenceKeyOk)
                {
                    res = true;
                }
            }
            else if (productCode == OGWPermission.Products.EM)
            {
                if (dto.EMLicenceKeyOk)
                {
                    res = true;
                }
            }
            else if (productCode == OGWPermission.Products.DL)
            {
                if (dto.DLLicenceKeyOk)
                {
                    res = true;
                }
            }
            else if (productCode == OGWPermission.Products.WEBPLUS)
            {
                if (dto.WebPlusLicenceKeyOk)
                {
                    res = true;
                }
            }
            else if (productCode == OGWPermission.Products.MB)
            {
                if (dto.MBLicenceKeyOk)
                {
                    res = true;
                }
                else if (!string.IsNullOrEmpty(optionalSetting))
                {
                    res = BrileDor.Helpers.SystemSettingsHelper.IsSettingValue(optionalSetting, "SHOW");
                }
                else
                    res = false;
            }
            else if (productCode == OGWPermission.Products.ILP)
            {
                if (dto.ILPLicenceKeyOk)
                {
                    res = true;
                }
                else
                    res = false;
            }
            else
            {
                Debugger.Break();
            }
            return res;
        }

        /// <summary>
        /// A user counts as logged in only when three things hold: IsLoggedInOk is set, the WebPlus
        /// licence is valid, and that licence is not date-expired.
        /// </summary>
        public static bool IsUserLoggedIn(HttpContext context)
        {
            bool res = false;
            UserDetsDTO dto = GetUserLoginDetails(context);
            if (null != dto && dto.IsLoggedInOk && dto.WebPlusLicenceKeyOk && !dto.WebPlusLicenceIsDateExpired)
            {
                res = true;
            }
            return res;
        }

        /// <summary>
        /// Needs IsLoggedInOk only, without the WebPlus checks of IsUserLoggedIn. STAFF, ADMIN and
        /// STUDENT map to the matching role flag, INTERNAL is always refused, and any other value,
        /// NONE included, returns false.
        /// </summary>
        public static bool IsPermissionAllowed(HttpContext context, OGWPermission.Permission permissionRequired)
        {
            bool res = false;
            UserDetsDTO dto = GetUserLoginDetails(context);
            if (null != dto && dto.IsLoggedInOk)
            {
                if (permissionRequired == OGWPermission.Permission.STAFF)
                {
                    if (dto.IsStaff)
                    {
                        res = true;
                    }
                }
                else if (permissionRequired == OGWPermission.Permission.ADMIN)
                {
                    if (dto.IsAdmin)
                    {
                        res = true;
                    }
                }
                else if (permissionRequired == OGWPermission.Permission.INTERNAL)
                {
                    res = false;
                }
                else if (permissionRequired == OGWPermission.Permission.STUDENT)
                {
                    if (dto.IsStudent)
                    {
                        res = true;
                    }
                }
            }
            return res;
        }

        /// <summary>
        /// Overwrites whatever login DTO the session holds with a new default one and returns it.
        /// </summary>
        public static UserDetsDTO ResetUserLoginDetails(HttpContext context, bool isDemoMode = false)
        {
            UserDetsDTO dto = new UserDetsDTO();
            return SetUserLoginDetails(context, dto);
        }

        public static UserDetsDTO SetUserLoginDetails(HttpContext context, UserDetsDTO dto)
        {
            // Every login and licence check in this class reads this key, so what is stored here
            // decides their answers for the session.
            context.Session["KEEPCACHE_USER_LOGIN_DATA"] = dto;

            return dto;
        }

        /// <summary>
        /// Works like GetUserLoginDetails but finds its own context by passing HttpContext.Current
        /// and procName to SessionHelper.PerformInitFunctions, then reads the session of the
        /// context it returns.
        /// </summary>
        public static UserDetsDTO UserLoginDetails(string procName)
        {
            //
            // Before returning values need to check the processId links to a particular session
            //
            HttpContext context = SessionHelper.PerformInitFunctions(HttpContext.Current, procName);

            UserDetsDTO dto;
            object cachedData = context.Session["KEEPCACHE_USER_LOGIN_DATA"];
            if (null == cachedData)
            {
                dto = ResetUserLoginDetails(context);
            }
            else
            {
                dto = (UserDetsDTO)cachedData;
            }
            return dto;
        }

        public static bool IsAdmin(string procName)
        {
            return UserLoginDetails(procName).IsAdmin ? true : false;
        }

        /// <summary>
        /// A missing entry is replaced by a stored default, so later calls in the same session get
        /// that default until SetUserLoginDetails stores another.
        /// </summary>
        public static UserDetsDTO GetUserLoginDetails(HttpContext context)
        {
            UserDetsDTO result;
            object cachedData = context.Session["KEEPCACHE_USER_LOGIN_DATA"];
            if (null == cachedData)
            {
                result = SecurityHelper.ResetUserLoginDetails(context);     // reset and get a basic UserDetsDTO with login fail
            }
            else
            {
                result = (UserDetsDTO)cachedData;
            }
            return result;
        }


        /// <summary>
        /// StaffCode and UserName come from the shared login DTO, so in a session without a login
        /// they return whatever the default DTO holds.
        /// </summary>
        public static string GetStaffCode(HttpContext context)
        {
            return GetUserLoginDetails(context).StaffCode;
        }

        public static string GetUserName(HttpContext context)
        {
            return GetUserLoginDetails(context).UserName;
        }


        // Student SHOULD never modify these but just in case!
        public static StudentDetsDTO GetStudentLoginDetails(HttpContext context)
        {
            StudentDetsDTO dto = null;

            // Note we dont sessionId question here
            object cachedData = context.Session["SESSION_USER_STUDENT_LOGIN_DATA"];
            // Unlike GetUserLoginDetails, nothing is created on a miss, so callers get null until
            // SetStudentLoginDetails has stored details.
            if (null != cachedData)
            {
                dto = (StudentDetsDTO)cachedData;
            }
            return dto;
        }

        public static StudentDetsDTO SetStudentLoginDetails(HttpContext context, StudentDetsDTO studentDetails)
        {
            // Note we dont sessionId question here
            context.Session["SESSION_USER_STUDENT_LOGIN_DATA"] = studentDetails;
            return studentDetails;
        }


        /// <summary>
        /// Older product names are also accepted, compared without regard to case: ENGLISH, EN and
        /// MATHS become EM, and ALL becomes WEBPLUS. Example: "va" parses to VA, while "XYZ" makes
        /// Enum.Parse throw and NONE is returned.
        /// </summary>
        public static OGWPermission.Products ConvertToProduct(string productCode)
        {
            // Features From Version 5 gave extra Products 
            // ENGLISH, MATHS and ALL
            // These need to be converted to Version 6
            string product;
            if (productCode.ToUpper() == "ENGLISH")
                product = "EM";
            else if (productCode.ToUpper() == "EN")
                product = "EM";
            else if (productCode.ToUpper() == "MATHS")
                product = "EM";
            else if (productCode.ToUpper() == "ALL")
                product = "WEBPLUS";
            else
                product = productCode;

            try
            {
                return (OGWPermission.Products)System.Enum.Parse(typeof(OGWPermission.Products), product, true);
            }
            catch (System.Exception)
            {
                return OGWPermission.Products.NONE;
            }
        }

        /// <summary>
        /// Called from controller for redirect if insufficent permssion
        /// </summary>
        /// <param name="context"></param>
        /// <param name="permission"></param>
        public static void OLDRedirectIfNotAllowed(HttpContext context, OGWPermission.Permission permission)
        {
            // Redirects to the Unauthorised error page, and Response.End stops further output for
            // the request.
            context.Response.Redirect("~/error/Unauthorised");
            context.Response.End();
        }

        /// <summary>
        /// Called from controller for redirect if insufficent licence
        /// </summary>
        /// <param name="context"></param>
        /// <param name="ctrler"></param>
        /// <param name="callingRoutine"></param>
        /// <param name="productCode"></param>
        /// <returns></returns>
        public static string OLDIsLicenceProductOk
            (HttpContext context, Controller ctrler, string callingRoutine, OGWPermission.Products productCode)
        {
            // Returns an empty string when the product is licensed. Otherwise it returns a
            // JavaScript assignment to the Unauthorised URL carrying the licence message.
            string res = "";
            string currName = StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
            string postfix = _ClassName + "." + currName;
            bool licenceKeyOk = false;

            UserDetsDTO dto = GetUserLoginDetails(context);
            // The upper-cased enum name lets the EM branch also accept any product whose name
            // upper-cases to ENGLISH or MATHS.
            string productCodeStr = productCode.ToString().ToUpper().Trim();

            if (productCode == OGWPermission.Products.VA)
            {
                if (dto.VALicenceKeyOk)
                {
                    licenceKeyOk = true;
                }
            }
            else if (productCode == OGWPermission.Products.EM ||
                productCodeStr == "ENGLISH" ||
                productCodeStr == "MATHS")
            {
                if (dto.EMLicenceKeyOk)
                {
                    licenceKeyOk = true;
                }
            }
            else if (productCode == OGWPermission.Products.DL)
            {
                if (dto.DLLicenceKeyOk)
                {
                    licenceKeyOk = true;
                }
            }
            else if (productCode == OGWPermission.Products.WEBPLUS)
            {
                if (dto.WebPlusLicenceKeyOk)
                {
                    licenceKeyOk = true;
                }
            }
            else
            {
                // Products without a branch here, MB and ILP among them, leave the flag false and
                // so always get the redirect script.
                Debugger.Break();
            }

            if (!licenceKeyOk)
            {
                TraceHelper.TraceNonError(context,
                    postfix + "(" + callingRoutine + ")",
                    "Not Licenced for " + productCodeStr );

                string unauthLogonError = string.Format("You do not have the required Licence ({0})", productCode);
                var actionUrl = ctrler.Url.Action("Unauthorised", "Error", new { msg = unauthLogonError });

                res = "window.location = '" + actionUrl  + "'";
            }
            return res;
        }

        /// <summary>
        /// Uses the same flag lookup as the other licence checks. On failure it traces, sends the
        /// browser to Login/Index and ends the response instead of returning a value. MB and ILP
        /// have no branch here and are always refused.
        /// </summary>
        public static void OLDCheckLicenceProduct(
            HttpContext context, Controller ctrl,
            string callingRoutine, OGWPermission.Products productCode)
        {
            //
            // The Authorisation Landing
            //

            string currName = StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
            string postfix = _ClassName + "." + currName;

            UserDetsDTO dto = GetUserLoginDetails(context);
            bool licenceKeyOk = false;


            if (productCode == OGWPermission.Products.VA)
            {
                if (dto.VALicenceKeyOk)
                {
                    licenceKeyOk = true;
                }
            }
            else if (productCode == OGWPermission.Products.EM)
            {
                if (dto.EMLicenceKeyOk)
                {
                    licenceKeyOk = true;
                }
            }
            else if (productCode == OGWPermission.Products.DL)
            {
                if (dto.DLLicenceKeyOk)
                {
                    licenceKeyOk = true;
                }
            }
            else if (productCode == OGWPermission.Products.WEBPLUS)
            {
                if (dto.WebPlusLicenceKeyOk)
                {
                    licenceKeyOk = true;
                }
            }
            else
            {
                Debugger.Break();
            }

            if (!licenceKeyOk)
            {
                TraceHelper.TraceNonError(context,
                    postfix + "(" + callingRoutine + ")",
                    string.Format("Not Licenced for {0}", productCode));

                var calledPage = ctrl.Url.Action("Index", "Login");
                context.Response.Redirect(calledPage);
                context.Response.End();
            }
        }




    }
}
